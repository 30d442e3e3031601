' Exposes math transforms and plugin-backed studies as script-language functions that each return
' a Single array. The math functions that take a data array all follow one pattern: span the whole
' array from index 0 to its last index, ask moIndicators to produce a new array, pass that array
' through CIndicatorLib.CleanData, and raise the module's failure flag through _SetVBAFailure
' whenever either step reports False. Overloads without a data argument feed SymbolData.ArrClose
' into their array overload. The plugin studies pack their parameters into a Single array and hand
' them, with a study name and a Boolean, to PluginData. Each function logs any exception its
' filter accepts and then ends with no Return, so the caller receives Nothing.
Imports VTUtility100
Imports DravoNo

Partial Public Module _modIndicators

#Region " Private Member Variables "

#End Region

#Region " 'Math'-Related Functions "

#Region " Midpoint "

    ''' <summary>
    ''' Registers the function under the short name MID in the Math category; the array overload
    ''' below carries the same registration, so both signatures are published under one name.
    ''' </summary>
    <Editor.COTLanguageFunctions, Editor.CProperty("MID", "", "Math", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function MidPoint(ByVal nPeriods As Integer) As Single()
        ' Starts empty and is filled by FilterNativeException while the exception filter runs, so
        ' the catch block can add native stack details to the log entry.
        Dim strNativeStack As String = String.Empty
        Try
            '   Execute
            Return MidPoint(SymbolData.ArrClose, nPeriods)
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strNativeStack)
            ' The When filter runs before the stack unwinds, so GetExceptionPointers still
            ' describes the point of the throw; if FilterNativeException returns False, the
            ' exception is not caught here and propagates to the caller. After logging, control
            ' reaches End Function with no Return, so the caller receives Nothing rather than an
            ' array.
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Array overload; a null afData throws on afData.Length before any indicator call is made, and
    ''' is handled only through the catch filter below.
    ''' </summary>
    <Editor.COTLanguageFunctions, Editor.CProperty("MID", "", "Math", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function MidPoint(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Dim strNativeStack As String = String.Empty
        Try
            Dim nLastIdx As Integer
            Dim nFirstIdx As Integer
            Dim afNew() As Single
            '   Execute
            nFirstIdx = 0
            ' Inclusive bounds handed to the indicator routine. For a 10-element input nLastIdx is
            ' 9; for an empty input it is -1, and the routine receives that value as given.
            nLastIdx = afData.Length - 1
            ' afNew is declared but not sized here; the indicator routine is expected to produce
            ' it, and its True/False result decides which branch sets the return value. nPeriods
            ' is passed as received, so a zero, negative or oversized window is left to
            ' indMidPoint to accept or reject.
            If moIndicators.indMidPoint(nFirstIdx, nLastIdx, nPeriods, afData, afNew) Then
                ' A False result from CleanData still returns the computed array; only the failure
                ' flag records that cleaning did not succeed.
                If Not VTIndi100.CIndicatorLib.CleanData(afNew) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ' On a failed calculation the result is rebuilt as an all-zero array the same
                ' length as the input, so callers still get one value per input element. For 10
                ' inputs this is ReDim afNew(9), giving ten zeros; for an empty input ReDim
                ' afNew(-1) yields an empty array.
                ReDim afNew(afData.Length - 1)
            End If
            '   Set return value
            Return afNew
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strNativeStack)
            ' When this path is reached, the function returns Nothing, unlike the
            ' failed-calculation branch above, which returns a zero-filled array.
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeStack, False)
        End Try
    End Function

#End Region

