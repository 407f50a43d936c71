Option Strict Off
Option Explicit On

Namespace OTWebService

    ''' <summary>
    ''' Client proxy of the program's web service (binding OTWebServiceSoap, document/literal,
    ''' wrapped) in the form a web reference generates: a blocking call and a Begin/End pair for
    ''' each operation, the site key last. The caller sets Url.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Web.Services.WebServiceBindingAttribute(Name:="OTWebServiceSoap", [Namespace]:="http://tempuri.org/")> _
    Public Class OTWebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol


        ''' <summary>
        ''' Wraps each operation of the SOAP service in three members. A blocking method sends the
        ''' request through Invoke and waits for the reply. A Begin/End pair sends the same request
        ''' through BeginInvoke and reads the reply through EndInvoke. Arguments go out as an object
        ''' array in parameter order, and replies come back as an object array with the return value
        ''' in slot 0, followed by each ByRef parameter in declaration order. Only the blocking
        ''' methods carry the SOAP attribute, and BeginInvoke looks an operation up by its name
        ''' string, so each Begin/End pair depends on its blocking twin keeping that exact name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DoSubscriptionCheck", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function DoSubscriptionCheck(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal sCDKey As String, ByVal sSiteKey As String) As Boolean
            ' Invoke blocks until the reply arrives. A SOAP fault from the service is thrown as a
            ' SoapException, and a transport failure as a WebException, so the cast below runs
            ' only on a successful reply. Because the binding is document/literal wrapped, each
            ' parameter name becomes an XML element name in the request body, so renaming a
            ' parameter here changes what the service receives.
            Dim results() As Object = Me.Invoke("DoSubscriptionCheck", New Object() {sNirvanaID, sNirvanaPW, sCDKey, sSiteKey})
            ' results(0) holds the deserialized return element, and CType converts it to the
            ' declared Boolean.
            Return CType(results(0), Boolean)
        End Function

        ''' <summary>
        ''' Sends the same four arguments without waiting. callback runs when the call completes,
        ''' and asyncState is handed back on the IAsyncResult for the caller's own bookkeeping. The
        ''' name string must match the blocking method exactly, because the SOAP action and
        ''' namespaces are read from that method's attribute.
        ''' </summary>
        Public Function BeginDoSubscriptionCheck(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal sCDKey As String, ByVal sSiteKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DoSubscriptionCheck", New Object() {sNirvanaID, sNirvanaPW, sCDKey, sSiteKey}, callback, asyncState)
        End Function

        ''' <summary>
        ''' Must receive the IAsyncResult returned by BeginDoSubscriptionCheck. EndInvoke waits if
        ''' the call has not finished and rethrows any fault or transport error here, not in the
        ''' Begin call.
        ''' </summary>
        Public Function EndDoSubscriptionCheck(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), Boolean)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HasBrokerageAgreement", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function HasBrokerageAgreement(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal sSiteKey As String) As Boolean
            ' The same credential pair as DoSubscriptionCheck is sent without a CD key, and the
            ' reply carries only the Boolean in results(0).
            Dim results() As Object = Me.Invoke("HasBrokerageAgreement", New Object() {sNirvanaID, sNirvanaPW, sSiteKey})
            Return CType(results(0), Boolean)
        End Function

        Public Function BeginHasBrokerageAgreement(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal sSiteKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The argument array must list values in the blocking method's parameter order, since
            ' serialization follows that method's parameter list.
            Return Me.BeginInvoke("HasBrokerageAgreement", New Object() {sNirvanaID, sNirvanaPW, sSiteKey}, callback, asyncState)
        End Function

        Public Function EndHasBrokerageAgreement(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' The reply has no out values, so only slot 0 is read.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), Boolean)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HasOmniPilotAgreement", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function HasOmniPilotAgreement(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal sSiteKey As String) As Boolean
            ' Same request shape as HasBrokerageAgreement, with only the operation name and SOAP
            ' action differing.
            Dim results() As Object = Me.Invoke("HasOmniPilotAgreement", New Object() {sNirvanaID, sNirvanaPW, sSiteKey})
            Return CType(results(0), Boolean)
        End Function

        Public Function BeginHasOmniPilotAgreement(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal sSiteKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the request and returns at once; the answer is read only through
            ' EndHasOmniPilotAgreement.
            Return Me.BeginInvoke("HasOmniPilotAgreement", New Object() {sNirvanaID, sNirvanaPW, sSiteKey}, callback, asyncState)
        End Function

        Public Function EndHasOmniPilotAgreement(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' The returned array has one element for a method with no ByRef parameters, so index 0
            ' is the only valid slot.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), Boolean)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SetDataFeed", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function SetDataFeed(ByVal nCustNum As Integer, ByVal sData1 As String, ByVal sData2 As String, ByVal sSiteKey As String) As Boolean
            ' nCustNum is boxed into the object array and serialized as an integer element. The
            ' two data strings are sent as given, so Nothing for either is serialized by the XML
            ' serializer's rules rather than checked here.
            Dim results() As Object = Me.Invoke("SetDataFeed", New Object() {nCustNum, sData1, sData2, sSiteKey})
            Return CType(results(0), Boolean)
        End Function

        Public Function BeginSetDataFeed(ByVal nCustNum As Integer, ByVal sData1 As String, ByVal sData2 As String, ByVal sSiteKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same four values in the same order as the blocking SetDataFeed.
            Return Me.BeginInvoke("SetDataFeed", New Object() {nCustNum, sData1, sData2, sSiteKey}, callback, asyncState)
        End Function

        Public Function EndSetDataFeed(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' The Boolean reply is read only after EndInvoke completes the call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), Boolean)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LoginUser", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function LoginUser(ByVal sProvider As String, ByVal sUserId As String, ByVal sServiceType As String, ByVal sProduct As String, ByVal sProductVersion As String, ByVal sAPIVersion As String, ByVal sOSVersion As String, ByVal sComputerId As String, ByVal sStreamServer As String, ByVal sHistoryServer As String, ByVal sCompositeServer As String, ByVal sMisc As String, ByVal sSiteKey As String) As Date
            ' Thirteen strings are sent in declaration order, ending with the site key. The
            ' reply's return element is a date and time, which results(0) holds as a Date, the
            ' same type LogoutUser takes for dLoginDate.
            Dim results() As Object = Me.Invoke("LoginUser", New Object() {sProvider, sUserId, sServiceType, sProduct, sProductVersion, sAPIVersion, sOSVersion, sComputerId, sStreamServer, sHistoryServer, sCompositeServer, sMisc, sSiteKey})
            Return CType(results(0), Date)
        End Function

        Public Function BeginLoginUser(ByVal sProvider As String, ByVal sUserId As String, ByVal sServiceType As String, ByVal sProduct As String, ByVal sProductVersion As String, ByVal sAPIVersion As String, ByVal sOSVersion As String, ByVal sComputerId As String, ByVal sStreamServer As String, ByVal sHistoryServer As String, ByVal sCompositeServer As String, ByVal sMisc As String, ByVal sSiteKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same thirteen values; getting the order wrong would send each value under the wrong
            ' element name without any compile-time error, since all are strings.
            Return Me.BeginInvoke("LoginUser", New Object() {sProvider, sUserId, sServiceType, sProduct, sProductVersion, sAPIVersion, sOSVersion, sComputerId, sStreamServer, sHistoryServer, sCompositeServer, sMisc, sSiteKey}, callback, asyncState)
        End Function

        Public Function EndLoginUser(ByVal asyncResult As System.IAsyncResult) As Date
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Converts slot 0 to Date exactly as the blocking LoginUser does.
            Return CType(results(0), Date)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/LogoutUser", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Sub LogoutUser(ByVal sProvider As String, ByVal sUserId As String, ByVal dLoginDate As Date, ByVal nNumSymbols As Integer, ByVal anSymbolTypes As Short(), ByVal anPeriodicities As Short(), ByVal anCompressions As Short(), ByVal sSiteKey As String)
            ' LogoutUser returns nothing, so the results array is not read. Invoke still waits for
            ' the reply, so a fault still throws. nNumSymbols is sent as given, independent of the
            ' lengths of the three Short arrays.
            Dim results() As Object = Me.Invoke("LogoutUser", New Object() {sProvider, sUserId, dLoginDate, nNumSymbols, anSymbolTypes, anPeriodicities, anCompressions, sSiteKey})
        End Sub

        Public Function BeginLogoutUser(ByVal sProvider As String, ByVal sUserId As String, ByVal dLoginDate As Date, ByVal nNumSymbols As Integer, ByVal anSymbolTypes As Short(), ByVal anPeriodicities As Short(), ByVal anCompressions As Short(), ByVal sSiteKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The three Short arrays are serialized as repeated elements, element by element, in
            ' the order they hold.
            Return Me.BeginInvoke("LogoutUser", New Object() {sProvider, sUserId, dLoginDate, nNumSymbols, anSymbolTypes, anPeriodicities, anCompressions, sSiteKey}, callback, asyncState)
        End Function

        Public Sub EndLogoutUser(ByVal asyncResult As System.IAsyncResult)
            ' EndInvoke is still needed to finish the call and surface any error, even though no
            ' value comes back.
            Dim results() As Object = Me.EndInvoke(asyncResult)
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetOmniDataSettings", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetOmniDataSettings(ByRef sNames As String(), ByRef sValues As String(), ByVal sSiteKey As String) As Integer
            ' sNames and sValues are ByRef, so whatever arrays the caller passes are sent in the
            ' request and then replaced by the arrays from the reply. The Integer return value
            ' stays in slot 0.
            Dim results() As Object = Me.Invoke("GetOmniDataSettings", New Object() {sNames, sValues, sSiteKey})
            ' Slot 1 maps to the first ByRef parameter and slot 2 to the second; swapping these
            ' two casts would not fail, because both slots hold String arrays, but names and
            ' values would trade places.
            sNames = CType(results(1), String())
            sValues = CType(results(2), String())
            Return CType(results(0), Integer)
        End Function

        ''' <summary>
        ''' Here the arrays are ByVal. They are still sent, but the returned arrays reach the caller
        ''' only through EndGetOmniDataSettings.
        ''' </summary>
        Public Function BeginGetOmniDataSettings(ByVal sNames As String(), ByVal sValues As String(), ByVal sSiteKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetOmniDataSettings", New Object() {sNames, sValues, sSiteKey}, callback, asyncState)
        End Function

        ''' <summary>
        ''' Fills sNames and sValues from the reply and returns the Integer, using the same slot
        ''' layout as the blocking call.
        ''' </summary>
        Public Function EndGetOmniDataSettings(ByVal asyncResult As System.IAsyncResult, ByRef sNames As String(), ByRef sValues As String()) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            sNames = CType(results(1), String())
            sValues = CType(results(2), String())
            Return CType(results(0), Integer)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetOmniDataCorrections", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetOmniDataCorrections(ByVal dSinceDate As Date, ByRef dMostRecentPostedDate As Date, ByRef sSymbol As String(), ByRef sExchange As String(), ByRef nSymbolType As Short(), ByRef sCountry As String(), ByRef nPeriodicity As Short(), ByRef dDate As Date(), ByVal sSiteKey As String) As Integer
            ' Nine arguments are sent. Seven are ByRef and come back in results(1) through
            ' results(7) in declaration order, while dSinceDate and sSiteKey are ByVal and are not
            ' returned. For example, with a reply {count, postedDate, symbols, exchanges, types,
            ' countries, periodicities, dates}, dMostRecentPostedDate takes slot 1 and dDate takes
            ' slot 7.
            Dim results() As Object = Me.Invoke("GetOmniDataCorrections", New Object() {dSinceDate, dMostRecentPostedDate, sSymbol, sExchange, nSymbolType, sCountry, nPeriodicity, dDate, sSiteKey})
            ' A Date is a value type, so this assignment replaces the caller's variable, not an
            ' object it shares.
            dMostRecentPostedDate = CType(results(1), Date)
            sSymbol = CType(results(2), String())
            sExchange = CType(results(3), String())
            ' Slots 4 and 6 both hold Short arrays; the cast alone cannot catch a mix-up between
            ' nSymbolType and nPeriodicity.
            nSymbolType = CType(results(4), Short())
            sCountry = CType(results(5), String())
            nPeriodicity = CType(results(6), Short())
            dDate = CType(results(7), Date())
            ' The Integer return value is read last, but it sits first in the array, ahead of all
            ' the ByRef values.
            Return CType(results(0), Integer)
        End Function

        Public Function BeginGetOmniDataCorrections(ByVal dSinceDate As Date, ByVal dMostRecentPostedDate As Date, ByVal sSymbol As String(), ByVal sExchange As String(), ByVal nSymbolType As Short(), ByVal sCountry As String(), ByVal nPeriodicity As Short(), ByVal dDate As Date(), ByVal sSiteKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The Begin form still sends dMostRecentPostedDate and the six arrays as request
            ' elements, because the operation treats them as in/out.
            Return Me.BeginInvoke("GetOmniDataCorrections", New Object() {dSinceDate, dMostRecentPostedDate, sSymbol, sExchange, nSymbolType, sCountry, nPeriodicity, dDate, sSiteKey}, callback, asyncState)
        End Function

        Public Function EndGetOmniDataCorrections(ByVal asyncResult As System.IAsyncResult, ByRef dMostRecentPostedDate As Date, ByRef sSymbol As String(), ByRef sExchange As String(), ByRef nSymbolType As Short(), ByRef sCountry As String(), ByRef nPeriodicity As Short(), ByRef dDate As Date()) As Integer
            ' Completes the asynchronous call; the slot layout below must stay identical to the
            ' blocking GetOmniDataCorrections.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            dMostRecentPostedDate = CType(results(1), Date)
            sSymbol = CType(results(2), String())
            sExchange = CType(results(3), String())
            nSymbolType = CType(results(4), Short())
            sCountry = CType(results(5), String())
            nPeriodicity = CType(results(6), Short())
            ' dDate is the last ByRef parameter and so occupies the highest slot; sSiteKey has no
            ' slot because it is ByVal.
            dDate = CType(results(7), Date())
            Return CType(results(0), Integer)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SetTradeType", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function SetTradeType(ByVal nCustNum As Integer, ByVal bAutomatic As Boolean, ByVal sSiteKey As String) As Boolean
            ' bAutomatic is boxed and serialized as a boolean element between the customer number
            ' and the site key.
            Dim results() As Object = Me.Invoke("SetTradeType", New Object() {nCustNum, bAutomatic, sSiteKey})
            Return CType(results(0), Boolean)
        End Function

        Public Function BeginSetTradeType(ByVal nCustNum As Integer, ByVal bAutomatic As Boolean, ByVal sSiteKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Three arguments in the blocking method's order; the reply is read in
            ' EndSetTradeType.
            Return Me.BeginInvoke("SetTradeType", New Object() {nCustNum, bAutomatic, sSiteKey}, callback, asyncState)
        End Function

        Public Function EndSetTradeType(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' The reply holds only the Boolean result at index 0.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), Boolean)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SetOrderExecutionByProductEx", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function SetOrderExecutionByProductEx(ByVal dOrderDate As Date, ByVal nCustNum As Integer, ByVal sBroker As String, ByVal sProduct As String, ByVal sAccount As String, ByVal sSiteKey As String) As Boolean
            ' dOrderDate goes first, ahead of the customer number. This order differs from the
            ' other customer-number operations, so callers copying argument lists between methods
            ' must follow each signature.
            Dim results() As Object = Me.Invoke("SetOrderExecutionByProductEx", New Object() {dOrderDate, nCustNum, sBroker, sProduct, sAccount, sSiteKey})
            Return CType(results(0), Boolean)
        End Function

        Public Function BeginSetOrderExecutionByProductEx(ByVal dOrderDate As Date, ByVal nCustNum As Integer, ByVal sBroker As String, ByVal sProduct As String, ByVal sAccount As String, ByVal sSiteKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same six values in the same order as the blocking SetOrderExecutionByProductEx.
            Return Me.BeginInvoke("SetOrderExecutionByProductEx", New Object() {dOrderDate, nCustNum, sBroker, sProduct, sAccount, sSiteKey}, callback, asyncState)
        End Function

        Public Function EndSetOrderExecutionByProductEx(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' Any fault raised by the service for this order call surfaces here as an exception.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), Boolean)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendEmail", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function SendEmail(ByVal nCustNum As Integer, ByVal sFrom As String, ByVal sFromName As String, ByVal sTo As String, ByVal sToName As String, ByVal sSubject As String, ByVal sBody As String, ByVal bHighPriority As Boolean, ByVal sSiteKey As String) As Boolean
            ' Nine arguments are sent. The blocking call holds the caller's thread until the
            ' service replies, which is what the BeginSendEmail form avoids.
            Dim results() As Object = Me.Invoke("SendEmail", New Object() {nCustNum, sFrom, sFromName, sTo, sToName, sSubject, sBody, bHighPriority, sSiteKey})
            Return CType(results(0), Boolean)
        End Function

        Public Function BeginSendEmail(ByVal nCustNum As Integer, ByVal sFrom As String, ByVal sFromName As String, ByVal sTo As String, ByVal sToName As String, ByVal sSubject As String, ByVal sBody As String, ByVal bHighPriority As Boolean, ByVal sSiteKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same nine arguments; bHighPriority is sent as a boolean element just before the site
            ' key.
            Return Me.BeginInvoke("SendEmail", New Object() {nCustNum, sFrom, sFromName, sTo, sToName, sSubject, sBody, bHighPriority, sSiteKey}, callback, asyncState)
        End Function

        Public Function EndSendEmail(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' Returns the service's Boolean from slot 0 once the call is complete.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), Boolean)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetCustInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetCustInfo(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByRef nCustNum As Integer, ByRef sName As String, ByRef asCDKeys As String(), ByVal sSiteKey As String) As Boolean
            ' nCustNum, sName and asCDKeys are ByRef, so their current values travel in the
            ' request and are then overwritten from slots 1 to 3 of the reply. The Boolean in slot
            ' 0 is the method's result.
            Dim results() As Object = Me.Invoke("GetCustInfo", New Object() {sNirvanaID, sNirvanaPW, nCustNum, sName, asCDKeys, sSiteKey})
            ' An Integer slot converted back with CType; this ByRef assignment changes the
            ' caller's variable.
            nCustNum = CType(results(1), Integer)
            sName = CType(results(2), String)
            asCDKeys = CType(results(3), String())
            Return CType(results(0), Boolean)
        End Function

        ''' <summary>
        ''' The would-be out values are passed ByVal here and sent as they are; the caller gets the
        ''' reply's values only from EndGetCustInfo.
        ''' </summary>
        Public Function BeginGetCustInfo(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nCustNum As Integer, ByVal sName As String, ByVal asCDKeys As String(), ByVal sSiteKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetCustInfo", New Object() {sNirvanaID, sNirvanaPW, nCustNum, sName, asCDKeys, sSiteKey}, callback, asyncState)
        End Function

        ''' <summary>
        ''' Assigns the customer number, name and CD keys from the reply using the same slot order
        ''' as the blocking call, then returns the Boolean.
        ''' </summary>
        Public Function EndGetCustInfo(ByVal asyncResult As System.IAsyncResult, ByRef nCustNum As Integer, ByRef sName As String, ByRef asCDKeys As String()) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            nCustNum = CType(results(1), Integer)
            sName = CType(results(2), String)
            asCDKeys = CType(results(3), String())
            Return CType(results(0), Boolean)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetRegList", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function GetRegList(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByRef anItemCodes As Integer(), ByVal sSiteKey As String) As Integer
            ' anItemCodes is ByRef, so the caller's array is sent and then replaced by the array
            ' in slot 1. The Integer result stays in slot 0.
            Dim results() As Object = Me.Invoke("GetRegList", New Object() {sNirvanaID, sNirvanaPW, anItemCodes, sSiteKey})
            anItemCodes = CType(results(1), Integer())
            Return CType(results(0), Integer)
        End Function

        Public Function BeginGetRegList(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal anItemCodes As Integer(), ByVal sSiteKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The array is ByVal in this form; the returned codes come back only through
            ' EndGetRegList.
            Return Me.BeginInvoke("GetRegList", New Object() {sNirvanaID, sNirvanaPW, anItemCodes, sSiteKey}, callback, asyncState)
        End Function

        Public Function EndGetRegList(ByVal asyncResult As System.IAsyncResult, ByRef anItemCodes As Integer()) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Slot 1 holds the returned item codes as an Integer array.
            anItemCodes = CType(results(1), Integer())
            Return CType(results(0), Integer)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/NewMessageCount", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function NewMessageCount(ByVal nCustNum As Integer, ByVal nMessageType As Integer, ByVal sSiteKey As String) As Integer
            ' nMessageType is sent as an integer element; the reply's Integer count is read from
            ' slot 0.
            Dim results() As Object = Me.Invoke("NewMessageCount", New Object() {nCustNum, nMessageType, sSiteKey})
            Return CType(results(0), Integer)
        End Function

        Public Function BeginNewMessageCount(ByVal nCustNum As Integer, ByVal nMessageType As Integer, ByVal sSiteKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Three arguments in the blocking method's order.
            Return Me.BeginInvoke("NewMessageCount", New Object() {nCustNum, nMessageType, sSiteKey}, callback, asyncState)
        End Function

        Public Function EndNewMessageCount(ByVal asyncResult As System.IAsyncResult) As Integer
            ' The count is available only after EndInvoke completes.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), Integer)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SavePosition", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function SavePosition(ByVal nCustNum As Integer, ByVal sBroker As String, ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As Integer, ByVal dEntryDate As Date, ByVal dExitDate As Date, ByVal dEntryPrice As Double, ByVal dExitPrice As Double, ByVal dRealizedPL As Double, ByVal sSiteKey As String) As Boolean
            ' Thirteen arguments are sent in declaration order, including two dates and three
            ' Double values. Reordering two parameters of the same type would not be caught at
            ' compile time and would send each value under the other's element name.
            Dim results() As Object = Me.Invoke("SavePosition", New Object() {nCustNum, sBroker, sAccountName, sSymbol, sCountry, sExchange, nSymbolType, dEntryDate, dExitDate, dEntryPrice, dExitPrice, dRealizedPL, sSiteKey})
            Return CType(results(0), Boolean)
        End Function

        Public Function BeginSavePosition(ByVal nCustNum As Integer, ByVal sBroker As String, ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As Integer, ByVal dEntryDate As Date, ByVal dExitDate As Date, ByVal dEntryPrice As Double, ByVal dExitPrice As Double, ByVal dRealizedPL As Double, ByVal sSiteKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same values in the same order as the blocking SavePosition.
            Return Me.BeginInvoke("SavePosition", New Object() {nCustNum, sBroker, sAccountName, sSymbol, sCountry, sExchange, nSymbolType, dEntryDate, dExitDate, dEntryPrice, dExitPrice, dRealizedPL, sSiteKey}, callback, asyncState)
        End Function

        Public Function EndSavePosition(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' Only the Boolean result comes back; nothing passed in is returned.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), Boolean)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SavePositionTransaction", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function SavePositionTransaction(ByVal nCustNum As Integer, ByVal sBroker As String, ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As Integer, ByVal dEntryDate As Date, ByVal dTransDate As Date, ByVal nOrderAction As Integer, ByVal nOrderType As Integer, ByVal fQuantity As Single, ByVal dPrice As Double, ByVal dCommission As Double, ByVal dTotalAmount As Double, ByVal sSiteKey As String) As Boolean
            ' Sixteen arguments are sent. fQuantity is a Single, the only single-precision value
            ' in the service, so a Double quantity from the caller is narrowed to Single before
            ' serialization.
            Dim results() As Object = Me.Invoke("SavePositionTransaction", New Object() {nCustNum, sBroker, sAccountName, sSymbol, sCountry, sExchange, nSymbolType, dEntryDate, dTransDate, nOrderAction, nOrderType, fQuantity, dPrice, dCommission, dTotalAmount, sSiteKey})
            Return CType(results(0), Boolean)
        End Function

        Public Function BeginSavePositionTransaction(ByVal nCustNum As Integer, ByVal sBroker As String, ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As Integer, ByVal dEntryDate As Date, ByVal dTransDate As Date, ByVal nOrderAction As Integer, ByVal nOrderType As Integer, ByVal fQuantity As Single, ByVal dPrice As Double, ByVal dCommission As Double, ByVal dTotalAmount As Double, ByVal sSiteKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Same sixteen values in the same order as the blocking call, with callback and
            ' asyncState last.
            Return Me.BeginInvoke("SavePositionTransaction", New Object() {nCustNum, sBroker, sAccountName, sSymbol, sCountry, sExchange, nSymbolType, dEntryDate, dTransDate, nOrderAction, nOrderType, fQuantity, dPrice, dCommission, dTotalAmount, sSiteKey}, callback, asyncState)
        End Function

        Public Function EndSavePositionTransaction(ByVal asyncResult As System.IAsyncResult) As Boolean
            ' Completes the asynchronous call and returns the Boolean from slot 0, in the same way
            ' as every other End method here that has no ByRef parameters.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), Boolean)
        End Function

    End Class

End Namespace
