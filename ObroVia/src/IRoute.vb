' Capabilities of one order route: a name, a set of Boolean Allow flags covering order types,
' time-in-force variants and features, and three IsAllowable checks taking an order type, a TIF or
' a volume type.
Option Explicit On
Option Strict On

<System.Runtime.InteropServices.Guid("EE166A99-52ED-48A8-B16C-6873D7668289")>
Public Interface IRoute

#Region "Methods"

    Function IsAllowableOrderType(ByVal nOrderType As IOrder.enuOrderType) As Boolean

    Function IsAllowableTIF(ByVal nTimeInForce As IOrder.enuTimeInForce) As Boolean

    Function IsAllowableVolumeType(ByVal nVolumeType As IOrder.enuVolumeType) As Boolean

#End Region

#Region "Properties"
    Property AllowConditional() As Boolean

    Property AllowDay() As Boolean

    Property AllowDayNB() As Boolean

    Property AllowDayPlus() As Boolean

    Property AllowDisc() As Boolean

    Property AllowDiscReserve() As Boolean

    Property AllowGTC() As Boolean

    Property AllowIOC() As Boolean

    Property AllowLOC() As Boolean

    Property AllowLOO() As Boolean

    Property AllowMarket() As Boolean

    Property AllowMOC() As Boolean

    Property AllowMOO() As Boolean

    Property AllowOptionsFutures() As Boolean

    Property AllowPref() As Boolean

    Property AllowReplace() As Boolean

    Property AllowReserve() As Boolean

    Property AllowStop() As Boolean

    Property AllowStopLimit() As Boolean

    Property AllowTimeTriggered() As Boolean

    Property AllowTrailingStop() As Boolean

    Property AllowTTO() As Boolean

    ''' <summary>
    ''' Unlike IRouteCollection.DefaultRoute, which returns an IRoute, this is a Boolean flag on the
    ''' route itself.
    ''' </summary>
    Property DefaultRoute() As Boolean

    Property Name() As String

#End Region

End Interface
