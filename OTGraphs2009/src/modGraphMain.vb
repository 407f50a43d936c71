' Loads the alert bitmap from the application's Textures folder as a texture on demand. It also
' defines an entry point whose exception filter gathers native exception details for logging.
Imports ObroVia
Imports System.Drawing
Imports System.Runtime.InteropServices

Module modGraphMain


    Public Const BITMAPPATH As String = "\Textures\AlertGraph.bmp"
    Public Const BITMAPSIZE As Short = 32

    Sub Main()
        Dim sTrace As String = String.Empty
        Try

        Catch exc As Exception When ObroVia.FilterNativeException(Marshal.GetExceptionPointers(), sTrace)
            ObroVia.LogError(exc, Err.Number, Err.Description, exc.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sTrace, True)
        End Try
    End Sub

    Public Sub InitTexture(ByVal oPicture As IOTPicture, ByRef lTexture As Integer)

        ' A value of -1 marks a texture that is not loaded yet. The new handle is written back
        ' through the ByRef argument, so repeated calls with the same variable load the file only
        ' once.
        If (lTexture = -1) Then

            lTexture = oPicture.LoadTexture( _
                            BradaTia.AppPath & BITMAPPATH, _
                            BITMAPSIZE, _
                            ColorTranslator.ToOle(Color.Magenta) Or &HFF000000)
        End If

    End Sub

End Module
