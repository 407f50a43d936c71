' Wraps a generated SOAP proxy so callers get blocking request/response calls. Each public method
' installs credentials, starts the proxy's asynchronous operation with a fresh CUserState, and
' polls that state until the matching Completed handler fills it or the timeout passes. The
' handlers copy e.Result into the state and set Completed. On failure they leave it unset, log,
' and report a localized connection message through the caller's delegate when the inner exception
' is a WebException. All calls share one proxy instance, one credential pair and one timeout in
' seconds, and a method returns Nothing whenever Completed is still False after the wait.
Option Strict Off
Option Explicit On

Imports System.Net
Imports ObroVia.modOTError
Imports ObroVia.modUtility
Imports ObroVia.modMain
Imports ObroVia.modLocalize

Imports Microsoft.Web.Services3.Design
Imports Microsoft.Web.Services3.Security.Tokens

Friend Class CFOLIOfnWS

' ------------------------------------------------------------

  Private WithEvents moFolioService As WSFOLIOfn.FolioService
  Private msUserID As String
  Private msPassword As String
  ''' <summary>
  ''' Timeout in seconds, used twice: the proxy gets it times 1000 as milliseconds, and
  ''' WaitForResult gets it as a TimeSpan, so 30 means a 30000 ms proxy timeout and a 30 second
  ''' poll.
  ''' </summary>
  Private mnTimeout As Integer
  ''' <summary>
  ''' Receives user-facing error text; it is invoked from the completion handlers and also handed to
  ''' every CFOLIOfnAssertion built in SetSecurityPolicy.
  ''' </summary>
  Private mdelWebServiceError As modMain.del_WebServiceError

  Friend Sub New(ByVal sUserID As String, ByVal sPassword As String, ByVal nTimeout As Integer, ByVal delWebServiceError As modMain.del_WebServiceError)
    msUserID = sUserID
    msPassword = sPassword
    mnTimeout = nTimeout
    mdelWebServiceError = delWebServiceError

    moFolioService = New WSFOLIOfn.FolioService
    moFolioService.Timeout = mnTimeout * 1000
  End Sub

  ''' <summary>
  ''' Blocks until the member response arrives or mnTimeout seconds pass; a timed-out or failed call
  ''' returns Nothing rather than throwing, so callers must test for Nothing.
  ''' </summary>
  Friend Function GetMember(ByVal oMemberRequest As WSFOLIOfn.getMemberRequest) As WSFOLIOfn.getMemberResponse
    Dim oState As CUserState

    ' A new state object per call ties this request to its own completion event, because the
    ' handler finds it again through e.UserState.
    oState = New CUserState

    ' Credentials and policy are reapplied before every request, so the shared proxy always
    ' carries the current assertion.
    SetSecurityPolicy()

    ' Starts the request and returns at once; the result arrives in
    ' moFolioService_getMemberCompleted.
    moFolioService.getMemberAsync(oMemberRequest, oState)

    ' The Boolean from WaitForResult is ignored. The Completed flag below is tested instead, which
    ' also catches a completion landing between the loop's last check and this test.
    WaitForResult(oState, TimeSpan.FromSeconds(mnTimeout))

    ' Completed stays False when the handler caught an exception, so a failed call also yields
    ' Nothing, but only after the full timeout has elapsed.
    If oState.Completed Then
      Return DirectCast(oState.Data, WSFOLIOfn.getMemberResponse)
    Else
      Return Nothing
    End If
  End Function
  ''' <summary>
  ''' Same blocking pattern as GetMember, using getAccountAsync and the getAccountCompleted handler.
  ''' </summary>
  Friend Function GetAccount(ByVal oAccountRequest As WSFOLIOfn.getAccountRequest) As WSFOLIOfn.getAccountResponse
    Dim oState As CUserState

    oState = New CUserState

    SetSecurityPolicy()

    moFolioService.getAccountAsync(oAccountRequest, oState)

    WaitForResult(oState, TimeSpan.FromSeconds(mnTimeout))

    If oState.Completed Then
      Return DirectCast(oState.Data, WSFOLIOfn.getAccountResponse)
    Else
      Return Nothing
    End If
  End Function
  ''' <summary>
  ''' The folio numbers go to getFolioAsync as given; an empty array returned by the service comes
  ''' back as is, distinct from Nothing on timeout or failure.
  ''' </summary>
  Friend Function GetFolios(ByVal asFolioNumbers() As String) As WSFOLIOfn.folio()
    Dim oState As CUserState

    oState = New CUserState

    SetSecurityPolicy()

    moFolioService.getFolioAsync(asFolioNumbers, oState)

    WaitForResult(oState, TimeSpan.FromSeconds(mnTimeout))

    If oState.Completed Then
      Return DirectCast(oState.Data, WSFOLIOfn.folio())
    Else
      Return Nothing
    End If
  End Function
  ''' <summary>
  ''' Creates a folio through newFolioAsync with the same blocking wait and Nothing on timeout or
  ''' failure.
  ''' </summary>
  Friend Function NewFolio(ByVal oNewFolioRequest As WSFOLIOfn.newFolioRequest) As WSFOLIOfn.newFolioResponse
    Dim oState As CUserState

    oState = New CUserState

    SetSecurityPolicy()

    moFolioService.newFolioAsync(oNewFolioRequest, oState)

    WaitForResult(oState, TimeSpan.FromSeconds(mnTimeout))

    If oState.Completed Then
      Return DirectCast(oState.Data, WSFOLIOfn.newFolioResponse)
    Else
      Return Nothing
    End If
  End Function
  ''' <summary>
  ''' A Nothing return means no response arrived within the timeout, not that the order was not
  ''' placed, since no cancel is issued and the request may still be in flight when the wait ends.
  ''' </summary>
  Friend Function PlaceFolioOrder(ByVal oFolioOrderRequest As WSFOLIOfn.placeFolioOrderRequest) As WSFOLIOfn.placeFolioOrderResponse
    Dim oState As CUserState

    oState = New CUserState

    SetSecurityPolicy()

    moFolioService.placeFolioOrderAsync(oFolioOrderRequest, oState)

    WaitForResult(oState, TimeSpan.FromSeconds(mnTimeout))

    If oState.Completed Then
      Return DirectCast(oState.Data, WSFOLIOfn.placeFolioOrderResponse)
    Else
      Return Nothing
    End If
  End Function
  ''' <summary>
  ''' Same wait as PlaceFolioOrder, with the same caveat: Nothing does not show that the cancel did
  ''' not reach the service.
  ''' </summary>
  Friend Function CancelFolioOrder(ByVal oCancelRequest As WSFOLIOfn.cancelFolioOrderRequest) As WSFOLIOfn.cancelFolioOrderResponse
    Dim oState As CUserState

    oState = New CUserState

    SetSecurityPolicy()

    moFolioService.cancelFolioOrderAsync(oCancelRequest, oState)

    WaitForResult(oState, TimeSpan.FromSeconds(mnTimeout))

    If oState.Completed Then
      Return DirectCast(oState.Data, WSFOLIOfn.cancelFolioOrderResponse)
    Else
      Return Nothing
    End If
  End Function
  ''' <summary>
  ''' Queries order status through getFolioOrderStatusAsync with the same blocking wait.
  ''' </summary>
  Friend Function GetFolioOrderStatus(ByVal oOrderStatusRequest As WSFOLIOfn.getFolioOrderStatusRequest) As WSFOLIOfn.getFolioOrderStatusResponse
    Dim oState As CUserState

    oState = New CUserState

    SetSecurityPolicy()

    moFolioService.getFolioOrderStatusAsync(oOrderStatusRequest, oState)

    WaitForResult(oState, TimeSpan.FromSeconds(mnTimeout))

    If oState.Completed Then
      Return DirectCast(oState.Data, WSFOLIOfn.getFolioOrderStatusResponse)
    Else
      Return Nothing
    End If
  End Function

  ''' <summary>
  ''' The only place GetMember's state is filled. Reading e.Result throws when the call failed, so
  ''' Data and Completed are set only on success.
  ''' </summary>
  Private Sub moFolioService_getMemberCompleted(ByVal sender As Object, ByVal e As WSFOLIOfn.getMemberCompletedEventArgs) Handles moFolioService.getMemberCompleted
    Dim oState As CUserState
    Dim sStack As String

    sStack = String.Empty

  Try
    Try
      ' With Option Strict Off, UserState is converted to CUserState late-bound; it is the object
      ' passed to getMemberAsync.
      oState = e.UserState
      oState.Data = e.Result
      oState.Completed = True
    Catch ex As Exception
      ' Only a WebException wrapped as the inner exception produces the connection message; any
      ' other failure is just logged.
      If TypeOf ex.InnerException Is WebException Then
        Dim sMsg As String

        ' Check for HTTP error -- typically offline
        sMsg = TL("Connection Error") + vbCrLf
        sMsg = sMsg + TL("A connection error has occurred and the details of this error have been logged.") + vbCrLf
        sMsg = sMsg + TL("Please make sure you are connected to the Internet and the connection is active.")

        ' The delegate given to New must not be Nothing, or this line throws out of the inner
        ' Catch into the outer filter.
        Call mdelWebServiceError.Invoke(sMsg)
      End If

      ' Runs for every failure, connection-related or not, with False as the second argument.
      Call LogException(ex, False)
    End Try
  Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sStack)
    Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStack, True)

  End Try
  End Sub
  ''' <summary>
  ''' Fills GetAccount's state as the getMember handler does; on failure Completed stays False and
  ''' GetAccount waits out its timeout.
  ''' </summary>
  Private Sub moFolioService_getAccountCompleted(ByVal sender As Object, ByVal e As WSFOLIOfn.getAccountCompletedEventArgs) Handles moFolioService.getAccountCompleted
    Dim oState As CUserState
    Dim sStack As String

    sStack = String.Empty

  Try
    Try
      oState = e.UserState
      oState.Data = e.Result
      oState.Completed = True
    Catch ex As Exception
      If TypeOf ex.InnerException Is WebException Then
        Dim sMsg As String

        ' Check for HTTP error -- typically offline
        sMsg = TL("Connection Error") + vbCrLf
        sMsg = sMsg + TL("A connection error has occurred and the details of this error have been logged.") + vbCrLf
        sMsg = sMsg + TL("Please make sure you are connected to the Internet and the connection is active.")

        Call mdelWebServiceError.Invoke(sMsg)
      End If

      Call LogException(ex, False)
    End Try
  Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sStack)
    Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStack, True)

  End Try
  End Sub
  ''' <summary>
  ''' Stores the folio array for GetFolios; a failed call leaves GetFolios to time out and return
  ''' Nothing.
  ''' </summary>
  Private Sub moFolioService_getFolioCompleted(ByVal sender As Object, ByVal e As WSFOLIOfn.getFolioCompletedEventArgs) Handles moFolioService.getFolioCompleted
    Dim oState As CUserState
    Dim sStack As String

    sStack = String.Empty

  Try
    Try
      oState = e.UserState
      oState.Data = e.Result
      oState.Completed = True
    Catch ex As Exception
      If TypeOf ex.InnerException Is WebException Then
        Dim sMsg As String

        ' Check for HTTP error -- typically offline
        sMsg = TL("Connection Error") + vbCrLf
        sMsg = sMsg + TL("A connection error has occurred and the details of this error have been logged.") + vbCrLf
        sMsg = sMsg + TL("Please make sure you are connected to the Internet and the connection is active.")

        Call mdelWebServiceError.Invoke(sMsg)
      End If

      Call LogException(ex, False)
    End Try
  Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sStack)
    Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStack, True)

  End Try
  End Sub
  ''' <summary>
  ''' Completes NewFolio's wait by the same steps; a WebException again raises the connection
  ''' message.
  ''' </summary>
  Private Sub moFolioService_newFolioCompleted(ByVal sender As Object, ByVal e As WSFOLIOfn.newFolioCompletedEventArgs) Handles moFolioService.newFolioCompleted
    Dim oState As CUserState
    Dim sStack As String

    sStack = String.Empty

  Try
    Try
      oState = e.UserState
      oState.Data = e.Result
      oState.Completed = True
    Catch ex As Exception
      If TypeOf ex.InnerException Is WebException Then
        Dim sMsg As String

        ' Check for HTTP error -- typically offline
        sMsg = TL("Connection Error") + vbCrLf
        sMsg = sMsg + TL("A connection error has occurred and the details of this error have been logged.") + vbCrLf
        sMsg = sMsg + TL("Please make sure you are connected to the Internet and the connection is active.")

        Call mdelWebServiceError.Invoke(sMsg)
      End If

      Call LogException(ex, False)
    End Try
  Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sStack)
    Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStack, True)

  End Try
  End Sub
  ''' <summary>
  ''' Stores the order response for PlaceFolioOrder; if reading e.Result fails, the order outcome is
  ''' only logged and reported.
  ''' </summary>
  Private Sub moFolioService_placeFolioOrderCompleted(ByVal sender As Object, ByVal e As WSFOLIOfn.placeFolioOrderCompletedEventArgs) Handles moFolioService.placeFolioOrderCompleted
    Dim oState As CUserState
    Dim sStack As String

    sStack = String.Empty

  Try
    Try
      oState = e.UserState
      oState.Data = e.Result
      oState.Completed = True
    Catch ex As Exception
      If TypeOf ex.InnerException Is WebException Then
        Dim sMsg As String

        ' Check for HTTP error -- typically offline
        sMsg = TL("Connection Error") + vbCrLf
        sMsg = sMsg + TL("A connection error has occurred and the details of this error have been logged.") + vbCrLf
        sMsg = sMsg + TL("Please make sure you are connected to the Internet and the connection is active.")

        Call mdelWebServiceError.Invoke(sMsg)
      End If

      Call LogException(ex, False)
    End Try
  Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sStack)
    Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStack, True)

  End Try
  End Sub
  ''' <summary>
  ''' Completes CancelFolioOrder's wait; failures follow the same report-and-log path.
  ''' </summary>
  Private Sub moFolioService_cancelFolioOrderCompleted(ByVal sender As Object, ByVal e As WSFOLIOfn.cancelFolioOrderCompletedEventArgs) Handles moFolioService.cancelFolioOrderCompleted
    Dim oState As CUserState
    Dim sStack As String

    sStack = String.Empty

  Try
    Try
      oState = e.UserState
      oState.Data = e.Result
      oState.Completed = True
    Catch ex As Exception
      If TypeOf ex.InnerException Is WebException Then
        Dim sMsg As String

        ' Check for HTTP error -- typically offline
        sMsg = TL("Connection Error") + vbCrLf
        sMsg = sMsg + TL("A connection error has occurred and the details of this error have been logged.") + vbCrLf
        sMsg = sMsg + TL("Please make sure you are connected to the Internet and the connection is active.")

        Call mdelWebServiceError.Invoke(sMsg)
      End If

      Call LogException(ex, False)
    End Try
  Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sStack)
    Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStack, True)

  End Try
  End Sub
  ''' <summary>
  ''' Completes GetFolioOrderStatus's wait the same way.
  ''' </summary>
  Private Sub moFolioService_getFolioOrderStatusCompleted(ByVal sender As Object, ByVal e As WSFOLIOfn.getFolioOrderStatusCompletedEventArgs) Handles moFolioService.getFolioOrderStatusCompleted
    Dim oState As CUserState
    Dim sStack As String

    sStack = String.Empty

  Try
    Try
      oState = e.UserState
      oState.Data = e.Result
      oState.Completed = True
    Catch ex As Exception
      If TypeOf ex.InnerException Is WebException Then
        Dim sMsg As String

        ' Check for HTTP error -- typically offline
        sMsg = TL("Connection Error") + vbCrLf
        sMsg = sMsg + TL("A connection error has occurred and the details of this error have been logged.") + vbCrLf
        sMsg = sMsg + TL("Please make sure you are connected to the Internet and the connection is active.")

        Call mdelWebServiceError.Invoke(sMsg)
      End If

      Call LogException(ex, False)
    End Try
  Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sStack)
    Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStack, True)

  End Try
  End Sub

  ''' <summary>
  ''' Builds a UsernameToken that sends the password as plain text, plus a new Policy holding one
  ''' CFOLIOfnAssertion with the same credentials and error delegate, and sets both on the proxy.
  ''' The credential fields are read at each call.
  ''' </summary>
  Private Sub SetSecurityPolicy()
    Dim Token As UsernameToken
    Dim oPolicy As Policy

    Token = New UsernameToken(msUserID, msPassword, PasswordOption.SendPlainText)

    oPolicy = New Policy
    oPolicy.Assertions.Add(New CFOLIOfnAssertion(msUserID, msPassword, mdelWebServiceError))

    moFolioService.SetClientCredential(Token)
    moFolioService.SetPolicy(oPolicy)
  End Sub

  ''' <summary>
  ''' Polls oState.Completed until it is True, returning True, or until the time since the start
  ''' exceeds nTimeout, returning False. Between checks it sleeps 10 ms and calls
  ''' goProcess.DoEvents(True).
  ''' </summary>
  Private Function WaitForResult(ByVal oState As CUserState, ByVal nTimeout As TimeSpan) As Boolean

    Try
      Dim dtStart As Date

      dtStart = Now

      Do While True
        If oState.Completed Then
          Return True
        End If

        ' Compare is negative only when nTimeout is shorter than the elapsed time. With a 30 s
        ' timeout, 30.01 s elapsed gives -1 and False, while exactly 30 s gives 0 and one more
        ' pass.
        If TimeSpan.Compare(nTimeout, Now.Subtract(dtStart)) < 0 Then
          Return False
        End If

        Threading.Thread.Sleep(10)
        goProcess.DoEvents(True)
      Loop
    Catch ex As Exception
      Throw ex
    End Try

  End Function

End Class
