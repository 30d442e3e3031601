Imports System.IO
Imports DravoNo


''' <summary>The utility object as the program's start creates it, over the program's data and analysis managers.</summary>
Public Class CoreLibTests
    Implements IDisposable

    Private ReadOnly msFolder As String = Path.Combine(Path.GetTempPath(), "CoreLibTests" & Guid.NewGuid.ToString("N"))
    Private ReadOnly moCoreLib As New VTCore100.CCoreLib("Default")

    Public Sub New()
        Directory.CreateDirectory(msFolder)
        ' Friday 12 January 2024 trades wholly above Thursday's high: a gap up.
        File.WriteAllLines(Path.Combine(msFolder, "IBM.csv"), {"2024-01-11,,100,101,99,100,1000", "2024-01-12,,103,104,102,104,1000"})
        VTUtility100.modUtilityMain.goGlobals = New VTUtility100.CGlobals
        VTProcess100.modMain.goDataServer = New VTProcess100.CDataServer(msFolder)
        VTProcess100.modMain.goDPMgr = New VTProcess100.CDPMgr(VTProcess100.modMain.goDataServer, New VTProcess100.CSymbolMgr)
        DravoNo.modMain.gdelCreatePlottable = Function(sProgId) CType(Activator.CreateInstance(sProgId.Substring(0, sProgId.IndexOf("."c)), sProgId).Unwrap(), CPlottableBase)
        VTProcess100.modMain.goAnalyzeServer = New VTProcess100.CAnalyzeServer(VTProcess100.modMain.goDataServer, New VTPatternEngine100.CPatternManager)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(msFolder, True)
    End Sub

    <Fact>
    Public Sub SymbolsPeriodsAndSignalsComeFromTheDataAndAnalysisManagers()
        Dim oSymbol As INSSymbol = Nothing
        Assert.True(moCoreLib.GetSymbolInfo("IBM", "US", oSymbol))
        Assert.Equal("IBM", oSymbol.Symbol)
        Assert.False(moCoreLib.GetSymbolInfo("XYZ", "US", oSymbol))

        Dim oDP As CNSDPBase = VTProcess100.modMain.goDPMgr.GetDP("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodWeekly, 1)
        Dim anPeriodicities() As enuPeriodicity = Nothing, anCompressions() As Short = Nothing
        Assert.Equal(2, moCoreLib.LoadedPCs(anPeriodicities, anCompressions))
        Assert.Equal({enuPeriodicity.enuPeriodDaily, enuPeriodicity.enuPeriodWeekly}, anPeriodicities)

        moCoreLib.PeriodicityCompression(enuPeriodicity.enuPeriodDaily, 1)
        Dim oDaily As CNSDPBase = VTProcess100.modMain.goDPMgr.GetDP("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1)
        VTProcess100.modMain.goAnalyzeServer.Analyze(oDaily, 1)
        Dim atLong() As tSymbol = Nothing, atShort() As tSymbol = Nothing
        Dim anLongSignals() As enuSignals = Nothing, anShortSignals() As enuSignals = Nothing
        Dim anLongPatterns() As enuPatternDirection = Nothing, anShortPatterns() As enuPatternDirection = Nothing
        Dim bOnlyPattern As Boolean
        moCoreLib.GetCurrentSignalsAndPatterns(atLong, anLongSignals, anLongPatterns, atShort, anShortSignals, anShortPatterns, bOnlyPattern)
        Assert.Equal("IBM", atLong.Single().sSymbol)
        Assert.Equal(enuPatternDirection.Up, anLongPatterns(0))
        Assert.Empty(atShort)
        Assert.True(bOnlyPattern)
    End Sub

    <Fact>
    Public Sub GraphsAreKeptForTheSymbolsChartsWhichRedrawWhenTheyChange()
        Dim oChart As New CChart(VTProcess100.modMain.goDPMgr.GetDP("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1))
        Dim oLine As New CGraph(enuGraphType.enuGraphTypeLine, 1)
        Dim oFulcrum As New CGraph(enuGraphType.enuFulcrum, 7)
        moCoreLib.AddChart(oChart)
        moCoreLib.AddGraph("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1, oLine)
        moCoreLib.AddGraph("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1, oFulcrum)
        Assert.Equal(2, oChart.mnDirty)

        Assert.Same(oFulcrum, moCoreLib.GetGraph("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1, enuGraphType.enuFulcrum, 7))
        Assert.Null(moCoreLib.GetGraph("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodWeekly, 1, enuGraphType.enuFulcrum, 7))
        moCoreLib.SelectGraph("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1, oLine)
        Assert.True(oLine.Selected)
        Assert.False(oFulcrum.Selected)

        moCoreLib.RemoveFulcrum("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, 7)
        Assert.Equal({oLine}, moCoreLib.Graphs("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1))
        ' another symbol's change leaves the chart as it is
        moCoreLib.RefreshChart("MSFT", "US", "NYSE", enuSymbolType.enuSymbolTypeStock)
        Assert.Equal(4, oChart.mnDirty)
    End Sub

    Private Class CChart
        Implements INSChart
        Friend mnDirty As Integer
        Private ReadOnly moDP As IOTDP

        Friend Sub New(ByVal oDP As IOTDP)
            moDP = oDP
        End Sub

        Public ReadOnly Property DP As IOTDP Implements INSChart.DP
            Get
                Return moDP
            End Get
        End Property

        Public Sub SetDirty(sReason As String) Implements INSChart.SetDirty
            mnDirty += 1
        End Sub

        Public Property NumRec As Integer Implements INSChart.NumRec
        Public Property RightDate As Date Implements INSChart.RightDate
        Public Property BTStartDate As Date Implements INSChart.BTStartDate
        Public Property BTEndDate As Date Implements INSChart.BTEndDate
        Default Public ReadOnly Property DPEx(nPeriodicity As enuPeriodicity, nCompression As Short) As IOTDP Implements INSChart.DPEx
            Get
                Return moDP
            End Get
        End Property
        Public Sub PeriodicityCompression(nPeriodicity As enuPeriodicity, nCompression As Short) Implements INSChart.PeriodicityCompression
        End Sub
        Public Sub SetMenuEvent(oEvent As INSChartMenuEvents) Implements INSChart.SetMenuEvent
        End Sub
        Public Property AutoScale As Boolean Implements INSChart.AutoScale
        Public Property AutoScaleLockVisible As Boolean Implements INSChart.AutoScaleLockVisible
        Public Property Template As Object Implements INSChart.Template
        Public ReadOnly Property ChartHandle As Integer Implements INSChart.ChartHandle
        Public Property ExpandedTop As Boolean Implements INSChart.ExpandedTop
        Public Property ExpandedSide As Boolean Implements INSChart.ExpandedSide
        Public Property SelectedTab As Integer Implements INSChart.SelectedTab
    End Class

    Private Class CGraph
        Inherits CGraphBase
        Private ReadOnly mnType As enuGraphType
        Private moTag As Object

        Friend Sub New(ByVal nType As enuGraphType, ByVal nTag As Integer)
            mnType = nType
            moTag = nTag
        End Sub

        Public Overrides ReadOnly Property Type As enuGraphType
            Get
                Return mnType
            End Get
        End Property
        Public Overrides Function GetTag() As Object
            Return moTag
        End Function
        Public Overrides Sub SetTag(oTag As Object)
            moTag = oTag
        End Sub
        Public Overrides Property Selected As Boolean
        Public Overrides Property GraphScale As Integer
        Public Overrides Sub Initialize(oPicture As IOTPicture, oGraphManager As IOTGraphManager, oDP As COTDPBase)
        End Sub
        Public Overrides Sub Terminate()
        End Sub
        Public Overrides ReadOnly Property Name As String
            Get
                Return "Test"
            End Get
        End Property
        Public Overrides Function GetProperties(nPropID As Short) As Object
            Return Nothing
        End Function
        Public Overrides Sub SetProperties(nPropID As Short, Value As Object)
        End Sub
        Public Overrides Function GetSettings() As Byte()
            Return Nothing
        End Function
        Public Overrides Sub SetSettings(oSettings() As Byte)
        End Sub
        Public Overrides ReadOnly Property IsEmpty As Boolean
        Public Overrides Sub Draw(fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single, nStartRec As Integer, nEndRec As Integer)
        End Sub
        Public Overrides Function MouseMove(nButton As enuMouseButtons, Shift As enuKeyMasks, fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single) As Boolean
            Return False
        End Function
        Public Overrides Function MouseDown(nButton As enuMouseButtons, Shift As enuKeyMasks, fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single) As Boolean
            Return False
        End Function
        Public Overrides Function MouseUp(nButton As enuMouseButtons, Shift As enuKeyMasks, fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single) As Boolean
            Return False
        End Function
    End Class

End Class
