Option Strict Off
Option Explicit On

Imports System.IO

''' <summary>
''' Hands pictures to SWLive, the separate messaging program, when it is installed
''' (goGlobals.SWLiveInstalled): the image goes as a PNG file into its Inbox folder.
''' </summary>
Public Class CSWLiveAppComm

    ''' <summary>
    ''' Writes the image in the background and returns at once; without SWLive it does nothing.
    ''' </summary>
    Public Sub SendImageAsynch(ByVal abyImage() As Byte)
        If Not goGlobals.SWLiveInstalled Then Exit Sub
        Dim sFile As String = Path.Combine(Path.Combine(goGlobals.SWLivePath, "Inbox"), Now.ToString("yyyyMMddHHmmssfff") & ".png")
        Threading.ThreadPool.QueueUserWorkItem(Sub(oState) File.WriteAllBytes(sFile, abyImage))
    End Sub

End Class
