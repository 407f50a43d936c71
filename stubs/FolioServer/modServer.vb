Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Net
Imports System.Xml
Imports System.Xml.Serialization
Imports QualeZa.WSFOLIOfn

' Stand-in for the FOLIOfn brokerage's web service (FolioService), which can't be had here: a
' console program that answers the SOAP 1.2 calls of the program's FOLIOfn account on a loopback
' port, for the users, accounts, folios (with their holdings) and folio orders of the file it is
' given, which it keeps up to date. Each request must carry a WS-Security user name token whose
' user and password are in the file; any other is refused with the service's authentication fault.
' Start it as
'     mono FolioServer.exe <port> <data file>
' The data file (namespace http://foliofn.com/ws), in the service's own element and attribute names:
'     <folioData xmlns="http://foliofn.com/ws">
'       <user loginId="..." password="...">
'         <account accountNumber="..." accountName="..."><cash>..</cash><folios><folioNumber>..</folioNumber></folios></account>
'       </user>
'       <folio autoReinvestDividends="false"><folioName>..</folioName><folioNumber>..</folioNumber><accountNumber>..</accountNumber>
'         <holdings><holding symbol=".." companyName=".." quantity=".." costBasis=".." price=".." weight=".." /></holdings></folio>
'       <order folioNumber=".." orderNumber=".."><orderState>PENDING</orderState><instrumentOrders>..</instrumentOrders></order>
'     </folioData>

<XmlRoot("folioData", [Namespace]:=modServer.FOLIO_NAMESPACE), XmlType([Namespace]:=modServer.FOLIO_NAMESPACE)>
Public Class CFolioData
    <XmlElement("user")> Public Users As New List(Of CFolioUser)
    <XmlElement("folio")> Public Folios As New List(Of folio)
    <XmlElement("order")> Public Orders As New List(Of folioOrderStatus)
End Class

<XmlType([Namespace]:=modServer.FOLIO_NAMESPACE)>
Public Class CFolioUser
    <XmlAttribute> Public loginId As String
    <XmlAttribute> Public password As String
    <XmlElement("account")> Public Accounts As New List(Of account)
End Class

