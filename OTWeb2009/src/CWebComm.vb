Imports enuOrderAction = ObroVia.IOrder.enuOrderAction
Imports enuOrderType = ObroVia.IOrder.enuOrderType
Imports System.Collections.Specialized
Imports System.Windows.Forms
Imports ObroVia
Imports BradaTia

''' <summary>
''' Wraps a web service proxy so that COM and .NET callers can make blocking calls with a time
''' limit. Every public call follows the same pattern: it starts the proxy's Begin method with no
''' callback or state, polls with WaitForResult, and calls the matching End method only if
''' IsCompleted is true. On a timeout or an exception the error is logged and the method falls back
''' to a per-method default instead of throwing. The two GUIDs give the COM class and interface
''' identities, so changing them breaks existing COM clients.
''' </summary>
<Microsoft.VisualBasic.ComClass("C7E7794E-2D57-4341-B1E4-00FDB1B699CE", "2BC7F475-3D95-4B11-BFC3-BFDBA1603413")> _
Public Class CWebComm
    Implements IDisposable

    ''' <summary>
    ''' Section and item names in the INI file passed to CheckForNewMessages; each item switches one
    ''' category of message notification on or off and defaults to True when absent.
    ''' </summary>
    Private Const INI_SECTION_NOTIFICATIONS As String = "MessageCenterNotifications"
    Private Const INI_ITEM_NOTIFY_SUBSCRIPTIONS As String = "NotifyOfSubscriptions"
    Private Const INI_ITEM_NOTIFY_EDUCATION As String = "NotifyOfEducation"
    Private Const INI_ITEM_NOTIFY_OFFERS As String = "NotifyOfOffers"

    ''' <summary>
    ''' Message category codes sent to NewMessageCount. Administrative messages (3) are always
    ''' counted, while the other three can be switched off in the INI file.
    ''' </summary>
    Private Const MESSAGE_TYPE_OFFERS As Integer = 1
    Private Const MESSAGE_TYPE_SUBSCRIPTIONS As Integer = 2
    Private Const MESSAGE_TYPE_ADMINISTRATIVE As Integer = 3
    Private Const MESSAGE_TYPE_EDUCATION As Integer = 4

    ''' <summary>
    ''' Time limits in seconds for WaitForResult. TIME_OUT_LONG is also used as a 10 ms polling
    ''' sleep, and multiplied by 1000 it becomes the proxy's Timeout in milliseconds.
    ''' </summary>
    Private Const TIME_OUT As Integer = 5
    Private Const TIME_OUT_LONG As Integer = 10

    Private moOTWebService As OTWebService.OTWebService

    ''' <summary>
    ''' Set only when CheckForNewMessages reaches its end, so the notification check runs at most
    ''' once per instance unless an exception interrupts it, in which case a later call tries again.
    ''' </summary>
    Private mbCheckedMessages As Boolean

    Private Const OT_SITE_KEY As String = "YOUR_SITE_KEY"

    ''' <summary>
    ''' The service's address is the OTWebService entry of [WebServices] in Database\OTWeb.ini.
    ''' </summary>
    Public Sub New()
        moOTWebService = New OTWebService.OTWebService
        Dim sURL As String = CUtility.ReadIniString(AppPath() & "\Database\OTWeb.ini", "WebServices", "OTWebService")
        ' An empty or missing INI entry leaves the proxy on its built-in default Url.
        If sURL <> "" Then moOTWebService.Url = sURL
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose

        Const FUNCTION_NAME As String = "Dispose"
        Dim sNativeInfo As String = String.Empty

        Try
            If Not moOTWebService Is Nothing Then
                moOTWebService.Dispose()
            End If

            ' Suppressed after the proxy is released, because nothing is left for a finalizer to
            ' clean up.
            GC.SuppressFinalize(Me)

        Catch Ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            ' The When filter runs before the stack unwinds, while Marshal.GetExceptionPointers
            ' still refers to the current exception. Whatever FilterNativeException leaves in
            ' sNativeInfo is appended to the managed stack trace in the log.
            LogError(Ex, Err.Number, Err.Description, Ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Fails open: a timeout or any exception yields True, so only an explicit False from the
    ''' service reports an invalid subscription.
    ''' </summary>
    Public Function DoSubscriptionCheck(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, _
        ByVal sCDKey As String) As Boolean

        'default to true if we can't connect
        Dim bValid As Boolean = True
        Try
            Dim oAR As IAsyncResult = moOTWebService.BeginDoSubscriptionCheck(sNirvanaID, sNirvanaPW, _
                sCDKey, OT_SITE_KEY, Nothing, Nothing)

            WaitForResult(oAR, TimeSpan.FromSeconds(TIME_OUT))
            ' End is called only after completion, so it never blocks. If the wait timed out, the
            ' request is left outstanding and its result is ignored.
            If oAR.IsCompleted Then
                bValid = moOTWebService.EndDoSubscriptionCheck(oAR)
            Else
                bValid = True
            End If

        Catch ex As Exception

            LogException(ex, False)
            bValid = True

        End Try
        Return bValid

    End Function
    ''' <summary>
    ''' Fails open like DoSubscriptionCheck: a timeout or an error counts as having the agreement.
    ''' </summary>
    Public Function HasBrokerageAgreement(ByVal sNirvanaID As String, ByVal sNirvanaPW As String) As Boolean

        'default to true if we can't connect
        Dim bValid As Boolean = True
        Try
            Dim oAR As IAsyncResult = moOTWebService.BeginHasBrokerageAgreement(sNirvanaID, sNirvanaPW, OT_SITE_KEY, Nothing, Nothing)

            WaitForResult(oAR, TimeSpan.FromSeconds(TIME_OUT))
            If oAR.IsCompleted Then
                bValid = moOTWebService.EndHasBrokerageAgreement(oAR)
            Else
                bValid = True
            End If

        Catch ex As Exception

            LogException(ex, False)
            bValid = True

        End Try
        Return bValid
    End Function
    ''' <summary>
    ''' Fails open in the same way; only a completed call returning False denies the agreement.
    ''' </summary>
    Public Function HasOmniPilotAgreement(ByVal sNirvanaID As String, ByVal sNirvanaPW As String) As Boolean

        'default to true if we can't connect
        Dim bValid As Boolean = True
        Try
            Dim oAR As IAsyncResult = moOTWebService.BeginHasOmniPilotAgreement(sNirvanaID, sNirvanaPW, _
                OT_SITE_KEY, Nothing, Nothing)

            WaitForResult(oAR, TimeSpan.FromSeconds(TIME_OUT))
            If oAR.IsCompleted Then
                bValid = moOTWebService.EndHasOmniPilotAgreement(oAR)
            Else
                bValid = True
            End If

        Catch ex As Exception

            LogException(ex, False)
            bValid = True

        End Try
        Return bValid
    End Function

    ''' <summary>
    ''' Returns the service's answer when the call completes. On a timeout or an exception no Return
    ''' runs, so VB's default of False is returned.
    ''' </summary>
    Public Function SetDataFeed(ByVal nCustNum As Integer, ByVal sData1 As String, ByVal sData2 As String) As Boolean
        Try

            Dim oAR As IAsyncResult = moOTWebService.BeginSetDataFeed(nCustNum, sData1, sData2, OT_SITE_KEY, Nothing, Nothing)
            WaitForResult(oAR, TimeSpan.FromSeconds(TIME_OUT))
            If oAR.IsCompleted Then
                Return moOTWebService.EndSetDataFeed(oAR)
            End If

        Catch ex As Exception

            LogException(ex, False)

        End Try
    End Function
    ''' <summary>
    ''' Sends the session details and returns the Date the service assigns. A timeout returns
    ''' Date.MinValue explicitly, and an exception returns the default Date, which is the same
    ''' value. Callers can therefore test one sentinel for both kinds of failure.
    ''' </summary>
    Public Function LoginUser( _
                                   ByVal sProvider As String, _
                                   ByVal sUserId As String, _
                                   ByVal sServiceType As String, _
                                   ByVal sProduct As String, _
                                   ByVal sProductVersion As String, _
                                   ByVal sAPIVersion As String, _
                                   ByVal sOSVersion As String, _
                                   ByVal sComputerId As String, _
                                   ByVal sStreamServer As String, _
                                   ByVal sHistoryServer As String, _
                                   ByVal sCompositeServer As String, _
                                   ByVal sMisc As String _
                               ) As Date

        Try

            Dim oAR As IAsyncResult = moOTWebService.BeginLoginUser(sProvider, sUserId, sServiceType, sProduct, sProductVersion, sAPIVersion, _
                                    sOSVersion, sComputerId, sStreamServer, sHistoryServer, sCompositeServer, sMisc, OT_SITE_KEY, Nothing, Nothing)
            WaitForResult(oAR, TimeSpan.FromSeconds(TIME_OUT))
            If oAR.IsCompleted Then
                Return moOTWebService.EndLoginUser(oAR)
            End If
            Return Date.MinValue
        Catch ex As Exception
            LogException(ex, False)
        End Try
    End Function

    ''' <summary>
    ''' Fire-and-forget: the result is discarded, and timeouts or errors are only logged. The three
    ''' Short arrays are passed through unchanged alongside nNumSymbols.
    ''' </summary>
    Public Sub LogoutUser( _
        ByVal sProvider As String, _
        ByVal sUserId As String, _
        ByVal dLoginDate As Date, _
        ByVal nNumSymbols As Integer, _
        ByVal anSymbolTypes() As Short, _
        ByVal anPeriodicities() As Short, _
        ByVal anCompressions() As Short _
    )
        Try
            Dim oAR As IAsyncResult = moOTWebService.BeginLogoutUser(sProvider, sUserId, dLoginDate, nNumSymbols, anSymbolTypes, anPeriodicities, anCompressions, OT_SITE_KEY, Nothing, Nothing)
            WaitForResult(oAR, TimeSpan.FromSeconds(TIME_OUT))
            If oAR.IsCompleted Then
                moOTWebService.EndLogoutUser(oAR)
            End If
        Catch ex As Exception
            LogException(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing if the call times out or fails before the dictionary is created, and returns
    ''' an empty dictionary if the service reports zero settings.
    ''' </summary>
    Public Function GetOmniDataSettings() As StringDictionary

        Const FUNCTION_NAME As String = "GetOmniDataSettings"
        Dim sNames(), sValues() As String
        Dim oResult As StringDictionary = Nothing
        Try

            ' The arrays are filled by the End call through ByRef, not by Begin. They start as
            ' Nothing only because they must be passed to both calls.
            sNames = Nothing
            sValues = Nothing
            Dim oAR As IAsyncResult = moOTWebService.BeginGetOmniDataSettings(sNames, sValues, OT_SITE_KEY, Nothing, Nothing)
            WaitForResult(oAR, TimeSpan.FromSeconds(TIME_OUT))
            If oAR.IsCompleted Then
                ' nCount drives the loop, so both arrays must hold at least nCount entries.
                ' StringDictionary keys are case-insensitive, and a duplicate name makes Add
                ' throw. The exception is logged and the partly filled dictionary is still
                ' returned, because oResult was assigned before the loop.
                Dim nCount As Integer = moOTWebService.EndGetOmniDataSettings(oAR, sNames, sValues)
                oResult = New StringDictionary
                For i As Integer = 0 To nCount - 1
                    oResult.Add(sNames(i), sValues(i))
                Next
            End If

        Catch ex As Exception

            LogException(ex, False)

        End Try

        Return oResult

    End Function

    ''' <summary>
    ''' Fetches corrections posted since dSinceDate. dMostRecendPostedDate is updated by the End
    ''' call only when the request completes, otherwise it keeps the caller's value. The result is
    ''' Nothing on a timeout or failure, and an empty list when zero corrections exist.
    ''' </summary>
    Public Function GetOmniDataCorrections(ByVal dSinceDate As Date, ByRef dMostRecendPostedDate As Date) As List(Of CDataCorrection)

        Const FUNCTION_NAME As String = "GetOmniDataCorrections"
        Dim oResult As List(Of CDataCorrection) = Nothing
        ' The proxy's own timeout is raised to 10,000 ms for this larger request. The Finally
        ' block restores the saved value, so later calls keep their usual limit even if this one
        ' throws.
        Dim nOrigTimeOut As Integer = moOTWebService.Timeout
        moOTWebService.Timeout = TIME_OUT_LONG * 1000
        Try


            Dim sSymbol() As String, sExchange() As String, nSymbolType() As Short, sCountry() As String
            Dim nPeriodicity() As Short, dDate() As Date
            ' The inner Try logs errors inside the outer Try/Finally, so the timeout is restored
            ' whether the call succeeds, times out or fails.
            Try
                sSymbol = Nothing
                sExchange = Nothing
                nSymbolType = Nothing
                sCountry = Nothing
                nPeriodicity = Nothing
                dDate = Nothing

                Dim oAR As IAsyncResult = moOTWebService.BeginGetOmniDataCorrections(dSinceDate, dMostRecendPostedDate, sSymbol, sExchange, nSymbolType, sCountry, nPeriodicity, dDate, OT_SITE_KEY, Nothing, Nothing)
                ' The wait uses the long limit (10 s) to match the raised proxy timeout. With
                ' TIME_OUT, the poll would give up after 5 s, before the proxy would.
                WaitForResult(oAR, TimeSpan.FromSeconds(TIME_OUT_LONG))
                If oAR.IsCompleted Then
                    Dim nNumCorrections As Integer = moOTWebService.EndGetOmniDataCorrections(oAR, dMostRecendPostedDate, sSymbol, sExchange, nSymbolType, sCountry, nPeriodicity, dDate)
                    ' The six parallel arrays are read by the same index i. Each must hold at
                    ' least nNumCorrections entries, and the list is pre-sized to that count.
                    oResult = New List(Of CDataCorrection)(nNumCorrections)
                    For i As Integer = 0 To nNumCorrections - 1
                        oResult.Add(New CDataCorrection(sSymbol(i), sExchange(i), nSymbolType(i), sCountry(i), nPeriodicity(i), dDate(i)))
                    Next
                End If

            Catch ex As Exception

                LogException(ex, False)

            End Try

        Finally

            moOTWebService.Timeout = nOrigTimeOut

        End Try
        Return oResult
    End Function

    ''' <summary>
    ''' Returns the service's Boolean when the call completes. A timeout or an exception falls
    ''' through to VB's default of False.
    ''' </summary>
    Public Function SetTradeType(ByVal nCustNum As Integer, ByVal bAutomatic As Boolean) As Boolean
        Try

            Dim oAR As IAsyncResult = moOTWebService.BeginSetTradeType(nCustNum, bAutomatic, OT_SITE_KEY, Nothing, Nothing)
            WaitForResult(oAR, TimeSpan.FromSeconds(TIME_OUT))
            If oAR.IsCompleted Then
                Return moOTWebService.EndSetTradeType(oAR)
            End If


        Catch ex As Exception

            LogException(ex, False)

        End Try
    End Function

    Public Function SetOrderExecution( _
                                        ByVal dOrderDate As Date, _
                                        ByVal nCustNum As Integer, _
                                        ByVal sBroker As String, _
                                        ByVal sAccount As String _
                                      ) As Boolean
        Try

            ' GetProductName() is added here, so callers supply only the order date, customer,
            ' broker and account.
            Dim oAR As IAsyncResult = moOTWebService.BeginSetOrderExecutionByProductEx(dOrderDate, nCustNum, sBroker, GetProductName(), sAccount, OT_SITE_KEY, Nothing, Nothing)
            WaitForResult(oAR, TimeSpan.FromSeconds(TIME_OUT))
            If oAR.IsCompleted Then
                Return moOTWebService.EndSetOrderExecutionByProductEx(oAR)
            End If

        Catch ex As Exception
            LogException(ex, False)
        End Try
    End Function

    ''' <summary>
    ''' Returns False (the function's default) on a timeout or an error, and the service's result
    ''' otherwise.
    ''' </summary>
    Public Function SendEMail( _
                                        ByVal nCustNum As Integer, _
                                        ByVal sFrom As String, _
                                        ByVal sFromName As String, _
                                        ByVal sTo As String, _
                                        ByVal sToName As String, _
                                        ByVal sSubject As String, _
                                        ByVal sBody As String, _
                                        ByVal bHighPriority As Boolean _
                                      ) As Boolean
        Try

            Dim oAR As IAsyncResult = moOTWebService.BeginSendEmail(nCustNum, sFrom, sFromName, sTo, sToName, sSubject, _
                                                                    sBody, bHighPriority, OT_SITE_KEY, Nothing, Nothing)
            WaitForResult(oAR, TimeSpan.FromSeconds(TIME_OUT))
            If oAR.IsCompleted Then
                Return moOTWebService.EndSendEmail(oAR)
            End If

        Catch ex As Exception
            LogException(ex, False)
        End Try
    End Function

    ''' <summary>
    ''' Returns the customer's number, name and key list through ByRef arguments, and reports
    ''' success through the return value.
    ''' </summary>
    Public Function GetCustInfo(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByRef nCustNum As Integer, _
        ByRef sName As String, ByRef asCDKeys() As String, ByRef nNumKeys As Integer) As Boolean

        Dim bSuccess As Boolean = Nothing
        Try
            ' These outputs are reset first, so after a timeout or an exception the caller still
            ' sees zero keys and an empty array instead of earlier values.
            nNumKeys = 0
            asCDKeys = New String() {}

            Dim oAR As IAsyncResult = moOTWebService.BeginGetCustInfo(sNirvanaID, _
                           sNirvanaPW, nCustNum, sName, asCDKeys, OT_SITE_KEY, Nothing, Nothing)
            WaitForResult(oAR, TimeSpan.FromSeconds(TIME_OUT))
            If oAR.IsCompleted Then
                bSuccess = moOTWebService.EndGetCustInfo(oAR, nCustNum, sName, asCDKeys)
                ' nNumKeys is derived from the returned array. For example, an array of three keys
                ' sets it to 3.
                nNumKeys = asCDKeys.Length
                Return bSuccess
            End If


        Catch ex As Exception
            LogException(ex, False)
        End Try
    End Function
    ''' <summary>
    ''' Returns the item count from the End call and fills anItemCodes through ByRef. A timeout or
    ''' an exception returns 0, the default Integer.
    ''' </summary>
    Public Function GetRegList(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByRef anItemCodes() As Integer) As Integer

        Try
            Dim oAR As IAsyncResult = moOTWebService.BeginGetRegList(sNirvanaID, sNirvanaPW, anItemCodes, OT_SITE_KEY, Nothing, Nothing)
            WaitForResult(oAR, TimeSpan.FromSeconds(TIME_OUT))
            If oAR.IsCompleted Then
                Return moOTWebService.EndGetRegList(oAR, anItemCodes)
            End If
        Catch ex As Exception

            LogException(ex, False)

        End Try

    End Function

    ''' <summary>
    ''' Shows at most one pop-up per instance that lists new messages by category. Categories
    ''' switched off in the INI file count as 0 and are never queried.
    ''' </summary>
    Public Sub CheckForNewMessages(ByVal oSignalWatch As IOTSignalWatch, ByVal sOTINIPath As String, _
        ByVal sBaseURL As String, ByVal nCustNum As Integer)

        Const FUNCTION_NAME As String = "CheckForNewMessages"
        Try

            If mbCheckedMessages Then Return

            Dim oIni As New CIni(sOTINIPath, "INI")
            Dim bNotifySubscriptions, bNotifyOffers, bNotifyEducation As Boolean
            bNotifySubscriptions = oIni.LoadData(INI_SECTION_NOTIFICATIONS, INI_ITEM_NOTIFY_SUBSCRIPTIONS, True)
            bNotifyOffers = oIni.LoadData(INI_SECTION_NOTIFICATIONS, INI_ITEM_NOTIFY_OFFERS, True)
            bNotifyEducation = oIni.LoadData(INI_SECTION_NOTIFICATIONS, INI_ITEM_NOTIFY_EDUCATION, True)
            ' The INI values are read up front and the file object is released before the slower
            ' service calls.
            oIni.Dispose()

            ' The customer number is appended as text; for example, a base of "X" with customer
            ' 1234 gives "X1234".
            Dim sMessageURL As String = sBaseURL & nCustNum

            Dim nNumNewSubscriptionMessages As Integer
            ' NewMessageCount returns 0 on a timeout or an error, so one unreachable category
            ' cannot stop the others from being shown.
            If bNotifySubscriptions Then nNumNewSubscriptionMessages = NewMessageCount(nCustNum, MESSAGE_TYPE_SUBSCRIPTIONS)
            Dim nNumNewOfferMessages As Integer
            If bNotifyOffers Then nNumNewOfferMessages = NewMessageCount(nCustNum, MESSAGE_TYPE_OFFERS)
            Dim nNumNewEducationMessages As Integer
            If bNotifyEducation Then nNumNewEducationMessages = NewMessageCount(nCustNum, MESSAGE_TYPE_EDUCATION)
            Dim nNumNewAdministrativeMessages As Integer
            nNumNewAdministrativeMessages = NewMessageCount(nCustNum, MESSAGE_TYPE_ADMINISTRATIVE)

            Dim nTotal As Integer = nNumNewSubscriptionMessages + nNumNewOfferMessages + nNumNewEducationMessages + nNumNewAdministrativeMessages
            ' The window is shown only when the sum of the four counts is positive. For example, 0
            ' + 2 + 0 + 1 = 3 triggers it, and all zeros does not.
            If nTotal > 0 Then

                Dim oMainWindow As IWindowInfo = Nothing
                oSignalWatch.MainWindowDetails(oMainWindow)
                Dim oNotify As New frmMessageNotify()

                ' The pop-up is anchored at the main window's bottom-right corner. For example,
                ' Top 100 and Height 600 give 700, and Left 50 and Width 800 give 850. The counts
                ' are passed in the order subscriptions, administrative, education, offers, which
                ' differs from the order in which they are computed above.
                oNotify.ShowNotification(oMainWindow.Top + oMainWindow.Height, oMainWindow.Left + oMainWindow.Width, _
                    nNumNewSubscriptionMessages, nNumNewAdministrativeMessages, nNumNewEducationMessages, _
                    nNumNewOfferMessages, sMessageURL)
            End If

            ' Set even when nTotal is 0, so a check with no new messages also counts as done.
            mbCheckedMessages = True

        Catch ex As Exception
            LogException(ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Queries the count for one category and returns 0 whenever no answer arrives in time or the
    ''' call throws.
    ''' </summary>
    Private Function NewMessageCount(ByVal nCustNum As Integer, ByVal nMessageType As Integer) As Integer
        Try

            Dim oAR As IAsyncResult = moOTWebService.BeginNewMessageCount(nCustNum, nMessageType, OT_SITE_KEY, Nothing, Nothing)
            WaitForResult(oAR, TimeSpan.FromSeconds(TIME_OUT))
            If oAR.IsCompleted Then
                Return moOTWebService.EndNewMessageCount(oAR)
            End If

        Catch ex As Exception
            LogException(ex, False)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Polls instead of blocking, so the UI stays responsive while the request runs. It returns
    ''' True once the request completes and False once more than nTimeout has passed. Callers test
    ''' IsCompleted again themselves rather than using this return value.
    ''' </summary>
    Private Function WaitForResult(ByVal oResult As IAsyncResult, ByVal nTimeout As TimeSpan) As Boolean
        Try
            Dim dStart As Date = Date.Now

            While True

                If oResult.IsCompleted Then Return True

                ' The elapsed time is measured from the wall clock, so with TIME_OUT (5 s) the
                ' loop gives up on the first pass after 5 s have passed.
                If nTimeout < Date.Now.Subtract(dStart) Then
                    Log(String.Format("Timed out waiting for web service response."))
                    Return False
                End If

                ' Sleeps TIME_OUT_LONG milliseconds (10 ms) between checks to limit CPU use. The
                ' value is reused here as milliseconds, not as seconds.
                Threading.Thread.Sleep(TIME_OUT_LONG)

                If (Not goProcess Is Nothing) Then
                    'Prevents us from pumping Com events which
                    'cause UI crashes.
                    goProcess.DoEvents(True)
                Else
                    Application.DoEvents()
                End If

            End While

        Catch ex As Exception
            ' The exception is rethrown unchanged to the calling method, whose own Catch logs it
            ' and applies its fallback value.
            Throw
        End Try
    End Function


#Region "Omnipilot Trade Log"

    ''' <summary>
    ''' Records a closed position. It returns the service's result when the call completes and True
    ''' on a timeout or an error, so the caller's trade log is not treated as failed when the
    ''' service is unreachable.
    ''' </summary>
    Public Function SavePosition( _
                                  ByVal nCustNum As Integer, _
                                  ByVal sBroker As String, _
                                  ByVal sAccountName As String, _
                                  ByVal sSymbol As String, _
                                  ByVal sCountry As String, _
                                  ByVal sExchange As String, _
                                  ByVal nSymbolType As enuSymbolType, _
                                  ByVal dEntryDate As Date, _
                                  ByVal dExitDate As Date, _
                                  ByVal dEntryPrice As Double, _
                                  ByVal dExitPrice As Double, _
                                  ByVal dRealizedPL As Double _
                                ) As Boolean


        Try

            Dim oAR As IAsyncResult = moOTWebService.BeginSavePosition(nCustNum, sBroker, sAccountName, sSymbol, sCountry, _
                                                                       sExchange, nSymbolType, dEntryDate, dExitDate, dEntryPrice, dExitPrice, _
                                                                       dRealizedPL, OT_SITE_KEY, Nothing, Nothing)
            WaitForResult(oAR, TimeSpan.FromSeconds(TIME_OUT))
            If oAR.IsCompleted Then
                Return moOTWebService.EndSavePosition(oAR)
            End If

        Catch ex As Exception
            ' This overload takes only the exception, unlike the calls above that pass False as
            ' well.
            LogException(ex)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Records one transaction of a position. It has the same fallback as SavePosition: True unless
    ''' a completed call reports False.
    ''' </summary>
    Public Function SavePositionTransaction( _
                                             ByVal nCustNum As Integer, _
                                             ByVal sBroker As String, _
                                             ByVal sAccountName As String, _
                                             ByVal sSymbol As String, _
                                             ByVal sCountry As String, _
                                             ByVal sExchange As String, _
                                             ByVal nSymbolType As enuSymbolType, _
                                             ByVal dEntryDate As Date, _
                                             ByVal dTransDate As Date, _
                                             ByVal nOrderAction As enuOrderAction, _
                                             ByVal nOrderType As enuOrderType, _
                                             ByVal fQuantity As Single, _
                                             ByVal dPrice As Double, _
                                             ByVal dCommission As Double, _
                                             ByVal dTotalAmount As Double _
                                            ) As Boolean

        Try

            ' nOrderAction and nOrderType are the IOrder enumerations imported at the top of the
            ' file, passed straight to the service.
            Dim oAR As IAsyncResult = moOTWebService.BeginSavePositionTransaction(nCustNum, sBroker, sAccountName, sSymbol, sCountry, _
                                                                        sExchange, nSymbolType, dEntryDate, dTransDate, nOrderAction, _
                                                                        nOrderType, fQuantity, dPrice, dCommission, dTotalAmount, OT_SITE_KEY, Nothing, Nothing)
            WaitForResult(oAR, TimeSpan.FromSeconds(TIME_OUT))
            If oAR.IsCompleted Then
                Return moOTWebService.EndSavePositionTransaction(oAR)
            End If


        Catch ex As Exception
            LogException(ex)
        End Try
        Return True
    End Function

#End Region

End Class
