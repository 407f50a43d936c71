Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports QualeZa.WSFOLIOfn

Namespace WSFOLIOfn

    ''' <summary>
    ''' Proxy for the FolioSoap12 binding. Each operation has a blocking call and a pair of Async
    ''' overloads whose result arrives through the matching Completed event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(folioOrder)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(instrumentOrder)), _
     System.Web.Services.WebServiceBindingAttribute(Name:="FolioSoap12", [Namespace]:="http://foliofn.com/ws")> _
    Public Class FolioService
        Inherits Microsoft.Web.Services3.WebServicesClientProtocol

        ''' <summary>
        ''' Holds one callback per operation, thirteen in all, matching the thirteen Completed
        ''' events. Each stays Nothing until its operation's first two-argument Async call. That
        ''' call stores a delegate to the matching On...OperationCompleted method, and every later
        ''' call reuses it.
        ''' </summary>
        Private getModelOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Assigned and read only in newMemberAsync.
        ''' </summary>
        Private newMemberOperationCompleted As System.Threading.SendOrPostCallback

        Private modifyModelWeightsOperationCompleted As System.Threading.SendOrPostCallback

        Private getMemberOperationCompleted As System.Threading.SendOrPostCallback

        Private externalTransferInHoldingsOperationCompleted As System.Threading.SendOrPostCallback

        Private getAccountOperationCompleted As System.Threading.SendOrPostCallback

        Private placeFolioOrderOperationCompleted As System.Threading.SendOrPostCallback

        Private newFolioOperationCompleted As System.Threading.SendOrPostCallback

        Private depositCashOperationCompleted As System.Threading.SendOrPostCallback

        Private getFolioOrderStatusOperationCompleted As System.Threading.SendOrPostCallback

        Private newAccountOperationCompleted As System.Threading.SendOrPostCallback

        Private cancelFolioOrderOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Assigned and read only in getFolioAsync, like each field above is in its own operation's
        ''' Async method.
        ''' </summary>
        Private getFolioOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' False only while the default credentials were switched on automatically for a local
        ''' address. Once it is True, the Url setter never clears them.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        ''' <summary>
        ''' The order of the steps matters. The SOAP version is set first, then the address comes
        ''' from the settings file, and only the address that results decides whether default
        ''' credentials are switched on implicitly.
        ''' </summary>
        Public Sub New()
            ' The base constructor runs first, so the settings below overwrite its defaults.
            MyBase.New()
            ' SOAP 1.2 matches the FolioSoap12 binding named on the class. Sending 1.1 envelopes
            ' to this endpoint would change the envelope namespace and content type the service
            ' receives.
            Me.SoapVersion = System.Web.Services.Protocols.SoapProtocolVersion.Soap12
            ' Reads the application folder plus Database\OTWeb.ini, section WebServices, key
            ' FolioService. The file is read once per instance, so an edit affects only proxies
            ' created afterwards.
            Dim sUrl As String = BradaTia.CUtility.ReadIniString(BradaTia.modAppUtils.AppPath() & "\Database\OTWeb.ini", "WebServices", "FolioService")
            ' An empty reading leaves the base address as it is. A value that is not an absolute
            ' URI is stored here without complaint, but the local-address check on the next lines
            ' parses it with System.Uri and throws, so construction fails.
            If sUrl <> "" Then Me.Url = sUrl
            ' The check reads Me.Url, so it goes through the shadowed setter above. At this point
            ' the base address is still unset and the setter changes nothing.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Goes through the shadowed UseDefaultCredentials setter, which turns the base
                ' credentials on and also raises the explicit flag.
                Me.UseDefaultCredentials = true
                ' Must stay after the line above, because it lowers the flag that setter just
                ' raised. A later move to a non-local address can then switch these implicit
                ' credentials off again. Swapped, the flag would end up True.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' The fixed address uses port 8443 on a remote host, so this branch runs. The Url
                ' setter will never clear credentials, whatever address is assigned later.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        ''' <summary>
        ''' Shadows, not Overrides: code that sets Url through a WebServicesClientProtocol reference
        ''' reaches the base property directly and skips the credential check below.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' Reads the base property, so the value is the one the base class uses for
                ' requests, whichever path set it.
                Return MyBase.Url
            End Get
            Set
                ' Credentials are cleared only when all three hold: the current address is local,
                ' the default credentials were turned on implicitly for it, and the new address is
                ' not local. A caller who set UseDefaultCredentials keeps that choice across any
                ' address change.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes MyBase.UseDefaultCredentials rather than Me.UseDefaultCredentials, so
                    ' the explicit flag stays False. Going through the shadowed property would
                    ' record the switch-off as a caller's choice. Example: credentials were turned
                    ' on implicitly for localhost on port 8080, and a remote address is assigned,
                    ' so they are switched off here and the flag stays False.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The base address changes only after the check. The check compares the old
                ' address (MyBase.Url) with the new one. Assigning first would make the first and
                ' third tests look at the same address, and the clearing condition could never
                ' hold.
                MyBase.Url = value
            End Set
        End Property

        ''' <summary>
        ''' Any assignment, even one that repeats the current value, counts as explicit and keeps
        ''' later Url changes from turning the credentials off.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                ' Reads the base property directly. The explicit flag does not affect what is
                ' returned.
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Reaches the base class unchanged, whether the value differs from the current one
                ' or not.
                MyBase.UseDefaultCredentials = value
                ' Nothing after construction lowers this flag again.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        ''' <summary>
        ''' Each Completed event is raised once per finished Async call of its operation, from the
        ''' matching On...OperationCompleted method. A handler added after a call finished does not
        ''' receive that call's result.
        ''' </summary>
        Public Event getModelCompleted As getModelCompletedEventHandler

        Public Event newMemberCompleted As newMemberCompletedEventHandler

        Public Event modifyModelWeightsCompleted As modifyModelWeightsCompletedEventHandler

        Public Event getMemberCompleted As getMemberCompletedEventHandler

        Public Event externalTransferInHoldingsCompleted As externalTransferInHoldingsCompletedEventHandler

        Public Event getAccountCompleted As getAccountCompletedEventHandler

        ''' <summary>
        ''' Raised for placeFolioOrderAsync calls only. The blocking placeFolioOrder returns its
        ''' result directly and raises no event.
        ''' </summary>
        Public Event placeFolioOrderCompleted As placeFolioOrderCompletedEventHandler

        Public Event newFolioCompleted As newFolioCompletedEventHandler

        Public Event depositCashCompleted As depositCashCompletedEventHandler

        Public Event getFolioOrderStatusCompleted As getFolioOrderStatusCompletedEventHandler

        Public Event newAccountCompleted As newAccountCompletedEventHandler

        Public Event cancelFolioOrderCompleted As cancelFolioOrderCompletedEventHandler

        ''' <summary>
        ''' Last of the thirteen events. Each one pairs with the callback field of the same
        ''' operation declared above.
        ''' </summary>
        Public Event getFolioCompleted As getFolioCompletedEventHandler

        ''' <summary>
        ''' Bare parameter style sends the request object itself as the body element, so the element
        ''' names and namespaces in the attributes must match the service schema exactly. The empty
        ''' string sends an empty SOAPAction.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)> _
        Public Function getModel(<System.Xml.Serialization.XmlArrayAttribute([Namespace]:="http://foliofn.com/ws"), _
         System.Xml.Serialization.XmlArrayItemAttribute("modelNumber", DataType:="token", IsNullable:=false)> ByVal getModelRequest() As String) As <System.Xml.Serialization.XmlArrayAttribute("getModelResponse", [Namespace]:="http://foliofn.com/ws"), _
         System.Xml.Serialization.XmlArrayItemAttribute("model", IsNullable:=false)> modelType()
            ' Invoke returns the deserialized body parts in order. With a bare single response,
            ' element 0 holds the whole result, and SOAP faults surface as exceptions from this
            ' call.
            Dim results() As Object = Me.Invoke("getModel", New Object() {getModelRequest})
            ' If element 0 is Nothing, CType yields Nothing. A caller must then handle an absent
            ' array as well as an empty one.
            Return CType(results(0),modelType())
        End Function

        Public Overloads Sub getModelAsync(ByVal getModelRequest() As String)
            ' Passes Nothing as the state. By the rule on the next overload, such calls cannot be
            ' picked out by CancelAsync, and several may be pending at once without being
            ' rejected.
            Me.getModelAsync(getModelRequest, Nothing)
        End Sub

        ''' <summary>
        ''' Passing a userState makes this call cancellable through CancelAsync. Two calls still
        ''' pending with the same non-null userState are rejected by the base class, so each
        ''' concurrent call needs its own state object.
        ''' </summary>
        Public Overloads Sub getModelAsync(ByVal getModelRequest() As String, ByVal userState As Object)
            ' The callback delegate is created once and then reused for every later call on this
            ' instance.
            If (Me.getModelOperationCompleted Is Nothing) Then
                ' The delegate is bound to this instance, so completions of every getModel call
                ' made on it arrive in OngetModelOperationCompleted.
                Me.getModelOperationCompleted = AddressOf Me.OngetModelOperationCompleted
            End If
            ' The base class captures the current synchronization context here. When the call
            ' starts on a Windows Forms thread, the Completed event is raised on that thread.
            Me.InvokeAsync("getModel", New Object() {getModelRequest}, Me.getModelOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Runs when the call finishes, whether it succeeds, fails or is cancelled. The failure or
        ''' cancellation is carried in the event arguments and is not thrown here.
        ''' </summary>
        Private Sub OngetModelOperationCompleted(ByVal arg As Object)
            ' getModelCompletedEvent is the hidden field behind the event. When no handler is
            ' attached, the results, including any error, are dropped without notice.
            If (Not (Me.getModelCompletedEvent) Is Nothing) Then
                ' The base class always passes InvokeCompletedEventArgs to this callback, so the
                ' cast holds.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers run synchronously inside this callback, on whichever thread the base
                ' class used to deliver it. A slow handler holds up that thread.
                RaiseEvent getModelCompleted(Me, New getModelCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' This operation, like externalTransferInHoldings, depositCash and newAccount, uses the
        ''' ws-test namespace rather than ws. Moving it to the other namespace would produce a body
        ''' element the service does not match.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)> _
        Public Function newMember(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://foliofn.com/ws-test")> ByVal newMemberRequest As newMemberRequest) As <System.Xml.Serialization.XmlElementAttribute("newMemberResponse", [Namespace]:="http://foliofn.com/ws-test")> newMemberResponse
            ' newMember returns the created member's response directly. Faults are thrown, not
            ' returned.
            Dim results() As Object = Me.Invoke("newMember", New Object() {newMemberRequest})
            ' The return attribute names the same namespace as the parameter. The request and
            ' response elements must move together if that namespace ever changes.
            Return CType(results(0),newMemberResponse)
        End Function

        Public Overloads Sub newMemberAsync(ByVal newMemberRequest As newMemberRequest)
            Me.newMemberAsync(newMemberRequest, Nothing)
        End Sub

        Public Overloads Sub newMemberAsync(ByVal newMemberRequest As newMemberRequest, ByVal userState As Object)
            If (Me.newMemberOperationCompleted Is Nothing) Then
                ' Same lazy, once-per-instance creation as in getModelAsync.
                Me.newMemberOperationCompleted = AddressOf Me.OnnewMemberOperationCompleted
            End If
            ' The userState goes to the base class unchanged, under the same uniqueness rule as
            ' getModelAsync's state.
            Me.InvokeAsync("newMember", New Object() {newMemberRequest}, Me.newMemberOperationCompleted, userState)
        End Sub

        Private Sub OnnewMemberOperationCompleted(ByVal arg As Object)
            ' newMemberCompletedEvent is Nothing until a handler is added, so an unobserved call
            ' ends here silently.
            If (Not (Me.newMemberCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent newMemberCompleted(Me, New newMemberCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Same binding as every operation here: empty SOAPAction, literal use, bare parameters.
        ''' Only the element names and the namespace differ between operations.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)> _
        Public Function modifyModelWeights(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://foliofn.com/ws")> ByVal modifyModelWeightsRequest As modifyModelWeightsRequest) As <System.Xml.Serialization.XmlElementAttribute("modifyModelWeightsResponse", [Namespace]:="http://foliofn.com/ws")> modifyModelWeightsResponse
            ' Weight changes are sent as one request object, so the model is updated in a single
            ' call.
            Dim results() As Object = Me.Invoke("modifyModelWeights", New Object() {modifyModelWeightsRequest})
            ' A body part of any other runtime type makes CType throw InvalidCastException here
            ' rather than return a partial result.
            Return CType(results(0),modifyModelWeightsResponse)
        End Function

        Public Overloads Sub modifyModelWeightsAsync(ByVal modifyModelWeightsRequest As modifyModelWeightsRequest)
            Me.modifyModelWeightsAsync(modifyModelWeightsRequest, Nothing)
        End Sub

        Public Overloads Sub modifyModelWeightsAsync(ByVal modifyModelWeightsRequest As modifyModelWeightsRequest, ByVal userState As Object)
            If (Me.modifyModelWeightsOperationCompleted Is Nothing) Then
                Me.modifyModelWeightsOperationCompleted = AddressOf Me.OnmodifyModelWeightsOperationCompleted
            End If
            Me.InvokeAsync("modifyModelWeights", New Object() {modifyModelWeightsRequest}, Me.modifyModelWeightsOperationCompleted, userState)
        End Sub

        Private Sub OnmodifyModelWeightsOperationCompleted(ByVal arg As Object)
            If (Not (Me.modifyModelWeightsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent modifyModelWeightsCompleted(Me, New modifyModelWeightsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Uses the ws namespace for both request and response elements.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)> _
        Public Function getMember(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://foliofn.com/ws")> ByVal getMemberRequest As getMemberRequest) As <System.Xml.Serialization.XmlElementAttribute("getMemberResponse", [Namespace]:="http://foliofn.com/ws")> getMemberResponse
            Dim results() As Object = Me.Invoke("getMember", New Object() {getMemberRequest})
            ' Returns the deserialized response object. No field of it is checked here.
            Return CType(results(0),getMemberResponse)
        End Function

        Public Overloads Sub getMemberAsync(ByVal getMemberRequest As getMemberRequest)
            Me.getMemberAsync(getMemberRequest, Nothing)
        End Sub

        Public Overloads Sub getMemberAsync(ByVal getMemberRequest As getMemberRequest, ByVal userState As Object)
            If (Me.getMemberOperationCompleted Is Nothing) Then
                Me.getMemberOperationCompleted = AddressOf Me.OngetMemberOperationCompleted
            End If
            Me.InvokeAsync("getMember", New Object() {getMemberRequest}, Me.getMemberOperationCompleted, userState)
        End Sub

        Private Sub OngetMemberOperationCompleted(ByVal arg As Object)
            If (Not (Me.getMemberCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getMemberCompleted(Me, New getMemberCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)> _
        Public Function externalTransferInHoldings(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://foliofn.com/ws-test")> ByVal externalTransferInHoldingsRequest As externalTransferInHoldingsRequest) As <System.Xml.Serialization.XmlElementAttribute("externalTransferInHoldingsResponse", [Namespace]:="http://foliofn.com/ws-test")> externalTransferInHoldingsResponse
            ' The operation name passed to Invoke must equal this method's own name. The base
            ' class finds the method's SOAP attributes by that name, so renaming the method alone
            ' breaks the call.
            Dim results() As Object = Me.Invoke("externalTransferInHoldings", New Object() {externalTransferInHoldingsRequest})
            Return CType(results(0),externalTransferInHoldingsResponse)
        End Function

        Public Overloads Sub externalTransferInHoldingsAsync(ByVal externalTransferInHoldingsRequest As externalTransferInHoldingsRequest)
            Me.externalTransferInHoldingsAsync(externalTransferInHoldingsRequest, Nothing)
        End Sub

        Public Overloads Sub externalTransferInHoldingsAsync(ByVal externalTransferInHoldingsRequest As externalTransferInHoldingsRequest, ByVal userState As Object)
            If (Me.externalTransferInHoldingsOperationCompleted Is Nothing) Then
                Me.externalTransferInHoldingsOperationCompleted = AddressOf Me.OnexternalTransferInHoldingsOperationCompleted
            End If
            ' InvokeAsync finds the synchronous method's metadata by the same name. The
            ' asynchronous call therefore sends the same envelope as externalTransferInHoldings.
            Me.InvokeAsync("externalTransferInHoldings", New Object() {externalTransferInHoldingsRequest}, Me.externalTransferInHoldingsOperationCompleted, userState)
        End Sub

        Private Sub OnexternalTransferInHoldingsOperationCompleted(ByVal arg As Object)
            If (Not (Me.externalTransferInHoldingsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent externalTransferInHoldingsCompleted(Me, New externalTransferInHoldingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)> _
        Public Function getAccount(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://foliofn.com/ws")> ByVal getAccountRequest As getAccountRequest) As <System.Xml.Serialization.XmlElementAttribute("getAccountResponse", [Namespace]:="http://foliofn.com/ws")> getAccountResponse
            Dim results() As Object = Me.Invoke("getAccount", New Object() {getAccountRequest})
            ' Element 0 is the whole getAccountResponse, as with every operation here that has a
            ' single bare response.
            Return CType(results(0),getAccountResponse)
        End Function

        Public Overloads Sub getAccountAsync(ByVal getAccountRequest As getAccountRequest)
            Me.getAccountAsync(getAccountRequest, Nothing)
        End Sub

        Public Overloads Sub getAccountAsync(ByVal getAccountRequest As getAccountRequest, ByVal userState As Object)
            If (Me.getAccountOperationCompleted Is Nothing) Then
                Me.getAccountOperationCompleted = AddressOf Me.OngetAccountOperationCompleted
            End If
            ' Several getAccount calls may be pending on this instance at once, provided each
            ' non-null userState differs.
            Me.InvokeAsync("getAccount", New Object() {getAccountRequest}, Me.getAccountOperationCompleted, userState)
        End Sub

        Private Sub OngetAccountOperationCompleted(ByVal arg As Object)
            If (Not (Me.getAccountCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getAccountCompleted(Me, New getAccountCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)> _
        Public Function placeFolioOrder(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://foliofn.com/ws")> ByVal placeFolioOrderRequest As placeFolioOrderRequest) As <System.Xml.Serialization.XmlElementAttribute("placeFolioOrderResponse", [Namespace]:="http://foliofn.com/ws")> placeFolioOrderResponse
            ' A fault thrown here may arrive after the service has already received the request.
            ' Check the order status before placing the order again.
            Dim results() As Object = Me.Invoke("placeFolioOrder", New Object() {placeFolioOrderRequest})
            ' A throw here gives the caller no response object at all, so any order details must
            ' come from a later status request.
            Return CType(results(0),placeFolioOrderResponse)
        End Function

        Public Overloads Sub placeFolioOrderAsync(ByVal placeFolioOrderRequest As placeFolioOrderRequest)
            Me.placeFolioOrderAsync(placeFolioOrderRequest, Nothing)
        End Sub

        Public Overloads Sub placeFolioOrderAsync(ByVal placeFolioOrderRequest As placeFolioOrderRequest, ByVal userState As Object)
            If (Me.placeFolioOrderOperationCompleted Is Nothing) Then
                Me.placeFolioOrderOperationCompleted = AddressOf Me.OnplaceFolioOrderOperationCompleted
            End If
            ' The caution on the blocking call applies here too. An Error in the completed event's
            ' arguments does not show that the service never received the order.
            Me.InvokeAsync("placeFolioOrder", New Object() {placeFolioOrderRequest}, Me.placeFolioOrderOperationCompleted, userState)
        End Sub

        Private Sub OnplaceFolioOrderOperationCompleted(ByVal arg As Object)
            If (Not (Me.placeFolioOrderCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled reach the handler through the event arguments, as in every
                ' other completion method here.
                RaiseEvent placeFolioOrderCompleted(Me, New placeFolioOrderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)> _
        Public Function newFolio(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://foliofn.com/ws")> ByVal newFolioRequest As newFolioRequest) As <System.Xml.Serialization.XmlElementAttribute("newFolioResponse", [Namespace]:="http://foliofn.com/ws")> newFolioResponse
            Dim results() As Object = Me.Invoke("newFolio", New Object() {newFolioRequest})
            ' Returns the newFolioResponse from element 0 as received.
            Return CType(results(0),newFolioResponse)
        End Function

        Public Overloads Sub newFolioAsync(ByVal newFolioRequest As newFolioRequest)
            Me.newFolioAsync(newFolioRequest, Nothing)
        End Sub

        Public Overloads Sub newFolioAsync(ByVal newFolioRequest As newFolioRequest, ByVal userState As Object)
            If (Me.newFolioOperationCompleted Is Nothing) Then
                Me.newFolioOperationCompleted = AddressOf Me.OnnewFolioOperationCompleted
            End If
            ' Completion arrives through newFolioCompleted, on the thread chosen as described in
            ' getModelAsync.
            Me.InvokeAsync("newFolio", New Object() {newFolioRequest}, Me.newFolioOperationCompleted, userState)
        End Sub

        Private Sub OnnewFolioOperationCompleted(ByVal arg As Object)
            If (Not (Me.newFolioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent newFolioCompleted(Me, New newFolioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)> _
        Public Function depositCash(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://foliofn.com/ws-test")> ByVal depositCashRequest As depositCashRequest) As <System.Xml.Serialization.XmlElementAttribute("depositCashResponse", [Namespace]:="http://foliofn.com/ws-test")> depositCashResponse
            Dim results() As Object = Me.Invoke("depositCash", New Object() {depositCashRequest})
            ' Element 0 is cast to depositCashResponse. Its element lives in the ws-test namespace
            ' named on the return attribute.
            Return CType(results(0),depositCashResponse)
        End Function

        Public Overloads Sub depositCashAsync(ByVal depositCashRequest As depositCashRequest)
            Me.depositCashAsync(depositCashRequest, Nothing)
        End Sub

        Public Overloads Sub depositCashAsync(ByVal depositCashRequest As depositCashRequest, ByVal userState As Object)
            If (Me.depositCashOperationCompleted Is Nothing) Then
                Me.depositCashOperationCompleted = AddressOf Me.OndepositCashOperationCompleted
            End If
            Me.InvokeAsync("depositCash", New Object() {depositCashRequest}, Me.depositCashOperationCompleted, userState)
        End Sub

        Private Sub OndepositCashOperationCompleted(ByVal arg As Object)
            If (Not (Me.depositCashCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent depositCashCompleted(Me, New depositCashCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)> _
        Public Function getFolioOrderStatus(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://foliofn.com/ws")> ByVal getFolioOrderStatusRequest As getFolioOrderStatusRequest) As <System.Xml.Serialization.XmlElementAttribute("getFolioOrderStatusResponse", [Namespace]:="http://foliofn.com/ws")> getFolioOrderStatusResponse
            ' A single status request per call. Nothing here links it to an earlier
            ' placeFolioOrder call; the request object carries whatever identifies the order.
            Dim results() As Object = Me.Invoke("getFolioOrderStatus", New Object() {getFolioOrderStatusRequest})
            Return CType(results(0),getFolioOrderStatusResponse)
        End Function

        Public Overloads Sub getFolioOrderStatusAsync(ByVal getFolioOrderStatusRequest As getFolioOrderStatusRequest)
            Me.getFolioOrderStatusAsync(getFolioOrderStatusRequest, Nothing)
        End Sub

        Public Overloads Sub getFolioOrderStatusAsync(ByVal getFolioOrderStatusRequest As getFolioOrderStatusRequest, ByVal userState As Object)
            If (Me.getFolioOrderStatusOperationCompleted Is Nothing) Then
                Me.getFolioOrderStatusOperationCompleted = AddressOf Me.OngetFolioOrderStatusOperationCompleted
            End If
            ' Same pattern as getModelAsync: lazy callback, then InvokeAsync with the request
            ' wrapped in a one-element array.
            Me.InvokeAsync("getFolioOrderStatus", New Object() {getFolioOrderStatusRequest}, Me.getFolioOrderStatusOperationCompleted, userState)
        End Sub

        Private Sub OngetFolioOrderStatusOperationCompleted(ByVal arg As Object)
            If (Not (Me.getFolioOrderStatusCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getFolioOrderStatusCompleted(Me, New getFolioOrderStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)> _
        Public Function newAccount(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://foliofn.com/ws-test")> ByVal newAccountRequest As newAccountRequest) As <System.Xml.Serialization.XmlElementAttribute("newAccountResponse", [Namespace]:="http://foliofn.com/ws-test")> newAccountResponse
            Dim results() As Object = Me.Invoke("newAccount", New Object() {newAccountRequest})
            ' Returns the newAccountResponse from element 0. Faults surface as exceptions from
            ' Invoke, as in the other blocking calls.
            Return CType(results(0),newAccountResponse)
        End Function

        Public Overloads Sub newAccountAsync(ByVal newAccountRequest As newAccountRequest)
            Me.newAccountAsync(newAccountRequest, Nothing)
        End Sub

        Public Overloads Sub newAccountAsync(ByVal newAccountRequest As newAccountRequest, ByVal userState As Object)
            If (Me.newAccountOperationCompleted Is Nothing) Then
                Me.newAccountOperationCompleted = AddressOf Me.OnnewAccountOperationCompleted
            End If
            Me.InvokeAsync("newAccount", New Object() {newAccountRequest}, Me.newAccountOperationCompleted, userState)
        End Sub

        Private Sub OnnewAccountOperationCompleted(ByVal arg As Object)
            If (Not (Me.newAccountCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent newAccountCompleted(Me, New newAccountCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)> _
        Public Function cancelFolioOrder(<System.Xml.Serialization.XmlElementAttribute([Namespace]:="http://foliofn.com/ws")> ByVal cancelFolioOrderRequest As cancelFolioOrderRequest) As <System.Xml.Serialization.XmlElementAttribute("cancelFolioOrderResponse", [Namespace]:="http://foliofn.com/ws")> cancelFolioOrderResponse
            ' Cancelling goes through a separate request. Its response describes the outcome for
            ' the named order.
            Dim results() As Object = Me.Invoke("cancelFolioOrder", New Object() {cancelFolioOrderRequest})
            ' The result is the service's response object. A fault on cancellation is thrown, just
            ' as on placement.
            Return CType(results(0),cancelFolioOrderResponse)
        End Function

        Public Overloads Sub cancelFolioOrderAsync(ByVal cancelFolioOrderRequest As cancelFolioOrderRequest)
            Me.cancelFolioOrderAsync(cancelFolioOrderRequest, Nothing)
        End Sub

        Public Overloads Sub cancelFolioOrderAsync(ByVal cancelFolioOrderRequest As cancelFolioOrderRequest, ByVal userState As Object)
            If (Me.cancelFolioOrderOperationCompleted Is Nothing) Then
                Me.cancelFolioOrderOperationCompleted = AddressOf Me.OncancelFolioOrderOperationCompleted
            End If
            ' A cancelFolioOrderAsync call can itself be cancelled through CancelAsync only when
            ' it was given its own userState.
            Me.InvokeAsync("cancelFolioOrder", New Object() {cancelFolioOrderRequest}, Me.cancelFolioOrderOperationCompleted, userState)
        End Sub

        Private Sub OncancelFolioOrderOperationCompleted(ByVal arg As Object)
            If (Not (Me.cancelFolioOrderCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent cancelFolioOrderCompleted(Me, New cancelFolioOrderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)> _
        Public Function getFolio(<System.Xml.Serialization.XmlArrayAttribute([Namespace]:="http://foliofn.com/ws"), _
         System.Xml.Serialization.XmlArrayItemAttribute("folioNumber", DataType:="token", IsNullable:=false)> ByVal getFolioRequest() As String) As <System.Xml.Serialization.XmlArrayAttribute("getFolioResponse", [Namespace]:="http://foliofn.com/ws"), _
         System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)> folio()
            ' The single body part is the folio array, cast straight to folio().
            Dim results() As Object = Me.Invoke("getFolio", New Object() {getFolioRequest})
            ' Same shape as getModel: an array of numbers sent as token items inside an array
            ' element in the ws namespace, and an array coming back.
            Return CType(results(0),folio())
        End Function

        Public Overloads Sub getFolioAsync(ByVal getFolioRequest() As String)
            Me.getFolioAsync(getFolioRequest, Nothing)
        End Sub

        Public Overloads Sub getFolioAsync(ByVal getFolioRequest() As String, ByVal userState As Object)
            If (Me.getFolioOperationCompleted Is Nothing) Then
                Me.getFolioOperationCompleted = AddressOf Me.OngetFolioOperationCompleted
            End If
            ' The string array is wrapped as the single element of the argument array. Passing it
            ' unwrapped would spread its items as separate parameters.
            Me.InvokeAsync("getFolio", New Object() {getFolioRequest}, Me.getFolioOperationCompleted, userState)
        End Sub

        Private Sub OngetFolioOperationCompleted(ByVal arg As Object)
            If (Not (Me.getFolioCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The last of the thirteen completion methods. All of them follow this same
                ' check-cast-raise sequence.
                RaiseEvent getFolioCompleted(Me, New getFolioCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Cancels only the pending call that was started with this same userState. That call's
        ''' Completed event then reports Cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Only forwards to the base method. Calling through a base-class reference therefore
            ' has the same effect, even though this is Shadows.
            MyBase.CancelAsync(userState)
        End Sub

        ''' <summary>
        ''' True only for an absolute URI whose host is localhost, in any letter case, on a port of
        ''' 1024 or above. A loopback IP address does not match the host test, so it counts as not
        ''' local.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Tested before parsing, so an unset address counts as not local and never reaches the
            ' Uri constructor.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed address throws UriFormatException here, so assigning such a
            ' Url fails before the base address changes.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Uri.Port falls back to the scheme's default port when none is written. Example: http
            ' on localhost without a port gives 80, so the result is False. The same host with
            ' port 8080 passes both tests and gives True.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' Any other host, or a port below 1024, ends here with False.
            Return false
        End Function
    End Class

End Namespace
