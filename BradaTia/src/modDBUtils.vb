Option Strict Off
Option Explicit On

Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>
''' Writing values into the text of Jet SQL statements.
''' </summary>
Public Module modDBUtils

    ''' <summary>
    ''' Text for inside a single-quoted SQL literal: each quote doubled. O'Neil gives O''Neil.
    ''' </summary>
    Public Function SQLFixup(ByVal sText As String) As String
        Return Replace(sText, "'", "''")
    End Function

    ''' <summary>
    ''' A number as SQL text, with a point for decimals whatever the culture (1,5 gives 1.5).
    ''' </summary>
    Public Function NumericToUS(ByVal vNumber As Object) As String
        Return Convert.ToString(vNumber, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' A date as SQL text, month first, 24-hour: 5 March 2009 14:07:09 gives "03/05/2009 14:07:09".
    ''' </summary>
    Public Function DateFormatToUS(ByVal dDate As Date) As String
        Return dDate.ToString("MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' A name usable as a table name: every character other than a letter, digit or underscore
    ''' becomes an underscore ("My Plan.1" gives "My_Plan_1").
    ''' </summary>
    Public Function SafeTableName(ByVal sName As String) As String
        Return Regex.Replace(sName, "[^A-Za-z0-9_]", "_")
    End Function

End Module
