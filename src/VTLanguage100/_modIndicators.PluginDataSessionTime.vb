' Exposes trading-language functions that each return one Single per bar of SymbolData, in bar
' order. The indicator functions look up a ProgID in CLanguageLib.mcolIndicators by the
' indicator's display name and create it with gdelCreatePlottable. They then load its numeric and
' string parameters, run GetEntryFilterData against SymbolData, and return the cleaned upper or
' lower series. On a failed lookup or failed run they call _SetVBAFailure(True) and return an
' all-zero array of NumRec length. The time functions scan SymbolData.ArrDate() and mark matching
' bars with -1, and the calendar functions return each bar's year or month. Each public function
' catches only exceptions its native-exception filter accepts, logs them, and then returns
' Nothing.
Option Strict Off
Option Explicit On

Imports DravoNo
Imports Editor
Imports VTIndi100
Imports VTIndicators100
Imports VTUtility100
Imports VTEditor100
Imports System.Runtime.InteropServices

Partial Public Module _modIndicators

#Region "Indicators - Oscillators"
#Region "Smoothed Oscillator"
#Region "SmoothD"
    ''' <summary>
    ''' Passes the three periods to PluginData as one Single array, which binds directly to its
    ''' ParamArray. The indicator is found through the "SmoothD" entry in mcolIndicators, not
    ''' through the class name in the attribute, and the upper series is returned.
    ''' </summary>
    <CProperty("SmoothD", "VTAdvancedCycleTraderTwo100.CSmoothD", "Plugins", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> _
    Public Function SmoothD(ByVal nShortPeriods As Integer, ByVal nMaxPeriods As Integer, ByVal nTriggerPeriods As Integer) As Single()
        Dim sMSG As String = String.Empty

        Try
            ' Any exception from PluginData is tested by the When filter before the stack unwinds,
            ' which is why DravoNo.modOTError.GetExceptionPointers can still read the native exception there.
            ' A caught exception leaves SmoothD as Nothing, not a zero-filled array.
            SmoothD = PluginData("SmoothD", True, New Single() {nShortPeriods, nMaxPeriods, nTriggerPeriods})
        Catch ex As Exception When _
            modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMSG)

            'NOTE: we want to log all native exceptions to help verify which exceptions occur most frequently and warrant support effort
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMSG, False)
        End Try
    End Function
#End Region
#End Region
#End Region

#Region "RS1 Smooth Strength"
#Region "4.3.13 RSS"
    ''' <summary>
    ''' Delegates to PluginDataRS1 because the reference symbol is a string parameter, which the
    ''' Single-only PluginData path cannot carry.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("RSS", "VTRS1100.CRS1SmoothStrength", "Plugins", "", "", "", CProperty.enuLongsShorts.Both)> _
    Public Function RSS(ByVal nPeriods As Integer, ByVal nSmoothingPeriods As Integer, ByVal nUnits As Integer, ByVal sRefSymbol As String) As Single()
        Dim sMSG As String = String.Empty

        Try
            RSS = PluginDataRS1("RS1 Smooth Strength", nPeriods, nSmoothingPeriods, nUnits, sRefSymbol)
        Catch ex As Exception When _
            modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMSG)

            'NOTE: we want to log all native exceptions to help verify which exceptions occur most frequently and warrant support effort
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMSG, False)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same create, parameterise and run sequence as IndicatorData, but also writes
    ''' sRefSymbol into string parameter slot 3. Only the upper series is returned, and the lower
    ''' series is discarded.
    ''' </summary>
    Private Function PluginDataRS1(ByVal sIndicatorName As String, ByVal nPeriods As Integer, ByVal nSmoothingPeriods As Integer, ByVal nUnits As Integer, ByVal sRefSymbol As String) As Single()
        Dim afUpper As Single(), afLower As Single()
        Dim bLong As Boolean, bShort As Boolean
        Dim nParamenterCount As Integer, i As Integer
        Dim afParams As Single()
        Dim pIndicator As CIndicatorBase
        Dim sProgID As String

        ' Slot 3 holds a numeric 0 only so the copy loop below has a value there; the string
        ' assignment after the loop then sets that slot's string value.
        afParams = New Single() {nPeriods, nSmoothingPeriods, nUnits, 0}
        bLong = True

        If CLanguageLib.mcolIndicators.Contains(sIndicatorName) Then
            sProgID = CStr(CLanguageLib.mcolIndicators.Item(sIndicatorName))
            pIndicator = gdelCreatePlottable(sProgID)
            ' Indexes afParams by the indicator's own parameter count, so the indicator must
            ' report at most four parameters or the array index goes out of range.
            For i = 0 To pIndicator.NumParameters - 1
                pIndicator.ParameterValue(i) = afParams(i)
            Next

            ' Runs after the numeric loop, so the reference symbol is the last thing set on slot
            ' 3.
            pIndicator.ParameterValueString(3) = sRefSymbol
            ' A True result means afUpper was filled. CleanData is applied to it in place before
            ' it is handed back.
            If pIndicator.GetEntryFilterData(SymbolData, New CIndicatorLib, afUpper, afLower, bShort) Then
                CIndicatorLib.CleanData(afUpper)
                Return afUpper
            End If
        End If

        ' Reached when the name is missing from mcolIndicators or GetEntryFilterData returns
        ' False. The failure flag is raised, but the caller still gets a correctly sized series.
        _SetVBAFailure(True)
        ' With NumRec = 0 this is ReDim afUpper(-1), which yields an empty array rather than an
        ' error. Otherwise every element is 0.
        ReDim afUpper(SymbolData.NumRec - 1)
        Return afUpper
    End Function
#End Region
#End Region

#Region "Indicators - Volume"
#Region "Money Flow"
    ''' <summary>
    ''' One numeric parameter, upper series, looked up under "Money Flow".
    ''' </summary>
    <COTLanguageFunctions(), CProperty("MF", "VTIndi100.CIndMoneyFlow", "Indicator", "", "", "", CProperty.enuLongsShorts.Both)> _
    Public Function MF(ByVal nPeriods As Integer) As Single()
        Dim sMSG As String = String.Empty

        Try
            MF = PluginData("Money Flow", True, New Single() {nPeriods})
        Catch ex As Exception When _
            modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMSG)

            'NOTE: we want to log all native exceptions to help verify which exceptions occur most frequently and warrant support effort
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMSG, False)
        End Try
    End Function
