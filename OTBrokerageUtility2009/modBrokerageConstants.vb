Option Strict Off
Option Explicit On

''' <summary>
''' Where the brokerage keeps its database and settings.
''' </summary>
Public Module modBrokerageConstants
    Public Const BROKERAGE_DB As String = "\Brokerage\Brokerage.otd"
    Public Const BROKERAGE_INI_TABLE As String = "INI"
End Module
