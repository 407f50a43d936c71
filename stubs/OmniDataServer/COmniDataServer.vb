' Stand-in for the OmniData gateway and distribution servers, outside servers that can't be had here.
' One loopback port serves both roles with the messages CGatewayConn and CDistributionConn send:
' a login with a password is the gateway's (it answers with this server as the distribution server
' and a cookie), a login with a cookie is the distribution server's; then history, quotes and
' keep-alives. Users come from a file of "user,password" lines, bars from a CSV file of
' Symbol,Date,Open,High,Low,Close,Volume lines (a first line of names is skipped).
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports ObroVel

Public Class COmniDataServer

    Private ReadOnly msHost As String
    Private ReadOnly moListener As TcpListener
    Private ReadOnly mcolUsers As New Dictionary(Of String, String)
    Private ReadOnly mcolBars As New List(Of String())
    Private ReadOnly mcolCookies As New HashSet(Of Integer)
    Private ReadOnly mcolClients As New List(Of TcpClient)
    Private ReadOnly moRandom As New Random

    ''' <summary>
    ''' sHost is the name clients reach this server by, which the gateway hands on.
    ''' </summary>
    Public Sub New(ByVal sHost As String, ByVal nPort As Integer, ByVal sUsersFile As String, ByVal sBarsFile As String)
        msHost = sHost
        For Each sLine As String In File.ReadAllLines(sUsersFile)
            Dim asParts() As String = sLine.Split(","c)
            If asParts.Length = 2 Then mcolUsers(asParts(0).Trim()) = asParts(1).Trim()
        Next
        For Each sLine As String In File.ReadAllLines(sBarsFile).Skip(1)
            If sLine.Trim().Length > 0 Then mcolBars.Add(sLine.Split(","c).Select(Function(s) s.Trim()).ToArray())
        Next
        moListener = New TcpListener(IPAddress.Loopback, nPort)
    End Sub

    Public ReadOnly Property Port() As Integer
        Get
            Return DirectCast(moListener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Public Sub Start()
        moListener.Start()
        Dim oThread As New Thread(AddressOf AcceptClients)
        oThread.IsBackground = True
        oThread.Start()
    End Sub

    Public Sub [Stop]()
        moListener.Stop()
        SyncLock mcolClients
            For Each oClient As TcpClient In mcolClients
                oClient.Close()
            Next
        End SyncLock
    End Sub

    Private Sub AcceptClients()
        Try
            Do
                Dim oClient As TcpClient = moListener.AcceptTcpClient()
                SyncLock mcolClients
                    mcolClients.Add(oClient)
                End SyncLock
                Dim oThread As New Thread(Sub() Serve(oClient))
                oThread.IsBackground = True
                oThread.Start()
            Loop
        Catch ex As SocketException
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Private Sub Serve(ByVal oClient As TcpClient)
        Dim bLoggedIn As Boolean
        Try
            Dim oStream As NetworkStream = oClient.GetStream()
            Do
                Dim oRequest As CBinaryData = CBinaryData.ReadFrom(oStream)
                If oRequest Is Nothing OrElse oRequest.Type = enuDataCommand.enuLogout Then Exit Do
                Dim oReply As CBinaryData
                If oRequest.Type = enuDataCommand.enuLogin Then
                    oReply = Login(oRequest)
                    bLoggedIn = oReply.GetByte(20) = enuNSError.enuNoError
                ElseIf Not bLoggedIn Then
                    oReply = ErrorReply(enuNSError.enuNotConnected, "Not logged in.")
                Else
                    oReply = Answer(oRequest)
                End If
                oReply.WriteTo(oStream)
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        End Try
        oClient.Close()
    End Sub

    Private Function Login(ByVal oRequest As CBinaryData) As CBinaryData
        Dim oReply As New CBinaryData
        oReply.Type = enuDataCommand.enuLogin
        oReply.SetByte(20, enuNSError.enuInvalidLogin)
        Dim nCookie As Integer
        If oRequest.FindField(2) Then
            For Each oUser As KeyValuePair(Of String, String) In mcolUsers
                If oRequest.GetByteArray(1).SequenceEqual(EncryptTripleDES(oUser.Key)) AndAlso oRequest.GetByteArray(2).SequenceEqual(EncryptTripleDES(oUser.Value)) Then
                    SyncLock mcolCookies
                        nCookie = moRandom.Next(1, Integer.MaxValue)
                        mcolCookies.Add(nCookie)
                    End SyncLock
                    oReply.SetByte(20, enuNSError.enuNoError)
                    oReply.SetStringArray(22, {msHost})
                    oReply.SetIntArray(23, {Port})
                    oReply.SetIntArray(24, {nCookie})
                End If
            Next
        Else
            SyncLock mcolCookies
                If mcolCookies.Contains(oRequest.GetInt(12)) Then
                    oReply.SetByte(20, enuNSError.enuNoError)
                    oReply.SetInt(8, moRandom.Next(1, Integer.MaxValue))
                End If
            End SyncLock
        End If
        Return oReply
    End Function

    Private Function Answer(ByVal oRequest As CBinaryData) As CBinaryData
        Dim oReply As New CBinaryData
        oReply.Type = oRequest.Type
        Select Case oRequest.Type
            Case enuDataCommand.enuKeepAlive
                oReply.Type = enuDataCommand.enuNotification
            Case enuDataCommand.enuHistoryReq, enuDataCommand.enuQuoteReq
                Dim sSymbol As String = oRequest.GetString(1)
                Dim colBars = mcolBars.Where(Function(asBar) String.Equals(asBar(0), sSymbol, StringComparison.OrdinalIgnoreCase)).ToList()
                If colBars.Count = 0 Then Return ErrorReply(enuNSError.enuInvalidSymbol, sSymbol & ": unknown symbol")
                If oRequest.Type = enuDataCommand.enuQuoteReq Then
                    colBars = colBars.Where(Function(asBar) BarDate(asBar) = oRequest.GetDate(5).Date).ToList()
                Else
                    colBars = colBars.Where(Function(asBar) BarDate(asBar) >= oRequest.GetDate(6).Date AndAlso BarDate(asBar) <= oRequest.GetDate(7)).ToList()
                End If
                If colBars.Count = 0 Then Return ErrorReply(enuNSError.enuNoDataAvailable, sSymbol & ": no data for these dates")
                If oRequest.Type = enuDataCommand.enuQuoteReq Then
                    For nField As Byte = 6 To 10
                        oReply.SetSingle(nField, BarValue(colBars(0), nField - 4))
                    Next
                Else
                    oReply.SetByte(5, 0)
                    oReply.SetShort(8, CShort(colBars.Count))
                    oReply.SetDateArray(9, colBars.Select(AddressOf BarDate).ToArray())
                    For nField As Byte = 10 To 14
                        Dim nColumn As Integer = nField - 8
                        oReply.SetSingleArray(nField, colBars.Select(Function(asBar) BarValue(asBar, nColumn)).ToArray())
                    Next
                End If
            Case Else
                Return ErrorReply(enuNSError.enuInternetError, String.Format("Command {0} is not served here.", oRequest.Type))
        End Select
        Return oReply
    End Function

    Private Shared Function BarDate(ByVal asBar() As String) As Date
        Return Date.Parse(asBar(1), CultureInfo.InvariantCulture)
    End Function

    Private Shared Function BarValue(ByVal asBar() As String, ByVal nColumn As Integer) As Single
        Return Single.Parse(asBar(nColumn), CultureInfo.InvariantCulture)
    End Function

    Private Shared Function ErrorReply(ByVal nError As enuNSError, ByVal sReason As String) As CBinaryData
        Dim oReply As New CBinaryData
        oReply.Type = enuDataCommand.enuErrorResp
        oReply.SetByte(1, nError)
        oReply.SetString(2, sReason)
        Return oReply
    End Function

End Class
