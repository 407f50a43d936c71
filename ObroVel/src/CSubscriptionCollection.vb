''' <summary>
''' One data subscription of the user: its name, the market date it is complete to and when it was
''' last updated.
''' </summary>
<ComClass(CSubscriptionClassId, CSubscriptionInterfaceId, CSubscriptionEventID)>
Public Class CSubscription

    Public Sub New()
    End Sub

    Public Sub New(ByVal sName As String, ByVal dMarketDate As Date, ByVal dLastUpdated As Date)
        Name = sName
        MarketDate = dMarketDate
        LastUpdated = dLastUpdated
    End Sub

    Public Property Name() As String
    Public Property MarketDate() As Date
    Public Property LastUpdated() As Date

End Class

''' <summary>
''' The user's subscriptions, as a download sends and receives them.
''' </summary>
<ComClass(CSubscriptionCollectionClassId, CSubscriptionCollectionInterfaceId, CSubscriptionCollectionEventID)>
Public Class CSubscriptionCollection
    Inherits List(Of CSubscription)

End Class
