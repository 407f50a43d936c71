''' <summary>
''' The error codes of the OmniData protocol, sent as a byte.
''' </summary>
Public Enum enuNSError As Byte
    ''' <summary>
    ''' The gateway sends these values as the byte in field 20 of its login answer. Zero means
    ''' success.
    ''' </summary>
    enuNoError = 0
    enuNotInitialized = 1
    enuNotConnected = 2
    enuInternetError = 3
    enuServerDisconnect = 4
    enuTimeout = 5
    enuUserAbort = 6
    enuInvalidSymbol = 7
    enuNoDataAvailable = 8
    enuInvalidLogin = 9
End Enum

''' <summary>
''' An error of the data feed, with its protocol error code.
''' </summary>
Public Class CNSException
    Inherits Exception

    ''' <summary>
    ''' Set by every constructor. When wrapping an inner exception, the code is taken from it or
    ''' falls back to enuInternetError.
    ''' </summary>
    Private mnErrorCode As enuNSError

    Public Sub New(ByVal nErrorCode As enuNSError)
        ' The message defaults to the code's own text, for example enuTimeout gives the translated
        ' "Timeout.".
        Me.New(nErrorCode, ErrorCodeToString(nErrorCode))
    End Sub

    Public Sub New(ByVal nErrorCode As enuNSError, ByVal sMessage As String)
        MyBase.New(sMessage)
        mnErrorCode = nErrorCode
    End Sub

    ''' <summary>
    ''' Keeps the code of an inner CNSException.
    ''' </summary>
    Public Sub New(ByVal sMessage As String, ByVal oInner As Exception)
        MyBase.New(sMessage, oInner)
        ' An inner CNSException passes its code through unchanged. Any other inner exception, or
        ' Nothing, becomes enuInternetError, so a wrapped socket failure still carries a protocol
        ' code.
        If TypeOf oInner Is CNSException Then mnErrorCode = DirectCast(oInner, CNSException).ErrorCode Else mnErrorCode = enuNSError.enuInternetError
    End Sub

    Public ReadOnly Property ErrorCode() As enuNSError
        Get
            Return mnErrorCode
        End Get
    End Property

    ''' <summary>
    ''' Every text goes through TL. A byte with no named member, such as 12, falls to Case Else and
    ''' gives "Error %1." with 12 as its argument.
    ''' </summary>
    Public Shared Function ErrorCodeToString(ByVal nErrorCode As enuNSError) As String
        Select Case nErrorCode
            Case enuNSError.enuNoError : Return TL("No error.")
            Case enuNSError.enuNotInitialized : Return TL("OmniData Download Component Not Initialized")
            Case enuNSError.enuNotConnected : Return TL("Not connected.")
            Case enuNSError.enuInternetError : Return TL("Internet error.")
            Case enuNSError.enuServerDisconnect : Return TL("The server closed the connection.")
            Case enuNSError.enuTimeout : Return TL("Timeout.")
            Case enuNSError.enuUserAbort : Return TL("Canceled by the user.")
            Case enuNSError.enuInvalidSymbol : Return TL("Invalid symbol.")
            Case enuNSError.enuNoDataAvailable : Return TL("No data available.")
            Case enuNSError.enuInvalidLogin : Return TL("Invalid user name or password.")
            Case Else : Return TL("Error %1.", CInt(nErrorCode))
        End Select
    End Function

End Class
