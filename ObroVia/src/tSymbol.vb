Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices

''' <summary>
''' Describes one symbol when it is passed across COM. Structures default to sequential layout, so
''' the declaration order here sets the field positions callers see, and inserting or reordering
''' fields shifts every later field.
''' </summary>
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1020")> _
<System.Runtime.InteropServices.Guid("E3407891-4082-43B7-A820-63B0B0642229")> Public Structure tSymbol
    ''' <summary>
    ''' Each string field is marshalled as a COM BSTR, so unmanaged callers must pass BSTR pointers
    ''' in these positions.
    ''' </summary>
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Public sSymbol As String
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Public sCountry As String
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Public sExchange As String
    ''' <summary>
    ''' This is the only field that is not a string. It is marshalled as the enum's underlying
    ''' 4-byte Integer, sitting between the sExchange and sName BSTR pointers.
    ''' </summary>
    Public nSymbolType As enuSymbolType
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Public sName As String
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Public sSector As String
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Public sGroup As String
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Public sSubGroup As String
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> Public sIndex As String
End Structure
