Imports System.Runtime.InteropServices

''' <summary>Seasonality data a data series carries.</summary>
<Guid(IOTSeasonalityDataGUID)> _
Public Interface IOTSeasonalityData
End Interface
