Imports System.Runtime.InteropServices

''' <summary>Commitments-of-traders data a data series carries for a commodity.</summary>
<Guid(IOTCOTCommodityDataGUID)> _
Public Interface IOTCOTCommodityData
End Interface