Public Module modServer

    Public Const FOLIO_NAMESPACE As String = "http://foliofn.com/ws"
    Private Const SOAP12_NAMESPACE As String = "http://www.w3.org/2003/05/soap-envelope"
    Private Const WSSE_NAMESPACE As String = "http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd"
    Private Const LOGIN_FAULT As String = "com.sun.xml.wss.impl.WssSoapFaultException: Authentication of Username Password Token Failed"

    Private msFile As String
    Private ReadOnly moLock As New Object

    Public Sub Main(ByVal asArgs() As String)
        Dim oListener As HttpListener = Start(CInt(asArgs(0)), asArgs(1))
        Console.WriteLine("FolioServer listening on " & oListener.Prefixes.First())
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Starts answering on http://127.0.0.1:nPort/ with the data of sFile; Stop the listener to end.
    ''' </summary>
    Public Function Start(ByVal nPort As Integer, ByVal sFile As String) As HttpListener
        msFile = sFile
        Return StartListener(nPort, AddressOf Answer)
    End Function

    Private Function Answer(ByVal oRequest As XmlDocument, ByVal oResponse As HttpListenerResponse) As String
        Dim sResponse As String
        Try
            Dim oNames As New XmlNamespaceManager(oRequest.NameTable)
            oNames.AddNamespace("soap", SOAP12_NAMESPACE)
            oNames.AddNamespace("wsse", WSSE_NAMESPACE)
            Dim oBody As XmlElement = oRequest.SelectSingleNode("/soap:Envelope/soap:Body/*", oNames)
            SyncLock moLock
                Dim oData As CFolioData = Load()
                ' Only the plain text of the Password element is compared with the file, so a
                ' token sent in WS-Security's PasswordDigest form never matches and is refused.
                Dim oUser As CFolioUser = oData.Users.FirstOrDefault(Function(o) o.loginId = Text(oRequest, "//wsse:UsernameToken/wsse:Username", oNames) AndAlso o.password = Text(oRequest, "//wsse:UsernameToken/wsse:Password", oNames))
                If oUser Is Nothing Then Throw New UnauthorizedAccessException(LOGIN_FAULT)
                sResponse = Execute(oBody, oData, oUser)
                Save(oData)
            End SyncLock
            oResponse.StatusCode = 200
        Catch ex As Exception
            sResponse = "<soap:Fault><soap:Code><soap:Value>soap:" & If(TypeOf ex Is UnauthorizedAccessException, "Sender", "Receiver") & "</soap:Value></soap:Code>" & _
                "<soap:Reason><soap:Text xml:lang=""en"">" & System.Security.SecurityElement.Escape(ex.Message) & "</soap:Text></soap:Reason></soap:Fault>"
            oResponse.StatusCode = 500
        End Try
        oResponse.ContentType = "application/soap+xml; charset=utf-8"
        Return "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""" & SOAP12_NAMESPACE & """><soap:Body>" & sResponse & "</soap:Body></soap:Envelope>"
    End Function

    ''' <summary>
    ''' Carries out one request of oUser and gives its response element.
    ''' </summary>
    Private Function Execute(ByVal oBody As XmlElement, ByVal oData As CFolioData, ByVal oUser As CFolioUser) As String
        Dim oFolios As List(Of folio) = oData.Folios.Where(Function(f) oUser.Accounts.Any(Function(a) a.accountNumber = f.accountNumber)).ToList()
        Select Case oBody.LocalName
            Case "getAccountRequest"
                Dim oRequest As getAccountRequest = Read(Of getAccountRequest)(oBody)
                If oRequest.loginId <> oUser.loginId Then Throw New UnauthorizedAccessException(LOGIN_FAULT)
                Return Write(New getAccountResponse With {.account = oUser.Accounts.ToArray()}, "getAccountResponse")
            Case "getFolioRequest"
                Dim asNumbers As List(Of String) = oBody.ChildNodes.Cast(Of XmlNode)().Select(Function(o) o.InnerText.Trim()).ToList()
                Return Write(oFolios.Where(Function(f) asNumbers.Contains(f.folioNumber)).ToArray(), "getFolioResponse")
            Case "newFolioRequest"
                Dim oRequest As newFolioRequest = Read(Of newFolioRequest)(oBody)
                Dim oAccount As account = oUser.Accounts.Single(Function(a) a.accountNumber = oRequest.accountNumber)
                Dim oFolio As New folio With {.folioName = oRequest.folioName, .accountNumber = oRequest.accountNumber, .autoReinvestDividends = oRequest.autoReinvestDividends, _
                    .folioNumber = "F" & (oData.Folios.Count + 1), .holdings = New holding() {}}
                oData.Folios.Add(oFolio)
                oAccount.folios.folioNumber = oAccount.folios.folioNumber.Concat({oFolio.folioNumber}).ToArray()
                Return Write(New newFolioResponse With {.folio = oFolio}, "newFolioResponse")
            Case "placeFolioOrderRequest"
                Dim oRequest As folioOrderRequest = Read(Of placeFolioOrderRequest)(oBody).folioOrder
                Dim oFolio As folio = oFolios.Single(Function(f) f.folioNumber = oRequest.folioNumber)
                ' The order is only recorded: it stays PENDING until it is cancelled and never
                ' changes cash or holdings, where the brokerage carries orders out. A symbol the
                ' folio doesn't hold gets the symbol itself as its company name.
                Dim oOrder As New folioOrderStatus With {.folioNumber = oFolio.folioNumber, .orderNumber = "O" & (oData.Orders.Count + 1), .orderState = NewState(orderStateType.PENDING), _
                    .executionType = oRequest.executionType, .instrumentOrders = (If(oRequest.instrumentOrders, New instrumentOrderRequest() {})).Select(Function(o) New instrumentOrderStatus With { _
                        .symbol = o.symbol, .intention = o.intention, .amount = o.amount, .orderType = o.orderType, .instrumentOrderState = NewState(orderStateType.PENDING), _
                        .companyName = If(oFolio.holdings.FirstOrDefault(Function(h) h.symbol = o.symbol), New holding With {.companyName = o.symbol}).companyName}).ToArray()}
                oData.Orders.Add(oOrder)
                Return Write(New placeFolioOrderResponse With {.folioNumber = oOrder.folioNumber, .orderNumber = oOrder.orderNumber, .orderState = oOrder.orderState}, "placeFolioOrderResponse")
            Case "cancelFolioOrderRequest"
                Dim sNumber As String = Read(Of cancelFolioOrderRequest)(oBody).orderNumber
                Dim oOrder As folioOrderStatus = oData.Orders.Single(Function(o) o.orderNumber = sNumber AndAlso oFolios.Any(Function(f) f.folioNumber = o.folioNumber))
                If oOrder.orderState.Value = orderStateType.PENDING Then
                    oOrder.orderState = NewState(orderStateType.CANCELED)
                    For Each oInstrument As instrumentOrderStatus In oOrder.instrumentOrders
                        oInstrument.instrumentOrderState = NewState(orderStateType.CANCELED)
                    Next
                End If
                Return Write(New cancelFolioOrderResponse With {.folioOrderStatus = oOrder}, "cancelFolioOrderResponse")
            Case "getFolioOrderStatusRequest"
                Dim sFolio As String = Read(Of getFolioOrderStatusRequest)(oBody).folioNumber
                Return Write(New getFolioOrderStatusResponse With {.folioOrders = oData.Orders.Where(Function(o) o.folioNumber = sFolio AndAlso oFolios.Any(Function(f) f.folioNumber = sFolio)).ToArray()}, "getFolioOrderStatusResponse")
        End Select
        Throw New NotSupportedException("Unknown request " & oBody.LocalName)
    End Function

    Private Function NewState(ByVal nState As orderStateType) As orderState
        Return New orderState With {.Value = nState}
    End Function

    Private Function Text(ByVal oDocument As XmlDocument, ByVal sPath As String, ByVal oNames As XmlNamespaceManager) As String
        Dim oNode As XmlNode = oDocument.SelectSingleNode(sPath, oNames)
        Return If(oNode Is Nothing, Nothing, oNode.InnerText)
    End Function

    Private Function Read(Of T)(ByVal oElement As XmlElement) As T
        Return New XmlSerializer(GetType(T), New XmlRootAttribute(oElement.LocalName) With {.Namespace = FOLIO_NAMESPACE}).Deserialize(New XmlNodeReader(oElement))
    End Function

    Private Function Write(ByVal oValue As Object, ByVal sElement As String) As String
        Dim oText As New StringWriter
        Using oWriter As XmlWriter = XmlWriter.Create(oText, New XmlWriterSettings With {.OmitXmlDeclaration = True})
            Call New XmlSerializer(oValue.GetType(), New XmlRootAttribute(sElement) With {.Namespace = FOLIO_NAMESPACE}).Serialize(oWriter, oValue)
        End Using
        Return oText.ToString()
    End Function

    Private Function Load() As CFolioData
        Using oFile As New FileStream(msFile, FileMode.Open, FileAccess.Read)
            Return New XmlSerializer(GetType(CFolioData)).Deserialize(oFile)
        End Using
    End Function

    Private Sub Save(ByVal oData As CFolioData)
        Using oFile As New FileStream(msFile, FileMode.Create)
            Call New XmlSerializer(GetType(CFolioData)).Serialize(oFile, oData)
        End Using
    End Sub

End Module
