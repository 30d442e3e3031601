Imports DravoNo
Imports VTVBA100

''' <summary>
''' One alert of the program's alert manager: what it watches (a signal, pattern or indicator
''' formula on one symbol, on every symbol of the map or on the symbols of a group; or a quote
''' field against a price or a trendline), what it does when it fires, and whether it has fired and
''' the user has seen it.
''' </summary>
Public Class CVTAlert
    Implements IAlert

    ''' <summary>The project that the indicator alerts' formulas are compiled in.</summary>
    Friend Const FORMULA_PROJECT As String = "Alerts"

    Public Property AlertID() As Integer Implements IAlert.AlertID
    Public Property Symbol() As String Implements IAlert.Symbol
    Public Property Country() As String Implements IAlert.Country
    Public Property Exchange() As String Implements IAlert.Exchange
    Public Property SymbolType() As enuSymbolType Implements IAlert.SymbolType
    Public Property Periodicity() As enuPeriodicity Implements IAlert.Periodicity
    Public Property Compression() As Short Implements IAlert.Compression
    Public Property Limit() As Single Implements IAlert.Limit
    Public Property DirectionBelow() As Boolean Implements IAlert.DirectionBelow
    Public Property RTField() As IAlertManager.enuAlertType Implements IAlert.RTField
    Public Property Status() As IAlertManager.enuAlertStatus Implements IAlert.Status
    Public Property GTC() As Boolean Implements IAlert.GTC
    Public Property Timeout() As Integer Implements IAlert.Timeout
    Public Property ShowChart() As Boolean Implements IAlert.ShowChart
    Public Property DateCreated() As Date Implements IAlert.DateCreated
    Public Property AlertType() As Integer Implements IAlert.AlertType
    Public Property WAVPath() As String Implements IAlert.WAVPath
    Public Property PlayTimes() As Integer Implements IAlert.PlayTimes
    Public Property DateHit() As Date Implements IAlert.DateHit
    Public Property RTValueHit() As Single Implements IAlert.RTValueHit
    Public Property Trendline() As Boolean Implements IAlert.Trendline
    Public Property TrendlineDate1() As Date Implements IAlert.TrendlineDate1
    Public Property TrendlineDate2() As Date Implements IAlert.TrendlineDate2
    Public Property TrendlinePrice1() As Single Implements IAlert.TrendlinePrice1
    Public Property TrendlinePrice2() As Single Implements IAlert.TrendlinePrice2
    Public Property AlertSignalType() As Integer Implements IAlert.AlertSignalType
    Public Property AlertSignalDirection() As enuSignalAlertDirections Implements IAlert.AlertSignalDirection
    Public Property AlertAlwaysActive() As Boolean Implements IAlert.AlertAlwaysActive
    Public Property AlertPatterns() As String() Implements IAlert.AlertPatterns
    Public Property Strategy() As String Implements IAlert.Strategy
    Public Property LongIndicator() As String Implements IAlert.LongIndicator
    Public Property ShortIndicator() As String Implements IAlert.ShortIndicator

    ''' <summary>The symbols of a group alert's group (its Symbol is the group's name).</summary>
    Public Property GroupSymbols() As String()

    ''' <summary>The user has seen that the alert fired.</summary>
    Public Property Acknowledged() As Boolean

    ''' <summary>The name shown for the alert's type.</summary>
    Public ReadOnly Property TypeName() As String
        Get
            Return CAlertUtil.AlertTypeName(RTField)
        End Get
    End Property

    Public Sub New()
        Symbol = String.Empty
        Country = String.Empty
        Exchange = String.Empty
        WAVPath = String.Empty
        Strategy = String.Empty
        LongIndicator = String.Empty
        ShortIndicator = String.Empty
        Status = IAlertManager.enuAlertStatus.Alert_Active
        DateCreated = Now
    End Sub

    ''' <summary>Sets what the alert is on: a symbol, or CAlertUtil.AllSymbols, or a group's name.</summary>
    Public Sub SetAlertSymbolInfo(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
        Symbol = sSymbol
        Country = sCountry
        Exchange = sExchange
        SymbolType = nSymbolType
    End Sub

    Public Function Clone() As IAlert Implements IAlert.Clone
        Dim oClone As New CVTAlert
        oClone.CopyProperties(Me)
        Return oClone
    End Function

    Public Sub CopyProperties(ByVal oAlertSource As IAlert) Implements IAlert.CopyProperties
        AlertID = oAlertSource.AlertID
        Symbol = oAlertSource.Symbol
        Country = oAlertSource.Country
        Exchange = oAlertSource.Exchange
        SymbolType = oAlertSource.SymbolType
        Periodicity = oAlertSource.Periodicity
        Compression = oAlertSource.Compression
        Limit = oAlertSource.Limit
        DirectionBelow = oAlertSource.DirectionBelow
        RTField = oAlertSource.RTField
        Status = oAlertSource.Status
        GTC = oAlertSource.GTC
        Timeout = oAlertSource.Timeout
        ShowChart = oAlertSource.ShowChart
        DateCreated = oAlertSource.DateCreated
        AlertType = oAlertSource.AlertType
        WAVPath = oAlertSource.WAVPath
        PlayTimes = oAlertSource.PlayTimes
        DateHit = oAlertSource.DateHit
        RTValueHit = oAlertSource.RTValueHit
        Trendline = oAlertSource.Trendline
        TrendlineDate1 = oAlertSource.TrendlineDate1
        TrendlineDate2 = oAlertSource.TrendlineDate2
        TrendlinePrice1 = oAlertSource.TrendlinePrice1
        TrendlinePrice2 = oAlertSource.TrendlinePrice2
        AlertSignalType = oAlertSource.AlertSignalType
        AlertSignalDirection = oAlertSource.AlertSignalDirection
        AlertAlwaysActive = oAlertSource.AlertAlwaysActive
        Strategy = oAlertSource.Strategy
        LongIndicator = oAlertSource.LongIndicator
        ShortIndicator = oAlertSource.ShortIndicator
        AlertPatterns = If(oAlertSource.AlertPatterns Is Nothing, Nothing, CType(oAlertSource.AlertPatterns.Clone(), String()))
        Dim oSource As CVTAlert = TryCast(oAlertSource, CVTAlert)
        If oSource IsNot Nothing Then
            GroupSymbols = If(oSource.GroupSymbols Is Nothing, Nothing, CType(oSource.GroupSymbols.Clone(), String()))
            Acknowledged = oSource.Acknowledged
        End If
    End Sub

    ' ---- what kind of alert it is ----

    Public ReadOnly Property IsSignal() As Boolean
        Get
            Return RTField = IAlertManager.enuAlertType.EnterExitSignal OrElse RTField = IAlertManager.enuAlertType.EnterExitSignalMap OrElse RTField = IAlertManager.enuAlertType.EnterExitSignalGroup
        End Get
    End Property

    Public ReadOnly Property IsPattern() As Boolean
        Get
            Return RTField = IAlertManager.enuAlertType.PatternAlert OrElse RTField = IAlertManager.enuAlertType.PatternAlertMap OrElse RTField = IAlertManager.enuAlertType.PatternAlertGroup
        End Get
    End Property

    Public ReadOnly Property IsIndicator() As Boolean
        Get
            Return RTField = IAlertManager.enuAlertType.IndicatorAlert OrElse RTField = IAlertManager.enuAlertType.IndicatorAlertMap OrElse RTField = IAlertManager.enuAlertType.IndicatorAlertGroup
        End Get
    End Property

    ''' <summary>A quote field alert (Last, Bid …) against its price (Limit) or its trendline.</summary>
    Public ReadOnly Property IsQuote() As Boolean
        Get
            Return RTField > 0
        End Get
    End Property

    ''' <summary>
    ''' True when a pattern alert watches the pattern found: no pattern chosen watches every one; a
    ''' chosen name watches the pattern of that short name and the ones named after it ("Gap" watches
    ''' "Gap Up" and "Gap Down").
    ''' </summary>
    Public Function WatchesPattern(ByVal tPattern As TypePatternInfo) As Boolean
        If AlertPatterns Is Nothing OrElse AlertPatterns.Length = 0 Then Return True
        For Each sName As String In AlertPatterns
            If String.Equals(sName, tPattern.sShortName, StringComparison.OrdinalIgnoreCase) OrElse _
               String.Equals(sName, tPattern.sPattern, StringComparison.OrdinalIgnoreCase) OrElse _
               (tPattern.sPattern IsNot Nothing AndAlso tPattern.sPattern.StartsWith(sName & " ", StringComparison.OrdinalIgnoreCase)) Then Return True
        Next
        Return False
    End Function

    ''' <summary>True for the alert's period, or for every period when the alert is on all of them.</summary>
    Public Function WatchesPeriod(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean
        Return Periodicity = enuPeriodicity.enuPeriodAll OrElse (Periodicity = nPeriodicity AndAlso Compression = nCompression)
    End Function

    ''' <summary>True when the alert is on this symbol: its own, any symbol for the map, a member for a group.</summary>
    Public Function AppliesTo(ByVal sSymbol As String) As Boolean
        Select Case RTField
            Case IAlertManager.enuAlertType.EnterExitSignalMap, IAlertManager.enuAlertType.PatternAlertMap, IAlertManager.enuAlertType.IndicatorAlertMap
                Return True
            Case IAlertManager.enuAlertType.EnterExitSignalGroup, IAlertManager.enuAlertType.PatternAlertGroup, IAlertManager.enuAlertType.IndicatorAlertGroup
                Return GroupSymbols IsNot Nothing AndAlso Array.Exists(GroupSymbols, Function(s) String.Equals(s, sSymbol, StringComparison.OrdinalIgnoreCase))
        End Select
        Return String.Equals(Symbol, sSymbol, StringComparison.OrdinalIgnoreCase)
    End Function

    ' ---- the indicator formulas ----

    Private Function FormulaName(ByVal bLong As Boolean) As String
        Return "Alert" & CStr(AlertID) & If(bLong, "Long", "Short")
    End Function

    ''' <summary>
    ''' Compiles an indicator alert's long and short formulas, so that IndicatorTriggered can test
    ''' them; the formula of a direction the alert does not watch is left out.
    ''' </summary>
    Public Sub Compile() Implements IAlert.Compile
        Dim sErrors As String = Nothing
        If Not IsIndicator Then Exit Sub
        RemoveFormulas()
        If AlertSignalDirection <> enuSignalAlertDirections.Short AndAlso LongIndicator.Trim.Length > 0 Then
            CIDE.SaveScript(enumVBAScriptType.Formula, FORMULA_PROJECT, FormulaName(True), "Return " & LongIndicator.Replace(vbCrLf, " ").Trim, True)
        End If
        If AlertSignalDirection <> enuSignalAlertDirections.Long AndAlso ShortIndicator.Trim.Length > 0 Then
            CIDE.SaveScript(enumVBAScriptType.Formula, FORMULA_PROJECT, FormulaName(False), "Return " & ShortIndicator.Replace(vbCrLf, " ").Trim, True)
        End If
        CIDE.GetInstance.Compile(enuVBACompileProject.TempProject, FORMULA_PROJECT, False, False, False, False, Nothing, sErrors)
    End Sub

    ''' <summary>Deletes the compiled formulas' scripts (the alert is gone).</summary>
    Friend Sub RemoveFormulas()
        CIDE.DeleteScript(FormulaName(True), enumVBAScriptType.Formula, FORMULA_PROJECT)
        CIDE.DeleteScript(FormulaName(False), enumVBAScriptType.Formula, FORMULA_PROJECT)
    End Sub

    ''' <summary>True when the long (or short) formula holds on the last bar of oDP.</summary>
    Public Function IndicatorTriggered(ByVal bLong As Boolean, ByVal oDP As IOTDP, ByVal oIndicatorLib As CIndicatorLibBase) As Boolean Implements IAlert.IndicatorTriggered
        Dim oSeries As CNSDPBase = TryCast(oDP, CNSDPBase)
        If oSeries Is Nothing OrElse oSeries.NumRec = 0 Then Return False
        Using oFormula As New CVBATechnicalFormula(FormulaName(bLong))
            Return oFormula.Evaluate(oSeries, oIndicatorLib)
        End Using
    End Function

End Class
