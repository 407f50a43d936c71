' Stand-in for System.Runtime.InteropServices.Marshal.GetExceptionPointers, which Mono leaves
' unimplemented (it throws, so every "Catch ... When FilterNativeException(...)" filter would fail).
' Directory.Build.props links this file into every Visual Basic project; a type in source wins over
' the framework's, and the code calls no other member of Marshal.
Namespace Global.System.Runtime.InteropServices

    Friend NotInheritable Class Marshal

        ''' <summary>
        ''' The framework's answer where it has one, else IntPtr.Zero (no native exception information).
        ''' </summary>
        Public Shared Function GetExceptionPointers() As IntPtr
            ' No Try/Catch: a Visual Basic Catch clears Err, and the caller's handler logs Err.Number
            ' and Err.Description next. Mono's method throws, so under Mono there is no answer.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then Return IntPtr.Zero
            Return CType(GetType(Object).Assembly.GetType("System.Runtime.InteropServices.Marshal").GetMethod("GetExceptionPointers").Invoke(Nothing, Nothing), IntPtr)
        End Function

    End Class

End Namespace