#Region " Mode- "

    ''' <summary>
    ''' MODE on the SymbolData.ArrClose series; nType is forwarded untouched to the array overload,
    ''' which hands it to indMode.
    ''' </summary>
    <Editor.COTLanguageFunctions, Editor.CProperty("MODE", "", "Math", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function Mode(ByVal nPeriods As Integer, ByVal nType As Integer) As Single()
        Dim strNativeStack As String = String.Empty
        Try
            '   Execute
            Return Mode(SymbolData.ArrClose, nPeriods, nType)
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strNativeStack)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Same flow as MidPoint's array overload with the extra nType argument; neither nPeriods nor
    ''' nType is range-checked here.
    ''' </summary>
    <Editor.COTLanguageFunctions, Editor.CProperty("MODE", "", "Math", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function Mode(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal nType As Integer) As Single()
        Dim strNativeStack As String = String.Empty
        Try
            Dim nLastIdx As Integer
            Dim nFirstIdx As Integer
            Dim afNew() As Single
            '   Execute
            nFirstIdx = 0
            nLastIdx = afData.Length - 1
            ' Argument order for indMode is first index, last index, period, type, source, result.
            ' Swapping nPeriods and nType would still compile, because both are Integer.
            If moIndicators.indMode(nFirstIdx, nLastIdx, nPeriods, nType, afData, afNew) Then
                If Not VTIndi100.CIndicatorLib.CleanData(afNew) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ' Zero-filled fallback sized to match the input.
                ReDim afNew(afData.Length - 1)
            End If
            '   Set return value
            Return afNew
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strNativeStack)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeStack, False)
        End Try
    End Function

#End Region

#Region " PowerTo "

    ''' <summary>
    ''' POWER has only an array overload, so scripts must supply the series explicitly. The exponent
    ''' is a Double, while the data and the result stay Single.
    ''' </summary>
    <Editor.COTLanguageFunctions, Editor.CProperty("POWER", "", "Math", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function Power(ByVal afData() As Single, ByVal dblExponent As Double) As Single()
        Dim strNativeStack As String = String.Empty
        Try
            Dim nLastIdx As Integer
            Dim nFirstIdx As Integer
            Dim afNew() As Single
            '   Execute
            nFirstIdx = 0
            nLastIdx = afData.Length - 1
            ' No window argument here: the transform covers the 0..last range, and inputs such as
            ' negative bases with fractional exponents are left to indRaiseToPower and CleanData.
            If moIndicators.indRaiseToPower(nFirstIdx, nLastIdx, dblExponent, afData, afNew) Then
                If Not VTIndi100.CIndicatorLib.CleanData(afNew) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ReDim afNew(afData.Length - 1)
            End If
            '   Set return value
            Return afNew
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strNativeStack)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeStack, False)
        End Try
    End Function

#End Region

#Region " Round "

    ''' <summary>
    ''' ROUND takes no precision argument, so how values are rounded is decided entirely inside
    ''' indRoundTheArray.
    ''' </summary>
    <Editor.COTLanguageFunctions, Editor.CProperty("ROUND", "", "Math", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function [Round](ByVal afData() As Single) As Single()
        Dim strNativeStack As String = String.Empty
        Try
            Dim nLastIdx As Integer
            Dim nFirstIdx As Integer
            Dim afNew() As Single
            '   Execute
            nFirstIdx = 0
            nLastIdx = afData.Length - 1
            ' The result is expected to have one value per input element, which is the length the
            ' failure branch reproduces.
            If moIndicators.indRoundTheArray(nFirstIdx, nLastIdx, afData, afNew) Then
                If Not VTIndi100.CIndicatorLib.CleanData(afNew) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ReDim afNew(afData.Length - 1)
            End If
            '   Set return value
            Return afNew
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strNativeStack)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeStack, False)
        End Try
    End Function

#End Region

#Region " Sine "

    ''' <summary>
    ''' SIN is applied over the supplied array. Nothing here converts the units of the input, so
    ''' they must be whatever indSine expects.
    ''' </summary>
    <Editor.COTLanguageFunctions, Editor.CProperty("SIN", "", "Math", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function Sine(ByVal afData() As Single) As Single()
        Dim strNativeStack As String = String.Empty
        Try
            Dim nLastIdx As Integer
            Dim nFirstIdx As Integer
            Dim afNew() As Single
            '   Execute
            nFirstIdx = 0
            nLastIdx = afData.Length - 1
            If moIndicators.indSine(nFirstIdx, nLastIdx, afData, afNew) Then
                If Not VTIndi100.CIndicatorLib.CleanData(afNew) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ReDim afNew(afData.Length - 1)
            End If
            '   Set return value
            Return afNew
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strNativeStack)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeStack, False)
        End Try
    End Function

#End Region