#End Region
#End Region

#Region "Indicators - Trend"
#Region "Trend Strength"
#Region "Relative Momentum"
    ''' <summary>
    ''' Needs a reference-symbol string, so it goes through PluginDataRelMom instead of PluginData.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("RelMom", "VTIndi100.CIndRelativeMomentum", "Indicator", "", "", "", CProperty.enuLongsShorts.Both)> _
    Public Function RelMom(ByVal nPeriods As Integer, ByVal sRefSymbol As String) As Single()
        Dim sMSG As String = String.Empty

        Try
            RelMom = PluginDataRelMom("Relative Momentum", nPeriods, sRefSymbol)
        Catch ex As Exception When _
            modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMSG)

            'NOTE: we want to log all native exceptions to help verify which exceptions occur most frequently and warrant support effort
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMSG, False)
        End Try
    End Function

    ''' <summary>
    ''' Same flow as PluginDataRS1, but with one numeric parameter and the reference symbol in
    ''' string slot 1. The indicator must report at most two parameters.
    ''' </summary>
    Private Function PluginDataRelMom(ByVal sIndicatorName As String, ByVal nPeriods As Integer, ByVal sRefSymbol As String) As Single()
        Dim afUpper As Single(), afLower As Single()
        Dim bLong As Boolean, bShort As Boolean
        Dim nParamenterCount As Integer, i As Integer
        Dim afParams As Single()
        Dim pIndicator As CIndicatorBase
        Dim sProgID As String

        ' Slot 1 starts as numeric 0 and is then given the reference symbol as its string value.
        afParams = New Single() {nPeriods, 0}
        bLong = True

        If CLanguageLib.mcolIndicators.Contains(sIndicatorName) Then
            sProgID = CStr(CLanguageLib.mcolIndicators.Item(sIndicatorName))
            pIndicator = gdelCreatePlottable(sProgID)
            For i = 0 To pIndicator.NumParameters - 1
                pIndicator.ParameterValue(i) = afParams(i)
            Next

            pIndicator.ParameterValueString(1) = sRefSymbol
            If pIndicator.GetEntryFilterData(SymbolData, New CIndicatorLib, afUpper, afLower, bShort) Then
                CIndicatorLib.CleanData(afUpper)
                Return afUpper
            End If
        End If

        _SetVBAFailure(True)
        ReDim afUpper(SymbolData.NumRec - 1)
        Return afUpper
    End Function
