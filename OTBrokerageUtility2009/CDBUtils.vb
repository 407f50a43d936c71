Option Strict Off
Option Explicit On

Imports BradaTia

''' <summary>
''' The brokerage database: its path under the program's folder and its settings table.
''' </summary>
Public Class CDBUtils

    Public Shared Function BrokerageDBPath() As String
        Return modAppUtils.AppPath & BROKERAGE_DB
    End Function

    Public Shared Function INITableName() As String
        Return BROKERAGE_INI_TABLE
    End Function

End Class
