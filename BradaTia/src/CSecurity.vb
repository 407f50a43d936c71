Option Strict Off
Option Explicit On

''' <summary>
''' The licence object (goSecurity): the program's registration and the editions and add-ons that it
''' authorizes. The program holds no registration key and no key validator, so it stays unregistered:
''' every Authorized* answers False, CustomerNumber 0 and UserName empty.
''' </summary>
Public Class CSecurity

    Private mbRegistered As Boolean
    Private mnCustomerNumber As Integer
    Private msUserName As String = String.Empty

    Public Sub New()
        Initialize()
    End Sub

    ''' <summary>
    ''' Loads the registration state again (035's ReInitSecurity calls this after a change).
    ''' </summary>
    Public Sub Initialize()
        mbRegistered = False
        mnCustomerNumber = 0
        msUserName = String.Empty
    End Sub

    Public ReadOnly Property CustomerNumber() As Integer
        Get
            Return mnCustomerNumber
        End Get
    End Property

    Public ReadOnly Property UserName() As String
        Get
            Return msUserName
        End Get
    End Property

    Public Function AuthorizedRT() As Boolean
        Return mbRegistered
    End Function

    Public Function AuthorizedFutures() As Boolean
        Return mbRegistered
    End Function

    Public Function AuthorizedProfile() As Boolean
        Return mbRegistered
    End Function

    ''' <summary>
    ''' Whether a profile of this type and mode may be opened.
    ''' </summary>
    Public Function AuthorizedProfile(ByVal nProfileType As ObroVia.enuProfileType, ByVal nProfileMode As ObroVia.enuProfileMode) As Boolean
        Return mbRegistered
    End Function

    Public Function AuthorizedEditFlowchart() As Boolean
        Return mbRegistered
    End Function

    Public Function AuthorizedPRO() As Boolean
        Return mbRegistered
    End Function

    Public Function AuthorizedFulcrumBlock() As Boolean
        Return mbRegistered
    End Function

    Public Function AuthorizedTradeProcessorClient() As Boolean
        Return mbRegistered
    End Function

    Public Function AuthorizedTradeProcessorServer() As Boolean
        Return mbRegistered
    End Function

    Public Function AuthorizedNSP31() As Boolean
        Return mbRegistered
    End Function

    Public Function AuthorizedNSP33() As Boolean
        Return mbRegistered
    End Function

    Public Function AuthorizedNSP35() As Boolean
        Return mbRegistered
    End Function

    Public Function AuthorizedARM2Stocks() As Boolean
        Return mbRegistered
    End Function

    Public Function AuthorizedARM2Futures() As Boolean
        Return mbRegistered
    End Function

    Public Function AuthorizedARM2Funds() As Boolean
        Return mbRegistered
    End Function

    Public Function AuthorizedARM3Stocks() As Boolean
        Return mbRegistered
    End Function

    Public Function AuthorizedARM3Futures() As Boolean
        Return mbRegistered
    End Function

    Public Function AuthorizedARM3Funds() As Boolean
        Return mbRegistered
    End Function

    Public Function AuthorizedARM4Stocks() As Boolean
        Return mbRegistered
    End Function

    Public Function AuthorizedARM4Futures() As Boolean
        Return mbRegistered
    End Function

    Public Function AuthorizedARM4Funds() As Boolean
        Return mbRegistered
    End Function

End Class
