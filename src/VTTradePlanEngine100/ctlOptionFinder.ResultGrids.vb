' Sets up and fills the option finder's three result grids: a plans grid with one row per option
' template, a positions grid with one row per search result, and a prices grid. Results enter the
' positions table through LoadPositions. RankResults then copies each template's top-ranked
' position into its plan row, using the sort chosen in cmbRankBy; UpdateSorts must set that sort
' first, so RankResults calls it before anything else. The ResultsIndex column ties every
' positions row back to its entry in the results list, so UpdatePositions and GetSelectedResult
' work however the grid is sorted. InitGraph and UpdateLossLevel share moGraph: the first creates
' or adopts the chart object for the target, and the second reads its target points to recompute
' the adjusted loss amounts in moSettings.
Imports DravoNo
Imports VTUtility100
Imports EvveRen
Imports VTIndi100
Imports VTGraphs100
Imports VTCore100
Imports VTReportingEngine100
Imports VTBrokerageUI100
Imports VTEditor100

Partial Public Class ctlOptionFinder
    Inherits DravoNo.ctlBase

#Region " Private Declarations "

    ''' <summary>
    ''' Wrapper for the prices grid, created in InitPriceGrid; declared WithEvents so this class can
    ''' handle its events.
    ''' </summary>
    Private WithEvents moGridPrices As CGrid

#End Region


