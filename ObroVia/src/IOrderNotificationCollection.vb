' Store of order notifications identified by account, symbol, country, exchange, symbol type and
' date, which are the same six fields an IOrderNotification carries. That lets AddNotification
' take only the object, while Remove, Contains and the default property take the six values.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
<Guid("3975ABCE-A59D-460D-96FC-990025A201C4")> Public Interface IOrderNotificationCollection

    Sub ClearNotifications()

    Sub RemoveNotification(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal dDate As Date)

    Function ContainsNotification(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal dDate As Date) As Boolean

    Sub AddNotification(ByVal oNotification As IOrderNotification)

    Function NotificationsByAccount(ByVal sAccountName As String) As IOrderNotification()

    ''' <summary>
    ''' Default property with six parameters: c(sAccount, sSymbol, sCountry, sExchange, nType,
    ''' dDate) reads or replaces one notification.
    ''' </summary>
    Default Property Notification(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal dDate As Date) As IOrderNotification

    ReadOnly Property Notifications() As IOrderNotification()

    ReadOnly Property NumNotifications() As Integer

End Interface