#End Region
#End Region
#End Region

#Region "TradeScope Bias"
    ''' <summary>
    ''' Returns the upper series of the "TradeScope Bias" indicator, configured with a flag and a
    ''' TradeScope name.
    ''' </summary>
    <CProperty("TSB", "VTTradeScope100.CTradeScopeBias", "Plugins", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> _
    Public Function TSB(ByVal bSymbol As Boolean, ByVal sTradeScopeName As String) As Single()
        Dim sMSG As String = String.Empty

        Try
            TSB = PluginTradeScopeBias("TradeScope Bias", bSymbol, sTradeScopeName)
        Catch ex As Exception When _
            modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMSG)

            'NOTE: we want to log all native exceptions to help verify which exceptions occur most frequently and warrant support effort
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMSG, False)
        End Try
    End Function

#End Region

#Region "TradeScope Probability"
    ''' <summary>
    ''' The same indicator as TSP_Lower, differing only in bUpper = True, so it returns the upper
    ''' series.
    ''' </summary>
    <CProperty("TSP_Upper", "VTTradeScope100.CTradeScopeProbability", "Plugins", "", "", "", CProperty.enuLongsShorts.Longs), COTLanguageFunctions()> _
    Public Function TSP_Upper(ByVal bSymbol As Boolean, ByVal nSegment As Integer, ByVal sTradeScopeName As String) As Single()
        Dim sMSG As String = String.Empty

        Try
            TSP_Upper = PluginTradeScopeProbability("TradeScope Probability", bSymbol, nSegment, sTradeScopeName, True)
        Catch ex As Exception When _
            modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMSG)

            'NOTE: we want to log all native exceptions to help verify which exceptions occur most frequently and warrant support effort
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMSG, False)
        End Try
    End Function

    ''' <summary>
    ''' Passes bUpper = False so the lower series of the same indicator run is returned.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("TSP_Lower", "VTTradeScope100.CTradeScopeProbability", "Plugins", "", "", "", CProperty.enuLongsShorts.Shorts)> _
    Public Function TSP_Lower(ByVal bSymbol As Boolean, ByVal nSegment As Integer, ByVal sTradeScopeName As String) As Single()
        Dim sMSG As String = String.Empty

        Try
            TSP_Lower = PluginTradeScopeProbability("TradeScope Probability", bSymbol, nSegment, sTradeScopeName, False)
        Catch ex As Exception When _
            modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMSG)

            'NOTE: we want to log all native exceptions to help verify which exceptions occur most frequently and warrant support effort
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMSG, False)
        End Try
    End Function


    ''' <summary>
    ''' Extends the plugin pattern with a caller-chosen side. bUpper decides which series is cleaned
    ''' and returned, and also which variable is sized for the zero-filled failure result.
    ''' </summary>
    Private Function PluginTradeScopeProbability(ByVal sIndicatorName As String, ByVal bSymbol As Boolean, ByVal nSegment As Integer, ByVal sTradeScopeName As String, ByVal bUpper As Boolean) As Single()
        Dim afUpper As Single(), afLower As Single()
        Dim bLong As Boolean, bShort As Boolean
        Dim nParamenterCount As Integer, i As Integer
        Dim afParams As Single()
        Dim pIndicator As CIndicatorBase
        Dim sProgID As String

        ' CInt on a Boolean gives -1 for True and 0 for False. So bSymbol = True, nSegment = 2
        ' becomes parameters {-1, 2, 0}, and slot 2 then gets the TradeScope name as its string.
        afParams = New Single() {CInt(bSymbol), nSegment, 0}
        bLong = True

        If CLanguageLib.mcolIndicators.Contains(sIndicatorName) Then
            sProgID = CStr(CLanguageLib.mcolIndicators.Item(sIndicatorName))
            pIndicator = gdelCreatePlottable(sProgID)
            For i = 0 To pIndicator.NumParameters - 1
                pIndicator.ParameterValue(i) = afParams(i)
            Next

            pIndicator.ParameterValueString(2) = sTradeScopeName
            If pIndicator.GetEntryFilterData(SymbolData, New CIndicatorLib, afUpper, afLower, bShort) Then
                ' Only the chosen side is passed to CleanData; the other array is left as the
                ' indicator produced it.
                If bUpper Then
                    CIndicatorLib.CleanData(afUpper)
                    Return afUpper
                Else
                    CIndicatorLib.CleanData(afLower)
                    Return afLower
                End If
            End If
        End If

        _SetVBAFailure(True)
        ' Both branches return a zero array of NumRec length; the branch only mirrors the success
        ' path's choice of variable.
        If bUpper Then
            ReDim afUpper(SymbolData.NumRec - 1)
            Return afUpper
        Else
            ReDim afLower(SymbolData.NumRec - 1)
            Return afLower
        End If
    End Function

    ''' <summary>
    ''' Like PluginTradeScopeProbability without a segment. Parameters are {CInt(bSymbol), 0}, the
    ''' name goes in string slot 1, and only the upper series is returned.
    ''' </summary>
    Private Function PluginTradeScopeBias(ByVal sIndicatorName As String, ByVal bSymbol As Boolean, ByVal sTradeScopeName As String) As Single()
        Dim afUpper As Single(), afLower As Single()
        Dim bLong As Boolean, bShort As Boolean
        Dim nParamenterCount As Integer, i As Integer
        Dim afParams As Single()
        Dim pIndicator As CIndicatorBase
        Dim sProgID As String

        ' True becomes -1 and False becomes 0, as in the probability variant.
        afParams = New Single() {CInt(bSymbol), 0}
        bLong = True

        If CLanguageLib.mcolIndicators.Contains(sIndicatorName) Then
            sProgID = CStr(CLanguageLib.mcolIndicators.Item(sIndicatorName))
            pIndicator = gdelCreatePlottable(sProgID)
            For i = 0 To pIndicator.NumParameters - 1
                pIndicator.ParameterValue(i) = afParams(i)
            Next

            pIndicator.ParameterValueString(1) = sTradeScopeName
            If pIndicator.GetEntryFilterData(SymbolData, New CIndicatorLib, afUpper, afLower, bShort) Then
                CIndicatorLib.CleanData(afUpper)
                Return afUpper
            End If
        End If

        _SetVBAFailure(True)
        ReDim afUpper(SymbolData.NumRec - 1)
        Return afUpper
    End Function

