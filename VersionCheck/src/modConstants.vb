' Gathers the version checker's shared constants: version and executable strings, relative paths
' for the cleanup INI and the logs, a log-size cap, a registry key prefix and INI section names,
' along with a line-style enumeration.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Public Module modConstants

    <Guid("4F15D733-7EEA-4EAE-AEFD-1F883EB37C05")>
    Enum enuLineStyle
        ''' <summary>
        ''' Members take implicit values 0 through 4 in declaration order, so inserting one
        ''' renumbers every member after it.
        ''' </summary>
        enuLineStyleSolid
        enuLineStyleDash
        enuLineStyleDot
        enuLineStyleDashDot
        enuLineStyleDashDotDot
    End Enum


    Public Const PRODUCT_VERSION_FULL As String = "14.3.67.0"

    Public Const PRODUCTEXENAME As String = "OT2009"
    Public Const PRODUCT As String = "OmniTrader"
    Public Const PRODUCT_NAME_FULL_SHORT As String = "VCheck"
    ''' <summary>
    ''' These paths have no leading backslash, so they can be joined directly to a base directory.
    ''' </summary>
    Public Const CLEAN_INI As String = "Database\otcln.ini"

    Public Const CLEAN_LOG As String = "otclnlog.txt"

    Public Const SECT_GENERAL As String = "GENERAL"
    Public Const ERROR_LOG As String = "Logs\VCheck.log"
    Public Const LIMITLOGSIZE As Integer = 30000

    ''' <summary>
    ''' The trailing backslash lets an executable name be appended directly to form the subkey path.
    ''' </summary>
    Public Const REG_APP_PATH As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\"
    ' ---------------------------------------------------------------------------------------
    ' File : modConstants
    '
    ' Body : Inifile constants
    ' ---------------------------------------------------------------------------------------
    Public Const INI_SECT_PROD As String = "OTDIR"
    Public Const INI_SECT_PRODDLLS As String = "OTDIRDlls" 'DLL directory
    Public Const INI_SECT_PLUGINS As String = "PLUGINS"
    Public Const INI_SECT_SYS As String = "WINSYSDIR"
    Public Const INI_SECT_ADO As String = "MSADO" 'ADO directory
    Public Const INI_SECT_DAO As String = "MSDAO" 'DAO directory
    Public Const INI_SECT_WIN As String = "WINDIR"
    Public Const INI_SECT_TEMP As String = "TEMPDIR"
    Public Const INI_SECT_ROOT As String = "ROOTDIR"
    Public Const INI_SECT_SYSADO As String = "SYSADO"
    Public Const INI_SECT_REG As String = "REG"
    Public Const INI_SECT_REGVER As String = "REGVER"

End Module
