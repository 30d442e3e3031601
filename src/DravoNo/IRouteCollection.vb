' Contract for a name-keyed set of order routes. Routes are added, removed, tested and read by
' name, including through the default Route property, and a separate DefaultRoute is exposed.
Imports System.Runtime.InteropServices

<Guid("20E088EB-DD4C-4950-BFEA-007C780D6E9F")> _
Public Interface IRouteCollection

    Sub ClearRoutes()
    Sub RemoveRoute(ByVal sRouteName As String)
    Function ContainsRoute(ByVal sRouteName As String) As Boolean
    Sub AddRoute(ByVal sRouteName As String, ByVal oRoute As IRoute)

    Default Property Route(ByVal sRouteName As String) As IRoute
    ReadOnly Property DefaultRoute() As IRoute
    ReadOnly Property Routes() As IRoute()
    ReadOnly Property NumRoutes() As Integer

End Interface