#End Region

#Region "SDK Indicators"
    ''' <summary>
    ''' Resolves the display name to a ProgID and hands the numeric parameters to IndicatorData. An
    ''' unknown name sets the failure flag and yields a zero series without creating any indicator.
    ''' </summary>
    Private Function PluginData(ByVal sIndicatorName As String, ByVal bLong As Boolean, ByVal ParamArray afParam() As Single) As Single()
        If CLanguageLib.mcolIndicators.Contains(sIndicatorName) Then
            'This is an SDK indicator and we use its ProgID to find the indicator to process on the fly
            Dim sProgID As String = CStr(CLanguageLib.mcolIndicators.Item(sIndicatorName))
            ' afParam is passed on unchanged, so IndicatorData sees the same array the caller
            ' built.
            Return IndicatorData(sProgID, bLong, afParam)
        Else
            'This is not an SDK indicator or an indicator we recognize in any other way
            _SetVBAFailure(True)

            Dim afRet() As Single
            ReDim afRet(SymbolData.NumRec - 1)
            Return afRet
        End If
    End Function

    ''' <summary>
    ''' Creates a fresh indicator from the ProgID on each call, so no state carries over between
    ''' calls. Parameters are copied positionally, and bLong picks the upper series (True) or the
    ''' lower series (False).
    ''' </summary>
    Private Function IndicatorData(ByVal sProgID As String, ByVal bLong As Boolean, ByVal ParamArray afParam() As Single) As Single()
        'This should be an existing user library value (plot) or an indicator

        Dim pIndicator As CIndicatorBase
        Dim i As Integer

        pIndicator = gdelCreatePlottable(sProgID)
        ' When afParam is Nothing, the indicator runs with whatever parameter values it was
        ' created with.
        If Not afParam Is Nothing Then
            'Moved the parameters over from the passed array after creating the new indicator
            If pIndicator.NumParameters <= afParam.Length Then
                For i = 0 To pIndicator.NumParameters - 1
                    pIndicator.ParameterValue(i) = afParam(i)
                Next
            ElseIf sProgID.IndexOf("VTMoneyZoneTwo") >= 0 Then
                'Magic to handle Money Zone... MZ has one too many parameters (hidden)
                For i = 0 To afParam.Length - 2
                    ' Fills the leading slots from every supplied value except the last one.
                    pIndicator.ParameterValue(i) = afParam(i)
                Next
                ' The last supplied value goes to the indicator's last slot, so any slots in
                ' between keep their created values. For example, with three values and four
                ' parameters, slots 0 and 1 are set, slot 2 is untouched, and slot 3 gets
                ' afParam(2). When there are too few values and the ProgID is not a Money Zone
                ' one, no parameter is set at all.
                pIndicator.ParameterValue(pIndicator.NumParameters - 1) = afParam(afParam.Length - 1) 'Last param
            End If
        End If
        Dim afUpper As Single(), afLower As Single()
        Dim bShort As Boolean
        ' Both output arrays come from the same run; bLong only chooses which one is cleaned and
        ' returned.
        If pIndicator.GetEntryFilterData(SymbolData, New CIndicatorLib, afUpper, afLower, bShort) Then
            If bLong Then
                CIndicatorLib.CleanData(afUpper)
                Return afUpper
            Else
                CIndicatorLib.CleanData(afLower)
                Return afLower
            End If
        Else
            'Something failed, but we've got to return something
            _SetVBAFailure(True)

            ' The zero series is the same length whatever bLong is.
            ReDim afUpper(SymbolData.NumRec - 1)
            Return afUpper
        End If
    End Function

    ''' <summary>
    ''' Public entry for indicators whose parameters arrive as ParameterInfo records. The
    ''' indicator's declared ParameterType picks which field is read per slot: sValue for string and
    ''' enum parameters, and nValue for all others. atParam must hold at least NumParameters
    ''' entries, indexed in the indicator's own parameter order.
    ''' </summary>
    Public Function SDKData(ByVal sIndicatorName As String, ByVal bLong As Boolean, ByVal atParam() As ParameterInfo) As Single()
        Dim sMSG As String = String.Empty

        Try
            Dim afUpper As Single(), afLower As Single()
            Dim bShort As Boolean

            If CLanguageLib.mcolIndicators.Contains(sIndicatorName) Then
                'This is an SDK indicator and we use its ProgID to find the indicator to process on the fly
                Dim sProgID As String = CStr(CLanguageLib.mcolIndicators.Item(sIndicatorName))
                Dim pIndicator As CIndicatorBase

                pIndicator = gdelCreatePlottable(sProgID)
                ' Each slot is set through the setter matching its type, so a string or enum
                ' parameter never receives a numeric value.
                For i As Integer = 0 To pIndicator.NumParameters - 1
                    If pIndicator.ParameterType(i) = enuParamType.enuString Then
                        pIndicator.ParameterValueString(i) = atParam(i).sValue
                    ElseIf pIndicator.ParameterType(i) = enuParamType.enuEnum Then
                        pIndicator.ParameterValueEnum(i) = atParam(i).sValue
                    Else
                        pIndicator.ParameterValue(i) = atParam(i).nValue
                    End If
                Next
                ' A False result falls out of both If blocks into the shared failure path below.
                If pIndicator.GetEntryFilterData(SymbolData, New CIndicatorLib, afUpper, afLower, bShort) Then
                    If bLong Then
                        CIndicatorLib.CleanData(afUpper)
                        Return afUpper
                    End If

                    ' Reached only when bLong is False, because the True branch has already
                    ' returned.
                    CIndicatorLib.CleanData(afLower)
                    Return afLower
                End If
            End If

            'This is not an SDK indicator or an indicator we recognize in any other way
            _SetVBAFailure(True)

            ' This failure path covers both an unknown indicator name and a failed run. Inside the
            ' Try, an exception accepted by the filter is logged, and the function then returns
            ' Nothing instead of this zero array.
            ReDim afUpper(SymbolData.NumRec - 1)
            Return afUpper
        Catch ex As Exception When _
            modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMSG)

            'NOTE: we want to log all native exceptions to help verify which exceptions occur most frequently and warrant support effort
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMSG, False)
        End Try
    End Function
#End Region

#Region "Time"
#Region "Time Functions"
#Region "AfterTime"
    ''' <summary>
    ''' Compares only the time-of-day of each bar, ignoring its date. A bar gets -1 when its time is
    ''' at or after nHour:nMinutes, and 0 otherwise.
    ''' </summary>
    <CProperty("AfterTime", "", "Time", "9, 30", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> _
    Public Function AfterTime(ByVal nHour As Integer, ByVal nMinutes As Integer) As Single()
        Dim sMSG As String = String.Empty

        Try
            Dim dtBars() As Date
            Dim nBar As Integer
            Dim afRet() As Single
            ' TimeSpan normalises overflowing minutes, so (9, 90) means 10:30. An hour of 24 or
            ' more gives a span of at least a full day, which no TimeOfDay can reach, so every bar
            ' stays 0.
            Dim ts As TimeSpan = New TimeSpan(nHour, nMinutes, 0)

            ReDim afRet(SymbolData.NumRec - 1)
            dtBars = SymbolData.ArrDate()

            For nBar = 0 To SymbolData.NumRec - 1
                ' Inclusive boundary. With 9, 30, a bar at 09:30 is flagged, but one at 09:29 is
                ' not.
                If dtBars(nBar).TimeOfDay >= ts Then
                    afRet(nBar) = -1
                End If
            Next

            Return afRet
        Catch ex As Exception When _
            modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMSG)

            'NOTE: we want to log all native exceptions to help verify which exceptions occur most frequently and warrant support effort
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMSG, False)
        End Try
    End Function
#End Region

#Region "BeforeTime"
    ''' <summary>
    ''' The exact complement of AfterTime for the same arguments. Each bar is -1 in one of the two
    ''' results and 0 in the other.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("BeforeTime", "", "Time", "9, 30", "", "", CProperty.enuLongsShorts.Both)> _
    Public Function BeforeTime(ByVal nHour As Integer, ByVal nMinutes As Integer) As Single()
        Dim sMSG As String = String.Empty

        Try
            Dim dtBars() As Date
            Dim nBar As Integer
            Dim afRet() As Single
            Dim ts As TimeSpan = New TimeSpan(nHour, nMinutes, 0)

            ReDim afRet(SymbolData.NumRec - 1)
            dtBars = SymbolData.ArrDate()

            For nBar = 0 To SymbolData.NumRec - 1
                ' Strictly earlier. With 9, 30, a bar at 09:29 is flagged, but one at 09:30 is
                ' not.
                If dtBars(nBar).TimeOfDay < ts Then
                    afRet(nBar) = -1
                End If
            Next

            Return afRet
        Catch ex As Exception When _
            modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMSG)

            'NOTE: we want to log all native exceptions to help verify which exceptions occur most frequently and warrant support effort
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMSG, False)
        End Try
    End Function
