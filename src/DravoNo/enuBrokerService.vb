' Broker service wanted: orders 0, prices 1, or all 2.
Imports System.Runtime.InteropServices
<Guid("F1AF1C7A-0578-40D8-8F26-7634E0930B40")> _
Public Enum enuBrokerService
    enuBrokerServiceOrder
    enuBrokerServicePrices
    enuBrokerServiceAll
End Enum
