''' <summary>
''' Minimal callback contract that takes only an integer identifier.
''' </summary>
<System.Runtime.InteropServices.Guid("7AAC7669-0B2F-4988-B272-B7F96CDB1E61")> _
Public Interface INSGenericCallback

    Sub MyCallback(ByVal nID As Integer)

End Interface
