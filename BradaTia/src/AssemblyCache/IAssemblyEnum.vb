Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Namespace AssemblyCache

    ''' <summary>
    ''' Which caches Controllers.GetEnumerator lists.
    ''' </summary>
    <Flags()> _
    Public Enum CacheFlags
        ZAP = 1
        GAC = 2
        DOWNLOAD = 4
    End Enum

    ''' <summary>
    ''' The Fusion COM enumerator of the global assembly cache.
    ''' </summary>
    <ComImport(), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid("21B8916C-F28E-11D2-A473-00C04F8EF448")> _
    Public Interface IAssemblyEnum
        <PreserveSig()> Function GetNextAssembly(ByVal pvReserved As IntPtr, <MarshalAs(UnmanagedType.Interface)> ByRef ppName As Object, ByVal dwFlags As Integer) As Integer
        <PreserveSig()> Function Reset() As Integer
        <PreserveSig()> Function Clone(ByRef ppEnum As IAssemblyEnum) As Integer
    End Interface

End Namespace
