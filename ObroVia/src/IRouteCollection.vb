' Named registry of IRoute objects: routes are added, tested and removed by name, the default
' indexer reads or replaces one by name, and DefaultRoute returns a route object.
Option Explicit On
Option Strict On

<System.Runtime.InteropServices.Guid("4E9602BE-0B44-4D35-9732-536C542DDBFA")>
Public Interface IRouteCollection

#Region "Methods"

    Sub ClearRoutes()

    Sub RemoveRoute(ByVal sRouteName As String)

    Function ContainsRoute(ByVal sRouteName As String) As Boolean

    Sub AddRoute(ByVal sRouteName As String, ByVal oRoute As IRoute)

#End Region

#Region "Properties"
    Default Property Route(ByVal sRouteName As String) As IRoute

    ReadOnly Property DefaultRoute() As IRoute

    ReadOnly Property Routes() As IRoute()

    ReadOnly Property NumRoutes() As Integer

#End Region

End Interface
