' Callback contract for listeners to script changes. Each listener exposes a name, a settable
' unique ID and a priority, and receives deletions, batched changes as parallel type and ProgID
' arrays, a final call after changes, and delegate updates.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
<Guid("9ADF713C-893C-48D6-8928-A245986E0882")> Public Interface IOTVBAScriptNotify

    ReadOnly Property VBAScriptNotifyName() As String

    Property VBAScriptNotifyUniqueID() As Integer

    ReadOnly Property VBAScriptNotifyPriority() As enumNotifyPriority

    Sub VBAScriptDeleted(ByVal nType As enumVBAScriptType, ByVal sProgID As String)

    Sub VBAScriptChanged(ByRef anType() As enumVBAScriptType, ByRef asProgID() As String)

    Sub VBAScriptChangedFinalCall()

    Sub DelegatesUpdated(ByVal nType As enuVBACompileProject)

End Interface