#End Region

#Region "AfterSessionOpen"
    ''' <summary>
    ''' Flags bars that fall, inclusively, between MakeTradeDate's value for the bar plus the given
    ''' offset and MakeCloseDate's value for that bar. If the offset pushes the start past the
    ''' close, nothing is flagged.
    ''' </summary>
    <CProperty("AfterSessionOpen", "", "Time", "0, 30", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()> _
    Public Function AfterSessionOpen(ByVal nHourAfter As Integer, ByVal nMinutesAfter As Integer) As Single()
        Dim sMSG As String = String.Empty

        Try
            Dim dtBars() As Date, dtOpen As Date, dtClose As Date
            Dim nBar As Integer
            Dim afRet() As Single
            ' The DirectCast requires SymbolData to be a CNSDPBase. The daily trade period with a
            ' count of 1 supplies the open and close dates used for each bar.
            Dim nsdp As INSTradePeriodPC = DirectCast(SymbolData, CNSDPBase).TradePeriod(enuPeriodicity.enuDaily, 1)
            Dim ts As TimeSpan = New TimeSpan(nHourAfter, nMinutesAfter, 0)

            ReDim afRet(SymbolData.NumRec - 1)
            dtBars = SymbolData.ArrDate()

            For nBar = 0 To SymbolData.NumRec - 1
                ' If MakeTradeDate gives 09:30 for a bar, then with arguments 0, 30 the window
                ' starts at 10:00.
                dtOpen = nsdp.MakeTradeDate(dtBars(nBar)).Add(ts)
                dtClose = nsdp.MakeCloseDate(dtBars(nBar))
                ' Both ends are inclusive, so bars exactly at the shifted start or at the close
                ' are flagged.
                If dtBars(nBar) >= dtOpen AndAlso dtBars(nBar) <= dtClose Then
                    afRet(nBar) = -1
                End If
            Next

            Return afRet
        Catch ex As Exception When _
            modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMSG)

            'NOTE: we want to log all native exceptions to help verify which exceptions occur most frequently and warrant support effort
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMSG, False)
        End Try
    End Function
#End Region

#Region "BeforeSessionClose"
    ''' <summary>
    ''' Mirrors AfterSessionOpen, but moves the window's end back from MakeCloseDate by the offset
    ''' and leaves its start at MakeTradeDate's value.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("BeforeSessionClose", "", "Time", "0, 30", "", "", CProperty.enuLongsShorts.Both)> _
    Public Function BeforeSessionClose(ByVal nHourPrior As Integer, ByVal nMinutePrior As Integer) As Single()
        Dim sMSG As String = String.Empty

        Try
            Dim dtBars() As Date, dtOpen As Date, dtClose As Date
            Dim nBar As Integer
            Dim afRet() As Single
            Dim nsdp As INSTradePeriodPC = DirectCast(SymbolData, CNSDPBase).TradePeriod(enuPeriodicity.enuDaily, 1)
            Dim ts As TimeSpan = New TimeSpan(nHourPrior, nMinutePrior, 0)

            ReDim afRet(SymbolData.NumRec - 1)
            dtBars = SymbolData.ArrDate()

            For nBar = 0 To SymbolData.NumRec - 1
                dtOpen = nsdp.MakeTradeDate(dtBars(nBar))
                ' If MakeCloseDate gives 16:00 for a bar, then with 0, 30 the last flagged time is
                ' 15:30, inclusive.
                dtClose = nsdp.MakeCloseDate(dtBars(nBar)).Subtract(ts)
                If dtBars(nBar) >= dtOpen AndAlso dtBars(nBar) <= dtClose Then
                    afRet(nBar) = -1
                End If
            Next

            Return afRet
        Catch ex As Exception When _
            modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMSG)

            'NOTE: we want to log all native exceptions to help verify which exceptions occur most frequently and warrant support effort
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMSG, False)
        End Try
    End Function
