Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' A TCP connection to an OmniData server that sends and receives CBinaryData messages. Received
''' messages wait in a queue until they are taken.
''' </summary>
Public Class CConnection

    Private msName As String
    Private moEndPoint As IPEndPoint
    Private moClient As TcpClient
    Private moStream As NetworkStream
    Private mbClosed As Boolean
    Private ReadOnly mcolInput As New Queue(Of CBinaryData)
    Private ReadOnly moLock As New Object

    Public Property KeepAlive() As Boolean
    ''' <summary>
    ''' Seconds that Connect waits for the server.
    ''' </summary>
    Public Property ConnectTimeout() As Integer

    Public Event FileReceiveProgress(ByVal oSender As Object, ByVal lTotalBytes As Long, ByVal lNumBytesTransfered As Long)

    Public Sub New(ByVal sName As String, ByVal oEndPoint As IPEndPoint)
        msName = sName
        moEndPoint = oEndPoint
    End Sub

    Public ReadOnly Property Connected() As Boolean
        Get
            Return moClient IsNot Nothing AndAlso moClient.Connected AndAlso Not mbClosed
        End Get
    End Property

    Public Sub Connect()
        moClient = New TcpClient(moEndPoint.AddressFamily)
        Dim oConnecting As IAsyncResult = moClient.BeginConnect(moEndPoint.Address, moEndPoint.Port, Nothing, Nothing)
        If Not oConnecting.AsyncWaitHandle.WaitOne(TimeSpan.FromSeconds(ConnectTimeout)) Then
            moClient.Close()
            Throw New CNSException(enuNSError.enuTimeout, String.Format("Timeout: no answer from {0}.", moEndPoint))
        End If
        moClient.EndConnect(oConnecting)
        moClient.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.KeepAlive, KeepAlive)
        moStream = moClient.GetStream()
        mbClosed = False
    End Sub

    Public Sub Disconnect()
        If moClient IsNot Nothing Then moClient.Close()
        moClient = Nothing
        mbClosed = True
    End Sub

    Public Sub QueueOutput(ByVal oData As CBinaryData)
        If Not Connected Then Throw New CNSException(enuNSError.enuNotConnected)
        SyncLock moLock
            oData.WriteTo(moStream)
        End SyncLock
    End Sub

    Public Sub FlushOutput()
        If Connected Then moStream.Flush()
    End Sub

    Public ReadOnly Property HasPendingCommData() As Boolean
        Get
            Return mcolInput.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Waits up to nMilliseconds for data and queues the messages that came.
    ''' </summary>
    Public Sub AcceptInput(ByVal nMilliseconds As Integer)
        If Not Connected Then Exit Sub
        If Not moClient.Client.Poll(nMilliseconds * 1000, SelectMode.SelectRead) Then Exit Sub
        Do
            Dim oData As CBinaryData = CBinaryData.ReadFrom(moStream)
            If oData Is Nothing Then mbClosed = True : Exit Sub
            mcolInput.Enqueue(oData)
        Loop While moClient.Available > 0
    End Sub

    ''' <summary>
    ''' The oldest received message, taken from the queue when bRemove is True.
    ''' </summary>
    Public Sub GetInput(ByRef oData As CBinaryData, ByVal bRemove As Boolean)
        oData = If(bRemove, mcolInput.Dequeue(), mcolInput.Peek())
    End Sub

    ''' <summary>
    ''' Waits for the next message up to the timeout.
    ''' </summary>
    Public Sub ReadInput(ByVal nTimeout As TimeSpan, ByRef oData As CBinaryData)
        Dim dStart As Date = Now
        Do While Not HasPendingCommData
            If Not Connected Then Throw New CNSException(enuNSError.enuServerDisconnect)
            If nTimeout < Now.Subtract(dStart) Then Throw New CNSException(enuNSError.enuTimeout)
            AcceptInput(100)
        Loop
        GetInput(oData, True)
    End Sub

    ''' <summary>
    ''' Receives one file (its name, whether it is zipped and its bytes) into the folder sPath.
    ''' </summary>
    Public Sub ReceiveFile(ByVal sPath As String, ByVal nTimeout As TimeSpan, ByRef sFileName As String, ByRef bCompressed As Boolean)
        Dim oData As CBinaryData = Nothing
        ReadInput(nTimeout, oData)
        sFileName = IO.Path.GetFileName(oData.GetString(1))
        bCompressed = oData.GetByte(2) <> 0
        Dim abContent() As Byte = oData.GetByteArray(3)
        IO.File.WriteAllBytes(sPath & "\" & sFileName, abContent)
        RaiseEvent FileReceiveProgress(Me, abContent.Length, abContent.Length)
    End Sub

End Class