#Region " Initialization "

    ''' <summary>
    ''' Configures the plans grid, which is bound to the mdvPlans view, so any sort set on that view
    ''' (see UpdateSorts) reorders what the grid shows. The 15 widths are positional and follow the
    ''' column order noted beside each one.
    ''' </summary>
    Private Sub InitPlanGrid(ByVal oIni As CIni)
        Const knNumColumns As Integer = 15
        Dim anColumnWidth(knNumColumns - 1) As Integer

        anColumnWidth(0) = 48   ' select
        anColumnWidth(1) = 150  ' template
        anColumnWidth(2) = 72   ' margin
        anColumnWidth(3) = 72   ' total value
        anColumnWidth(4) = 72   ' gain $
        anColumnWidth(5) = 72   ' gain %
        anColumnWidth(6) = 72   ' risk $
        anColumnWidth(7) = 72   ' risk %
        anColumnWidth(8) = 60   ' greeks...
        anColumnWidth(9) = 60
        anColumnWidth(10) = 60
        anColumnWidth(11) = 60
        anColumnWidth(12) = 60
        anColumnWidth(13) = 60
        anColumnWidth(14) = 60

        CGrid.InitGrid(Me.tdbPlans)
        CGrid.LoadGrid(oIni, Me.tdbPlans, anColumnWidth)

        ' Plans get check-box multi-select; the positions and prices grids use the default CGrid
        ' mode.
        moGridPlans = New CGrid(Me.tdbPlans, CGrid.enuMultiSelect.cgCheckBox)
        Me.tdbPlans.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.DottedCellBorder
        ' FetchRowStyles makes the grid raise its per-row style event, so a handler decides row
        ' appearance instead of a fixed style here.
        Me.tdbPlans.FetchRowStyles = True

        Me.tdbPlans.SetDataBinding(mdvPlans, "")

        ' Visibility is read per column from the INI, defaulting to the current state. The key is
        ' INI_ITEM_COLUMN plus the column name, the same prefix the positions grid uses, so a
        ' column name present in both grids shares one stored setting.
        For Each oColumn As C1.Win.C1TrueDBGrid.C1DisplayColumn In Me.tdbPlans.Splits(0).DisplayColumns
            oColumn.Visible = oIni.LoadData(INI_SECTION_UI, INI_ITEM_COLUMN & oColumn.Name, oColumn.Visible)
        Next oColumn

    End Sub

    ''' <summary>
    ''' Same setup as the plans grid but with 13 columns, no select or template column, and default
    ''' selection mode. It is bound to mdvPositions, whose sort UpdateSorts derives from the plans
    ''' sort.
    ''' </summary>
    Private Sub InitPositionsGrid(ByVal oIni As CIni)
        Const knNumColumns As Integer = 13
        Dim anColumnWidth(knNumColumns - 1) As Integer

        anColumnWidth(0) = 156   ' positions
        anColumnWidth(1) = 82   ' margin
        anColumnWidth(2) = 82   ' total value
        anColumnWidth(3) = 82   ' gain $
        anColumnWidth(4) = 82   ' gain %
        anColumnWidth(5) = 82   ' risk $
        anColumnWidth(6) = 82   ' risk %
        anColumnWidth(7) = 60   ' greeks...
        anColumnWidth(8) = 60
        anColumnWidth(9) = 60
        anColumnWidth(10) = 60
        anColumnWidth(11) = 60
        anColumnWidth(12) = 60

        CGrid.InitGrid(Me.tdbPositions)
        CGrid.LoadGrid(oIni, Me.tdbPositions, anColumnWidth)

        moGridPositions = New CGrid(Me.tdbPositions)
        Me.tdbPositions.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.DottedCellBorder

        Me.tdbPositions.SetDataBinding(mdvPositions, "")

        For Each oColumn As C1.Win.C1TrueDBGrid.C1DisplayColumn In Me.tdbPositions.Splits(0).DisplayColumns
            oColumn.Visible = oIni.LoadData(INI_SECTION_UI, INI_ITEM_COLUMN & oColumn.Name, oColumn.Visible)
        Next oColumn

    End Sub

    ''' <summary>
    ''' When oGraph is supplied it simply becomes moGraph; otherwise a new chart object is built
    ''' from the target points at the current last bar. Nothing is created when there is no data
    ''' (GetLastRec below zero) or when the target type is not top, range or outside, and in those
    ''' cases moGraph keeps its previous value.
    ''' </summary>
    Private Sub InitGraph(ByVal oGraph As IOTGraph, ByVal nOptionTarget As IOptionFinderSettings.enuOptionTargetType)
        If oGraph Is Nothing Then
            Dim nLastRec As Integer = CTradePlanUtils.GetLastRec(moDP)
            If nLastRec < 0 Then Return

            Dim bDraw As Boolean = False

            ' The point layout depends on the target type: top reads index 0, range reads indices
            ' 0 and 8, and outside reads 0, 2, 11 and 15, so the array must be at least that long
            ' for the chosen type.
            Dim oTargetPoints As PointF() = COptionFinder.GetTargetPoints(True, Me.moDP, Me.moSettings, Nothing, nLastRec, GetUserDirection(), bDraw)

            Select Case nOptionTarget
                Case IOptionFinderSettings.enuOptionTargetType.eTop
                    moGraph = New CDrawTarget
                Case IOptionFinderSettings.enuOptionTargetType.eRange
                    moGraph = New CDrawRectangle
                    moGraph.SetProperties(enuOTGraphBarPropBar.BorderWidth, True)
                Case IOptionFinderSettings.enuOptionTargetType.eOutside
                    moGraph = New CDrawOutsideRange
                Case Else
                    Return
            End Select

            moGraph.GraphScale = 1

            ' Registers the object on the chart for the data provider's symbol, exchange and bar
            ' settings before its properties are filled in below.
            With Me.moDP
                moOTUtility.AddGraph(.Symbol, .Country, .Exchange, .SymbolType, .Periodicity, .Compression, moGraph)
            End With

            Select Case nOptionTarget
                Case IOptionFinderSettings.enuOptionTargetType.eTop
                    moGraph.SetProperties(enuOTPropID.ZoneID, enuPCDChartZone.eData)
                    moGraph.SetProperties(enuOPProperties.AllowChanged, enuLineStyle.Solid)
                    ' Point X values are bar offsets turned into dates through ConvertTBOToDate
                    ' with the current periodicity and compression; Y values are used directly as
                    ' prices.
                    moGraph.SetProperties(enuOPProperties.Date1, Me.moDP.ConvertTBOToDate(oTargetPoints(0).X, Me.moDP.Periodicity, Me.moDP.Compression))
                    moGraph.SetProperties(enuOPProperties.Value1, oTargetPoints(0).Y)
                    moGraph.SetProperties(enuOPProperties.bForExchange, True)

                Case IOptionFinderSettings.enuOptionTargetType.eRange
                    moGraph.SetProperties(enuOTPropID.ZoneID, enuPCDChartZone.eData)
                    moGraph.SetProperties(enuOPProperties.AllowChanged, enuLineStyle.Solid)
                    moGraph.SetProperties(enuOPProperties.Date1, Me.moDP.ConvertTBOToDate(oTargetPoints(0).X, Me.moDP.Periodicity, Me.moDP.Compression))
                    moGraph.SetProperties(enuOPProperties.Value1, oTargetPoints(0).Y)
                    moGraph.SetProperties(enuOPProperties.Date2, Me.moDP.ConvertTBOToDate(oTargetPoints(8).X, Me.moDP.Periodicity, Me.moDP.Compression))
                    moGraph.SetProperties(enuOPProperties.Value2, oTargetPoints(8).Y)
                    moGraph.SetProperties(enuOPProperties.bForExchange, True)

                Case IOptionFinderSettings.enuOptionTargetType.eOutside
                    moGraph.SetProperties(enuOTPropID.ZoneID, enuPCDChartZone.eData)
                    ' Unlike top and range, the outside object gets enuLineStyle.None for
                    ' AllowChanged. Its Value3 and Value4 come from points 11 and 15 and have no
                    ' matching dates.
                    moGraph.SetProperties(enuOPProperties.AllowChanged, enuLineStyle.None)
                    moGraph.SetProperties(enuOPProperties.Date1, Me.moDP.ConvertTBOToDate(oTargetPoints(0).X, Me.moDP.Periodicity, Me.moDP.Compression))
                    moGraph.SetProperties(enuOPProperties.Date2, Me.moDP.ConvertTBOToDate(oTargetPoints(2).X, Me.moDP.Periodicity, Me.moDP.Compression))
                    moGraph.SetProperties(enuOPProperties.Value1, oTargetPoints(0).Y)
                    moGraph.SetProperties(enuOPProperties.Value2, oTargetPoints(2).Y)
                    moGraph.SetProperties(enuOPProperties.Value3, oTargetPoints(11).Y)
                    moGraph.SetProperties(enuOPProperties.Value4, oTargetPoints(15).Y)
                    moGraph.SetProperties(enuOPProperties.bForExchange, True)

            End Select
        Else
            moGraph = oGraph
        End If
    End Sub

    ''' <summary>
    ''' Recomputes moSettings.AdjustedLossAmount1 and 2 from the target formulas. The point count
    ''' returned by GetTargetPoints picks the case: 1 point means a point target and 9 means a range
    ''' target. Any other count, or Nothing, leaves the amounts as they were.
    ''' </summary>
    Private Sub UpdateLossLevel(ByVal bInitial As Boolean)

        Dim oIndiLib As New CIndicatorLib
        Dim nLastRec As Integer

        nLastRec = CTradePlanUtils.GetLastRec(moDP)
        If nLastRec < 0 Then Return

        Dim aTargetPoints As PointF() = Nothing
        If Not moGraph Is Nothing Then
            ' The drawn object's current points are passed to GetTargetPoints, so the loss levels
            ' follow where the object now sits; without a graph, Nothing is passed.
            aTargetPoints = CType(moGraph.GetProperties(CShort(enuOTGraphProperty.enuTargetPoints)), PointF())
        End If

        Dim nDirection As IOptionFinderSettings.enuOptionFinderDirection
        nDirection = GetUserDirection()

        Dim bDraw As Boolean = False

        Dim oTargetPoints As PointF() = COptionFinder.GetTargetPoints(True, Me.moDP, Me.moSettings, aTargetPoints, nLastRec, nDirection, bDraw)

        If oTargetPoints Is Nothing Then Return

        If oTargetPoints.Length = 1 Then
            ' Point Target:
            moSettings.AdjustedLossAmount1 = COptionFinder.CalculateTargetFormula("PointLoss", nLastRec, Me.moDP, oIndiLib, True, True, moSettings.TargetType, moSettings.OptionFinderDirection)

        ElseIf oTargetPoints.Length = 9 Then
            ' Range Target:
            moSettings.AdjustedLossAmount1 = COptionFinder.CalculateTargetFormula("RangeLoss1", nLastRec, Me.moDP, oIndiLib, True, True, moSettings.TargetType, moSettings.OptionFinderDirection)
            moSettings.AdjustedLossAmount2 = COptionFinder.CalculateTargetFormula("RangeLoss2", nLastRec, Me.moDP, oIndiLib, True, True, moSettings.TargetType, moSettings.OptionFinderDirection)
            ' For SentimentBoth, both range losses are shifted by the distance between the range
            ' midpoint and the last close. Example: RangePrice1 48 and RangePrice2 52 give a
            ' midpoint of 50; with a close of 49 the offset is 1, so both adjusted amounts drop by
            ' 1, while a close of 51 would raise them by 1.
            If moSettings.OptionFinderDirection = IOptionFinderSettings.enuOptionFinderDirection.SentimentBoth Then
                Dim singleAveOffset As Single = (COptionFinder.CalculateTargetFormula("RangePrice1", nLastRec, Me.moDP, oIndiLib, True, False, moSettings.TargetType, moSettings.OptionFinderDirection) + COptionFinder.CalculateTargetFormula("RangePrice2", nLastRec, Me.moDP, oIndiLib, True, False, moSettings.TargetType, moSettings.OptionFinderDirection)) / 2.0 - moDP.Close(nLastRec)
                moSettings.AdjustedLossAmount1 -= singleAveOffset
                moSettings.AdjustedLossAmount2 -= singleAveOffset

            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the plan table from scratch with one row per template whose target is Option; other
    ''' templates are skipped. All metrics start at zero and the Test flag at False until
    ''' RankResults copies results in.
    ''' </summary>
    Private Sub LoadTemplates(ByVal listTemplates As List(Of ITradePlanTemplate))
        mdtPlans.Clear()

        For Each oTemplate As ITradePlanTemplate In listTemplates
            If oTemplate.Target = ITradePlanTemplate.enuTemplateTarget.Option Then
                Dim oRow As DataRow = mdtPlans.NewRow
                oRow("Test") = False
                oRow("Template") = oTemplate.TemplateName
                oRow("Margin") = 0
                oRow("TotalValue") = 0
                oRow("GainDollar") = 0
                oRow("GainPercent") = 0
                oRow("RiskDollar") = 0
                oRow("RiskPercent") = 0
                oRow("RewardRisk") = 0
                oRow("TheoLast") = 0
                oRow("Delta") = 0
                oRow("Theta") = 0
                oRow("Gamma") = 0
                oRow("Vega") = 0
                mdtPlans.Rows.Add(oRow)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clears and refills the positions table with one row per result, in list order. ResultsIndex
    ''' stores the list position so rows can be mapped back to mlistResults after the view is
    ''' sorted. PositionSort holds the key that UpdateSorts substitutes when a sort names Position.
    ''' </summary>
    Private Sub LoadPositions(ByVal listResults As List(Of COptionFinderResult))
        mdtPositions.Clear()

        For nResult As Integer = 0 To listResults.Count - 1
            Dim oResult As COptionFinderResult = listResults.Item(nResult)
            Dim oRow As DataRow = mdtPositions.NewRow
            oRow("ResultsIndex") = nResult
            oRow("Template") = oResult.Template.TemplateName
            oRow("Position") = BuildPositionString(oResult.Positions)
            oRow("Margin") = oResult.Margin
            oRow("TotalValue") = oResult.TotalValue
            oRow("GainDollar") = oResult.GainDollar
            oRow("GainPercent") = oResult.GainPercent
            oRow("RiskDollar") = oResult.RiskDollar
            oRow("RiskPercent") = oResult.RiskPercent
            oRow("RewardRisk") = oResult.RewardRisk
            oRow("TheoLast") = oResult.TheoreticalLast
            oRow("Delta") = oResult.Delta
            oRow("Theta") = oResult.Theta
            oRow("Gamma") = oResult.Gamma
            oRow("Vega") = oResult.Vega
            oRow("PositionSort") = BuildPositionSortString(oResult.Positions)
            mdtPositions.Rows.Add(oRow)
        Next

    End Sub

    ''' <summary>
    ''' Refreshes risk, reward/risk, theoretical last and greeks in rows that LoadPositions already
    ''' created; margin, total value and gain columns keep their values. The list must be in the
    ''' same order as when it was loaded and no longer than the table.
    ''' </summary>
    Private Sub UpdatePositions(ByVal listResults As List(Of COptionFinderResult))
        If listResults Is Nothing OrElse listResults.Count <= 0 Then Return

        Dim oView As New DataView(mdtPositions)
        ' Sorting a fresh view by ResultsIndex makes view row n the row for result n. For example,
        ' with ResultsIndex values 0, 1 and 2 stored in any grid order, view item 1 is the row
        ' created from listResults(1).
        oView.Sort = "[ResultsIndex] Asc"                    ' Index

        For nResult As Integer = 0 To listResults.Count - 1
            Dim oResult As COptionFinderResult = listResults.Item(nResult)
            Dim oRow As DataRowView = oView.Item(nResult)
            oRow("RiskDollar") = oResult.RiskDollar
            oRow("RiskPercent") = oResult.RiskPercent
            oRow("RewardRisk") = oResult.RewardRisk
            oRow("TheoLast") = oResult.TheoreticalLast
            oRow("Delta") = oResult.Delta
            oRow("Theta") = oResult.Theta
            oRow("Gamma") = oResult.Gamma
            oRow("Vega") = oResult.Vega
        Next

        ' Commits the edits so the rows no longer carry a modified state.
        mdtPositions.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Fills each plan row with the metrics of its best position. A private view over the positions
    ''' table takes the same sort as mdvPositions, is filtered to one template, and contributes its
    ''' first row; templates with no positions are reset to zero.
    ''' </summary>
    Private Sub RankResults()


        ' Runs first so mdvPlans and mdvPositions carry the sort for the current rank choice,
        ' since the copied sort below decides which position counts as best.
        UpdateSorts()

        Dim oView As New DataView(mdtPositions)
        oView.Sort = Me.mdvPositions.Sort

        For Each oRow As DataRowView In Me.mdvPlans
            ' The template name passes through SQLFixup before it is placed in quotes inside the
            ' filter expression.
            oView.RowFilter = "[Template] = '" & VTLoadSave100.modGeneral.SQLFixup(oRow("Template")) & "'"

            If oView.Count > 0 Then
                Dim oSubRow As DataRowView = oView.Item(0)
                oRow("Margin") = oSubRow("Margin")
                oRow("TotalValue") = oSubRow("TotalValue")
                oRow("GainDollar") = oSubRow("GainDollar")
                oRow("GainPercent") = oSubRow("GainPercent")
                oRow("RiskDollar") = oSubRow("RiskDollar")
                oRow("RiskPercent") = oSubRow("RiskPercent")
                oRow("RewardRisk") = oSubRow("RewardRisk")
                oRow("RewardRisk") = oSubRow("RewardRisk")
                oRow("TheoLast") = oSubRow("TheoLast")
                oRow("Delta") = oSubRow("Delta")
                oRow("Theta") = oSubRow("Theta")
                oRow("Gamma") = oSubRow("Gamma")
                oRow("Vega") = oSubRow("Vega")
            Else
                oRow("Margin") = 0
                oRow("TotalValue") = 0
                oRow("GainDollar") = 0
                oRow("GainPercent") = 0
                oRow("RiskDollar") = 0
                oRow("RiskPercent") = 0
                oRow("RewardRisk") = 0
                oRow("TheoLast") = 0
                oRow("Delta") = 0
                oRow("Theta") = 0
                oRow("Gamma") = 0
                oRow("Vega") = 0
            End If
        Next

        ' Commits the plan edits made through the view.
        mdtPlans.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Casts the rank combo's index straight to the search-objective enum, so the combo items must
    ''' follow the enum's order. Each objective sorts one plans column descending, and no selection
    ''' or an unlisted value returns without touching any sort. The plans sort is then mirrored onto
    ''' the positions view and both grids' sort settings.
    ''' </summary>
    Private Sub UpdateSorts()

        If cmbRankBy.SelectedIndex < 0 Then Return

        Select Case CType(cmbRankBy.SelectedIndex, IOptionSearchSettings.enuOptionSearchObjective)
            Case IOptionSearchSettings.enuOptionSearchObjective.MaxProfit
                mdvPlans.Sort = "[GainDollar] Desc"
            Case IOptionSearchSettings.enuOptionSearchObjective.MaxPercentGain
                mdvPlans.Sort = "[GainPercent] Desc"
            Case IOptionSearchSettings.enuOptionSearchObjective.LowestMargin
                mdvPlans.Sort = "[Margin] Desc"
            Case IOptionSearchSettings.enuOptionSearchObjective.HighestTotalValue
                mdvPlans.Sort = "[TotalValue] Desc"
            Case IOptionSearchSettings.enuOptionSearchObjective.LowestRisk
                mdvPlans.Sort = "[RiskDollar] Desc"
            Case IOptionSearchSettings.enuOptionSearchObjective.LowestPercentRisk
                mdvPlans.Sort = "[RiskPercent] Desc"
            Case IOptionSearchSettings.enuOptionSearchObjective.BestRisk
                mdvPlans.Sort = "[RewardRisk] Desc"
            Case Else
                Return          ' Don't set sort settings until one of these are selected
        End Select
        moPlansSort.SetSortEx(Me.tdbPlans.Splits(0).DisplayColumns, mdvPlans.Sort)

        Dim sort As String = mdvPlans.Sort
        ' A sort naming Position is switched to the PositionSort key. In the bracketed form
        ' "[Position] Asc" the match sits at index 1, which gives "[PositionSort] Asc".
        If sort.IndexOf("Position", StringComparison.CurrentCultureIgnoreCase) > 0 Then
            'position cannot be sorted, substitute PositionSort
            sort = sort.Replace("Position", "PositionSort")
        End If

        mdvPositions.Sort = sort
        moPositionsSort.SetSortEx(Me.tdbPositions.Splits(0).DisplayColumns, sort)
    End Sub

    ''' <summary>
    ''' Concatenates the sort keys of every position in list order, so results compare on their
    ''' first leg, then the next. An empty list gives "".
    ''' </summary>
    Private Function BuildPositionSortString(ByVal listPositions As List(Of CPositionInfo)) As String

        Dim strPositions As String = ""

        For nPosInfo As Integer = 0 To listPositions.Count - 1
            Dim oPositionInfo As CPositionInfo = listPositions.Item(nPosInfo)
            strPositions &= BuildPositionSortString(oPositionInfo)
        Next

        Return strPositions
    End Function

    ''' <summary>
    ''' Builds the key for one option leg from the year, the two-digit month, the strike and C or P,
    ''' separated by "|"; other symbol types give "". Example: month 3, strike 45 and a call yield
    ''' the year followed by "03|45|C".
    ''' </summary>
    Private Function BuildPositionSortString(ByVal oPositionInfo As CPositionInfo) As String

        Dim strPosn As String = ""

        With oPositionInfo
            If .SymbolType = enuSymbolType.eOption Then
                'position will be sorted first by expiration, then strike, then call (no put versions generated)
                strPosn &= .Contract.ExpirationDate.Year & .Contract.ExpirationDate.Month.ToString.PadLeft(2, "0"c) & "|"
                strPosn &= .Contract.StrikePrice.ToString & "|"
                strPosn &= TIIf(.Contract.Call, "C", "P")
            End If
        End With

        Return strPosn
    End Function

    ''' <summary>
    ''' Joins the per-position descriptions, each followed by CrLf, so the grid cell shows one leg
    ''' per line.
    ''' </summary>
    Private Function BuildPositionString(ByVal listPositions As List(Of CPositionInfo)) As String

        Dim strPositions As String = ""

        For nPosInfo As Integer = 0 To listPositions.Count - 1
            Dim oPositionInfo As CPositionInfo = listPositions.Item(nPosInfo)

            strPositions &= BuildPositionString(oPositionInfo)

            strPositions &= vbCrLf
        Next

        ' Drops the trailing CrLf added by the loop; the list needs at least one position so there
        ' are two characters to remove.
        strPositions = strPositions.Remove(strPositions.Length - 2, 2)

        Return strPositions
    End Function

    ''' <summary>
    ''' Describes one leg as direction, size and symbol. The sign of the quantity sets Long or
    ''' Short, with zero counted as Short. Option quantity is divided by the contract unit and
    ''' truncated, so 250 with a unit of 100 gives "Long 2 "; stocks read "shares" and other types
    ''' "contracts", using the absolute quantity as is.
    ''' </summary>
    Private Function BuildPositionString(ByVal oPositionInfo As CPositionInfo) As String
        Dim strPosn As String
        Dim fQuantity As Single

        If oPositionInfo.Quantity > 0 Then
            strPosn = TL("Long ")
        Else
            strPosn = TL("Short ")
        End If
        fQuantity = Math.Abs(oPositionInfo.Quantity)

        If oPositionInfo.SymbolType = enuSymbolType.eOption Then
            strPosn &= TL("%1 ", Fix(fQuantity / oPositionInfo.Contract.Unit))
        ElseIf oPositionInfo.SymbolType = enuSymbolType.eStock Then
            strPosn &= TL("%1 shares ", fQuantity)
        Else
            strPosn &= TL("%1 contracts ", fQuantity)
        End If

        If oPositionInfo.SymbolType <> enuSymbolType.eOption Then
            ' In the option finder Excel mode, non-option legs show the literal "SYM" instead of
            ' the symbol.
            strPosn &= TIIf(goGlobals.Mode <> enuMode.eOptionFinderExcel, oPositionInfo.Symbol, "SYM")
        Else
            ' Options use the short contract description rather than the raw symbol.
            strPosn &= OptionContractDescriptionShort(oPositionInfo.Symbol, False)
        End If

        Return strPosn
    End Function

    ''' <summary>
    ''' Sizes every row from the Position text of the first view row only. MeasureString returns the
    ''' height of all its CrLf-separated lines, and one pixel is added, so results with other leg
    ''' counts get that same height.
    ''' </summary>
    Private Sub UpdatePositionGridRowSize()
        If mdvPositions.Count > 0 Then
            Dim strValue As String = CStr(mdvPositions.Item(0).Item("Position"))
            Dim oGraphics As System.Drawing.Graphics

            oGraphics = Me.tdbPositions.CreateGraphics
            Me.tdbPositions.RowHeight = CInt(oGraphics.MeasureString(strValue, Me.tdbPositions.Font).Height) + 1
            ' Disposes the Graphics from CreateGraphics to release its handle once measuring is
            ' done.
            oGraphics.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Returns the template of the first selected plans row, read through mdvPlans so the current
    ''' sort is honoured, or "" when no valid row is selected.
    ''' </summary>
    Private Function GetSelectedTemplate() As String
        Dim nRow As Integer

        If Me.tdbPlans.SelectedRows.Count > 0 Then
            nRow = Me.tdbPlans.SelectedRows(0)

            If nRow >= 0 AndAlso nRow < Me.mdvPlans.Count Then
                Return CType(Me.mdvPlans.Item(nRow).Item("Template"), String)
            End If
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Returns the result behind the first selected positions row, or Nothing; a plans selection is
    ''' also required. The row's ResultsIndex, not its grid position, indexes mlistResults, so
    ''' sorting does not break the mapping.
    ''' </summary>
    Private Function GetSelectedResult() As COptionFinderResult
        If Me.tdbPlans.SelectedRows.Count <= 0 Then Return Nothing
        If Me.tdbPositions.SelectedRows.Count <= 0 Then Return Nothing

        Dim nPositionRow As Integer = Me.tdbPositions.SelectedRows(0)

        If nPositionRow < 0 OrElse nPositionRow >= Me.mdvPositions.Count Then Return Nothing

        Dim nResultIndex As Integer = CInt(Me.mdvPositions.Item(nPositionRow).Item("ResultsIndex"))

        If nResultIndex >= 0 AndAlso nResultIndex < Me.mlistResults.Count Then
            Return Me.mlistResults.Item(nResultIndex)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' For each grid, when the first selected row is also the top visible row, scrolls up by one
    ''' row so the row above it shows as well; in other cases the grid stays where it is.
    ''' </summary>
    Private Sub KeepSelectedRowsInView()
        Dim nRow As Integer

        If Me.tdbPlans.SelectedRows.Count > 0 Then
            nRow = Me.tdbPlans.SelectedRows(0)

            If nRow >= 0 AndAlso nRow < Me.mdvPlans.Count Then
                If Me.tdbPlans.FirstRow = nRow Then
                    Me.tdbPlans.ScrollGrid(0, -1)
                End If
            End If
        End If

        If Me.tdbPositions.SelectedRows.Count > 0 Then
            nRow = Me.tdbPositions.SelectedRows(0)

            If nRow >= 0 AndAlso nRow < Me.mdvPositions.Count Then
                If Me.tdbPositions.FirstRow = nRow Then
                    Me.tdbPositions.ScrollGrid(0, -1)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the price table. Its 18 columns and their order must stay in step with the width
    ''' array in InitPriceGrid, and the last three hold contract details that InitPriceGrid hides.
    ''' </summary>
    Private Sub InitPricesData()
        mdtPrices = New DataTable("Prices")
        mdtPrices.Columns.Add("Symbol", GetType(String))
        mdtPrices.Columns.Add("Position", GetType(Integer))
        mdtPrices.Columns.Add("Trade", GetType(Integer))
        mdtPrices.Columns.Add("Last", GetType(Single))
        mdtPrices.Columns.Add("Bid", GetType(Single))
        mdtPrices.Columns.Add("Ask", GetType(Single))
        mdtPrices.Columns.Add("Theo Last", GetType(Single))
        mdtPrices.Columns.Add("Vol", GetType(Single))
        mdtPrices.Columns.Add("PrevVol", GetType(Single))
        mdtPrices.Columns.Add("OpenInt", GetType(Single))
        mdtPrices.Columns.Add("Delta", GetType(Single))
        mdtPrices.Columns.Add("Theta", GetType(Single))
        mdtPrices.Columns.Add("Gamma", GetType(Single))
        mdtPrices.Columns.Add("Vega", GetType(Single))
        mdtPrices.Columns.Add("IV", GetType(Single))
        mdtPrices.Columns.Add("Expiration", GetType(Date))
        mdtPrices.Columns.Add("Strike", GetType(Single))
        mdtPrices.Columns.Add("Call", GetType(Boolean))

    End Sub

    ''' <summary>
    ''' Unlike the other grids, the price grid is bound to the table itself rather than a view, and
    ''' binding happens before InitGrid and LoadGrid. InitPricesData must have created mdtPrices
    ''' first.
    ''' </summary>
    Private Sub InitPriceGrid(ByVal oIni As CIni)
        Const knNumColumns As Integer = 18
        Const kn_INVISIBLE_WIDTH As Integer = 0
        Dim anColumnWidth(knNumColumns - 1) As Integer
        Dim nColumn As Integer

        anColumnWidth(0) = 150  ' symbol
        anColumnWidth(1) = 60   ' position
        anColumnWidth(2) = 60   ' trade
        anColumnWidth(3) = 60   ' last
        anColumnWidth(4) = 60   ' bid
        anColumnWidth(5) = 60   ' ask
        anColumnWidth(6) = 60   ' theo last
        anColumnWidth(7) = 60   ' vol
        anColumnWidth(8) = 60   ' PrevVol
        anColumnWidth(9) = 60   ' OpenInt
        anColumnWidth(10) = 60  ' delta
        anColumnWidth(11) = 60  ' theta
        anColumnWidth(12) = 60  ' gamma
        anColumnWidth(13) = 60  ' vega
        anColumnWidth(14) = 60  ' IV
        ' Zero widths, together with the Visible flags set below, keep the contract-detail columns
        ' out of sight.
        anColumnWidth(15) = kn_INVISIBLE_WIDTH  ' Expiration
        anColumnWidth(16) = kn_INVISIBLE_WIDTH  ' Strike
        anColumnWidth(17) = kn_INVISIBLE_WIDTH  ' Call


        Me.tdbPrices.SetDataBinding(mdtPrices, "")
        CGrid.InitGrid(Me.tdbPrices)
        CGrid.LoadGrid(oIni, Me.tdbPrices, anColumnWidth)
        moGridPrices = New CGrid(Me.tdbPrices)
        Me.tdbPrices.AllowUpdate = True
        Me.tdbPrices.FetchRowStyles = True
        ' "FormatText Event" hands the formatting of these columns to the grid's FormatText event
        ' instead of a fixed format string.
        Me.tdbPrices.Columns("Bid").NumberFormat = "FormatText Event"
        Me.tdbPrices.Columns("Ask").NumberFormat = "FormatText Event"
        Me.tdbPrices.Columns("Last").NumberFormat = "FormatText Event"
        Me.tdbPrices.Columns("Theo Last").NumberFormat = "FormatText Event"
        Me.tdbPrices.Columns("Delta").NumberFormat = "FormatText Event"
        Me.tdbPrices.Columns("Theta").NumberFormat = "FormatText Event"
        Me.tdbPrices.Columns("Gamma").NumberFormat = "FormatText Event"
        Me.tdbPrices.Columns("Vega").NumberFormat = "FormatText Event"
        Me.tdbPrices.Columns("IV").NumberFormat = "FormatText Event"
        Me.tdbPrices.Splits(0).DisplayColumns("Expiration").Visible = False
        Me.tdbPrices.Splits(0).DisplayColumns("Strike").Visible = False
        Me.tdbPrices.Splits(0).DisplayColumns("Call").Visible = False
        Me.tdbPrices.Columns("Trade").NumberFormat = "FormatText Event"

        ' Locks every column except Trade, matched by caption, so with AllowUpdate on, Trade is
        ' the only editable column.
        For nColumn = 0 To Me.tdbPrices.Columns.Count - 1
            If Me.tdbPrices.Columns(nColumn).Caption <> "Trade" Then
                'only trade column is editable
                Me.tdbPrices.Splits(0).DisplayColumns(nColumn).Locked = True
            End If
        Next


        ' This loop runs after the three contract columns are hidden, so a stored INI value for
        ' them takes precedence. Prices use their own key prefix, separate from the plans and
        ' positions grids.
        For Each oColumn As C1.Win.C1TrueDBGrid.C1DisplayColumn In Me.tdbPrices.Splits(0).DisplayColumns
            oColumn.Visible = oIni.LoadData(INI_SECTION_UI, INI_ITEM_PRICE_COLUMN & oColumn.Name, oColumn.Visible)
        Next oColumn

        'do not allow sort, especially when values are similar to plans/positions grids
        '(can have obscure consequences)
        Me.tdbPrices.AllowSort = False
    End Sub

#End Region

End Class