#End Region
#End Region
#End Region

#Region "Indicators - Time"
#Region "BarSchedule"
#Region "BarYear"
    ''' <summary>
    ''' Returns each bar's calendar year as a Single. Four-digit years fit exactly, because Single
    ''' holds every integer up to 2^24.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("BarYear", "", "Time", "", "", "", CProperty.enuLongsShorts.Both)> _
    Public Function BarYear() As Single()
        Dim sMSG As String = String.Empty

        Try
            Dim dtBars() As Date
            Dim nBar As Integer
            Dim afRet() As Single

            dtBars = SymbolData.ArrDate()
            ReDim afRet(SymbolData.NumRec - 1)

            For nBar = 0 To SymbolData.NumRec - 1
                ' Year comes from the bar's own date, so series spanning a year boundary change
                ' value at the first bar of the new year.
                afRet(nBar) = dtBars(nBar).Year
            Next

            Return afRet
        Catch ex As Exception When _
            modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMSG)

            'NOTE: we want to log all native exceptions to help verify which exceptions occur most frequently and warrant support effort
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMSG, False)
        End Try
    End Function
#End Region

#Region "BarMonth"
    ''' <summary>
    ''' Returns each bar's month number from 1 to 12, taken from the bar's date in the same way as
    ''' BarYear.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("BarMonth", "", "Time", "", "", "", CProperty.enuLongsShorts.Both)> _
    Public Function BarMonth() As Single()
        Dim sMSG As String = String.Empty

        Try
            Dim dtBars() As Date
            Dim nBar As Integer
            Dim afRet() As Single

            dtBars = SymbolData.ArrDate()
            ReDim afRet(SymbolData.NumRec - 1)

            For nBar = 0 To SymbolData.NumRec - 1
                afRet(nBar) = dtBars(nBar).Month
            Next

            Return afRet
        Catch ex As Exception When _
            modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMSG)

            'NOTE: we want to log all native exceptions to help verify which exceptions occur most frequently and warrant support effort
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMSG, False)
        End Try
    End Function
#End Region
#End Region
#End Region

End Module
