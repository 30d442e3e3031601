Imports System.Drawing
Imports System.IO
Imports DravoNo
Imports VTTradePlanEngine100

''' <summary>
''' Fulcrums and the trade plan overlay of the charts as the program's start joins them: the broker
''' manager (VTBrokerageEngine100) with its paper broker, trade plan manager and fulcrum manager, the main window with
''' a chart of the symbol (VTCore100), over the data manager, analysis manager and utility object.
''' </summary>
Public Class FulcrumAndChartTests
    Inherits ProgramTest

    Private ReadOnly moMain As Form

    ''' <summary>A fulcrum line drawn on a chart: the line through (Date1, Price1) and (Date2, Price2).</summary>
    Private Class CFulcrumLine
        Inherits VTGraphs100.CDrawBase

        Public Overrides ReadOnly Property Name() As String
            Get
                Return "Fulcrum"
            End Get
        End Property

        Public Overrides ReadOnly Property Type() As enuGraphType
            Get
                Return enuGraphType.enuFulcrum
            End Get
        End Property

        Protected Overrides Function Lines() As List(Of Tuple(Of Single, Single, Single, Single))
            Return New List(Of Tuple(Of Single, Single, Single, Single)) From {Segment( _
                BarProperty(CType(enuFulcrumProp.enuLinePropDate1, VTGraphs100.enuOPProperties)), ValueProperty(CType(enuFulcrumProp.enuLinePropPrice1, VTGraphs100.enuOPProperties)), _
                BarProperty(CType(enuFulcrumProp.enuLinePropDate2, VTGraphs100.enuOPProperties)), ValueProperty(CType(enuFulcrumProp.enuLinePropPrice2, VTGraphs100.enuOPProperties)))}
        End Function
    End Class

    ''' <summary>The program's main window, where the charts open.</summary>
    Public Sub New()
        moMain = New Form With {.IsMdiContainer = True, .Size = New Size(900, 600)}
        moMain.Show()
        VTUtility100.modUtilityMain.goMainWindow = New VTCore100.CWindowInfo(moMain)
    End Sub

    Public Overrides Sub Dispose()
        moMain.Close()
        MyBase.Dispose()
    End Sub

    Private Shared Function IBM() As CNSDPBase
        Return VTProcess100.modMain.goDPMgr.GetDP("IBM", "US", "", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1)
    End Function

    Private Shared Function FindControl(Of T As Control)(ByVal oParent As Control, ByVal fnMatch As Func(Of T, Boolean)) As T
        Return oParent.Controls.OfType(Of T)().FirstOrDefault(fnMatch)
    End Function

    ''' <summary>
    ''' The user draws a fulcrum on the open chart of IBM, flat at fLevel across the data, and adds it
    ''' in the fulcrum editor for 100 shares, its settings the saved defaults: arm and trade on the last
    ''' trade, no cushions. Returns the fulcrum's ID.
    ''' </summary>
    Private Function DrawFulcrum(ByVal oManager As ITradePlanManager, ByVal fLevel As Single) As Integer
        Dim oIni As New VTUtility100.CIni(EvveRen.CDBUtils.BrokerageDBPath(), EvveRen.CDBUtils.INITableName())
        oIni.SaveData("Fulcrum Settings", "Armed Rule", 0)
        oIni.SaveData("Fulcrum Settings", "Trade Rule", 0)
        oIni.SaveData("Fulcrum Settings", "Fulcrum Cushion Active", False)
        oIni.SaveData("Fulcrum Settings", "Trading Cushion Active", False)
        oIni.Dispose()

        Dim oChart As VTCore100.CChart = VTCore100.CChart.OfSymbol("IBM")
        oChart.Open(moMain)
        Dim oDP As CNSDPBase = oChart.Data
        Dim oLine As New CFulcrumLine
        oLine.SetProperties(enuFulcrumProp.enuLinePropDate1, oDP.Date(0))
        oLine.SetProperties(enuFulcrumProp.enuLinePropPrice1, fLevel)
        oLine.SetProperties(enuFulcrumProp.enuLinePropDate2, oDP.Date(oDP.NumRec - 1))
        oLine.SetProperties(enuFulcrumProp.enuLinePropPrice2, fLevel)
        Dim oSymbol As INSSymbol = Nothing
        Assert.True(moCoreLib.GetSymbolInfo("IBM", "US", oSymbol))

        oManager.FulcrumManager.AddFulcrum(oLine, oSymbol, oDP, Now, "Default")
        Dim oEditor As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType().Name = "frmEditFulcrum")
        FindControl(Of TextBox)(oEditor, Function(t) True).Text = "100"
        FindControl(Of Button)(oEditor, Function(b) b.Text = "Add").PerformClick()
        Assert.True(oEditor.IsDisposed)
        Return CInt(oLine.GetTag())
    End Function

    Private Function Fulcrum(ByVal oManager As ITradePlanManager, ByVal nID As Integer) As IFulcrum
        Return CType(oManager.FulcrumManager.Fulcrums()(nID), IFulcrum)
    End Function

    <Fact>
    Public Sub AFulcrumArmedUnderItsLevelFiresIntoAPlanOnTheTickThatCrossesIt()
        Dim oManager As ITradePlanManager = StartBrokerage()
        Dim nID As Integer = DrawFulcrum(oManager, 111)
        ' the line is above the last close (109): a long fulcrum, armed while the price is under it
        Assert.Equal(IFulcrum.enuFulcrumTradeCondition.enuLong, Fulcrum(oManager, nID).TradeCondition)
        Assert.Equal(IFulcrum.enuFulcrumState.enuArmed, Fulcrum(oManager, nID).State)
        Assert.False(oManager.HasActiveTradePlan(ACCOUNT, "IBM", "US", "", enuSymbolType.enuSymbolTypeStock))

        VTProcess100.modMain.goDataServer.Connect()
        AppendTicks("2024-01-12 15:00:00,110.5,100")
        Assert.True(WaitFor(Function() IBM().Close(IBM().NumRec - 1) = 110.5F))
        Assert.Equal(IFulcrum.enuFulcrumState.enuArmed, Fulcrum(oManager, nID).State)

        AppendTicks("2024-01-12 15:01:00,111.5,100")
        Assert.True(WaitFor(Function() oManager.HasActiveTradePlan(ACCOUNT, "IBM", "US", "", enuSymbolType.enuSymbolTypeStock)))
        Assert.Equal(IFulcrum.enuFulcrumState.enuFired, Fulcrum(oManager, nID).State)
        ' the plan is the default template's long side for the fulcrum's 100 shares
        Dim oPlan As ITradePlan = oManager.ActiveTradePlan(ACCOUNT, "IBM", "US", "", enuSymbolType.enuSymbolTypeStock)
        Assert.True(oPlan.LongSide)
        Assert.Equal(100.0F, oPlan.InitialQuantity)
    End Sub

    <Fact>
    Public Sub AFulcrumOfMinus100SharesFiresIntoAPlanFor100()
        Dim sError As String = String.Empty
        Dim oManager As ITradePlanManager = StartBrokerage()
        Assert.True(oManager.CreateTradePlanFromFulcrum(IBM(), IBM().NumRec - 1, 111, "Default", "Default", ACCOUNT, IOrder.enuOrderAction.enuBuy, -100, False, sError), sError)
        Assert.Equal(100.0F, oManager.ActiveTradePlan(ACCOUNT, "IBM", "US", "", enuSymbolType.enuSymbolTypeStock).InitialQuantity)
    End Sub

    <Fact>
    Public Sub AFulcrumIsKeptInTheBrokerageAndTheNextStartRestoresItAsLastEdited()
        Dim oStarted As ITradePlanManager = StartBrokerage()
        Dim nID As Integer = DrawFulcrum(oStarted, 111)
        ' edited: 75 shares
        Dim oSymbol As INSSymbol = Nothing
        Assert.True(moCoreLib.GetSymbolInfo("IBM", "US", oSymbol))
        Assert.True(oStarted.FulcrumManager.EditFulcrum(nID, oSymbol, IBM(), "Default"))
        Dim oEditor As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f.GetType().Name = "frmEditFulcrum")
        FindControl(Of TextBox)(oEditor, Function(t) True).Text = "75"
        FindControl(Of Button)(oEditor, Function(b) b.Text = "Update").PerformClick()

        Dim oManager As ITradePlanManager = RestartBrokerage()
        Dim oFulcrum As IFulcrum = Fulcrum(oManager, nID)
        Assert.NotNull(oFulcrum)
        Assert.Equal(111.0F, oFulcrum.Price2)
        Assert.Equal(IFulcrum.enuFulcrumState.enuArmed, oFulcrum.State)
        Assert.Equal(75.0F, oFulcrum.InitialQuantity)
        Assert.Equal("Default", oFulcrum.TradePlan)
        Assert.True(oManager.FulcrumManager.ActiveFulcrumExists("IBM", "US", "", enuSymbolType.enuSymbolTypeStock))

        ' deleted, it is gone at the start after
        Assert.True(oManager.FulcrumManager.DeleteFulcrum(nID))
        moBrokerManager.Shutdown()
        Assert.False(StartBrokerage().FulcrumManager.FulcrumLoaded(nID))
    End Sub

    <Fact>
    Public Sub TheChartDrawsThePlansStopOnItsPriceRowAndADragThereMovesTheStopToTheRowsPrice()
        Dim sError As String = String.Empty
        Dim oManager As ITradePlanManager = StartBrokerage()
        ' the default template: buy at the market, then a stop 5% under the fill
        Assert.True(oManager.CreateTradePlanAuto(IBM(), IBM().NumRec - 1, 109, "Default", "Default", ACCOUNT, IOrder.enuOrderAction.enuBuy, 100, False, sError), sError)
        VTProcess100.modMain.goDataServer.Connect()
        AppendTicks("2024-01-12 15:01:00,110,100")
        Assert.True(WaitFor(Function() Broker.OpenOrderCollection.NumOrders = 1 AndAlso Broker.OpenOrderCollection.Orders(0).OrderAction = IOrder.enuOrderAction.enuSell))
        Dim fStop As Single = CSng(Broker.OpenOrderCollection.Orders(0).StopPrice)

        Dim oChart As VTCore100.CChart = VTCore100.CChart.OfSymbol("IBM")
        Dim oPicture As Bitmap = oChart.Render(New Size(600, 400))
        Dim nRow As Integer = CInt(Math.Round(oChart.YUserToDev(fStop, enuScaleTypes.enuScaleDevice)))
        ' the stop's marker sits in the column beside the price scale, and its line runs from the
        ' step's bar to it along the stop's pixel row
        Dim nColumn As Integer = CInt(oChart.UserScales(enuScaleTypes.enuScaleEvenPixels).tDevScale.fOriginX)
        Dim nBar As Integer = CInt(oChart.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fOriginX + oChart.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fWidth) - 6
        Assert.Equal(Color.Black.ToArgb(), oPicture.GetPixel(nBar, nRow).ToArgb())
        Assert.NotEqual(Color.Black.ToArgb(), oPicture.GetPixel(nBar, nRow - 3).ToArgb())

        Dim nNewRow As Integer = nRow + 40
        Assert.True(oChart.MouseDown(MouseButtons.Left, Keys.None, nColumn + 12, nRow))
        ' the chart redraws after the press too, and the drag goes on 40 pixels at once
        oChart.Render(New Size(600, 400))
        Assert.True(oChart.MouseMove(MouseButtons.Left, Keys.None, nColumn + 12, nNewRow))
        ' the chart redraws while the stop is dragged
        oChart.Render(New Size(600, 400))
        oChart.MouseUp(MouseButtons.Left, Keys.None, nColumn + 12, nNewRow)
        Dim fNewStop As Single = CSng(Broker.OpenOrderCollection.Orders.Single.StopPrice)
        Assert.True(fNewStop < fStop)
        Assert.Equal(nNewRow, CInt(Math.Round(oChart.YUserToDev(fNewStop, enuScaleTypes.enuScaleDevice))))
    End Sub

    <Fact>
    Public Sub WithNoPlanTheMarkerAtTheColumnsFootDraggedUpAtAUsersPaceOpensTheTradeManager()
        StartBrokerage()
        Dim oChart As VTCore100.CChart = VTCore100.CChart.OfSymbol("IBM")
        oChart.Render(New Size(600, 400))
        Dim nColumn As Integer = CInt(oChart.UserScales(enuScaleTypes.enuScaleEvenPixels).tDevScale.fOriginX) + 12
        Dim nFoot As Integer = CInt(oChart.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fOriginY) - 8
        Assert.True(oChart.MouseDown(MouseButtons.Left, Keys.None, nColumn, nFoot))
        oChart.Render(New Size(600, 400))
        Assert.True(oChart.MouseMove(MouseButtons.Left, Keys.None, nColumn, nFoot - 60))
        oChart.MouseUp(MouseButtons.Left, Keys.None, nColumn, nFoot - 60)
        Application.OpenForms.OfType(Of frmTradeManager)().Single(Function(f) f.Visible).Close()
    End Sub

End Class
