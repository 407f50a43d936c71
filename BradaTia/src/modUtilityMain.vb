Option Strict Off
Option Explicit On

''' <summary>
''' The program's shared objects. The start sets them; CGlobals forwards its goBrokerManager,
''' goAlertManager and goMainWindow to the ones here.
''' </summary>
Public Module modUtilityMain

    ''' <summary>
    ''' The one CGlobals every part reads.
    ''' </summary>
    Public goGlobals As New CGlobals
    ''' <summary>
    ''' The open profile, or Nothing before one is opened.
    ''' </summary>
    Public goProfile As CProfile
    ''' <summary>
    ''' The trading sessions of every periodicity and symbol.
    ''' </summary>
    Public goTradePeriodMgr As ITradePeriodMgr = New CTradePeriodMgr
    Public goBrokerManager As ObroVia.IBrokerManager
    Public goAlertManager As ObroVia.IAlertManager
    Public goMainWindow As ObroVia.IWindowInfo
    ''' <summary>
    ''' The program's process callback; goDataServer is the same object, asked for the realtime data.
    ''' </summary>
    Public goOTProcessCallback As CProcessCallback
    Public goDataServer As CProcessCallback

End Module
