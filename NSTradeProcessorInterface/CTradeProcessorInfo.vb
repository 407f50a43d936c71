Option Strict On
Option Explicit On

''' <summary>
''' The sender of an order, made by the client and sent by value to the server; the computer user
''' and machine are the client's own.
''' </summary>
<Serializable()> _
Public Class CTradeProcessorInfo
    Implements ITradeProcessorClientInfo

    ''' <summary>
    ''' Every field is ReadOnly, so an instance's values are fixed once it is constructed, and each
    ''' property only returns its field.
    ''' </summary>
    Private ReadOnly mnCustNum As Integer
    Private ReadOnly msFullName As String
    ''' <summary>
    ''' Filled by field initializers when New runs on the side that constructs the object.
    ''' Serialization carries these stored strings rather than re-reading the environment where the
    ''' object arrives.
    ''' </summary>
    Private ReadOnly msComputerUser As String = Environment.UserName
    Private ReadOnly msMachineName As String = Environment.MachineName
    Private ReadOnly msProduct As String
    Private ReadOnly msKey As String
    Private ReadOnly mdTimeStamp As Date

    ''' <summary>
    ''' Arguments are stored as given, with no check for Nothing, empty or out-of-range values. The
    ''' user and machine fields are not parameters, so callers cannot set them.
    ''' </summary>
    Public Sub New(ByVal nCustNum As Integer, ByVal sFullName As String, ByVal sProduct As String, ByVal sKey As String, ByVal dTimeStamp As Date)
        mnCustNum = nCustNum
        msFullName = sFullName
        msProduct = sProduct
        msKey = sKey
        mdTimeStamp = dTimeStamp
    End Sub

    Public ReadOnly Property CustNum() As Integer Implements ITradeProcessorClientInfo.CustNum
        Get
            Return mnCustNum
        End Get
    End Property

    Public ReadOnly Property FullName() As String Implements ITradeProcessorClientInfo.FullName
        Get
            Return msFullName
        End Get
    End Property

    Public ReadOnly Property ComputerUser() As String Implements ITradeProcessorClientInfo.ComputerUser
        Get
            Return msComputerUser
        End Get
    End Property

    Public ReadOnly Property MachineName() As String Implements ITradeProcessorClientInfo.MachineName
        Get
            Return msMachineName
        End Get
    End Property

    Public ReadOnly Property Product() As String Implements ITradeProcessorClientInfo.Product
        Get
            Return msProduct
        End Get
    End Property

    Public ReadOnly Property Key() As String Implements ITradeProcessorClientInfo.Key
        Get
            Return msKey
        End Get
    End Property

    ''' <summary>
    ''' Returns the caller's dTimeStamp unchanged, not the moment of construction, with whatever
    ''' Date kind the caller supplied.
    ''' </summary>
    Public ReadOnly Property TimeStamp() As Date Implements ITradeProcessorClientInfo.TimeStamp
        Get
            Return mdTimeStamp
        End Get
    End Property

End Class
