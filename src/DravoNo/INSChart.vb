' Declares a chart contract that exposes the record count, the right-edge date, a backtest date
' range, the main data provider and providers for other periodicity and compression pairs. It also
' holds layout flags and a menu event sink set through SetMenuEvent.
Option Explicit On
Option Strict On

<System.Runtime.InteropServices.Guid("8925A471-B382-422F-9F2A-0F29FE441492")> _
Public Interface INSChart

    Property NumRec() As Integer

    Property RightDate() As Date

    Property BTStartDate() As Date

    Property BTEndDate() As Date


    ReadOnly Property DP() As IOTDP


    ''' <summary>
    ''' This is a default property, so oChart(periodicity, compression) returns the provider for
    ''' that pair.
    ''' </summary>
    Default ReadOnly Property DPEx(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IOTDP


    Sub SetDirty(ByVal sReason As String)

    Sub PeriodicityCompression(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)

    Sub SetMenuEvent(ByVal oEvent As INSChartMenuEvents)

    Property AutoScale() As Boolean

    Property AutoScaleLockVisible() As Boolean

    Property Template() As Object

    ReadOnly Property ChartHandle() As Integer

    Property ExpandedTop() As Boolean

    Property ExpandedSide() As Boolean

    Property SelectedTab() As Integer

End Interface
