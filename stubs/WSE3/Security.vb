Option Strict Off
Option Explicit On

Imports System.Xml

' Stand-in for the WSE 3.0 security types (see WebServicesClientProtocol.vb).

Namespace Security

    ''' <summary>
    ''' The WS-Security header of a message.
    ''' </summary>
    Public Class Security
    End Class

    ''' <summary>
    ''' A filter that secures the messages a client sends, for the actors named.
    ''' </summary>
    Public MustInherit Class SendSecurityFilter
        Inherits SoapFilter

        Public ReadOnly ServiceActor As String
        Public ReadOnly ClientActor As String

        Protected Sub New(ByVal sServiceActor As String, ByVal bIsClient As Boolean, ByVal sClientActor As String)
            ServiceActor = sServiceActor
            ClientActor = sClientActor
        End Sub

        Public MustOverride Sub SecureMessage(ByVal oEnvelope As SoapEnvelope, ByVal oSecurity As Security)
    End Class

End Namespace

Namespace Security.Tokens

    Public Enum PasswordOption
        SendNone
        SendHashed
        SendPlainText
    End Enum

    ''' <summary>
    ''' A user name and password in the WS-Security UsernameToken form.
    ''' </summary>
    Public Class UsernameToken

        Private Const WSSE As String = "http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd"
        Private Const WSU As String = "http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-utility-1.0.xsd"
        Private Const PASSWORD_TEXT As String = "http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-username-token-profile-1.0#PasswordText"

        Public ReadOnly Username As String
        Public ReadOnly Password As String

        Public Sub New(ByVal sUsername As String, ByVal sPassword As String, ByVal nOption As PasswordOption)
            Username = sUsername
            Password = sPassword
        End Sub

        ''' <summary>
        ''' The token as an element of oDocument: user name, password as plain text, nonce, creation time.
        ''' </summary>
        Public Function GetXml(ByVal oDocument As XmlDocument) As XmlElement
            Dim oToken As XmlElement = oDocument.CreateElement("wsse", "UsernameToken", WSSE)
            Dim abNonce(15) As Byte
            Dim oRandom As New Random
            oRandom.NextBytes(abNonce)
            oToken.AppendChild(oDocument.CreateElement("wsse", "Username", WSSE)).InnerText = Username
            Dim oPassword As XmlElement = oToken.AppendChild(oDocument.CreateElement("wsse", "Password", WSSE))
            oPassword.SetAttribute("Type", PASSWORD_TEXT)
            oPassword.InnerText = Password
            oToken.AppendChild(oDocument.CreateElement("wsse", "Nonce", WSSE)).InnerText = Convert.ToBase64String(abNonce)
            oToken.AppendChild(oDocument.CreateElement("wsu", "Created", WSU)).InnerText = XmlConvert.ToString(Date.UtcNow, XmlDateTimeSerializationMode.Utc)
            Return oToken
        End Function

    End Class

End Namespace