#Region " H "

    ''' <summary>
    ''' SINH is registered separately from SIN; the region label differs from the function name,
    ''' which has no effect on behaviour.
    ''' </summary>
    <Editor.COTLanguageFunctions, Editor.CProperty("SINH", "", "Math", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function SineH(ByVal afData() As Single) As Single()
        Dim strNativeStack As String = String.Empty
        Try
            Dim nLastIdx As Integer
            Dim nFirstIdx As Integer
            Dim afNew() As Single
            '   Execute
            nFirstIdx = 0
            nLastIdx = afData.Length - 1
            ' Whatever CleanData decides about the values, the array from indSineH is still
            ' returned; only the failure flag differs.
            If moIndicators.indSineH(nFirstIdx, nLastIdx, afData, afNew) Then
                If Not VTIndi100.CIndicatorLib.CleanData(afNew) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ReDim afNew(afData.Length - 1)
            End If
            '   Set return value
            Return afNew
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strNativeStack)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeStack, False)
        End Try
    End Function

#End Region

#Region " Square Root "

    ''' <summary>
    ''' SQRT; inputs below zero are passed to indSquareRoot unchanged, so how they are treated
    ''' depends on that routine and on CleanData afterwards.
    ''' </summary>
    <Editor.COTLanguageFunctions, Editor.CProperty("SQRT", "", "Math", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function SquareRoot(ByVal afData() As Single) As Single()
        Dim strNativeStack As String = String.Empty
        Try
            Dim nLastIdx As Integer
            Dim nFirstIdx As Integer
            Dim afNew() As Single
            '   Execute
            nFirstIdx = 0
            nLastIdx = afData.Length - 1
            If moIndicators.indSquareRoot(nFirstIdx, nLastIdx, afData, afNew) Then
                If Not VTIndi100.CIndicatorLib.CleanData(afNew) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ReDim afNew(afData.Length - 1)
            End If
            '   Set return value
            Return afNew
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strNativeStack)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeStack, False)
        End Try
    End Function

#End Region

#Region " Summ- "

    ''' <summary>
    ''' SUM over SymbolData.ArrClose, with nPeriods forwarded unchanged to the array overload.
    ''' </summary>
    <Editor.COTLanguageFunctions, Editor.CProperty("SUM", "", "Math", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function Summation(ByVal nPeriods As Integer) As Single()
        Dim strNativeStack As String = String.Empty
        Try
            '   Execute
            Return Summation(SymbolData.ArrClose, nPeriods)
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strNativeStack)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Array overload of SUM; an nPeriods of 0 or less is not rejected here and reaches
    ''' indSummation as given.
    ''' </summary>
    <Editor.COTLanguageFunctions, Editor.CProperty("SUM", "", "Math", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function Summation(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Dim strNativeStack As String = String.Empty
        Try
            Dim nLastIdx As Integer
            Dim nFirstIdx As Integer
            Dim afNew() As Single
            '   Execute
            nFirstIdx = 0
            nLastIdx = afData.Length - 1
            If moIndicators.indSummation(nFirstIdx, nLastIdx, nPeriods, afData, afNew) Then
                If Not VTIndi100.CIndicatorLib.CleanData(afNew) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ' A failed summation yields zeros rather than Nothing, so callers cannot tell a
                ' failure from a genuine run of zero sums by the values alone; the failure flag is
                ' the only signal.
                ReDim afNew(afData.Length - 1)
            End If
            '   Set return value
            Return afNew
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strNativeStack)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeStack, False)
        End Try
    End Function

#End Region

#Region " Tan "

    ''' <summary>
    ''' TAN follows the same flow as SIN and SINH, with indTan producing the values.
    ''' </summary>
    <Editor.COTLanguageFunctions, Editor.CProperty("TAN", "", "Math", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function Tangent(ByVal afData() As Single) As Single()
        Dim strNativeStack As String = String.Empty
        Try
            Dim nLastIdx As Integer
            Dim nFirstIdx As Integer
            Dim afNew() As Single
            '   Execute
            nFirstIdx = 0
            nLastIdx = afData.Length - 1
            If moIndicators.indTan(nFirstIdx, nLastIdx, afData, afNew) Then
                If Not VTIndi100.CIndicatorLib.CleanData(afNew) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ReDim afNew(afData.Length - 1)
            End If
            '   Set return value
            Return afNew
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strNativeStack)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeStack, False)
        End Try
    End Function

#End Region

