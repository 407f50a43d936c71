Option Strict Off
Option Explicit On

Imports Microsoft.Web.Services3
Imports Microsoft.Web.Services3.Design

''' <summary>
''' The FOLIOfn service's security policy: each request carries the user's name and password in a
''' WS-Security header (CSOAPOutputFilter), and each fault that comes back is reported through the
''' error delegate (CSOAPInputFilter).
''' </summary>
Friend Class CFOLIOfnAssertion
  Inherits SecurityPolicyAssertion

  Public ReadOnly UserName As String
  Public ReadOnly Password As String
  Private mdelWebServiceError As modMain.del_WebServiceError

  Public Sub New(ByVal sUserName As String, ByVal sPassword As String, ByVal delWebServiceError As modMain.del_WebServiceError)
    UserName = sUserName
    Password = sPassword
    mdelWebServiceError = delWebServiceError
  End Sub

  Public Overrides Function CreateClientOutputFilter(ByVal oContext As FilterCreationContext) As SoapFilter
    Return New CSOAPOutputFilter(Me, oContext)
  End Function

  Public Overrides Function CreateClientInputFilter(ByVal oContext As FilterCreationContext) As SoapFilter
    Return New CSOAPInputFilter(Me, oContext, mdelWebServiceError)
  End Function

End Class
