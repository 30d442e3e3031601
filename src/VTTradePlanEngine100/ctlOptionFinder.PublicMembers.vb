' Exposes the option finder control's public surface and the private helpers behind it. Symbol
' identity and match checks read moDP live; AdjustLossLevel writes into moSettings; SelectTemplate
' drives the plans grid; and plain flags plus the graph reference are held for other code to
' toggle. InitPlanData and InitPositionsData build the tables whose Template and Test columns
' SelectTemplate, LoadUISettings and SaveUISettings read, so those tables must exist first.
' LoadUISettings also needs the plan rows already filled to restore their Test flags. Most members
' share one filtered catch: when the filter accepts the exception, it is logged with native detail
' and swallowed, so a failing getter or function returns its type's default value.
#Region " Option Explicit "
Option Explicit On
#End Region

#Region " Imports "
Imports System.Math
Imports System.Runtime.InteropServices
Imports DravoNo
Imports VTVBA100
Imports VTCore100
Imports VTUtility100
#End Region

Partial Public Class ctlOptionFinder
    Inherits DravoNo.ctlBase

#Region " Constants "
#End Region

#Region " Private Member Variables "
#End Region

#Region " Controls "
#End Region

#Region " Public Methods "
    ''' <summary>
    ''' Stores a loss level into moSettings for slot nIndex 0 or 1. A negative last record or a
    ''' missing moSettings leaves settings untouched. Before storing, it rebuilds the target points
    ''' from the graph's current curve, the last record and the direction read from the option
    ''' buttons.
    ''' </summary>
    Public Sub AdjustLossLevel(ByVal nIndex As Integer, ByVal fLossLevel As Single)
        Dim tpt() As PointF
        Dim sNativeInfo As String = String.Empty
        Try
            Dim tptTarget() As PointF
            Dim nRec As Integer

            ' GetLastRec gives a negative value when there is no record to anchor on, and nothing
            ' is stored then.
            nRec = CTradePlanUtils.GetLastRec(moDP)

            If nRec < 0 Then
                Exit Sub
            End If

            ' A zero or negative level is replaced by one tick. For example, -3 with a tick size
            ' of 0.25 is stored as 0.25.
            If fLossLevel <= 0.0F Then fLossLevel = CSng(moDP.TickSize)

            If (Not moSettings Is Nothing) Then
                ' Without a graph, tpt stays Nothing, and GetTargetPoints receives Nothing as the
                ' existing curve.
                If (Not moGraph Is Nothing) Then
                    tpt = CType(moGraph.GetProperties(DravoNo.enuIOTGraphProperty.IOTGraphProperty_TargetCurvePoints), PointF())
                End If

                'Build target curve
                tptTarget = COptionFinder.GetTargetPoints(True, moDP, moSettings, tpt, nRec, GetUserDirection, False)

                ' Indices other than 0 and 1 match no case, so the level is dropped without any
                ' error.
                Select Case nIndex
                    Case 0
                        moSettings.AdjustedLossAmount1 = fLossLevel
                    Case 1
                        moSettings.AdjustedLossAmount2 = fLossLevel
                End Select
            End If
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the first row whose Template equals sTemplate, ignoring case, so "iron condor"
    ''' matches "Iron Condor". Row numbers are positions in mdvPlans, so the match follows the
    ''' view's current sort and filter. With no match, or a null or empty name, row 0 is selected
    ''' only when bForceSelection is True.
    ''' </summary>
    Public Sub SelectTemplate( _
        ByVal sTemplate As String, ByVal bForceSelection As Boolean)
        Dim drv As DataRowView
        Dim nRow As Integer
        Dim sNativeInfo As String = String.Empty
        Try
            ' Clearing first means a failed lookup without forcing leaves no row selected, rather
            ' than keeping the earlier one.
            tdbPlans.SelectedRows.Clear()

            If Not sTemplate Is Nothing AndAlso sTemplate.Length > 0 Then
                For nRow = 0 To mdvPlans.Count - 1 Step 1
                    drv = mdvPlans.Item(nRow)
                    If StrComp(CStr(drv("Template")), sTemplate, CompareMethod.Text) = 0 Then
                        moGridPlans.SelectRow(nRow)
                        Exit Sub
                    End If
                Next nRow
            End If

            If bForceSelection = True Then
                moGridPlans.SelectRow(0)
            End If
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Hands back through the ByRef arguments the six values that identify moDP's symbol and bar
    ''' series, the same six that SymbolPCMatch compares.
    ''' </summary>
    Public Sub GetSymbolPC( _
        ByRef sSymbol As String, ByRef sCountry As String, ByRef sExchange As String, ByRef nSymbolType As DravoNo.enuSymbolType, _
        ByRef nPeriodicity As DravoNo.enuPeriodicity, ByRef nCompression As Short)
        Dim sNativeInfo As String = String.Empty
        Try
            With moDP
                sSymbol = .Symbol
                sCountry = .Country
                sExchange = .Exchange
                nSymbolType = .SymbolType
                nPeriodicity = .Periodicity
                nCompression = .Compression
            End With
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Compares symbol, country, exchange and symbol type against moDP. String.CompareTo is
    ''' case-sensitive, unlike SelectTemplate's text comparison, so "ibm" does not match "IBM".
    ''' </summary>
    Public Function SymbolMatch(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DravoNo.enuSymbolType) As Boolean
        Dim sNativeInfo As String = String.Empty
        Try
            Dim bSame As Boolean

            bSame = moDP.Symbol.CompareTo(sSymbol) = 0
            ' And, not AndAlso, so every comparison runs even after a mismatch. If any comparison
            ' throws into the catch, the function returns False.
            bSame = bSame And moDP.Country.CompareTo(sCountry) = 0
            bSame = bSame And moDP.Exchange.CompareTo(sExchange) = 0
            bSame = bSame And moDP.SymbolType.CompareTo(nSymbolType) = 0
            SymbolMatch = bSame
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public Function SymbolPCMatch(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DravoNo.enuSymbolType, _
                                 ByVal nPeriodicity As DravoNo.enuPeriodicity, ByVal nCompression As Short) As Boolean
        Dim sNativeInfo As String = String.Empty
        Try
            Dim bSame As Boolean

            ' Periodicity and compression are compared only when the symbol part matched, because
            ' AndAlso stops at the first False.
            bSame = SymbolMatch(sSymbol, sCountry, sExchange, nSymbolType)
            bSame = bSame AndAlso moDP.Periodicity.CompareTo(nPeriodicity) = 0
            bSame = bSame AndAlso moDP.Compression.CompareTo(nCompression) = 0
            SymbolPCMatch = bSame
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function
#End Region

