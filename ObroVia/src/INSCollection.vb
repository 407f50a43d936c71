' Keyed collection whose items can be reached either by integer position or by key.
Imports System.Runtime.InteropServices

<Guid("CBA626C8-EB6A-4D0B-A834-829B68155F9C")> _
Public Interface INSCollection

    ReadOnly Property Count() As Integer
    Sub Add(ByVal oKey As Object, ByVal oValue As Object)
    Sub Clear()
    Function Contains(ByVal oValue As Object) As Boolean
    ''' <summary>
    ''' The two Default Item overloads differ only in parameter type, so an argument statically
    ''' typed Integer picks the positional overload and other types pick the key overload; Remove
    ''' resolves the same way.
    ''' </summary>
    Default Property Item(ByVal nIndex As Integer) As Object
    Default Property Item(ByVal oKey As Object) As Object
    ReadOnly Property Key(ByVal nIndex As Integer) As Object
    Sub Remove(ByVal nIndex As Integer)
    Sub Remove(ByVal oKey As Object)
    Function IndexOfKey(ByVal oKey As Object) As Integer
    ReadOnly Property Values() As System.Collections.ICollection
    ReadOnly Property Keys() As System.Collections.ICollection

End Interface
