''' <summary>
''' Maps INSStopInfo onto overridable members, so derived classes only store the stops and answer
''' the per-stop queries by nStop.
''' </summary>
Public MustInherit Class CStopInfoBase
    Implements INSStopInfo

    ''' <summary>
    ''' The host passes an INSPlottable; CType throws InvalidCastException unless it is a CStopBase
    ''' or derives from one. Returns the index (nStop) under which the host reads the added stop.
    ''' </summary>
    Private Function INSStopInfo_AddStop(ByVal oStop As INSPlottable) As Integer Implements INSStopInfo.AddStop
        AddStop(CType(oStop, CStopBase))
        Return NumStops - 1
    End Function

    Public MustOverride Sub Dispose()
    Public MustOverride Sub AddStop(ByVal oStop As CStopBase)
    Public MustOverride ReadOnly Property NumStops() As Integer Implements INSStopInfo.NumStops
    Public MustOverride ReadOnly Property Unit(ByVal nStop As Integer) As enuPriceUnit Implements INSStopInfo.Unit
    Public MustOverride ReadOnly Property UsesClose(ByVal nStop As Integer) As Boolean Implements INSStopInfo.UsesClose
    Public MustOverride ReadOnly Property EntryCalcOption(ByVal nStop As Integer) As INSStops.enuEntryCalcOptions Implements INSStopInfo.EntryCalcOption
    Public MustOverride ReadOnly Property NumParams(ByVal nStop As Integer) As Integer Implements INSStopInfo.NumParams
    Public MustOverride ReadOnly Property ParamValue(ByVal nStop As Integer, ByVal nParam As Integer) As Single Implements INSStopInfo.ParamValue
End Class
