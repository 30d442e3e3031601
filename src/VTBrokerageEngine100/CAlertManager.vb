Imports System.IO
Imports System.Runtime.Serialization
Imports System.Xml
Imports DravoNo
Imports EvveRen
Imports VTUtility100

''' <summary>
''' The program's alert manager (modUtilityMain.goAlertManager). It keeps the alerts in the brokerage
''' database, adds and edits them through the Edit Alert dialog, and fires them: signal and pattern
''' alerts on what the analysis manager finds on each new bar, indicator alerts on their formulas at
''' each new bar, quote alerts (a quote field against a price or a trendline) on the feed's quotes. A
''' fired alert plays its sound and shows its message, whose OK acknowledges it.
''' </summary>
Public Class CAlertManager
    Implements IAlertManager, INSAnalyzeNotify, IOTDataNotify

    Private Const INI_SECTION As String = "AlertManager"
    Private Const INI_ITEM_ALERTS As String = "Alerts"
    ''' <summary>The hit date of an alert that has not fired (as the Edit Alert dialog writes it).</summary>
    Private Shared ReadOnly NOT_HIT As Date = #1/1/1970#

    Private ReadOnly mcolAlerts As New List(Of CVTAlert)
    Private ReadOnly moOTUtility As IOTUtility
    Private ReadOnly moDataServer As VTProcess100.CDataServer
    Private ReadOnly moAnalyzeServer As VTProcess100.CAnalyzeServer
    ''' <summary>The fired alerts' sound and message run on the thread that made the manager (the program's).</summary>
    Private ReadOnly moUIThread As Control
    Private mbAlertsShown As Boolean

    ''' <summary>
    ''' Loads the kept alerts (a Day alert of an earlier day has expired) and starts watching the
    ''' analysis manager's findings and the data server's bars and quotes (either may be Nothing).
    ''' </summary>
    Public Sub New(ByVal oOTUtility As IOTUtility, ByVal oDataServer As VTProcess100.CDataServer, ByVal oAnalyzeServer As VTProcess100.CAnalyzeServer)
        moOTUtility = oOTUtility
        moDataServer = oDataServer
        moAnalyzeServer = oAnalyzeServer
        moUIThread = New Control
        If moUIThread.Handle = IntPtr.Zero Then Throw New InvalidOperationException("No window for the alerts")
        Load()
        If moAnalyzeServer IsNot Nothing Then moAnalyzeServer.Notify(Me)
        If moDataServer IsNot Nothing Then moDataServer.AddNotifyAll(Me, Nothing)
    End Sub

    ' ---- the alerts kept ----

    ''' <summary>The alerts, in the order they were added.</summary>
    Public Function Alerts() As CVTAlert()
        SyncLock mcolAlerts
            Return mcolAlerts.ToArray()
        End SyncLock
    End Function

    ''' <summary>The alert of the ID; Nothing when there is none.</summary>
    Public Function Alert(ByVal nAlertID As Integer) As CVTAlert
        SyncLock mcolAlerts
            Return mcolAlerts.Find(Function(a) a.AlertID = nAlertID)
        End SyncLock
    End Function

    ''' <summary>True while the alerts are to be shown (ViewAlerts, until HideAlerts).</summary>
    Public ReadOnly Property AlertsShown() As Boolean
        Get
            Return mbAlertsShown
        End Get
    End Property

    ''' <summary>The user has seen that the alert fired.</summary>
    Public Sub Acknowledge(ByVal nAlertID As Integer)
        Dim oAlert As CVTAlert = Alert(nAlertID)
        If oAlert Is Nothing OrElse oAlert.Status <> IAlertManager.enuAlertStatus.Alert_Triggered Then Exit Sub
        oAlert.Acknowledged = True
        Save()
    End Sub

    ''' <summary>Deletes the alerts that oWhich picks (all, the fired ones …); gives how many.</summary>
    Public Function RemoveAlerts(ByVal oWhich As Predicate(Of CVTAlert)) As Integer
        Dim colRemoved As List(Of CVTAlert)
        SyncLock mcolAlerts
            colRemoved = mcolAlerts.FindAll(oWhich)
            mcolAlerts.RemoveAll(Function(a) colRemoved.Contains(a))
        End SyncLock
        For Each oAlert As CVTAlert In colRemoved
            oAlert.RemoveFormulas()
        Next
        If colRemoved.Count > 0 Then Save()
        Return colRemoved.Count
    End Function

    Private Sub Load()
        Dim sXml As String
        Dim oINI As New CIni(CDBUtils.BrokerageDBPath(), CDBUtils.INITableName())
        Try
            sXml = oINI.LoadData(INI_SECTION, INI_ITEM_ALERTS, String.Empty)
        Finally
            oINI.Dispose()
        End Try
        If sXml.Length = 0 Then Exit Sub
        Dim colLoaded As List(Of CVTAlert)
        Using oReader As XmlReader = XmlReader.Create(New StringReader(sXml))
            colLoaded = CType(New DataContractSerializer(GetType(List(Of CVTAlert))).ReadObject(oReader), List(Of CVTAlert))
        End Using
        For Each oAlert As CVTAlert In colLoaded
            If Not oAlert.GTC AndAlso oAlert.DateCreated.Date < Today AndAlso oAlert.Status = IAlertManager.enuAlertStatus.Alert_Active Then
                oAlert.Status = IAlertManager.enuAlertStatus.Alert_Expired
            End If
            If oAlert.Status = IAlertManager.enuAlertStatus.Alert_Active Then oAlert.Compile()
        Next
        SyncLock mcolAlerts
            mcolAlerts.AddRange(colLoaded)
        End SyncLock
    End Sub

    Private Sub Save()
        Dim sXml As String
        Dim oText As New StringWriter
        Using oWriter As XmlWriter = XmlWriter.Create(oText)
            SyncLock mcolAlerts
                Call New DataContractSerializer(GetType(List(Of CVTAlert))).WriteObject(oWriter, mcolAlerts)
            End SyncLock
        End Using
        sXml = oText.ToString()
        Dim oINI As New CIni(CDBUtils.BrokerageDBPath(), CDBUtils.INITableName())
        Try
            oINI.SaveData(INI_SECTION, INI_ITEM_ALERTS, sXml)
        Finally
            oINI.Dispose()
        End Try
    End Sub

    ''' <summary>Keeps a new alert under the next free ID and readies its formulas.</summary>
    Private Function Add(ByVal oAlert As CVTAlert, ByVal asGroupSymbols() As String) As Integer
        SyncLock mcolAlerts
            oAlert.AlertID = If(mcolAlerts.Count = 0, 1, mcolAlerts.Max(Function(a) a.AlertID) + 1)
            oAlert.GroupSymbols = asGroupSymbols
            mcolAlerts.Add(oAlert)
        End SyncLock
        oAlert.Compile()
        Save()
        Return oAlert.AlertID
    End Function

    ' ---- the Edit Alert dialog ----

    ''' <summary>The periods that the dialog offers: those the data server has loaded (daily when none).</summary>
    Private Sub LoadedPeriods(ByRef anPeriods() As enuPeriodicity, ByRef anCompressions() As Short)
        If moOTUtility Is Nothing OrElse moOTUtility.LoadedPCs(anPeriods, anCompressions) = 0 OrElse anPeriods Is Nothing Then
            anPeriods = {enuPeriodicity.enuPeriodDaily}
            anCompressions = {1S}
        End If
    End Sub

    ''' <summary>Shows the dialog; on Save, the alert it made is kept and its ID given.</summary>
    Private Function AddFromDialog(ByVal oForm As frmEditAlert, ByVal asGroupSymbols() As String, ByRef nAlertID As Integer) As Boolean
        If oForm.ShowDialog() <> DialogResult.OK Then Return False
        Dim oAlert As IAlert = Nothing
        oForm.GetValues(oAlert)
        nAlertID = Add(CType(oAlert, CVTAlert), asGroupSymbols)
        Return True
    End Function

    ''' <summary>
    ''' A new alert through the dialog: on the symbol, or on every symbol of the map when oSymbol is
    ''' Nothing or CAlertUtil.AllSymbols. False when the user cancels.
    ''' </summary>
    Public Function AddRegularAlert(ByVal oSymbol As INSSymbol, ByVal fPrice As Single, ByVal bChart As Boolean, ByRef nAlertID As Integer) As Boolean Implements IAlertManager.AddRegularAlert
        Dim anPeriods() As enuPeriodicity = Nothing
        Dim anCompressions() As Short = Nothing
        Dim sSymbol As String = If(oSymbol Is Nothing, CAlertUtil.AllSymbols, oSymbol.Symbol)
        LoadedPeriods(anPeriods, anCompressions)
        Using oForm As New frmEditAlert
            oForm.Initialize(If(sSymbol = CAlertUtil.AllSymbols, String.Empty, sSymbol), String.Empty, anPeriods, anCompressions, moOTUtility)
            oForm.InitRegularAlert(sSymbol, fPrice)
            Return AddFromDialog(oForm, Nothing, nAlertID)
        End Using
    End Function

    ''' <summary>A new alert through the dialog on the symbols of a group (its Symbol is the group's name).</summary>
    Public Function AddGroupAlert(ByVal sGroup As String, ByRef asSymbol() As String, ByRef asCountry() As String, ByRef asExchange() As String, ByRef anSymbolType() As enuSymbolType, ByRef nAlertID As Integer) As Boolean Implements IAlertManager.AddGroupAlert
        Dim anPeriods() As enuPeriodicity = Nothing
        Dim anCompressions() As Short = Nothing
        If asSymbol Is Nothing OrElse asSymbol.Length = 0 Then Return False
        LoadedPeriods(anPeriods, anCompressions)
        Using oForm As New frmEditAlert
            oForm.Initialize(String.Empty, sGroup, anPeriods, anCompressions, moOTUtility)
            Return AddFromDialog(oForm, CType(asSymbol.Clone(), String()), nAlertID)
        End Using
    End Function

    ''' <summary>A new alert through the dialog on a trendline of the symbol's chart; nRTField gives its type.</summary>
    Public Sub AddTrendlineAlert(ByVal oSymbol As INSSymbol, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal dCreateDate As Date, ByVal dX1 As Date, ByVal fY1 As Single, ByVal dX2 As Date, ByVal fY2 As Single, ByRef nAlertID As Integer, ByRef nRTField As IAlertManager.enuAlertType) Implements IAlertManager.AddTrendlineAlert
        Dim anPeriods() As enuPeriodicity = Nothing
        Dim anCompressions() As Short = Nothing
        LoadedPeriods(anPeriods, anCompressions)
        Using oForm As New frmEditAlert
            oForm.Initialize(oSymbol.Symbol, String.Empty, anPeriods, anCompressions, moOTUtility)
            oForm.InitTrendlineAlert(oSymbol.Symbol, nPeriodicity, nCompression, dCreateDate, dX1, fY1, dX2, fY2, False)
            If AddFromDialog(oForm, Nothing, nAlertID) Then nRTField = Alert(nAlertID).RTField
        End Using
    End Sub

    ''' <summary>
    ''' Keeps the symbol's one trendline alert on the last price (adds it, or moves the one there is to
    ''' the new line), watching the price above or below the line; gives its ID. The alert has no
    ''' tiers: nAlertBand comes back as the band asked for within nNumBands (0 for none).
    ''' </summary>
    Public Function AddTrendlineAlertEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal dCreationDate As Date, ByVal dX1 As Date, ByVal fY1 As Single, ByVal dX2 As Date, ByVal fY2 As Single, ByVal nNumBands As Short, ByRef nAlertBand As Short, ByRef bPriceAbove As Boolean) As Integer Implements IAlertManager.AddTrendlineAlertEx
        Dim oAlert As CVTAlert
        SyncLock mcolAlerts
            oAlert = mcolAlerts.Find(Function(a) a.Trendline AndAlso a.IsQuote AndAlso a.Symbol = sSymbol AndAlso a.Country = sCountry AndAlso a.Exchange = sExchange AndAlso a.SymbolType = nSymbolType)
        End SyncLock
        Dim bNew As Boolean = oAlert Is Nothing
        If bNew Then
            oAlert = New CVTAlert With {.RTField = IAlertManager.enuAlertType.ALERT_rtLast, .GTC = True, .AlertType = 2, .PlayTimes = 1, .DateHit = NOT_HIT}
            oAlert.SetAlertSymbolInfo(sSymbol, sCountry, sExchange, nSymbolType)
        End If
        oAlert.Trendline = True
        oAlert.Periodicity = nPeriodicity
        oAlert.Compression = nCompression
        oAlert.DateCreated = dCreationDate
        SetTrendline(oAlert, dX1, fY1, dX2, fY2)
        oAlert.DirectionBelow = Not bPriceAbove
        nAlertBand = If(nNumBands <= 0, 0S, CShort(Math.Max(1, Math.Min(nAlertBand, nNumBands))))
        If bNew Then Return Add(oAlert, Nothing)
        Save()
        Return oAlert.AlertID
    End Function

    Private Shared Sub SetTrendline(ByVal oAlert As CVTAlert, ByVal dX1 As Date, ByVal fY1 As Single, ByVal dX2 As Date, ByVal fY2 As Single)
        oAlert.TrendlineDate1 = dX1
        oAlert.TrendlinePrice1 = fY1
        oAlert.TrendlineDate2 = dX2
        oAlert.TrendlinePrice2 = fY2
    End Sub

    ''' <summary>
    ''' Edits the alert in the dialog (on oSymbol, when given, instead of its own); nRTField gives its
    ''' type afterwards. An edited alert is active again.
    ''' </summary>
    Public Sub EditAlert(ByVal nAlertID As Integer, ByRef nRTField As IAlertManager.enuAlertType, ByVal oSymbol As INSSymbol) Implements IAlertManager.EditAlert
        Dim anPeriods() As enuPeriodicity = Nothing
        Dim anCompressions() As Short = Nothing
        Dim oAlert As CVTAlert = Alert(nAlertID)
        If oAlert Is Nothing Then Exit Sub
        Dim oEdit As CVTAlert = CType(oAlert.Clone(), CVTAlert)
        If oSymbol IsNot Nothing Then oEdit.SetAlertSymbolInfo(oSymbol.Symbol, oSymbol.Country, oSymbol.Exchange, oSymbol.SymbolType)
        LoadedPeriods(anPeriods, anCompressions)
        Using oForm As New frmEditAlert
            oForm.Initialize(oEdit, anPeriods, anCompressions, moOTUtility)
            If oForm.ShowDialog() <> DialogResult.OK Then Exit Sub
            Dim oEdited As IAlert = oEdit
            oForm.GetValues(oEdited)
            oAlert.RemoveFormulas()
            oEdited.AlertID = nAlertID
            oAlert.CopyProperties(oEdited)
            oAlert.Acknowledged = False
        End Using
        oAlert.Compile()
        Save()
        nRTField = oAlert.RTField
    End Sub

    ''' <summary>
    ''' Moves the alert's trendline; with bAutoPriceCalc its price is the middle of the two points,
    ''' else it watches the price above or below the line as bPriceAbove says.
    ''' </summary>
    Public Sub EditTrendlineAlert(ByVal nAlertID As Integer, ByVal dX1 As Date, ByVal fY1 As Single, ByVal dX2 As Date, ByVal fY2 As Single, ByVal nNumBands As Short, ByRef nAlertBand As Short, ByVal bAutoPriceCalc As Boolean, ByRef bPriceAbove As Boolean) Implements IAlertManager.EditTrendlineAlert
        Dim oAlert As CVTAlert = Alert(nAlertID)
        If oAlert Is Nothing Then Exit Sub
        SetTrendline(oAlert, dX1, fY1, dX2, fY2)
        If bAutoPriceCalc Then
            oAlert.Limit = (fY1 + fY2) / 2
        Else
            oAlert.DirectionBelow = Not bPriceAbove
        End If
        bPriceAbove = Not oAlert.DirectionBelow
        nAlertBand = If(nNumBands <= 0, 0S, CShort(Math.Max(1, Math.Min(nAlertBand, nNumBands))))
        Save()
    End Sub

    ''' <summary>Moves the alert's trendline; a fired alert that has not expired is active again.</summary>
    Public Sub UpdateAlert(ByVal nAlertID As Integer, ByVal dX1 As Date, ByVal fY1 As Single, ByVal dX2 As Date, ByVal fY2 As Single) Implements IAlertManager.UpdateAlert
        Dim oAlert As CVTAlert = Alert(nAlertID)
        If oAlert Is Nothing Then Exit Sub
        SetTrendline(oAlert, dX1, fY1, dX2, fY2)
        If oAlert.Status = IAlertManager.enuAlertStatus.Alert_Triggered Then
            oAlert.Status = IAlertManager.enuAlertStatus.Alert_Active
            oAlert.DateHit = NOT_HIT
            oAlert.RTValueHit = 0
            oAlert.Acknowledged = False
        End If
        Save()
    End Sub

    ''' <summary>Deletes the alert once the user agrees; an unknown ID changes nothing.</summary>
    Public Sub RemoveAlert(ByVal nAlertID As Integer, ByVal bRemoveChart As Boolean) Implements IAlertManager.RemoveAlert
        Dim oAlert As CVTAlert = Alert(nAlertID)
        If oAlert Is Nothing Then Exit Sub
        If MsgBox(TL("Delete the %1 alert on %2?", CAlertUtil.AlertTypeName(oAlert.RTField), oAlert.Symbol), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, TL("Delete Alert")) <> MsgBoxResult.Yes Then Exit Sub
        RemoveAlerts(Function(a) a.AlertID = nAlertID)
    End Sub

    Public Sub ViewAlerts() Implements IAlertManager.ViewAlerts
        mbAlertsShown = True
    End Sub

    Public Sub HideAlerts() Implements IAlertManager.HideAlerts
        mbAlertsShown = False
    End Sub

    ''' <summary>The program keeps no Portfolio database: there is nothing to import alerts from.</summary>
    Public Sub ImportAlerts(ByVal sPortfolioDBPath As String, ByVal sOTDBPath As String) Implements IAlertManager.ImportAlerts
        Throw New NotSupportedException(TL("Alerts can't be imported from a Portfolio database."))
    End Sub

    ' ---- firing ----

    Public ReadOnly Property Name() As String Implements INSAnalyzeNotify.Name, IOTDataNotify.Name
        Get
            Return "AlertManager"
        End Get
    End Property

    Private ReadOnly Property IsChart() As Boolean Implements IOTDataNotify.IsChart
        Get
            Return False
        End Get
    End Property

    ''' <summary>The active alerts that pick the symbol.</summary>
    Private Function ActiveAlerts(ByVal oWhich As Predicate(Of CVTAlert)) As List(Of CVTAlert)
        SyncLock mcolAlerts
            Return mcolAlerts.FindAll(Function(a) a.Status = IAlertManager.enuAlertStatus.Alert_Active AndAlso oWhich(a))
        End SyncLock
    End Function

    ''' <summary>The signal events that the new signal brings on one side (long or short).</summary>
    Private Shared Function SignalEvents(ByVal nCurrent As enuSignals, ByVal nPrevious As enuSignals, ByVal bLong As Boolean) As enuSignalEvents
        Dim nNew As enuSignals = nCurrent And Not nPrevious
        Dim nEvents As enuSignalEvents = 0
        If (nNew And If(bLong, enuSignals.enuSignalsLong, enuSignals.enuSignalsShort)) <> 0 Then nEvents = nEvents Or enuSignalEvents.Entry
        If (nNew And If(bLong, enuSignals.enuSignalsPendingLong, enuSignals.enuSignalsPendingShort)) <> 0 Then nEvents = nEvents Or enuSignalEvents.PendingEntry
        If (nNew And If(bLong, enuSignals.enuSignalsReinforcingLong, enuSignals.enuSignalsReinforcingShort)) <> 0 Then nEvents = nEvents Or enuSignalEvents.Reinforced
        If (nNew And enuSignals.enuSignalsExit) <> 0 Then nEvents = nEvents Or enuSignalEvents.Exit
        If (nNew And enuSignals.enuSignalsPendingExit) <> 0 Then nEvents = nEvents Or enuSignalEvents.PendingExit
        Return nEvents
    End Function

    ''' <summary>A new signal of a strategy on a bar: the signal alerts that watch its events fire.</summary>
    Private Sub NotifyVote(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sProfile As String, ByVal sStrategy As String, ByVal nCurrentSignal As Integer, ByVal nCurrentAdv As Short, ByVal nPreviousSignal As Integer, ByVal nPreviousAdv As Short, ByVal nCurrentSignalOP As Integer, ByVal nPreviousSignalOP As Integer, ByVal nCurrentSignalEnum As enuSignals, ByVal nPrevSignalEnum As enuSignals) Implements INSAnalyzeNotify.NotifyVote
        Dim nLong As enuSignalEvents = SignalEvents(nCurrentSignalEnum, nPrevSignalEnum, True)
        Dim nShort As enuSignalEvents = SignalEvents(nCurrentSignalEnum, nPrevSignalEnum, False)
        For Each oAlert As CVTAlert In ActiveAlerts(Function(a) a.IsSignal AndAlso a.AppliesTo(sSymbol) AndAlso a.WatchesPeriod(nPeriodicity, nCompression) AndAlso _
                                                                (a.Strategy.Length = 0 OrElse String.Equals(a.Strategy, sStrategy, StringComparison.OrdinalIgnoreCase)))
            Dim nEvents As enuSignalEvents = 0
            If oAlert.AlertSignalDirection <> enuSignalAlertDirections.Short Then nEvents = nEvents Or nLong
            If oAlert.AlertSignalDirection <> enuSignalAlertDirections.Long Then nEvents = nEvents Or nShort
            If (nEvents And CType(oAlert.AlertSignalType, enuSignalEvents)) <> 0 Then
                Fire(oAlert, sSymbol, sCountry, sExchange, nSymbolType, TL("%1 signal on %2", sStrategy, sSymbol), 0)
            End If
        Next
    End Sub

    ''' <summary>Patterns found on a bar: the pattern alerts that watch one of them fire.</summary>
    Private Sub NotifyPattern(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sProfile As String, ByRef tPatternInfo() As TypePatternInfo) Implements INSAnalyzeNotify.NotifyPattern
        Dim atFound() As TypePatternInfo = tPatternInfo
        For Each oAlert As CVTAlert In ActiveAlerts(Function(a) a.IsPattern AndAlso a.AppliesTo(sSymbol) AndAlso a.WatchesPeriod(nPeriodicity, nCompression))
            Dim nFound As Integer = Array.FindIndex(atFound, Function(t) oAlert.WatchesPattern(t))
            If nFound >= 0 Then Fire(oAlert, sSymbol, sCountry, sExchange, nSymbolType, TL("%1 on %2", atFound(nFound).sPattern, sSymbol), 0)
        Next
    End Sub

    Private Sub NotifyThrottle() Implements INSAnalyzeNotify.NotifyThrottle
    End Sub

    ''' <summary>New bars of a symbol: the indicator alerts whose formula holds on the last bar fire.</summary>
    Private Sub NotifyBars(ByVal oRTData As IOTRTData, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nNumBars As Integer) Implements IOTDataNotify.NotifyBars
        For Each oAlert As CVTAlert In ActiveAlerts(Function(a) a.IsIndicator AndAlso a.AppliesTo(oRTData.Symbol) AndAlso a.WatchesPeriod(nPeriodicity, nCompression))
            Dim oDP As IOTDP = oRTData.DP(nPeriodicity, nCompression)
            Dim oIndicators As CIndicatorLibBase = If(moOTUtility Is Nothing, Nothing, moOTUtility.IndicatorLib)
            Dim bLong As Boolean = oAlert.AlertSignalDirection <> enuSignalAlertDirections.Short AndAlso oAlert.IndicatorTriggered(True, oDP, oIndicators)
            Dim bShort As Boolean = oAlert.AlertSignalDirection <> enuSignalAlertDirections.Long AndAlso oAlert.IndicatorTriggered(False, oDP, oIndicators)
            If bLong OrElse bShort Then
                Fire(oAlert, oRTData.Symbol, oRTData.Country, oRTData.Exchange, oRTData.SymbolType, TL("%1 condition on %2", If(bLong, "Long", "Short"), oRTData.Symbol), 0)
            End If
        Next
    End Sub

    Private Sub NotifyChange(ByVal oRTData As IOTRTData, ByVal nMessage As enuDataChangedType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements IOTDataNotify.NotifyChange
    End Sub

    ''' <summary>The quote field of a quote alert.</summary>
    Private Shared Function QuoteField(ByVal nRTField As IAlertManager.enuAlertType) As enuField
        Select Case nRTField
            Case IAlertManager.enuAlertType.ALERT_rtOpen : Return enuField.enuFieldOpen
            Case IAlertManager.enuAlertType.ALERT_rtHigh : Return enuField.enuFieldHigh
            Case IAlertManager.enuAlertType.ALERT_rtLow : Return enuField.enuFieldLow
            Case IAlertManager.enuAlertType.ALERT_rtPrevClose : Return enuField.enuFieldPrevClose
            Case IAlertManager.enuAlertType.ALERT_rtBid : Return enuField.enuFieldBid
            Case IAlertManager.enuAlertType.ALERT_rtAsk : Return enuField.enuFieldAsk
            Case IAlertManager.enuAlertType.ALERT_rtVolume : Return enuField.enuFieldVolume
            Case IAlertManager.enuAlertType.ALERT_rtOpenInt : Return enuField.enuFieldOpenInt
            Case IAlertManager.enuAlertType.ALERT_rtTradeSize : Return enuField.enuFieldTradeSize
            Case IAlertManager.enuAlertType.ALERT_rtBidSize : Return enuField.enuFieldBidSize
            Case IAlertManager.enuAlertType.ALERT_rtAskSize : Return enuField.enuFieldAskSize
            Case IAlertManager.enuAlertType.ALERT_rt52WeekHigh : Return enuField.enuField52WeekHigh
            Case IAlertManager.enuAlertType.ALERT_rt52WeekLow : Return enuField.enuField52WeekLow
            Case IAlertManager.enuAlertType.ALERT_rtNet : Return enuField.enuFieldNet
            Case IAlertManager.enuAlertType.ALERT_rtNetPct : Return enuField.enuFieldNetPct
        End Select
        Return enuField.enuFieldLast
    End Function

    ''' <summary>The price a quote alert watches now: its price, or its trendline carried on to now.</summary>
    Private Shared Function AlertLevel(ByVal oAlert As CVTAlert, ByVal dNow As Date) As Double
        If Not oAlert.Trendline Then Return oAlert.Limit
        Dim fSpan As Double = (oAlert.TrendlineDate2 - oAlert.TrendlineDate1).TotalSeconds
        If fSpan = 0 Then Return oAlert.TrendlinePrice2
        Return oAlert.TrendlinePrice1 + (oAlert.TrendlinePrice2 - oAlert.TrendlinePrice1) * (dNow - oAlert.TrendlineDate1).TotalSeconds / fSpan
    End Function

    ''' <summary>A new quote: the quote alerts whose field reached their price (or trendline) fire.</summary>
    Private Sub NotifyTick(ByVal oRTData As IOTRTData, ByVal bTrade As Boolean, ByVal bLastTick As Boolean) Implements IOTDataNotify.NotifyTick
        For Each oAlert As CVTAlert In ActiveAlerts(Function(a) a.IsQuote AndAlso a.AppliesTo(oRTData.Symbol))
            Dim fValue As Double = oRTData.GetRTFieldDouble(QuoteField(oAlert.RTField))
            Dim fLevel As Double = AlertLevel(oAlert, Now)
            If fValue <> 0 AndAlso If(oAlert.DirectionBelow, fValue <= fLevel, fValue >= fLevel) Then
                Fire(oAlert, oRTData.Symbol, oRTData.Country, oRTData.Exchange, oRTData.SymbolType, TL("%1 %2 at %3", oRTData.Symbol, CAlertUtil.AlertTypeName(oAlert.RTField), fValue), CSng(fValue))
            End If
        Next
    End Sub

    ''' <summary>
    ''' The alert has fired: it is kept as fired (not yet acknowledged), and its sound, message and
    ''' chart follow on the program's thread.
    ''' </summary>
    Private Sub Fire(ByVal oAlert As CVTAlert, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sMessage As String, ByVal fValue As Single)
        SyncLock mcolAlerts
            If oAlert.Status <> IAlertManager.enuAlertStatus.Alert_Active Then Exit Sub
            oAlert.Status = IAlertManager.enuAlertStatus.Alert_Triggered
            oAlert.DateHit = Now
            oAlert.RTValueHit = fValue
            oAlert.Acknowledged = False
        End SyncLock
        Save()
        moUIThread.BeginInvoke(New MethodInvoker(Sub() Announce(oAlert, sSymbol, sCountry, sExchange, nSymbolType, sMessage)))
    End Sub

    Private Sub Announce(ByVal oAlert As CVTAlert, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sMessage As String)
        Try
            If (oAlert.AlertType And 1) <> 0 Then PlaySound(Path.Combine(AppPath(), "WAV", oAlert.WAVPath & ".wav"), Math.Max(1, oAlert.PlayTimes))
            If (oAlert.AlertType And 2) <> 0 Then
                Dim oMessage As New VTBrokerageUI100.frmAlert
                AddHandler CType(oMessage.AcceptButton, Button).Click, Sub() Acknowledge(oAlert.AlertID)
                oMessage.ShowAlert(TL("Alert"), sMessage, oAlert.Timeout)
            End If
            If oAlert.ShowChart AndAlso moOTUtility IsNot Nothing AndAlso oAlert.Periodicity <> enuPeriodicity.enuPeriodAll Then
                moOTUtility.ReplaceChart(sSymbol, sCountry, sExchange, nSymbolType, oAlert.Periodicity, oAlert.Compression)
            End If
        Catch ex As Exception
            modOTError.LogException(ex, False)
        End Try
    End Sub

    ''' <summary>Plays the sound nTimes, one after the other, off the program's thread.</summary>
    Private Shared Sub PlaySound(ByVal sPath As String, ByVal nTimes As Integer)
        If Not File.Exists(sPath) Then Exit Sub
        Threading.ThreadPool.QueueUserWorkItem(Sub()
                                                    Try
                                                        Using oPlayer As New Media.SoundPlayer(sPath)
                                                            For i As Integer = 1 To nTimes
                                                                oPlayer.PlaySync()
                                                            Next
                                                        End Using
                                                    Catch ex As Exception
                                                        modOTError.LogException(ex, False)
                                                    End Try
                                                End Sub)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If moAnalyzeServer IsNot Nothing Then moAnalyzeServer.UnNotify(Me)
        If moDataServer IsNot Nothing Then moDataServer.RemoveNotifyAll(Me, Nothing)
        moUIThread.Dispose()
    End Sub

End Class
