' Holds Friend constants for the project's display name, short name, namespace name and
' strong-name key file path.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms


Friend Module modMain

    Friend Const PROJECT_NAME As String = "MB Trading Brokerage Library"
    Friend Const PROJECT_NAME_SHORT As String = "MBTrading"

    ''' <summary>
    ''' Built at compile time from the short name, so "OT" &amp; "MBTrading" &amp; "2009" yields
    ''' "OTMBTrading2009".
    ''' </summary>
    Friend Const PROJECT_NAMESPACE As String = "OT" & PROJECT_NAME_SHORT & "2009"
    Friend Const PROJECT_ASSEMBLY_KEY As String = "W:\VB60\Dlls\MBTrading.snk"

End Module
