Imports DravoNo
Imports EvveRen

Partial Public Class CTradePlanManager

    ''' <summary>Brokerage Options item: False once the user has said not to be warned of data that is not current.</summary>
    Private Const INI_ITEM_DATA_NOT_CURRENT As String = "Warn Data Not Current"

    ''' <summary>The positions window (View &gt; Positions); a closed one is made again.</summary>
    Private moTradeSummary As frmTradeSummary

    ''' <summary>
    ''' View &gt; Positions in the main window: the orders and positions of the broker's default
    ''' account, symbol by symbol, with the pending orders of the symbol's trade plan.
    ''' </summary>
    Public Sub ShowPositions()
        If moClient Is Nothing OrElse moClient.DefaultAccount Is Nothing Then Exit Sub
        If moTradeSummary Is Nothing OrElse moTradeSummary.IsDisposed Then
            moTradeSummary = New frmTradeSummary
            moTradeSummary.Initialize(Me, moClient, moDataManager, moOTUtility)
        End If
        moTradeSummary.Show()
        moTradeSummary.BringToFront()
    End Sub

    ''' <summary>
    ''' Whether a plan submitted from a trade window goes ahead on its symbol's data. The data is
    ''' current when its daily bars reach the last trading day before today (today's bar may still
    ''' be to come); on older data the user is asked (frmDataNotCurrent), unless told not to ask again.
    ''' </summary>
    Private Function DataCurrentApproved(ByVal oTradePlan As ITradePlan) As Boolean
        Dim oDP As CNSDPBase = moDataManager.GetDP(oTradePlan.Symbol, oTradePlan.Country, oTradePlan.Exchange, oTradePlan.SymbolType, enuPeriodicity.enuPeriodDaily, 1)
        Dim nLastRec As Integer = CTradePlanUtils.GetLastRec(oDP)
        If nLastRec < 0 Then Return True

        Dim oPeriod As INSTradePeriodPC = oDP.TradePeriod(enuPeriodicity.enuPeriodDaily, 1)
        Dim dLastDay As Date = oPeriod.MakeTradeDate(goGlobals.OT_Now).AddDays(-1)
        Do While Not oPeriod.IsValidDate(dLastDay)
            dLastDay = dLastDay.AddDays(-1)
        Loop
        If oPeriod.MakeTradeDate(oDP.Date(nLastRec)) >= dLastDay Then Return True

        Dim oIni As New CIni(CDBUtils.BrokerageDBPath(), CDBUtils.INITableName())
        Try
            If Not oIni.LoadData("Brokerage Options", INI_ITEM_DATA_NOT_CURRENT, True) Then Return True
            Using oWarning As New frmDataNotCurrent
                If oWarning.ShowDialog() <> DialogResult.OK Then Return False
                If Not oWarning.GetValue() Then oIni.SaveData("Brokerage Options", INI_ITEM_DATA_NOT_CURRENT, False)
            End Using
            Return True
        Finally
            oIni.Dispose()
        End Try
    End Function

End Class