#Region " Public Properties "
    ''' <summary>
    ''' Symbol, Country, Exchange and SymbolType read moDP on every call rather than caching. After
    ''' a logged exception they return Nothing or the enum's zero value.
    ''' </summary>
    Public ReadOnly Property Symbol() As String
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Symbol = moDP.Symbol
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property Country() As String
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Country = moDP.Country
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property Exchange() As String
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Exchange = moDP.Exchange
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property SymbolType() As DravoNo.enuSymbolType
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                SymbolType = moDP.SymbolType
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property AutoDirection() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                AutoDirection = mbAutoDirection
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns the stored mnDirection, not the option buttons. GetUserDirection, which
    ''' AdjustLossLevel uses, reads the buttons, so the two can differ.
    ''' </summary>
    Public ReadOnly Property Direction() As DravoNo.IOptionFinderSettings.enuOptionFinderDirection
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Direction = mnDirection
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Same value AdjustLossLevel tests, where a negative result means there is no record. After a
    ''' logged exception this returns 0.
    ''' </summary>
    Public ReadOnly Property CurrentRecord() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                CurrentRecord = CTradePlanUtils.GetLastRec(moDP)
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Plain flag: the setter only stores the value, with no side effects and no error handling.
    ''' </summary>
    Public Property UpdatingGraph() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                UpdatingGraph = mbUpdatingGraph
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal bValue As Boolean)
            mbUpdatingGraph = bValue
        End Set
    End Property

    Public Property UpdatingLossLevel() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                UpdatingLossLevel = mbUpdatingLossLevel
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal bValue As Boolean)
            mbUpdatingLossLevel = bValue
        End Set
    End Property

    Public Property Graph() As DravoNo.IOTGraph
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Graph = moGraph
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal oGraph As DravoNo.IOTGraph)
            ' Storing a graph disables the finder controls and has moOTUtility select it for
            ' moDP's series. Assigning Nothing only clears the reference and leaves the UI as it
            ' was. The setter has no catch, so its failures reach the caller.
            moGraph = oGraph
            If (Not oGraph Is Nothing) Then
                EnableFinderUI(False)
                With moDP
                    Call moOTUtility.SelectGraph(.Symbol, .Country, .Exchange, .SymbolType, .Periodicity, .Compression, moGraph)
                End With
            End If
        End Set
    End Property

    Public ReadOnly Property AutoRun() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' Read from the checkbox each time, so it reflects changes not yet saved.
                ' LoadUISettings restores it with a default of True.
                AutoRun = chkAutoRun.Checked
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Public ReadOnly Property RunningFinder() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                RunningFinder = mbRunningFinder
            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property
#End Region

#Region " Private Properties "
#End Region

    ''' <summary>
    ''' Checks the two limit boxes and writes them into moSettings. A blank box means no limit and
    ''' becomes positive infinity, which LoadUISettings turns back into blank text. Margin is
    ''' written before risk is checked, so margin "500" with risk "abc" leaves CalcMarginMax at 500
    ''' while returning False.
    ''' </summary>
    Private Function ValidateControls() As Boolean
        If txtMaxMargin.Text.Length > 0 AndAlso Not IsNumeric(txtMaxMargin.Text) Then
            MsgBox(TL("Max Margin must be in numeric format."), MsgBoxStyle.Information, TL("Option Finder Setup Validation"))
            Return False
        End If
        If txtMaxMargin.Text.Length = 0 Then
            moSettings.CalcMarginMax = Double.PositiveInfinity
        Else
            moSettings.CalcMarginMax = CDbl(txtMaxMargin.Text)
        End If

        If txtMaxRisk.Text.Length > 0 AndAlso Not IsNumeric(txtMaxRisk.Text) Then
            MsgBox(TL("Max Risk must be in numeric format."), MsgBoxStyle.Information, TL("Option Finder Setup Validation"))
            Return False
        End If
        If txtMaxRisk.Text.Length = 0 Then
            moSettings.CalcRiskMax = Double.PositiveInfinity
        Else
            moSettings.CalcRiskMax = CDbl(txtMaxRisk.Text)
        End If

        Return True
    End Function

    ''' <summary>
    ''' The first checked button wins. With none checked, the function ends without a Return and
    ''' yields the enum's zero value.
    ''' </summary>
    Private Function GetUserDirection() As DravoNo.IOptionFinderSettings.enuOptionFinderDirection
        Select Case True
            Case optBullish.Checked
                Return DravoNo.IOptionFinderSettings.enuOptionFinderDirection.OptionFinderDirection_Bullish
            Case optBearish.Checked
                Return DravoNo.IOptionFinderSettings.enuOptionFinderDirection.OptionFinderDirection_Bearish
            Case optNeutral.Checked
                Return DravoNo.IOptionFinderSettings.enuOptionFinderDirection.OptionFinderDirection_Neutral
        End Select
    End Function

    ''' <summary>
    ''' Replaces the target graph. The old one is removed through moOTUtility, the field is cleared,
    ''' InitGraph receives the cleared field and the current TargetType, and the chart is refreshed.
    ''' DeleteGraph must run before moGraph is cleared, or the old graph could no longer be passed
    ''' to it.
    ''' </summary>
    Private Sub UpdateTargetGraph()
        If Not moGraph Is Nothing Then
            Call moOTUtility.DeleteGraph(moDP.Symbol, moDP.Country, moDP.Exchange, moDP.SymbolType, moDP.Periodicity, moDP.Compression, moGraph)
        End If
        moGraph = Nothing
        InitGraph(moGraph, moSettings.TargetType)
        Call moOTUtility.RefreshChart(moDP.Symbol, moDP.Country, moDP.Exchange, moDP.SymbolType)
    End Sub

    ''' <summary>
    ''' Restores the controls from the ini file. Each template's Test flag is keyed by the show-test
    ''' item name plus the template name and defaults to True, so rows must already be in mdtPlans.
    ''' </summary>
    Private Sub LoadUISettings(ByVal oIni As VTUtility100.CIni)
        Dim nMarginMax As Double
        Dim nRiskMax As Double

        For Each dr As DataRow In mdtPlans.Rows
            dr.Item("Test") = oIni.LoadData(INI_SECTION_UI, INI_ITEM_SHOW_TEST & CStr(dr.Item("Template")), True)
        Next
        chkPlansShow.Checked = oIni.LoadData(INI_SECTION_UI, INI_ITEM_SHOW_TEST, False)
        chkAutoRun.Checked = oIni.LoadData(INI_SECTION_UI, INI_ITEM_AUTO_RUN, True)
        chkAutoSelect.Checked = oIni.LoadData(INI_SECTION_UI, INI_ITEM_AUTO_SELECT, True)
        ' The rank selector defaults to index 1 when nothing was saved.
        cmbRankBy.SelectedIndex = oIni.LoadData(INI_SECTION_UI, INI_ITEM_RANKBY, 1)

        ' Limits come from a separate OptionFinderSettings section, falling back to moSettings'
        ' current values. Infinity is shown as blank, matching what ValidateControls expects.
        nMarginMax = oIni.LoadData("OptionFinderSettings", "CalcMarginMax", moSettings.CalcMarginMax)
        If nMarginMax = Double.PositiveInfinity Then
            txtMaxMargin.Text = ""
        Else
            txtMaxMargin.Text = nMarginMax.ToString()
        End If

        nRiskMax = oIni.LoadData("OptionFinderSettings", "CalcRiskMax", moSettings.CalcRiskMax)
        optCall.Checked = oIni.LoadData(INI_SECTION_UI, "Call", True)
        ' Put is set to the opposite of Call, so only the Call flag needs to be persisted.
        optPut.Checked = Not optCall.Checked

        dtVolatilityDate.Value = oIni.LoadData(INI_SECTION_UI, "VolatilityDate", Today)
        ' Defaults are 3 moneyness segments, 7 to 90 days and 10 day segments. They are stored as
        ' integers and shown as text.
        txtMoneynessSegs.Text = oIni.LoadData(INI_SECTION_UI, "MoneynessSegments", 3).ToString
        txtMinDays.Text = oIni.LoadData(INI_SECTION_UI, "MinDays", 7).ToString
        txtMaxDays.Text = oIni.LoadData(INI_SECTION_UI, "MaxDays", 90).ToString
        txtDaySeg.Text = oIni.LoadData(INI_SECTION_UI, "DaySegments", 10).ToString

        If nRiskMax = Double.PositiveInfinity Then
            txtMaxRisk.Text = ""
        Else
            txtMaxRisk.Text = nRiskMax.ToString
        End If
        ' Direction is taken from moSettings, not from the ini UI section. A value outside the
        ' three cases leaves the buttons as they were.
        Select Case moSettings.OptionFinderDirection
            Case DravoNo.IOptionFinderSettings.enuOptionFinderDirection.OptionFinderDirection_Bullish
                optBullish.Checked = True
            Case DravoNo.IOptionFinderSettings.enuOptionFinderDirection.OptionFinderDirection_Bearish
                optBearish.Checked = True
            Case DravoNo.IOptionFinderSettings.enuOptionFinderDirection.OptionFinderDirection_Neutral
                optNeutral.Checked = True
        End Select

        ' The target type is reset to expiration on every load, whatever was chosen before.
        optExpiration.Checked = True
        moSettings.TargetType = DravoNo.IOptionFinderSettings.enuOptionTargetType.OptionTargetType_Expiration
    End Sub

    ''' <summary>
    ''' Mirrors LoadUISettings for the UI section and adds grid layouts. Without a plans table,
    ''' nothing is saved, not even the layouts.
    ''' </summary>
    Private Sub SaveUISettings(ByVal oIni As VTUtility100.CIni)
        If mdtPlans Is Nothing Then Exit Sub

        For Each dr As DataRow In mdtPlans.Rows
            oIni.SaveData(INI_SECTION_UI, INI_ITEM_SHOW_TEST & CStr(dr.Item("Template")), CBool(dr.Item("Test")))
        Next
        oIni.SaveData(INI_SECTION_UI, INI_ITEM_SHOW_TEST, chkPlansShow.Checked)

        oIni.SaveData(INI_SECTION_UI, INI_ITEM_AUTO_RUN, chkAutoRun.Checked)
        oIni.SaveData(INI_SECTION_UI, INI_ITEM_AUTO_SELECT, chkAutoSelect.Checked)
        oIni.SaveData(INI_SECTION_UI, INI_ITEM_RANKBY, cmbRankBy.SelectedIndex)
        oIni.SaveData(INI_SECTION_UI, "Call", optCall.Checked)
        oIni.SaveData(INI_SECTION_UI, "VolatilityDate", dtVolatilityDate.Value)
        ' CInt needs these four boxes to hold convertible numbers. Text it cannot convert raises
        ' an exception that this method does not catch, so later values and the grid layouts are
        ' not saved.
        oIni.SaveData(INI_SECTION_UI, "MoneynessSegments", CInt(txtMoneynessSegs.Text))
        oIni.SaveData(INI_SECTION_UI, "MinDays", CInt(txtMinDays.Text))
        oIni.SaveData(INI_SECTION_UI, "MaxDays", CInt(txtMaxDays.Text))
        oIni.SaveData(INI_SECTION_UI, "DaySegments", CInt(txtDaySeg.Text))

        ' Layouts of all three grids are saved through CGrid after the values.
        CGrid.SaveGrid(oIni, Me.tdbPlans)
        CGrid.SaveGrid(oIni, Me.tdbPositions)
        CGrid.SaveGrid(oIni, Me.tdbPrices)
    End Sub

    ''' <summary>
    ''' Defines the plan table schema. Test and Template are the columns that the settings load and
    ''' save and SelectTemplate depend on. Money and ratio columns are Double; TheoLast and the
    ''' greek columns are Single. mdvPlans is recreated over the new table, so row numbers from
    ''' SelectTemplate refer to this view.
    ''' </summary>
    Private Sub InitPlanData()
        mdtPlans = New DataTable("Plans")
        mdtPlans.Columns.Add("Test", GetType(Boolean))
        mdtPlans.Columns.Add("Template", GetType(String))
        mdtPlans.Columns.Add("Margin", GetType(Double))
        mdtPlans.Columns.Add("TotalValue", GetType(Double))
        mdtPlans.Columns.Add("GainDollar", GetType(Double))
        mdtPlans.Columns.Add("GainPercent", GetType(Double))
        mdtPlans.Columns.Add("RiskDollar", GetType(Double))
        mdtPlans.Columns.Add("RiskPercent", GetType(Double))
        mdtPlans.Columns.Add("RewardRisk", GetType(Double))
        mdtPlans.Columns.Add("TheoLast", GetType(Single))
        mdtPlans.Columns.Add("Delta", GetType(Single))
        mdtPlans.Columns.Add("Theta", GetType(Single))
        mdtPlans.Columns.Add("Gamma", GetType(Single))
        mdtPlans.Columns.Add("Vega", GetType(Single))

        mdvPlans = New DataView(mdtPlans)
    End Sub

    ''' <summary>
    ''' Uses the same figure columns as the plan table, plus ResultsIndex, Position and
    ''' PositionSort, so each position row carries its template and result index beside those
    ''' figures. mdvPositions is recreated over the new table.
    ''' </summary>
    Private Sub InitPositionsData()
        mdtPositions = New DataTable("PositionData")
        mdtPositions.Columns.Add("ResultsIndex", GetType(Integer))
        mdtPositions.Columns.Add("Template", GetType(String))
        mdtPositions.Columns.Add("Position", GetType(String))
        mdtPositions.Columns.Add("Margin", GetType(Double))
        mdtPositions.Columns.Add("TotalValue", GetType(Double))
        mdtPositions.Columns.Add("GainDollar", GetType(Double))
        mdtPositions.Columns.Add("GainPercent", GetType(Double))
        mdtPositions.Columns.Add("RiskDollar", GetType(Double))
        mdtPositions.Columns.Add("RiskPercent", GetType(Double))
        mdtPositions.Columns.Add("RewardRisk", GetType(Double))
        mdtPositions.Columns.Add("TheoLast", GetType(Single))
        mdtPositions.Columns.Add("Delta", GetType(Single))
        mdtPositions.Columns.Add("Theta", GetType(Single))
        mdtPositions.Columns.Add("Gamma", GetType(Single))
        mdtPositions.Columns.Add("Vega", GetType(Single))
        mdtPositions.Columns.Add("PositionSort", GetType(String))

        mdvPositions = New DataView(mdtPositions)
    End Sub

End Class
