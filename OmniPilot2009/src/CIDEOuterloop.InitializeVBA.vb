Option Strict Off
Option Explicit On

Partial Friend Class CIDEOuterloop

	''' <summary>
	''' Listens to the program starting and closing, lets the runtime find the references' assemblies
	''' and compiles the scripts.
	''' </summary>
	Private Sub InitializeVBA()
		AddHandler goOTEvents.OTStarted, AddressOf OTStarted
		AddHandler goOTEvents.OTClosing, AddressOf OTClosing
		SetPrivatePath()
		CompileAll()
	End Sub

End Class
