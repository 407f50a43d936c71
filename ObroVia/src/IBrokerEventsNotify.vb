' Callback contract for broker connection events. The trading side and the quote side each report
' logon success, connect and disconnect, with the broker name passed in every call.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("8B8E2284-0A91-4DEB-AF8F-2875D26F15B5")> _
Public Interface IBrokerEventsNotify

    ''' <summary>
    ''' Logon callbacks carry a success flag, while connect and disconnect callbacks carry only the
    ''' broker name.
    ''' </summary>
    Sub OnLogon(ByVal sBroker As String, ByVal bSucceeded As Boolean)
    Sub OnConnect(ByVal sBroker As String)
    Sub OnDisconnect(ByVal sBroker As String)
    Sub QuotesOnLogon(ByVal sBroker As String, ByVal bSucceeded As Boolean)
    Sub QuotesOnConnect(ByVal sBroker As String)
    Sub QuotesOnDisconnect(ByVal sBroker As String)
    ReadOnly Property Name As String

End Interface
