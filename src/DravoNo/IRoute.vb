Imports System.Runtime.InteropServices

''' <summary>
''' The fixed Guid gives this interface a stable COM identity, so changing it breaks clients bound
''' to the old value.
''' </summary>
<Guid("D3E8472D-85AD-4D72-823D-0D832C8C7470")> _
Public Interface IRoute

    ''' <summary>
    ''' Takes the order-type enum nested in IOrder, so this interface depends on IOrder.
    ''' </summary>
    Function IsAllowableOrderType(ByVal nOrderType As IOrder.enuOrderType) As Boolean
    Function IsAllowableTIF(ByVal nTimeInForce As IOrder.enuTimeInForce) As Boolean

    ''' <summary>
    ''' Each property here lacks ReadOnly or WriteOnly, so implementers must supply both Get and
    ''' Set.
    ''' </summary>
    Property AllowDay() As Boolean
    Property AllowDayPlus() As Boolean
    Property AllowGTC() As Boolean
    Property AllowIOC() As Boolean
    Property AllowMarket() As Boolean
    Property AllowMOC() As Boolean
    Property AllowMOO() As Boolean
    Property AllowOptions() As Boolean
    Property AllowFutures() As Boolean
    Property AllowPref() As Boolean
    Property AllowReplace() As Boolean
    Property AllowStop() As Boolean
    Property AllowStopLimit() As Boolean
    Property AllowTimeTriggered() As Boolean
    Property AllowTrailingStop() As Boolean
    ''' <summary>
    ''' On a single route this is only a flag. IRouteCollection.DefaultRoute returns the route
    ''' object itself.
    ''' </summary>
    Property DefaultRoute() As Boolean
    Property Name() As String

End Interface
