Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Web.Services.Protocols
Imports System.Xml
Imports Microsoft.Web.Services3.Design
Imports Microsoft.Web.Services3.Security.Tokens

' Stand-in for Web Services Enhancements 3.0 (Microsoft.Web.Services3), which can't be had here:
' a SOAP client protocol that runs the filters of its policy's assertions over each message sent
' (output filters) and received (input filters), and the types those filters use.

''' <summary>
''' A SOAP client whose messages pass through the filters of the policy set by SetPolicy.
''' </summary>
Public Class WebServicesClientProtocol
    Inherits SoapHttpClientProtocol

    Private moPolicy As New Policy
    Private moClientToken As UsernameToken

    Public Sub SetPolicy(ByVal oPolicy As Policy)
        moPolicy = oPolicy
    End Sub

    ''' <summary>
    ''' The token that stands for the client; the policy's assertions put it in the messages.
    ''' </summary>
    Public Sub SetClientCredential(ByVal oToken As UsernameToken)
        moClientToken = oToken
    End Sub

    ''' <summary>
    ''' The envelope is written whole into memory; when it is done, the output filters run on it
    ''' and the result goes to the request.
    ''' </summary>
    Protected Overrides Function GetWriterForMessage(ByVal oMessage As SoapClientMessage, ByVal nBufferSize As Integer) As XmlWriter
        Return New XmlTextWriter(New CFilteredStream(oMessage.Stream, moPolicy), New Text.UTF8Encoding(False))
    End Function

    ''' <summary>
    ''' The response is read whole and the input filters run on it before the proxy reads it.
    ''' </summary>
    Protected Overrides Function GetReaderForMessage(ByVal oMessage As SoapClientMessage, ByVal nBufferSize As Integer) As XmlReader
        Dim oEnvelope As New SoapEnvelope
        oEnvelope.Load(oMessage.Stream)
        For Each oAssertion As PolicyAssertion In moPolicy.Assertions
            If oAssertion.CreateClientInputFilter(New FilterCreationContext).ProcessMessage(oEnvelope) = SoapFilterResult.Terminate Then Exit For
        Next
        Return New XmlNodeReader(oEnvelope)
    End Function

    ''' <summary>
    ''' Collects the envelope that the proxy writes; the first Flush that finds it complete filters
    ''' it and writes it on to the request stream.
    ''' </summary>
    Private Class CFilteredStream
        Inherits MemoryStream

        Private ReadOnly moTarget As Stream
        Private ReadOnly moPolicy As Policy

        Public Sub New(ByVal oTarget As Stream, ByVal oPolicy As Policy)
            moTarget = oTarget
            moPolicy = oPolicy
        End Sub

        Public Overrides Sub Flush()
            Dim oEnvelope As New SoapEnvelope
            Try
                oEnvelope.Load(New MemoryStream(ToArray()))
            Catch ex As XmlException
                Return ' not whole yet
            End Try
            SetLength(0)
            For Each oAssertion As PolicyAssertion In moPolicy.Assertions
                If oAssertion.CreateClientOutputFilter(New FilterCreationContext).ProcessMessage(oEnvelope) = SoapFilterResult.Terminate Then Exit For
            Next
            Using oWriter As New XmlTextWriter(New StreamWriter(moTarget, New Text.UTF8Encoding(False)))
                oEnvelope.Save(oWriter)
                oWriter.Flush()
            End Using
        End Sub
    End Class

End Class

''' <summary>
''' A SOAP message as an XML document.
''' </summary>
Public Class SoapEnvelope
    Inherits XmlDocument

    Private ReadOnly Property Body As XmlElement
        Get
            Return DocumentElement.ChildNodes.OfType(Of XmlElement)().FirstOrDefault(Function(o) o.LocalName = "Body")
        End Get
    End Property

    ''' <summary>
    ''' The Fault element of the body, or Nothing.
    ''' </summary>
    Public ReadOnly Property Fault As XmlElement
        Get
            Return Body.ChildNodes.OfType(Of XmlElement)().FirstOrDefault(Function(o) o.LocalName = "Fault")
        End Get
    End Property

    ''' <summary>
    ''' The envelope's Header element, added in front of the body when there is none.
    ''' </summary>
    Public Function CreateHeader() As XmlElement
        Dim oHeader As XmlElement = DocumentElement.ChildNodes.OfType(Of XmlElement)().FirstOrDefault(Function(o) o.LocalName = "Header")
        If oHeader Is Nothing Then
            oHeader = CreateElement(DocumentElement.Prefix, "Header", DocumentElement.NamespaceURI)
            DocumentElement.InsertBefore(oHeader, Body)
        End If
        Return oHeader
    End Function

End Class

Public Enum SoapFilterResult
    [Continue]
    Terminate
End Enum

''' <summary>
''' A step that a message passes through.
''' </summary>
Public MustInherit Class SoapFilter
    Public MustOverride Function ProcessMessage(ByVal oEnvelope As SoapEnvelope) As SoapFilterResult
End Class
