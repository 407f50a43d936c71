Option Strict Off
Option Explicit On

Imports System.Net
Imports System.Xml

' The HTTP side of the SOAP stand-ins under stubs/ (OTWebServer, FolioServer): a listener on a
' loopback port that hands each request's XML document to the stand-in, which sets the response's
' status and content type and gives its text.

Public Module modListener

    ''' <summary>
    ''' Starts answering on http://127.0.0.1:nPort/ through fnAnswer; Stop the listener to end.
    ''' </summary>
    Public Function StartListener(ByVal nPort As Integer, ByVal fnAnswer As Func(Of XmlDocument, HttpListenerResponse, String)) As HttpListener
        Dim oListener As New HttpListener
        oListener.Prefixes.Add("http://127.0.0.1:" & nPort & "/")
        oListener.Start()
        Dim oThread As New Threading.Thread(Sub() Listen(oListener, fnAnswer))
        oThread.IsBackground = True
        oThread.Start()
        Return oListener
    End Function

    Private Sub Listen(ByVal oListener As HttpListener, ByVal fnAnswer As Func(Of XmlDocument, HttpListenerResponse, String))
        Do While oListener.IsListening
            Dim oContext As HttpListenerContext
            Try
                oContext = oListener.GetContext()
            Catch ex As Exception
                Return
            End Try
            Threading.ThreadPool.QueueUserWorkItem(Sub() Answer(oContext, fnAnswer))
        Loop
    End Sub

    Private Sub Answer(ByVal oContext As HttpListenerContext, ByVal fnAnswer As Func(Of XmlDocument, HttpListenerResponse, String))
        Dim oRequest As New XmlDocument
        oRequest.Load(oContext.Request.InputStream)
        Dim abBody() As Byte = Text.Encoding.UTF8.GetBytes(fnAnswer(oRequest, oContext.Response))
        oContext.Response.OutputStream.Write(abBody, 0, abBody.Length)
        oContext.Response.Close()
    End Sub

End Module