#Region " Tangent_H "

    ''' <summary>
    ''' TANH follows the same flow, with indTanH producing the values. The four trigonometric
    ''' wrappers differ only in the routine called and the registered name.
    ''' </summary>
    <Editor.COTLanguageFunctions, Editor.CProperty("TANH", "", "Math", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function Tangenth(ByVal afData() As Single) As Single()
        Dim strNativeStack As String = String.Empty
        Try
            Dim nLastIdx As Integer
            Dim nFirstIdx As Integer
            Dim afNew() As Single
            '   Execute
            nFirstIdx = 0
            nLastIdx = afData.Length - 1
            If moIndicators.indTanH(nFirstIdx, nLastIdx, afData, afNew) Then
                If Not VTIndi100.CIndicatorLib.CleanData(afNew) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ReDim afNew(afData.Length - 1)
            End If
            '   Set return value
            Return afNew
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strNativeStack)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeStack, False)
        End Try
    End Function

#End Region

#End Region

#Region " Trading Objects Shown as Chart Studies "

#Region " TrendBreak "

    ''' <summary>
    ''' Plugin studies carry a class name as the second CProperty argument and use the Plugins
    ''' category; TB maps to VTTrendBreak100.CTBIndicator.
    ''' </summary>
    <Editor.COTLanguageFunctions, Editor.CProperty("TB", "VTTrendBreak100.CTBIndicator", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function TrendBreak(ByVal nPeriod As Integer) As Single()
        Dim strNativeStack As String = String.Empty
        Try
            ' The Integer period is widened to Single inside the parameter array. Integers above
            ' 16,777,216 lose precision in that conversion; for example, 16,777,217 becomes
            ' 16,777,216.
            Return PluginData("TB Indicator", True, New Single() {nPeriod})
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strNativeStack)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeStack, False)
        End Try
    End Function

#End Region

#Region " Price Retracement- "

    ''' <summary>
    ''' PRT is backed by TradabilityIndex100.CPriceRetracement; nPoint and nPriceType are placed in
    ''' the array in that order.
    ''' </summary>
    <Editor.COTLanguageFunctions, Editor.CProperty("PRT", "TradabilityIndex100.CPriceRetracement", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function PriceRetracement(ByVal nPoint As Integer, ByVal nPriceType As Integer) As Single()
        Dim strNativeStack As String = String.Empty
        Try
            ' Both Integers become Single elements and are passed by position only, with no names
            ' attached, so reordering the array changes what the study receives.
            Return PluginData("Price Retracement", True, New Single() {nPoint, nPriceType})
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strNativeStack)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Here the attributes are split over two lines, which applies the same two attributes as the
    ''' one-line form used elsewhere in this module.
    ''' </summary>
    <Editor.CProperty("RET", "TradabilityIndex100.CRetracement", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function Retracement(ByVal nTerm As Integer, ByVal nPoint As Integer) As Single()
        Dim strNativeStack As String = String.Empty
        Try
            ' RET passes nTerm first and nPoint second, so nPoint sits in the second slot here but
            ' in the first slot for PriceRetracement.
            Return PluginData("Retracement", True, New Single() {nTerm, nPoint})
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strNativeStack)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeStack, False)
        End Try
    End Function

#End Region

