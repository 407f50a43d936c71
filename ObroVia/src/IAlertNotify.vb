' Callback contract for alerts: AlertFired receives the alert that fired, and Name labels the
' listener.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("027C8686-234D-48A9-9F74-C8264207D793")> _
Public Interface IAlertNotify

#Region "Properties"

    ReadOnly Property Name As String

#End Region

#Region "Methods"

    Sub AlertFired(ByVal oAlert As IAlert)

#End Region

End Interface
