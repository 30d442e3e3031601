' Exposes indicator and seasonality calculations as public language functions that return one
' Single per bar, by forwarding their arguments to shared helpers keyed by a name string. Most
' functions pass a display name, a boolean flag and their own arguments to PluginData. The floor
' pivots call IndicatorData with a class name instead, and the seasonality functions go through
' PluginDataSeasonality or PluginDataSeasonalityTwo, which also carry a reference symbol string.
' PluginDataSeasonality, the one helper defined here, looks the name up in
' CLanguageLib.mcolIndicators, builds and configures the indicator, and reads its output over
' SymbolData. Every public function wraps its call in the same filtered Try block, so only
' exceptions the native filter accepts are logged and swallowed, and any other exception reaches
' the caller.
Imports System.Math
Imports DravoNo
Imports VTIndi100
Imports VTSeasonalityModule100
Imports VTExpr100
Imports System.Runtime.InteropServices

Partial Public Module _modIndicators

#Region "Misc data functions"

    ''' <summary>
    ''' The first attribute argument is a short code and the second a class name string, and the
    ''' same pairing appears on every function below. The name string passed to PluginData in the
    ''' body is a separate value and is not taken from the attribute.
    ''' </summary>
    <Editor.CPropertyAttribute("GMMAOsc", "VTGMMA100.CGMMAOscilattor", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function GMMAOscillator(ByVal nPeriod As Integer) As Single()
        ' Declared before the Try so that both the When filter and the Catch body can use it; the
        ' handler logs whatever text the filter leaves in it.
        Dim sNativeInfo As String = String.Empty

        Try
            Dim strIndi As String = "GMMA Oscillator"
            ' nPeriod follows the flag True. PluginData accepts from zero to five trailing values
            ' across the calls in this module, in the order each function declares them.
            Dim adOsc() As Single = PluginData(strIndi, True, nPeriod)
            Return adOsc
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            ' VB fills Err from the caught exception, so Err.Number and Err.Description match ex
            ' here. After logging, no Return runs, so the function ends with its default value,
            ' Nothing, and callers get no array.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()> _
    <Editor.CPropertyAttribute("GMMA", "VTGMMA100.CGMMAInd", "", "", "", "", Editor.CProperty.enuLongsShorts.Longs)> _
    Public Function GMMA() As Single()
        Dim sNativeInfo As String = String.Empty

        Try
            ' GMMA has no arguments of its own, so only the name and the True flag are forwarded.
            Dim adOsc() As Single = PluginData("GMMA", True)
            Return adOsc
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()> _
    <Editor.CPropertyAttribute("DarvasNirvana", "VTDBox100.CDANInd", "", "", "", "", Editor.CProperty.enuLongsShorts.Longs)> _
    Public Function DarvasNirvana(ByVal fWarningLinePercent As Single) As Single()
        Dim sNativeInfo As String = String.Empty

        Try
            Dim strIndi As String = "Darvas Box Nirvana"
            ' The Nirvana and Classic boxes differ only in the name string; both send the Single
            ' warning percent with flag True.
            Dim adDBox() As Single = PluginData(strIndi, True, fWarningLinePercent)
            Return adDBox
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()> _
    <Editor.CPropertyAttribute("DarvasClassic", "VTDBox100.CDARInd", "", "", "", "", Editor.CProperty.enuLongsShorts.Longs)> _
    Public Function DarvasClassic(ByVal fWarningLinePercent As Single) As Single()
        Dim sNativeInfo As String = String.Empty

        Try
            Dim strIndi As String = "Darvas Box Classic"
            ' Same call shape as DarvasNirvana; only the name string changes which data comes
            ' back.
            Dim adDBox() As Single = PluginData(strIndi, True, fWarningLinePercent)
            Return adDBox
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()> _
    <Editor.CPropertyAttribute("DBCSR", "VTDBox100.CDSRInd", "", "", "", "", Editor.CProperty.enuLongsShorts.Longs)> _
    Public Function DarvasClassicSR(ByVal fWarningLinePercent As Single) As Single()
        Dim sNativeInfo As String = String.Empty

        Try
            ' VB string literals have no escape sequences, so the backslash is a literal character
            ' and is part of the name that is passed.
            Dim strIndi As String = "Darvas Box Classic Support\Resistance"
            Dim adDBox() As Single = PluginData(strIndi, True, fWarningLinePercent)
            Return adDBox
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    <Editor.CPropertyAttribute("DBCR", "VTDBox100.CDSRIndResistance", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function DarvasBoxClassicResistance(ByVal fWarningLinePercent As Single) As Single()
        Dim sNativeInfo As String = String.Empty

        Try
            Dim strIndi As String = "Darvas Box Classic Resistance"
            ' The separate resistance and support functions pass False as the flag, while the
            ' three box functions above pass True with the same warning percent.
            Dim adDBoxR() As Single = PluginData(strIndi, False, fWarningLinePercent)
            Return adDBoxR
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()> _
    <Editor.CPropertyAttribute("DBCS", "VTDBox100.CDSRIndSupport", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Longs)> _
    Public Function DarvasBoxClassicSupport(ByVal fWarningLinePercent As Single) As Single()
        Dim sNativeInfo As String = String.Empty

        Try
            Dim strIndi As String = "Darvas Box Classic Support"
            ' Mirrors DarvasBoxClassicResistance with the support name; the argument list is
            ' identical.
            Dim adDBoxS() As Single = PluginData(strIndi, False, fWarningLinePercent)
            Return adDBoxS
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()> _
    <Editor.CPropertyAttribute("FVEO", "VTFVE100.CFVEOscillator", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Longs)> _
    Public Function FVEOscillator(ByVal nPeriods As Integer) As Single()
        Dim sNativeInfo As String = String.Empty

        Try
            Dim strIndi As String = "FVE Oscillator"
            ' nPeriods is the only value after the flag False.
            Dim adFVEOsc() As Single = PluginData(strIndi, False, nPeriods)
            Return adFVEOsc
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    <Editor.CPropertyAttribute("WoodiesCCI", "VTWoodiesCCI100.CWoodiesCCI", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function WoodiesCCI(ByVal nCCIPeriods As Integer, ByVal nTrendPeriods As Integer, ByVal nLSMAPeriods As Integer, ByVal nTCCIPeriods As Integer) As Single()
        Dim sNativeInfo As String = String.Empty

        Try
            Dim strIndi As String = "Woodies CCI"
            ' The four periods are forwarded in the order they are declared, so reordering the
            ' parameters changes which value PluginData receives in each position.
            Dim adWCCI() As Single = PluginData(strIndi, False, nCCIPeriods, nTrendPeriods, nLSMAPeriods, nTCCIPeriods)
            Return adWCCI
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()> _
    <Editor.CPropertyAttribute("FLOOR_PIV", "", "Indicator", "0", "", "", Editor.CProperty.enuLongsShorts.Longs)> _
    Public Function FloorPivot(ByVal nLevel As Integer) As Single()
        Dim sNativeInfo As String = String.Empty

        Try
            ' A level of 6 is mapped to 0 before the call, so FloorPivot(6) requests the same data
            ' as FloorPivot(0). Every other value passes through unchanged.
            If nLevel = 6 Then nLevel = 0   'For backward compatibility, before the introduction of Pivot Level default

            Dim strIndi As String = "VTIndi100.CFloorPivot"
            ' Unlike the plugin calls, IndicatorData receives a full class name string. A fixed -1
            ' always follows the level.
            Dim afFLOOR_PIV() As Single = IndicatorData(strIndi, False, nLevel, -1)
            Return afFLOOR_PIV
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    <Editor.CPropertyAttribute("FLOOR_PIVD", "", "Indicator", "0", "", "", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function FloorPivotDaily(ByVal nLevel As Integer) As Single()
        Dim sNativeInfo As String = String.Empty

        Try
            ' The same mapping of 6 to 0 as in FloorPivot, so both pivot variants read a level
            ' argument in the same way.
            If nLevel = 6 Then nLevel = 0   'For backward compatibility, before the introduction of Pivot Level default

            Dim strIndi As String = "VTIndi100.CFloorPivotDaily"
            ' Only the class name differs from FloorPivot; the flag False and the trailing -1 are
            ' the same.
            Dim afFLOOR_PIV() As Single = IndicatorData(strIndi, False, nLevel, -1)
            Return afFLOOR_PIV
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    <Editor.CPropertyAttribute("CamPivot", "VTCamPivot100.CindCamPivot", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function CamPivot(ByVal nLevel As Integer) As Single()
        Dim sNativeInfo As String = String.Empty

        Try
            ' Overload resolution selects the three-argument CamPivot, with both display options
            ' off. Assigning to the function name sets the return value. That overload has its own
            ' filtered Try, so a failure it catches comes back here as Nothing.
            CamPivot = CamPivot(nLevel, False, False)
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    <Editor.CPropertyAttribute("CamPivot", "VTCamPivot100.CindCamPivot", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function CamPivot(ByVal nLevel As Integer, ByVal bShowCurrent As Boolean, _
                            ByVal bShowFirstSecond As Boolean) As Single()
        Dim sNativeInfo As String = String.Empty

        Try
            ' CInt(True) is -1 in VB, so a True option reaches PluginData as -1 and False as 0.
            ' PluginDataSeasonality converts its boolean the opposite way, sending 1 for True.
            Dim adData() As Single = PluginData("CamPivot", False, nLevel, CInt(bShowCurrent), CInt(bShowFirstSecond))
            Return adData
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    <Editor.CPropertyAttribute("TTLong", "VTTurtle100.CLongTurtleInd", "Plugins", "", "Turtle Trade Long Indicator", "", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function LongTurtleProfit(ByVal nEntryPeriods As Integer, ByVal nExitPeriods As Integer, ByVal fStopLevel As Single, ByVal nATRPeriods As Integer) As Single()
        Dim sNativeInfo As String = String.Empty

        Try
            Dim strIndi As String = "Turtle Trade Long Indicator"
            ' fStopLevel is the one Single among the integer periods and is passed third. The
            ' short variant below sends the same four values under a different name.
            Dim adProfit() As Single = PluginData(strIndi, False, nEntryPeriods, nExitPeriods, fStopLevel, nATRPeriods)
            Return adProfit
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()> _
    <Editor.CPropertyAttribute("TTShort", "VTTurtle100.CShortTurtleInd", "Plugins", "", "Turtle Trade Short Indicator", "", Editor.CProperty.enuLongsShorts.Longs)> _
    Public Function ShortTurtleProfit(ByVal nEntryPeriods As Integer, ByVal nExitPeriods As Integer, ByVal fStopLevel As Single, ByVal nATRPeriods As Integer) As Single()
        Dim sNativeInfo As String = String.Empty

        Try
            Dim strIndi As String = "Turtle Trade Short Indicator"
            ' Same argument order as LongTurtleProfit; only the name string differs.
            Dim adProfit() As Single = PluginData(strIndi, False, nEntryPeriods, nExitPeriods, fStopLevel, nATRPeriods)
            Return adProfit
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    <Editor.CPropertyAttribute("SEAD", "VTSeasonalityModule100.CDirectionalSeasonality", "Plugins", "", "Directional Seasonality Indicator", "", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function SeasonalityDirection(ByVal nYearStart As Integer, ByVal nYearEnd As Integer, _
                    ByVal bMarketRelative As Boolean, ByVal sRefSymbol As String) As Single()
        Dim sNativeInfo As String = String.Empty

        Try
            ' The seasonality functions hand both year bounds, the boolean and the reference
            ' symbol to PluginDataSeasonality, which puts the symbol on the indicator as a string
            ' parameter.
            Dim adyData() As Single = PluginDataSeasonality("Seasonality Direction", nYearStart, nYearEnd, bMarketRelative, sRefSymbol)
            Return adyData
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    <Editor.CPropertyAttribute("SEAM", "VTSeasonalityModule100.CMonthlyYield", "Plugins", "", "Monthly Seasonality Indicator", "", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function SeasonalityMonthly(ByVal nYearStart As Integer, ByVal nYearEnd As Integer, _
                    ByVal bMarketRelative As Boolean, ByVal sRefSymbol As String) As Single()
        Dim sNativeInfo As String = String.Empty

        Try
            ' Identical to SeasonalityDirection apart from the name, which PluginDataSeasonality
            ' looks up in CLanguageLib.mcolIndicators.
            Dim adyData() As Single = PluginDataSeasonality("Seasonality Monthly", nYearStart, nYearEnd, bMarketRelative, sRefSymbol)
            Return adyData
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()> _
    <Editor.CPropertyAttribute("SEAQ", "VTSeasonalityModule100.CQuarterlyYield", "Plugins", "", "Quarterly Seasonality Indicator", "", Editor.CProperty.enuLongsShorts.Longs)> _
    Public Function SeasonalityQuarterly(ByVal nYearStart As Integer, ByVal nYearEnd As Integer, _
                    ByVal bMarketRelative As Boolean, ByVal sRefSymbol As String) As Single()
        Dim sNativeInfo As String = String.Empty

        Try
            ' Quarterly differs from the monthly call only by the lookup name.
            Dim adyData() As Single = PluginDataSeasonality("Seasonality Quarterly", nYearStart, nYearEnd, bMarketRelative, sRefSymbol)
            Return adyData
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()> _
    <Editor.CPropertyAttribute("SEA", "VTSeasonalityModule100.CMarketSeasonality", "Plugins", "", "Seasonality", "", Editor.CProperty.enuLongsShorts.Longs)> _
    Public Function Seasonality(ByVal nYearStart As Integer, ByVal nYearEnd As Integer, _
                    ByVal bMarketRelative As Boolean, ByVal sRefSymbol As String) As Single()
        Dim sNativeInfo As String = String.Empty

        Try
            ' The plain name "Seasonality" is the lookup key, so it must exist in
            ' CLanguageLib.mcolIndicators, or the helper returns its zero-filled fallback.
            Dim adyData() As Single = PluginDataSeasonality("Seasonality", nYearStart, nYearEnd, bMarketRelative, sRefSymbol)
            Return adyData
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    <Editor.CPropertyAttribute("SEACOR", "VTSeasonalityModule100.CSeasonalCorrelation", "Plugins", "", "Seasonal Correlation", "", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function SeasonalityCorrelation(ByVal nPeriods As Integer, ByVal nYearStart As Integer, ByVal nYearEnd As Integer) As Single()
        Dim sNativeInfo As String = String.Empty

        Try
            ' Correlation goes through PluginData with flag True rather than the seasonality
            ' helper, so it takes no reference symbol and its three integers are passed in
            ' declaration order.
            Dim adyData() As Single = PluginData("Seasonal Correlation", True, nPeriods, nYearStart, nYearEnd)
            Return adyData
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Builds a fixed parameter array, creates the indicator that the name maps to, applies the
    ''' numeric parameters and the symbol string, and returns its output after CleanData. Any failed
    ''' step ends in the fallback at the bottom. There is no Try here, so exceptions thrown during
    ''' creation or calculation reach the calling function's filtered Catch.
    ''' </summary>
    Private Function PluginDataSeasonality(ByVal sIndicatorName As String, _
                    ByVal nYearStart As Integer, ByVal nYearEnd As Integer, _
                    ByVal bMarketRelative As Boolean, ByVal sRefSymbol As String) As Single()
        Dim i As Integer
        Dim strIndi As String
        Dim Indi As CIndicatorBase
        Dim SetArrays As Boolean, AsSeries As Boolean
        Dim afData() As Single, afParam() As Single
        Dim Dates() As Single, bPriceCol As Boolean
        Dim arrParams() As Single

        ' ReDim(6) creates seven slots, indexes 0 to 6. Only 0 to 3 are assigned below, so slots 4
        ' to 6 stay 0.
        ReDim arrParams(6)

        arrParams(0) = nYearStart
        arrParams(1) = nYearEnd
        ' CInt(True) is -1, so negating it gives 1 for True and 0 for False. For example,
        ' bMarketRelative = True stores 1.0 in slot 2.
        arrParams(2) = -1 * CInt(bMarketRelative) 'True
        ' Slot 3 always asks for the summary return type, whatever the calling function is.
        arrParams(3) = eSeasonalityDataReturnType.summary

        ' afParam refers to the same array as arrParams, so the values set above are the ones read
        ' in the loop.
        afParam = arrParams
        SetArrays = True
        ' Checking Contains first keeps an unknown name away from the collection indexer, and
        ' sends it straight to the fallback instead.
        If CLanguageLib.mcolIndicators.Contains(sIndicatorName) = True Then
            strIndi = CType(CLanguageLib.mcolIndicators(sIndicatorName), String)

            ' The collection holds the class name string for the given display name, and
            ' gdelCreatePlottable creates an instance from that string.
            Indi = gdelCreatePlottable(strIndi)
            ' Reads afParam(i) for each parameter the indicator declares. An indicator with more
            ' than seven parameters would index past the array and throw.
            For i = 0 To Indi.NumParameters - 1
                Call Indi.SetParameter(i, afParam(i))
            Next

            ' This is set after the numeric loop, which also gave index 3 the summary code. The
            ' reference symbol string is therefore applied last to that index.
            Indi.ParameterValueString(3) = sRefSymbol

            ' GetEntryFilterData fills afData, Dates and AsSeries and returns True on success.
            ' Only afData is used after the call.
            If Indi.GetEntryFilterData(SymbolData, New CIndicatorLib(), _
                                      afData, Dates, AsSeries) = True Then
                ' CleanData runs on the array before it is returned, so callers only see the
                ' cleaned values.
                CIndicatorLib.CleanData(afData)
                Return afData
            End If
        End If

        ' On any failure the failure flag is raised and a zero-filled array sized to the bar count
        ' is returned. For example, NumRec = 250 gives 250 zeros, and NumRec = 0 gives ReDim(-1),
        ' an empty array.
        _SetVBAFailure(True)
        ReDim afData(SymbolData.NumRec - 1)
        Return afData
    End Function


    <Editor.CPropertyAttribute("SEAD2", "VTSeasonalityModuleTwo100.CDirectionalSeasonalityTwo", "Plugins", "", _
                "Directional Seasonality Indicator 2", "", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function SeasonalityDirectionTwo(ByVal nSeasonality As enuSeasonalityPeriodicity, _
                    ByVal nSeasonalLookback As Integer, _
                    ByVal bMarketRelative As Boolean, ByVal sRefSymbol As String) As Single()
        Dim sNativeInfo As String = String.Empty

        Try
            ' The second-generation seasonality functions send a periodicity enum and a lookback
            ' count instead of a year range. The boolean and the reference symbol are passed
            ' unchanged.
            Dim adyData() As Single = PluginDataSeasonalityTwo("Seasonality Direction 2", nSeasonality, _
                        nSeasonalLookback, bMarketRelative, sRefSymbol)
            Return adyData
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    <Editor.CPropertyAttribute("SEASUM", "VTSeasonalityModuleTwo100.CSeasonalSummary", "Plugins", "", _
                "Seasonal Summary 2", "", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function SeasonalSummary(ByVal nSeasonality As DravoNo.enuSeasonalityPeriodicity, _
                    ByVal nSeasonalLookback As Integer, _
                    ByVal bMarketRelative As Boolean, ByVal sRefSymbol As String) As Single()
        Dim sNativeInfo As String = String.Empty

        Try
            ' Same argument shape as SeasonalityDirectionTwo; only the name string differs.
            Dim adyData() As Single = PluginDataSeasonalityTwo("Seasonal Summary", _
                                                    nSeasonality, _
                                                    nSeasonalLookback, bMarketRelative, sRefSymbol)
            Return adyData
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    <Editor.CPropertyAttribute("SEA2", "VTSeasonalityModuleTwo100.CMarketSeasonalityTwo", "Plugins", "", _
                "Seasonality Indicator 2", "", Editor.CProperty.enuLongsShorts.Longs)> _
    <Editor.COTLanguageFunctions()> _
    Public Function SeasonalityTwo(ByVal nSeasonality As enuSeasonalityFloatingPeriod, _
                    ByVal nSeasonalLookback As Integer, _
                    ByVal bMarketRelative As Boolean, ByVal sRefSymbol As String) As Single()
        Dim sNativeInfo As String = String.Empty

        Try
            ' SeasonalityTwo takes enuSeasonalityFloatingPeriod, while the two functions above
            ' take enuSeasonalityPeriodicity, yet all three call the same helper in the same
            ' argument position.
            Dim adyData() As Single = PluginDataSeasonalityTwo("Seasonality 2", _
                                                    nSeasonality, _
                                                    nSeasonalLookback, bMarketRelative, sRefSymbol)
            Return adyData
        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

#End Region

End Module
