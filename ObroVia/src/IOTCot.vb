' Initialize takes a database file name and reports the outcome as a Boolean. Initialized,
' DBFileName and CurrentDBStamp expose the resulting state.
Imports System.Runtime.InteropServices

<Guid("C91B1D83-5C67-44B1-B606-7DCDCA6ECD23")>
Public Interface IOTCot
    Function Initialize(ByVal sdbFileName As String) As Boolean
    Sub Update()
    Sub Terminate()
    ReadOnly Property Initialized() As Boolean
    ReadOnly Property DBFileName() As String
    ReadOnly Property CurrentDBStamp() As String

End Interface
