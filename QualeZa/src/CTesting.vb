' Exposes a COM-registered class whose StartApp method wraps an empty body in the same
' native-exception filter and LogError call used elsewhere, passing False as the last flag.
Option Strict Off
Option Explicit On

Imports ObroVia.modOTError

Imports VB = Microsoft.VisualBasic

<ComClass("F97B3E3D-8A24-4326-B8B4-1D2A1C286D80", "B9805331-DB20-4AE3-9F0F-EAC7F78DC54A")> Public Class CTesting
	
	Public Sub StartApp()
		Dim sStack As String

		sStack = String.Empty

	Try
	Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sStack)
	  Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStack, False)

	End Try

	End Sub
End Class
