' Registers and unregisters INSAnalyzeNotify listeners through a matching Notify/UnNotify pair. It
' is disposable.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("D96F8241-84FB-455F-94D3-A1DD5106AF69")> _
Public Interface IAnalyzeManager
    Inherits IDisposable

#Region "Methods"

    Sub Notify(ByVal oNotify As INSAnalyzeNotify)

    Sub UnNotify(ByVal oNotify As INSAnalyzeNotify)

#End Region

End Interface
