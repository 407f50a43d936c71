' Holds shared constants, process-wide objects and a helper that sets a window's owner through the
' Win32 API. The DAO engine is created when the module is first used, while the other globals stay
' Nothing until something assigns them.
Option Strict Off
Option Explicit On

Imports ObroVia
Imports BradaTia.clsUtility

<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Tests")>

Friend Module modMain

    Friend Const INI_TABLE_NAME As String = "FolioFN"
    Friend Const UNIQUE_ID As String = "FolioFN"
    Friend Const ERROR_LOG_FILENAME As String = "OT.log"

    Friend Const STOP_COLOR As Integer = &HCF8F11
    Friend Const BUY_COLOR As Integer = &H80FF80

    ''' <summary>
    ''' With index -8, SetWindowLong replaces the window's owner, not its child-style parent.
    ''' </summary>
    Private Const GWW_HWNDPARENT As Integer = (-8)

    ''' <summary>
    ''' Calls the ANSI export, which returns the previous value at that index, or zero on failure.
    ''' </summary>
    Private Declare Function SetWindowLong Lib "user32" Alias _
    "SetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer, _
    ByVal dwNewLong As Integer) As Integer

    Friend Const PROJECT_NAME As String = "FOLIOfn Library"
    Friend Const PROJECT_NAME_SHORT As String = "FOLIOfn"
    Friend Const PROJECT_NAMESPACE As String = "QualeZa"

    Friend Const PROJECT_ASSEMBLY_KEY As String = "W:\VB60\Dlls\FOLIOfn.snk"

    Friend goFolioManager As frmFolioView
    Friend goBrokerComm As INSBrokerComm
    Friend goSymbol As INSSymbol

    Friend gsINIPath As String

    Friend goDBEngine As New DAO.DBEngine

    Friend Sub SetNewParentForm(ByVal nChildHandle As Integer, ByVal nParentHandle As Integer)

        Dim retValue As Integer

        retValue = SetWindowLong(nChildHandle, GWW_HWNDPARENT, nParentHandle)

    End Sub

    ''' <summary>
    ''' Signature for callbacks that receive a web-service error as text.
    ''' </summary>
    Friend Delegate Sub del_WebServiceError(ByVal sError As String)
End Module