#Region " Tradeability Index "

    ''' <summary>
    ''' TI mixes three Integer periods with a Single level, and all four travel in one Single array.
    ''' </summary>
    <Editor.CProperty("TI", "TradabilityIndex100.CTradabilityIndex", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function TradabilityIndex(ByVal nLookbackPeriod As Integer, ByVal nShortPeriod As Integer, ByVal nLongPeriod As Integer, ByVal fTILevel As Single) As Single()
        Dim strNativeStack As String = String.Empty
        Try
            ' fTILevel is stored without conversion, while the three periods are widened from
            ' Integer. The study name passed here is "Tradability Index Filter", which is not the
            ' TI short name.
            Return PluginData("Tradability Index Filter", True, New Single() {nLookbackPeriod, nShortPeriod, nLongPeriod, fTILevel})
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strNativeStack)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeStack, False)
        End Try
    End Function

#End Region

#Region " KST "

    ''' <summary>
    ''' KST sends six periods in declaration order: four ROC periods followed by two SMA periods.
    ''' </summary>
    <Editor.COTLanguageFunctions, Editor.CProperty("KST", "VTPring100.CIndKnowSureThing", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function KnowSureThing(ByVal nROCPeriod1 As Integer, ByVal nROCPeriod2 As Integer, ByVal nROCPeriod3 As Integer, ByVal nROCPeriod4 As Integer, ByVal nSMAPeriod1 As Integer, ByVal nSMAPeriod2 As Integer) As Single()
        Dim strNativeStack As String = String.Empty
        Try
            ' The array length is fixed at six here, so adding a parameter means adding it to this
            ' array at the position the study reads.
            Return PluginData("Know Sure Thing", True, New Single() {nROCPeriod1, nROCPeriod2, nROCPeriod3, nROCPeriod4, nSMAPeriod1, nSMAPeriod2})
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strNativeStack)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' KSTH reuses KST's six periods and appends the two histogram periods, giving an eight-element
    ''' parameter array.
    ''' </summary>
    <Editor.CProperty("KSTH", "VTPring100.CIndKnowSureThingHistogram", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function KnowSureThingHistogram(ByVal nROCPeriod1 As Integer, ByVal nROCPeriod2 As Integer, ByVal nROCPeriod3 As Integer, ByVal nROCPeriod4 As Integer, ByVal nSMAPeriod1 As Integer, ByVal nSMAPeriod2 As Integer, ByVal nHistPeriod1 As Integer, ByVal nHistPeriod2 As Integer) As Single()
        Dim strNativeStack As String = String.Empty
        Try
            ' The first six elements match KnowSureThing's array exactly, so both studies receive
            ' the same leading parameters when called with the same values.
            Return PluginData("Know Sure Thing Histogram", True, New Single() {nROCPeriod1, nROCPeriod2, nROCPeriod3, nROCPeriod4, nSMAPeriod1, nSMAPeriod2, nHistPeriod1, nHistPeriod2})
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strNativeStack)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeStack, False)
        End Try
    End Function

#End Region

#Region " GAMS "

    ''' <summary>
    ''' GAMSOsc takes no parameters and passes an empty Single array rather than Nothing.
    ''' </summary>
    <Editor.COTLanguageFunctions, Editor.CProperty("GAMSOsc", "VTGMMA100.CGAMSOInd", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function GAMSOscillator() As Single()
        Dim strNativeStack As String = String.Empty
        Try
            Return PluginData("GAMS Oscillator", True, New Single() {})
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strNativeStack)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' GASep sends its three periods in the order nPeriod1, nPeriod2, nPeriod3.
    ''' </summary>
    <Editor.CProperty("GASep", "VTGMMA100.CGASepInd", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function GASeparation(ByVal nPeriod1 As Integer, ByVal nPeriod2 As Integer, ByVal nPeriod3 As Integer) As Single()
        Dim strNativeStack As String = String.Empty
        Try
            Return PluginData("GA Separation", True, New Single() {nPeriod1, nPeriod2, nPeriod3})
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strNativeStack)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Upper and Lower both call the "GMMAD Indicator" study. They are distinguished only by the
    ''' Longs/Shorts setting in the attribute and the Boolean passed to PluginData; Upper registers
    ''' as Longs and passes True.
    ''' </summary>
    <Editor.CProperty("GMMAD_Upper", "VTGMMA100.CGMMADInd", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function GMMADivergence_Upper() As Single()
        Dim strNativeStack As String = String.Empty
        Try
            Return PluginData("GMMAD Indicator", True, New Single() {})
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strNativeStack)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeStack, False)
        End Try
    End Function

    ''' <summary>
    ''' Lower registers as Shorts and passes False; every other function in this file passes True.
    ''' </summary>
    <Editor.COTLanguageFunctions, Editor.CProperty("GMMAD_Lower", "VTGMMA100.CGMMADInd", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Shorts)> _
    Public Function GMMADivergence_Lower() As Single()
        Dim strNativeStack As String = String.Empty
        Try
            ' Uses the same study name and empty parameter array as the Upper function; only the
            ' Boolean differs.
            Return PluginData("GMMAD Indicator", False, New Single() {})
        Catch e As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strNativeStack)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeStack, False)
        End Try
    End Function

#End Region

#End Region

End Module
