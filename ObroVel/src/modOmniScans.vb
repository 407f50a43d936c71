Imports System.Globalization

''' <summary>
''' The kinds of screening rule. A rule's script stores the kind by number.
''' </summary>
Public Enum enuCriteriaRuleType
    enuBlank = 0
    enuTechnicalFormula = 1
    enuFundamentalFormula = 2
    enuFundamentalRangeBoth = 3
    enuFundamentalRangeUpperOnly = 4
    enuFundamentalRangeLowerOnly = 5
End Enum

''' <summary>
''' How a rule that a list uses is to be edited.
''' </summary>
Public Enum enuCriteriaRuleEditOptions
    enuEditLocalCopy = 0
    enuEditGlobalFormula = 1
    enuReplaceFromLibrary = 2
End Enum

''' <summary>
''' Which bounds a range finder's sliders set.
''' </summary>
Public Enum enuRangeType
    enuBothUpperandLower = 0
    enuUpperRangeOnly = 1
    enuLowerRangeOnly = 2
End Enum

''' <summary>
''' The kinds of symbol list; system lists and the criteria library live in the symbols database.
''' </summary>
Public Enum enuListType
    enuSystemList = 0
End Enum

''' <summary>
''' A fundamental field of the symbols database: its name, its column, its values over all symbols
''' (sorted) and how its values are shown.
''' </summary>
Public Structure TypeOmniField
    Public sName As String
    Public sAbbreviation As String
    Public adPointValues() As Double
    Public dMultiplier As Double
    Public nPrecision As Integer
End Structure

''' <summary>
''' Globals and number helpers of OmniScans.
''' </summary>
Public Module modOmniScans

    Public goDBCD As New CDBCD

    ''' <summary>
    ''' A number typed in the user's format as a Decimal; 0 when it is not a number.
    ''' </summary>
    Public Function USDecimalValue(ByVal sText As String) As Decimal
        Dim decValue As Decimal
        Decimal.TryParse(sText.Replace("%", ""), NumberStyles.Number, CultureInfo.CurrentCulture, decValue)
        Return decValue
    End Function

    Public Function DecimalToLocalString(ByVal decValue As Decimal) As String
        Return decValue.ToString(CultureInfo.CurrentCulture)
    End Function

End Module

''' <summary>
''' The program's symbol databases, one file per country in the Database folder (SymbolsUS.otd).
''' </summary>
Public Class CDBCD

    Public Function GetSymbolsDatabaseName(ByVal sCountry As String, ByVal nType As enuSymbolType) As String
        Return BradaTia.AppPath() & "\Database\Symbols" & sCountry & ".otd"
    End Function

End Class
