' Declares delegate types for parameterless functions returning Boolean, Single or String, and for
' Subs taking nothing, one String, Boolean, Integer or Single, or a periodicity with a Short
' compression. Any method with a matching signature can be wrapped in one of these, then passed
' along and invoked.
Option Strict Off
Option Explicit On

Public Module modDelegates
    Public Delegate Sub DelegateThreadSynchSubString(ByVal sValue As String)
    Public Delegate Sub DelegateThreadSynchSubBoolean(ByVal bValue As Boolean)
    Public Delegate Sub DelegateThreadSynchSubInteger(ByVal nValue As Integer)
    Public Delegate Sub DelegateThreadSynchSubSingle(ByVal fValue As Single)
    Public Delegate Sub DelegateThreadSynchSubPC(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
    Public Delegate Sub DelegateThreadSynchSub()
    Public Delegate Function DelegateGetBoolean() As Boolean
    Public Delegate Function DelegateGetSingle() As Single
    Public Delegate Function DelegateGetString() As String
End Module
