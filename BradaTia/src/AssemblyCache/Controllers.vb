Imports System.Runtime.InteropServices
Imports System

Namespace AssemblyCache
    ''' <summary>
    ''' Holds the Fusion.dll declaration as a Shared member, so callers use
    ''' Controllers.GetEnumerator without creating an instance. The managed name differs from the
    ''' native export, so EntryPoint must stay "CreateAssemblyEnum"; otherwise the first call fails
    ''' at run time with EntryPointNotFoundException. The Integer result is the native HRESULT. A
    ''' negative value means failure, and ppAsmCache should then not be used. Passing IntPtr.Zero
    ''' for pName, pAppCtx and pvReserved gives the NULL values those parameters require.
    ''' </summary>
    Public Class Controllers
        ''' <summary>
        ''' Creates an assembly enumerator. For more information, see IAssemblyEnum and
        ''' IAssemblyName.
        ''' </summary>
        ''' <param name="ppAsmCache">The ppEnum parameter takes the initial address of an
        ''' IAssemblyEnum interface pointer. When CreateAssemblyEnum() returns, this
        ''' parameter contains the address of the interface pointer. When hr equals
        ''' S_OK, the reference count of the interface is incremented upon exit from
        ''' CreateAssemblyEnum(); it is up to the caller to decrement the count by
        ''' calling Release(). When hr equals S_FALSE, the caller must manually
        ''' decrement the reference count on the interface by calling Release().
        ''' </param>
        ''' <param name="pAppCtx">Application context reserved for future use. Must be
        ''' NULL.</param>
        ''' <param name="pName">Display name of the enumerator. If a NULL string is
        ''' specified, the enumerator starts at the beginning of the global assembly
        ''' cache. The filter can include a complete display name or a partial name, in
        ''' which case only the provided name fields are considered for filtering. Any
        ''' assembly reference fields not specified are considered wild cards, and are
        ''' ignored during GetNextAssembly() enumeration.</param>
        ''' <param name="dwFlags">Specifies how assemblies are enumerated. This
        ''' value is formed by ORing together the flags from the CacheFlags enumeration.
        ''' </param>
        ''' <param name="pvReserved">Reserved for future use. Must be zero (0).</param>
        ''' <returns>Returns an IAssemblyEnum interface pointer through the ppAsmEnum
        ''' </returns>
        ''' <remarks>
        ''' Enumerates through the assemblies in the global cache. Two mutually
        ''' exclusive styles of enumeration are supported, which you indicate by
        ''' including or excluding the IAssemblyName in the call to
        ''' CreateAssemblyNameObject(). If a NULL assembly name is specified, all 
        ''' assemblies in the cache are enumerated sequentially. Only a single copy of
        ''' a multicultural assembly is enumerated. 
        ''' </remarks>
        <DllImport("Fusion.dll", EntryPoint:="CreateAssemblyEnum", SetLastError:=True, CharSet:=CharSet.Auto)> _
        Public Shared Function GetEnumerator(ByRef ppAsmCache As IAssemblyEnum, ByVal pAppCtx As IntPtr, ByVal pName As IntPtr, ByVal dwFlags As CacheFlags, ByVal pvReserved As IntPtr) As Integer
        End Function


    End Class



End Namespace
