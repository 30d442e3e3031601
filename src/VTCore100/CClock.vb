Imports DravoNo
Imports VTUtility100

''' <summary>
''' A leading-indicator clock of the map (CWorld.Clocks): an oscillator of the program's indicator
''' library over a symbol's bars (RSI, Stochastic %K or Williams %R, each from 0 to 100, Williams %R
''' moved up by 100), shown as a dial whose hand stands at its value at the map's bar. When the value
''' enters the overbought zone (at or above Upper) or the oversold zone (at or below Lower) the
''' clock fires: it blinks on the map for the map's NumBlinkSeconds and, unless it is silenced,
''' beeps. A disabled clock is neither computed nor fired.
''' </summary>
Public Class CClock

    Public Enum enuClockIndicator
        RSI
        Stochastic
        WilliamsR
    End Enum

    Public Property Symbol() As String
    Public Property Indicator() As enuClockIndicator
    Public Property Periods() As Integer = 14
    Public Property Upper() As Single = 70
    Public Property Lower() As Single = 30
    Public Property Enabled() As Boolean = True
    Public Property Silenced() As Boolean
    ''' <summary>When the clock fired last (Date.MinValue before it has).</summary>
    Public Property FiredAt() As Date
    ''' <summary>The zone of the value at the last Update: -1 oversold, 1 overbought, 0 between.</summary>
    Private mnZone As Integer

    ''' <summary>The clock's name: its indicator and periods (the name of its folder in the clocks' library) and its symbol.</summary>
    Public ReadOnly Property TemplateName() As String
        Get
            Return Indicator.ToString() & "(" & Periods & ")"
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return TemplateName & " " & Symbol
        End Get
    End Property

    ''' <summary>The indicator's value at the map's bar (the playback's, else the last); Nothing where the symbol has too few bars.</summary>
    Public Function Value() As Single?
        Dim oDP As CNSDPBase = CWorld.SymbolData(Symbol)
        If oDP Is Nothing Then Return Nothing
        Dim oPlayback As CPlayback = CType(modUtilityMain.goWorld, CWorld).Playback
        Dim nRec As Integer = If(oPlayback.CurrentDate.HasValue, oDP.FindRecordByDate(oPlayback.CurrentDate.Value), oDP.NumRec - 1)
        If nRec < Periods Then Return Nothing
        Dim oLib As CIndicatorLibBase = modUtilityMain.goOTUtility.IndicatorLib
        Dim afHigh() As Single = oDP.ArrHigh, afLow() As Single = oDP.ArrLow, afClose() As Single = oDP.ArrClose
        Dim afValues() As Single = Nothing, afSignal() As Single = Nothing
        Select Case Indicator
            Case enuClockIndicator.Stochastic
                If Not oLib.indStochastic(0, nRec, afHigh, afLow, afClose, Periods, 1, 3, afValues, afSignal) Then Return Nothing
                Return afValues(nRec)
            Case enuClockIndicator.WilliamsR
                If Not oLib.indWillR(0, nRec, afHigh, afLow, afClose, Periods, afValues) Then Return Nothing
                Return afValues(nRec) + 100
            Case Else
                If Not oLib.indRelStrengthIndex(0, nRec, afClose, Periods, afValues) Then Return Nothing
                Return afValues(nRec)
        End Select
    End Function

    ''' <summary>Computes the enabled clock; True when its value has just entered a zone (and it fired).</summary>
    Public Function Update() As Boolean
        If Not Enabled Then Return False
        Dim fValue As Single? = Value()
        Dim nZone As Integer = 0
        If fValue.HasValue AndAlso fValue.Value >= Upper Then nZone = 1
        If fValue.HasValue AndAlso fValue.Value <= Lower Then nZone = -1
        Dim bFired As Boolean = nZone <> 0 AndAlso nZone <> mnZone
        mnZone = nZone
        If Not bFired Then Return False
        FiredAt = Now
        modOTError.Log("Clock {0} fired at {1:0.##}", Name, fValue.Value)
        If Not Silenced Then Microsoft.VisualBasic.Interaction.Beep()
        Return True
    End Function

    ''' <summary>True while the clock blinks: the map's NumBlinkSeconds from its firing.</summary>
    Public Function Blinking() As Boolean
        Return (Now - FiredAt).TotalSeconds < goUserInterface.NumBlinkSeconds
    End Function

    ''' <summary>The clock as its settings keep it.</summary>
    Friend Function ToSettings() As String
        Return String.Join("|", Symbol, Indicator.ToString(), Periods, Upper.ToString(Globalization.CultureInfo.InvariantCulture), Lower.ToString(Globalization.CultureInfo.InvariantCulture), Enabled, Silenced)
    End Function

    Friend Shared Function FromSettings(ByVal sSettings As String) As CClock
        Dim asField() As String = sSettings.Split("|"c)
        Return New CClock With {.Symbol = asField(0), .Indicator = CType([Enum].Parse(GetType(enuClockIndicator), asField(1)), enuClockIndicator), .Periods = CInt(asField(2)),
            .Upper = Single.Parse(asField(3), Globalization.CultureInfo.InvariantCulture), .Lower = Single.Parse(asField(4), Globalization.CultureInfo.InvariantCulture),
            .Enabled = Boolean.Parse(asField(5)), .Silenced = Boolean.Parse(asField(6))}
    End Function

End Class
