Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Namespace AssemblyCache

    ''' <summary>
    ''' Which caches Fusion's CreateAssemblyEnum lists (ASM_CACHE_FLAGS); they combine with Or.
    ''' </summary>
    <Flags()> Public Enum CacheFlags
        ZAP = 1
        GAC = 2
        DOWNLOAD = 4
    End Enum

    ''' <summary>
    ''' Fusion's enumerator of the assembly cache that Controllers.GetEnumerator hands out. No caller
    ''' steps through it, so none of its methods is declared.
    ''' </summary>
    <ComImport(), Guid("21B8916C-F28E-11D2-A473-00C04F8EF448"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
    Public Interface IAssemblyEnum
    End Interface

End Namespace
