' Declares a platform call into the Fusion.dll CreateAssemblyEnum export, which returns an
' assembly-cache enumerator through its ByRef first argument.
Option Strict Off
Option Explicit On


Namespace AssemblyCache
Public Class Controllers

    Declare Auto Function GetEnumerator Lib "Fusion.dll" Alias "CreateAssemblyEnum" (ByRef ppAsmCache As IAssemblyEnum, ByVal pAppCtx As IntPtr, ByVal pName As IntPtr, ByVal dwFlags As CacheFlags, ByVal pvReserved As IntPtr) As Integer

End Class
End Namespace
