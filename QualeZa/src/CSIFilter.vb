' Two WSE SOAP filters built from a CFOLIOfnAssertion and taking its actors. CSOAPInputFilter acts
' on an envelope carrying a fault: it gathers text from Text, ValidationError and message elements
' anywhere in it, swaps an authentication failure for a localized login message, and passes the
' result to the error delegate. CSOAPOutputFilter adds a wsse Security header holding a
' UsernameToken from the assertion's credentials, then strips every quantity and Nonce element
' from the envelope. Both always return Continue, and both SecureMessage overrides do nothing.
Imports Microsoft.Web.Services3
Imports Microsoft.Web.Services3.Design
Imports Microsoft.Web.Services3.Messaging
Imports Microsoft.Web.Services3.Routing
Imports Microsoft.Web.Services3.Security
Imports Microsoft.Web.Services3.Security.Tokens
Imports Microsoft.Web.Services3.Security.X509
Imports System.Xml
Imports ObroVia.modMain
Imports ObroVia.modLocalize

Friend Class CSOAPInputFilter
  Inherits SendSecurityFilter

  ' ------------------------------------------------------------

  Private Const LOGIN_ERROR As String = "com.sun.xml.wss.impl.WssSoapFaultException: Authentication of Username Password Token Failed"

  Private moParentAssertion As CFOLIOfnAssertion
  Private moFilterContext As FilterCreationContext
  Private mdelWebServiceError As modMain.del_WebServiceError

  Public Sub New(ByVal oParentAssertion As CFOLIOfnAssertion, ByVal oFilterContext As FilterCreationContext, ByVal delWebServiceError As modMain.del_WebServiceError)
    ' The base gets the assertion's ServiceActor and ClientActor, with False as the second
    ' argument.
    MyBase.New(oParentAssertion.ServiceActor, False, oParentAssertion.ClientActor)

    moParentAssertion = oParentAssertion
    moFilterContext = oFilterContext
    mdelWebServiceError = delWebServiceError
  End Sub

  ''' <summary>
  ''' Once a fault exists, the whole envelope is searched, not only the Fault element. The delegate
  ''' is called only when some text was gathered.
  ''' </summary>
  Public Overloads Overrides Function ProcessMessage(ByVal oEnvelope As SoapEnvelope) As SoapFilterResult
    Dim sError As String

    If Not oEnvelope.Fault Is Nothing Then
      ' sError starts as Nothing and is filled through ByRef by the recursive walk.
      CheckNodeForError(oEnvelope, sError)

      If Not sError Is Nothing AndAlso sError.Length > 0 Then
        ' InStr with CompareMethod.Text finds LOGIN_ERROR anywhere in the gathered text, ignoring
        ' case; the raw fault text is then replaced by the login message.
        If InStr(sError, LOGIN_ERROR, CompareMethod.Text) > 0 Then
          sError = TL("Login Failure") + vbCrLf
          sError = sError + TL("The provided login information was not valid, please check it and try again.") + vbCrLf
          sError = sError + TL("Keep in mind you are only allowed (%1) failed attempts within a %2 hour", 3, 24) + vbCrLf
          sError = sError + TL("period or your account will be locked.")
        End If

        Call mdelWebServiceError.Invoke(sError)
      End If
    End If

    Return SoapFilterResult.Continue
  End Function

  Public Overloads Overrides Sub SecureMessage(ByVal oEnvelope As SoapEnvelope, ByVal oSecurity As Microsoft.Web.Services3.Security.Security)

  End Sub

  ''' <summary>
  ''' Walks depth-first, matching each child before recursing into it. Text replaces everything
  ''' gathered so far, while ValidationError and message append. For example, a Text "A" followed by
  ''' a message "B" yields "A", CRLF, "B", CRLF, but a later Text drops both.
  ''' </summary>
  Private Sub CheckNodeForError(ByVal oNode As xmlNode, ByRef sError As String)
    Dim oChildNode As xmlNode

    If Not oNode Is Nothing Then
      For Each oChildNode In oNode
        Select Case True
          Case StrComp(oChildNode.LocalName, "Text", CompareMethod.Text) = 0
            sError = oChildNode.InnerText + vbCrLf
          Case StrComp(oChildNode.LocalName, "ValidationError", CompareMethod.Text) = 0
            sError = sError + oChildNode.InnerText + vbCrLf
          Case StrComp(oChildNode.LocalName, "message", CompareMethod.Text) = 0
            sError = sError + oChildNode.InnerText + vbCrLf
        End Select

        CheckNodeForError(oChildNode, sError)
      Next
    End If
  End Sub

End Class

Friend Class CSOAPOutputFilter
  Inherits SendSecurityFilter

  ' ------------------------------------------------------------

  Private moParentAssertion As CFOLIOfnAssertion
  Private moFilterContext As FilterCreationContext

  ''' <summary>
  ''' Takes the same actors as the input filter but no error delegate.
  ''' </summary>
  Public Sub New(ByVal oParentAssertion As CFOLIOfnAssertion, ByVal oFilterContext As FilterCreationContext)
    MyBase.New(oParentAssertion.ServiceActor, False, oParentAssertion.ClientActor)

    moParentAssertion = oParentAssertion
    moFilterContext = oFilterContext
  End Sub

  ''' <summary>
  ''' Builds a fresh token from the assertion's UserName and Password for every outgoing message.
  ''' </summary>
  Public Overloads Overrides Function ProcessMessage(ByVal oEnvelope As SoapEnvelope) As SoapFilterResult
    Dim Token As New UsernameToken(moParentAssertion.UserName, moParentAssertion.Password, PasswordOption.SendPlainText)
    Dim securityheader As XmlElement = oEnvelope.CreateElement("wsse", "Security", "http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd")
    Dim attr As XmlAttribute = oEnvelope.CreateAttribute(oEnvelope.DocumentElement.Prefix, "mustUnderstand", oEnvelope.DocumentElement.NamespaceURI)
    attr.Value = "true"
    securityheader.AppendChild(Token.GetXml(oEnvelope))
    ' CreateHeader gives the envelope's SOAP Header element, and the new Security element is
    ' appended to it.
    oEnvelope.CreateHeader.AppendChild(securityheader)
    ' Filtering runs after the token is inserted, so any Nonce element the token wrote is removed
    ' along with quantity elements.
    Call FilterNode(oEnvelope, oEnvelope)

    Return SoapFilterResult.Continue
  End Function

  Public Overloads Overrides Sub SecureMessage(ByVal oEnvelope As SoapEnvelope, ByVal oSecurity As Microsoft.Web.Services3.Security.Security)

  End Sub

  ''' <summary>
  ''' Matches local names case-insensitively; a removed element's subtree is not visited, and every
  ''' other child is searched recursively.
  ''' </summary>
  Private Sub FilterNode(ByVal oEnvelope As SoapEnvelope, ByVal oNode As xmlNode)
    Dim oChildNode As xmlNode

    If Not oNode Is Nothing Then
      ' Walking indexes backwards keeps removals from shifting unvisited children: with children
      ' a, quantity, b, i=2 visits b, i=1 removes quantity, and i=0 visits a.
      For i As Integer = oNode.ChildNodes.Count - 1 To 0 Step -1
        oChildNode = oNode.ChildNodes(i)
        Select Case True
          Case StrComp(oChildNode.LocalName, "quantity", CompareMethod.Text) = 0
            oNode.RemoveChild(oChildNode)
          Case StrComp(oChildNode.LocalName, "Nonce", CompareMethod.Text) = 0
            oNode.RemoveChild(oChildNode)
          Case Else
            FilterNode(oEnvelope, oChildNode)
        End Select
      Next
    End If
  End Sub

End Class
