Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Net
Imports System.Xml

' Stand-in for the program's web service (OTWebService, the vendor's SOAP server), which can't be
' had here: a console program that answers the SOAP 1.1 calls of CWebComm on a loopback port.
' It is also the program's licence and subscription server, so the subscription check and the
' registration list always answer "not subscribed" and "none". Start it as
'     mono OTWebServer.exe <port> <data folder>
' The data folder holds what it is given (tab-separated lines, # starts a comment):
'     users.txt        login, password, customer number, name, brokerage agreement 0/1, OmniPilot agreement 0/1
'     settings.txt     name, value                      (GetOmniDataSettings)
'     corrections.txt  posted date, symbol, exchange, symbol type, country, periodicity, date
'     messages.txt     customer number, message type    (one line per new message)
' and what it records: <Operation>.txt, one line of the call's values for each login, logout,
' data feed, trade type, order execution, position and position transaction; mail\*.txt, one file
' for each e-mail. Every call's site key is taken as it comes.

Public Module modServer

    Private Const SERVICE_NAMESPACE As String = "http://tempuri.org/"
    Private Const SOAP_NAMESPACE As String = "http://schemas.xmlsoap.org/soap/envelope/"

    Private msFolder As String
    Private ReadOnly moLock As New Object

    Public Sub Main(ByVal asArgs() As String)
        Dim oListener As HttpListener = Start(CInt(asArgs(0)), asArgs(1))
        Console.WriteLine("OTWebServer listening on " & oListener.Prefixes.First())
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Starts answering on http://127.0.0.1:nPort/ with the data of sFolder; Stop the listener to end.
    ''' </summary>
    Public Function Start(ByVal nPort As Integer, ByVal sFolder As String) As HttpListener
        msFolder = sFolder
        Return StartListener(nPort, AddressOf Answer)
    End Function

    Private Function Answer(ByVal oRequest As XmlDocument, ByVal oResponse As HttpListenerResponse) As String
        Dim sResponse As String
        Try
            Dim oCall As XmlElement = oRequest.GetElementsByTagName("Body", SOAP_NAMESPACE)(0).FirstChild
            Dim oArgs As New Dictionary(Of String, XmlElement)
            For Each oArg As XmlElement In oCall.ChildNodes.OfType(Of XmlElement)()
                oArgs(oArg.LocalName) = oArg
            Next
            SyncLock moLock
                sResponse = "<" & oCall.LocalName & "Response xmlns=""" & SERVICE_NAMESPACE & """>" & Execute(oCall.LocalName, oArgs) & "</" & oCall.LocalName & "Response>"
            End SyncLock
            oResponse.StatusCode = 200
        Catch ex As Exception
            sResponse = "<soap:Fault><faultcode>soap:Server</faultcode><faultstring>" & System.Security.SecurityElement.Escape(ex.Message) & "</faultstring></soap:Fault>"
            oResponse.StatusCode = 500
        End Try
        oResponse.ContentType = "text/xml; charset=utf-8"
        Return "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""" & SOAP_NAMESPACE & """><soap:Body>" & sResponse & "</soap:Body></soap:Envelope>"
    End Function

    ''' <summary>
    ''' Carries out one call and gives the response's elements: the result, then the ByRef values.
    ''' </summary>
    Private Function Execute(ByVal sOperation As String, ByVal oArgs As Dictionary(Of String, XmlElement)) As String
        Dim sResult As String = sOperation & "Result"
        Select Case sOperation
            Case "DoSubscriptionCheck"
                Return Element(sResult, False)
            Case "GetRegList"
                Return Element(sResult, 0) & Element("anItemCodes", New Integer() {})
            Case "HasBrokerageAgreement", "HasOmniPilotAgreement"
                Dim asUser() As String = FindUser(oArgs)
                Return Element(sResult, asUser IsNot Nothing AndAlso asUser(If(sOperation = "HasBrokerageAgreement", 4, 5)) = "1")
            Case "GetCustInfo"
                Dim asUser() As String = FindUser(oArgs)
                If asUser Is Nothing Then Return Element(sResult, False) & Element("nCustNum", 0) & Element("sName", "") & Element("asCDKeys", New String() {})
                Return Element(sResult, True) & Element("nCustNum", CInt(asUser(2))) & Element("sName", asUser(3)) & Element("asCDKeys", New String() {})
            Case "GetOmniDataSettings"
                Dim aasSettings = ReadData("settings.txt")
                Return Element(sResult, aasSettings.Count) & Element("sNames", aasSettings.Select(Function(a) a(0)).ToArray()) & Element("sValues", aasSettings.Select(Function(a) a(1)).ToArray())
            Case "GetOmniDataCorrections"
                Dim dSince As Date = XmlConvert.ToDateTime(oArgs("dSinceDate").InnerText, XmlDateTimeSerializationMode.RoundtripKind)
                Dim aasNew = ReadData("corrections.txt").Where(Function(a) Date.Parse(a(0)) > dSince).ToList()
                Dim dMostRecent As Date = If(aasNew.Count = 0, dSince, aasNew.Max(Function(a) Date.Parse(a(0))))
                Return Element(sResult, aasNew.Count) & Element("dMostRecentPostedDate", dMostRecent) & _
                    Element("sSymbol", aasNew.Select(Function(a) a(1)).ToArray()) & Element("sExchange", aasNew.Select(Function(a) a(2)).ToArray()) & _
                    Element("nSymbolType", aasNew.Select(Function(a) CShort(a(3))).ToArray()) & Element("sCountry", aasNew.Select(Function(a) a(4)).ToArray()) & _
                    Element("nPeriodicity", aasNew.Select(Function(a) CShort(a(5))).ToArray()) & Element("dDate", aasNew.Select(Function(a) Date.Parse(a(6))).ToArray())
            Case "NewMessageCount"
                Return Element(sResult, ReadData("messages.txt").Where(Function(a) a(0) = oArgs("nCustNum").InnerText AndAlso a(1) = oArgs("nMessageType").InnerText).Count())
            Case "SendEmail"
                Directory.CreateDirectory(Path.Combine(msFolder, "mail"))
                File.WriteAllText(Path.Combine(msFolder, "mail", Guid.NewGuid().ToString("N") & ".txt"), String.Join(vbCrLf, Values(oArgs)))
                Return Element(sResult, True)
            Case "LoginUser", "LogoutUser", "SetDataFeed", "SetTradeType", "SetOrderExecutionByProductEx", "SavePosition", "SavePositionTransaction"
                File.AppendAllText(Path.Combine(msFolder, sOperation & ".txt"), String.Join(vbTab, Values(oArgs)) & vbCrLf)
                If sOperation = "LogoutUser" Then Return ""
                If sOperation = "LoginUser" Then Return Element(sResult, Date.Now)
                Return Element(sResult, True)
        End Select
        Throw New NotSupportedException("Unknown operation " & sOperation)
    End Function

    ''' <summary>
    ''' The user of users.txt whose login and password the call gives, or Nothing.
    ''' </summary>
    Private Function FindUser(ByVal oArgs As Dictionary(Of String, XmlElement)) As String()
        Return ReadData("users.txt").FirstOrDefault(Function(a) a(0) = oArgs("sNirvanaID").InnerText AndAlso a(1) = oArgs("sNirvanaPW").InnerText)
    End Function

    ''' <summary>
    ''' The call's values in the order sent, the site key left out; an array's items joined by commas.
    ''' </summary>
    Private Function Values(ByVal oArgs As Dictionary(Of String, XmlElement)) As IEnumerable(Of String)
        Return oArgs.Values.Where(Function(o) o.LocalName <> "sSiteKey").Select(Function(o) If(o.HasChildNodes AndAlso TypeOf o.FirstChild Is XmlElement, String.Join(",", o.ChildNodes.Cast(Of XmlNode)().Select(Function(n) n.InnerText)), o.InnerText))
    End Function

    Private Function ReadData(ByVal sFile As String) As List(Of String())
        Dim sPath As String = Path.Combine(msFolder, sFile)
        If Not File.Exists(sPath) Then Return New List(Of String())
        Return File.ReadAllLines(sPath).Where(Function(s) s.Trim().Length > 0 AndAlso Not s.StartsWith("#")).Select(Function(s) s.Split(vbTab(0))).ToList()
    End Function

    ''' <summary>
    ''' One element of the response in the form the proxy reads: arrays as items named by their type.
    ''' </summary>
    Private Function Element(ByVal sName As String, ByVal vValue As Object) As String
        Dim sText As String
        If TypeOf vValue Is Array Then
            Dim sItem As String = Type.GetTypeCode(vValue.GetType().GetElementType()).ToString()
            sItem = If(sItem = "Int32", "int", If(sItem = "Int16", "short", If(sItem = "DateTime", "dateTime", "string")))
            sText = String.Concat(CType(vValue, Array).Cast(Of Object)().Select(Function(v) Element(sItem, v)))
        ElseIf TypeOf vValue Is Date Then
            sText = XmlConvert.ToString(CDate(vValue), XmlDateTimeSerializationMode.Unspecified)
        ElseIf TypeOf vValue Is Boolean Then
            sText = If(vValue, "true", "false")
        Else
            sText = System.Security.SecurityElement.Escape(CStr(vValue))
        End If
        Return "<" & sName & ">" & sText & "</" & sName & ">"
    End Function

End Module
