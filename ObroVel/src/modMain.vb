' Turns on explicit declaration and strict typing, then declares project-wide constants and
' module-level globals that other code reads and writes directly, such as paths, window handles,
' admin-message state and shared manager objects.
Option Explicit On
Option Strict On
#Region "Header"
'-----------------------------------------------------------------------
' File:         modMain.vb
' Description:  General routines
'-----------------------------------------------------------------------
Imports ObroVia
Imports System.IO
Imports Microsoft.Win32
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Management
Imports BradaTia
Imports OTVendorUtils2009
#End Region

Public Module modMain

    ' General constants
    Friend Const PROJECT_NAME As String = "DataFeed"
    Friend Const PROJECT_NAME_SHORT As String = "NSData"
    Friend Const PROJECT_NAMESPACE As String = "ObroVel"
    Friend Const PROJECT_ASSEMBLY_KEY As String = "W:\VB60\Dlls\NSData.snk"
    ''' <summary>
    ''' These path constants begin with a backslash, so appending one to a folder string that has no
    ''' trailing separator gives a valid path.
    ''' </summary>
    Friend Const VENDORSDATABASE As String = "\Dlls\Vendors.otd"
    Friend Const INDEXTRANSLATIONID As String = "NSData"
    Friend Const FUTURESTRANSLATIONID As String = "11"
    Friend Const WEBINI As String = "\Database\OTWeb.INI"
    Friend Const INI_DB As String = "\OT.otd"
    Friend Const INI_TABLE As String = "INI"

    ''' <summary>
    ''' Holds 0 until code assigns it.
    ''' </summary>
    Friend mnConnectionHandle As Integer

    Public gsRootPath As String
    Public gsPath As String

    Public goDPMgr As IOTDPMgr

    ' New indicator lib object
    Public goIndiLib As CIndicatorLibBase
    Public gsAdminMessageTitle As String = ""
    Public gsAdminMessageText As String = ""
    Public gnAppWindow As IntPtr
    Public gnFLAppWindow As IntPtr
    Public gnAdminMessageId As Integer
    ''' <summary>
    ''' The New initializer creates this instance when the module is first used, whereas
    ''' goGroupsManager stays Nothing until something assigns it.
    ''' </summary>
    Public goSymbolListManager As New CSymbolListManager
    Public goGroupsManager As CCustomGroupManager
    Public gsComputerId As String = ""
    Friend gbAdminMsgSaved As Boolean
    Friend moTranslation As CVendorsUtils
    Friend mnTranslation As Integer
    Friend gctlOmniScans As ctlOmniScans
    Friend goSecurity As New CSecurity
    Friend gsNirvanaINI As String

End Module
