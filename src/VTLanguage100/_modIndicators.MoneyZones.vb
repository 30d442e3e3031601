' Exposes the money zone and seasonality indicators as script-language functions: each public
' function packs its arguments into a Single array and passes them, with an indicator name, to
' PluginData or to a local helper that builds the indicator itself. All of them share one error
' pattern, a Try whose When filter collects native exception details before LogError records them.
' The two local helpers look the name up in CLanguageLib.mcolIndicators, create the class it maps
' to through modMain.gdelCreatePlottable, set its parameters by position and compute over
' _modMain.SymbolData. When the lookup or the computation fails, they call _SetVBAFailure(True)
' and return a zero-filled series with one element per record. Each Upper/Lower pair differs only
' in the Boolean it passes to PluginData and in the Longs or Shorts value of its CProperty
' attribute.
Imports System.Runtime.InteropServices
Imports Editor
Imports DravoNo
Imports VTIndi100

Partial Public Module _modIndicators

#Region "Plugin Functions"

#Region "Seasonality Indicators"

    ''' <summary>
    ''' Script entry for the second seasonal correlation indicator; the enum and both integers go to
    ''' PluginDataSeasonalCorrelationTwo unchanged, under the registered name "Seasonal Correlation
    ''' 2".
    ''' </summary>
    <COTLanguageFunctions(), CProperty("SEACOR2", "VTSeasonalityModuleTwo100.CSeasonalCorrelationTwo", "Plugins", "", "Seasonal Correlation Indicator 2", "", CProperty.enuLongsShorts.Both)> _
    Public Function SeasonalityCorrelationTwo(ByVal nSeasonality As enuSeasonalityFloatingPeriod, ByVal nSeasonalLookback As Integer, ByVal nCorrelationPeriods As Integer) As Single()
        ' Left without a value on purpose, so that a handled exception leaves it Nothing.
        Dim ret() As Single
        Dim sNativeStack As String = String.Empty
        ' The Catch uses a When filter because DravoNo.modOTError.GetExceptionPointers describes the current
        ' exception only while the filter runs, before the stack unwinds. Exceptions the filter
        ' rejects are not caught here and go on to the script caller.
        Try
            ' The name string must match a key in CLanguageLib.mcolIndicators exactly, or the
            ' helper takes its failure path and returns zeros.
            ret = PluginDataSeasonalCorrelationTwo("Seasonal Correlation 2", nSeasonality, nSeasonalLookback, nCorrelationPeriods)
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            ' The logged text is the managed stack, a blank line, a header, and then whatever
            ' sNativeStack holds after the filter has run; it starts as String.Empty, so the
            ' native part can be blank.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try
        ' After a handled exception ret was never assigned, so the caller gets Nothing rather than
        ' a zero series; only the helper's own failure path yields zeros.
        Return ret
    End Function

    ''' <summary>
    ''' Builds a registered indicator from four positional values plus a reference symbol string,
    ''' and returns its cleaned series or a zero series.
    ''' </summary>
    Private Function PluginDataSeasonalityTwo(ByVal sIndicatorName As String, ByVal nSeasonality As Single, ByVal nSeasonalLookback As Integer, ByVal bMarketRelative As Boolean, ByVal sRefSymbol As String) As Single()
        Dim fData() As Single
        ' VB converts the Boolean to Single, so True is stored as -1 and False as 0; the trailing
        ' 0 fills slot 3, whose string form is set separately below.
        Dim indiParameters() As Single = {nSeasonality, nSeasonalLookback, bMarketRelative, 0}
        Dim fFilter() As Single
        Dim bValid As Boolean
        Dim i As Integer
        Dim oIndicator As CIndicatorBase
        Dim sClassName As String
        ' Display names map to class names in this collection; an unknown name skips straight to
        ' the failure path below.
        If CLanguageLib.mcolIndicators.Contains(sIndicatorName) Then
            sClassName = CStr(CLanguageLib.mcolIndicators(sIndicatorName))
            ' The delegate creates the object from its class name; the cast requires the result to
            ' derive from CIndicatorBase, or it throws.
            oIndicator = CType(modMain.gdelCreatePlottable.Invoke(sClassName), CIndicatorBase)
            ' Parameters are copied by position, so an indicator reporting more than four
            ' parameters would index past indiParameters and throw IndexOutOfRangeException.
            For i = 0 To oIndicator.NumParameters - 1
                oIndicator.ParameterValue(i) = indiParameters(i)
            Next
            ' Set after the numeric loop, so the reference symbol is present on slot 3 before the
            ' computation runs.
            oIndicator.ParameterValueString(3) = sRefSymbol
            ' The computed series comes back through fData; a new CIndicatorLib is passed on every
            ' call, and a False result falls through to the failure path.
            If oIndicator.GetEntryFilterData(_modMain.SymbolData, New CIndicatorLib(), fData, fFilter, bValid) Then
                ' CleanData acts on the array in place before it is returned, so callers never see
                ' the raw output.
                CIndicatorLib.CleanData(fData)
                Return fData
            End If
        End If
        ' Both failure cases, an unregistered name or a False from GetEntryFilterData, raise the
        ' script failure flag before returning.
        _modMain._SetVBAFailure(True)
        ' The fallback keeps the result aligned with the bars: for NumRec = 250 this allocates
        ' indices 0 to 249, all zero; for NumRec = 0 it gives an empty array.
        ReDim fData(_modMain.SymbolData.NumRec - 1)
        Return fData
    End Function

    ''' <summary>
    ''' Does the same as PluginDataSeasonalityTwo, but with three numeric parameters and no
    ''' reference symbol string.
    ''' </summary>
    Private Function PluginDataSeasonalCorrelationTwo(ByVal sIndicatorName As String, ByVal nSeasonality As enuSeasonalityFloatingPeriod, ByVal nSeasonalLookback As Integer, ByVal nCorrelationPeriods As Integer) As Single()
        Dim fData() As Single
        ' The enum value is widened to Single, so the indicator receives its underlying number.
        Dim indiParameters() As Single = {nSeasonality, nSeasonalLookback, nCorrelationPeriods}
        Dim fFilter() As Single
        Dim bValid As Boolean
        Dim i As Integer
        Dim oIndicator As CIndicatorBase
        Dim sClassName As String
        If CLanguageLib.mcolIndicators.Contains(sIndicatorName) Then
            sClassName = CStr(CLanguageLib.mcolIndicators(sIndicatorName))
            oIndicator = CType(modMain.gdelCreatePlottable.Invoke(sClassName), CIndicatorBase)
            ' This loop only works for indicators with at most three parameters, because
            ' indiParameters has three entries.
            For i = 0 To oIndicator.NumParameters - 1
                oIndicator.ParameterValue(i) = indiParameters(i)
            Next
            ' Success returns the cleaned series; failure goes through the same flag-and-zeros
            ' path as the other helper.
            If oIndicator.GetEntryFilterData(_modMain.SymbolData, New CIndicatorLib(), fData, fFilter, bValid) Then
                CIndicatorLib.CleanData(fData)
                Return fData
            End If
        End If
        ' Marks the script run as failed while still returning a usable array of NumRec zeros.
        _modMain._SetVBAFailure(True)
        ReDim fData(_modMain.SymbolData.NumRec - 1)
        Return fData
    End Function

#End Region

#Region "Money Zone Indicators"

#Region "Developing Value Line"

    ''' <summary>
    ''' Script entry for the Developing Value Line; the four arguments go to PluginData in the order
    ''' size, unit, EOD lookback, RT lookback, with the flag True.
    ''' </summary>
    <CProperty("DVL", "VTMoneyZone100.CDevelopingValueLine", "Plugins", "", "Developing Value Line Indicator", "", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function DevelopingValueLine(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()
        Dim ret() As Single
        Dim sNativeStack As String = String.Empty
        Try
            ' Unlike ValueLine, no trailing 1 is appended, so the array sent here holds exactly
            ' four values.
            ret = PluginData("Developing Value Line", True, New Single() {fSize, nUnit, nLookbackEOD, nLookbackRT})
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try

        ' Nothing if the filter handled an exception, otherwise whatever PluginData returned.
        Return ret
    End Function

#End Region

    ''' <summary>
    ''' Script entry for the Value Line; same arguments as DevelopingValueLine, with the flag True.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("VL", "VTMoneyZone100.CValueLine", "Plugins", "", "Value Line", "", CProperty.enuLongsShorts.Both)> _
    Public Function ValueLine(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()
        Dim ret() As Single
        Dim sNativeStack As String = String.Empty
        Try
            ' Five values are sent: the four arguments followed by a constant 1.
            ret = PluginData("Value Line", True, New Single() {fSize, nUnit, nLookbackEOD, nLookbackRT, 1})
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try

        Return ret
    End Function

#Region "Developing Money Zone"

    ''' <summary>
    ''' Script entry for the upper band of the Developing Money Zone, registered for longs; it
    ''' shares the indicator name and arguments with DevelopingMoneyZone_Lower.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("DMZ_Upper", "VTMoneyZone100.CDevelopingMoneyZone", "Plugins", "", "Developing Money Zone", "", CProperty.enuLongsShorts.Longs)> _
    Public Function DevelopingMoneyZone_Upper(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()
        Dim ret() As Single
        Dim sNativeStack As String = String.Empty
        Try
            ' The flag True is the only thing in this call that differs from
            ' DevelopingMoneyZone_Lower.
            ret = PluginData("Developing Money Zone", True, New Single() {fSize, nUnit, nLookbackEOD, nLookbackRT})
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Lower counterpart of DevelopingMoneyZone_Upper, registered for shorts.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("DMZ_Lower", "VTMoneyZone100.CDevelopingMoneyZone", "Plugins", "", "Developing Money Zone", "", CProperty.enuLongsShorts.Shorts)> _
    Public Function DevelopingMoneyZone_Lower(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()
        Dim ret() As Single
        Dim sNativeStack As String = String.Empty
        Try
            ' The flag False is the only thing in this call that differs from
            ' DevelopingMoneyZone_Upper.
            ret = PluginData("Developing Money Zone", False, New Single() {fSize, nUnit, nLookbackEOD, nLookbackRT})
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try

        Return ret
    End Function

#End Region

#Region "Money Zone"

    ''' <summary>
    ''' Script entry for the upper Money Zone band, registered for longs; it pairs with
    ''' MoneyZone_Lower.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("MZ_Upper", "VTMoneyZone100.CMoneyZone", "Plugins", "", "Money Zone", "", CProperty.enuLongsShorts.Longs)> _
    Public Function MoneyZone_Upper(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()
        Dim ret() As Single
        Dim sNativeStack As String = String.Empty
        Try
            ' The four arguments plus a constant 1, with the flag True.
            ret = PluginData("Money Zone", True, New Single() {fSize, nUnit, nLookbackEOD, nLookbackRT, 1})
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Lower Money Zone band, registered for shorts; it matches MoneyZone_Upper except for the flag
    ''' False.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("MZ_Lower", "VTMoneyZone100.CMoneyZone", "Plugins", "", "Money Zone", "", CProperty.enuLongsShorts.Shorts)> _
    Public Function MoneyZone_Lower(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()
        Dim ret() As Single
        Dim sNativeStack As String = String.Empty
        Try
            ' Same five values as MoneyZone_Upper, with the flag False.
            ret = PluginData("Money Zone", False, New Single() {fSize, nUnit, nLookbackEOD, nLookbackRT, 1})
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try

        Return ret
    End Function

#End Region

#Region "Developing Volume At Price"

    ''' <summary>
    ''' Script entry for Developing Volume At Price; it sends the four arguments with no trailing
    ''' constant and the flag True.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("DVAP", "VTMoneyZone100.CDevelopingVolumeAtPrice", "Plugins", "", "Developing Volume At Price", "", CProperty.enuLongsShorts.Both)> _
    Public Function DevelopingVolumeAtPrice(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()
        Dim ret() As Single
        Dim sNativeStack As String = String.Empty
        Try
            ret = PluginData("Developing Volume At Price", True, New Single() {fSize, nUnit, nLookbackEOD, nLookbackRT})
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try

        Return ret
    End Function

#End Region

    ''' <summary>
    ''' Script entry for Volume At Price; it sends the four arguments followed by a constant 1, with
    ''' the flag True.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("VAP", "VTMoneyZone100.CVolumeAtPrice", "Plugins", "", "Volume At Price", "", CProperty.enuLongsShorts.Both)> _
    Public Function VolumeAtPrice(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()
        Dim ret() As Single
        Dim sNativeStack As String = String.Empty
        Try
            ret = PluginData("Volume At Price", True, New Single() {fSize, nUnit, nLookbackEOD, nLookbackRT, 1})
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Its attribute points at a VTMoneyZoneTwo100 class, but the call below uses the same name and
    ''' values as DevelopingValueLine.
    ''' </summary>
    <CProperty("DVL2", "VTMoneyZoneTwo100.CDevelopingValueLine", "Plugins", "", "Developing Value Line Indicator", "", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function DevelopingValueLine2(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()
        Dim ret() As Single
        Dim sNativeStack As String = String.Empty
        Try
            ' The lookup name "Developing Value Line" and the four-value array are identical to
            ' those in DevelopingValueLine.
            ret = PluginData("Developing Value Line", True, New Single() {fSize, nUnit, nLookbackEOD, nLookbackRT})
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try

        Return ret
    End Function

    <COTLanguageFunctions(), CProperty("VL2", "VTMoneyZoneTwo100.CValueLine", "Plugins", "", "Value Line 2", "", CProperty.enuLongsShorts.Both)> _
    Public Function ValueLine2(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer, ByVal nBoundary As enuMoneyZoneBoundaries) As Single()
        Dim ret() As Single
        Dim sNativeStack As String = String.Empty
        Try
            ' Six values in this order: size, unit, EOD lookback, RT lookback, boundary widened to
            ' Single, and a constant 1.
            ret = PluginData("Value Line 2", True, New Single() {fSize, nUnit, nLookbackEOD, nLookbackRT, nBoundary, 1})
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try

        Return ret
    End Function

#Region "Developing Money Zone"

    ''' <summary>
    ''' Upper band for the second Developing Money Zone, registered for longs; the call uses the
    ''' same name and values as DevelopingMoneyZone_Upper.
    ''' </summary>
    <CProperty("DMZ_Upper2", "VTMoneyZoneTwo100.CDevelopingMoneyZone", "Plugins", "", "Developing Money Zone 2", "", CProperty.enuLongsShorts.Longs)> _
    <COTLanguageFunctions()> _
    Public Function DevelopingMoneyZone_Upper2(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()
        Dim ret() As Single
        Dim sNativeStack As String = String.Empty
        Try
            ret = PluginData("Developing Money Zone", True, New Single() {fSize, nUnit, nLookbackEOD, nLookbackRT})
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Lower band for the second Developing Money Zone, registered for shorts; it passes the flag
    ''' False and the same four values as the Upper2 variant.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("DMZ_Lower2", "VTMoneyZoneTwo100.CDevelopingMoneyZone", "Plugins", "", "Developing Money Zone 2", "", CProperty.enuLongsShorts.Shorts)> _
    Public Function DevelopingMoneyZone_Lower2(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()
        Dim ret() As Single
        Dim sNativeStack As String = String.Empty
        Try
            ret = PluginData("Developing Money Zone", False, New Single() {fSize, nUnit, nLookbackEOD, nLookbackRT})
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try

        Return ret
    End Function

#End Region

    ''' <summary>
    ''' Upper band of "Money Zone 2", registered for longs; it adds the boundary argument ahead of
    ''' the constant 1.
    ''' </summary>
    <CProperty("MZ_Upper2", "VTMoneyZoneTwo100.CMoneyZone", "Plugins", "", "Money Zone 2", "", CProperty.enuLongsShorts.Longs)> _
    <COTLanguageFunctions()> _
    Public Function MoneyZone_Upper2(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer, ByVal nBoundary As enuMoneyZoneBoundaries) As Single()
        Dim ret() As Single
        Dim sNativeStack As String = String.Empty
        Try
            ' Six values with the flag True; MoneyZone_Lower2 sends the same array with False.
            ret = PluginData("Money Zone 2", True, New Single() {fSize, nUnit, nLookbackEOD, nLookbackRT, nBoundary, 1})
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Lower band of "Money Zone 2", registered for shorts, with the same six values as
    ''' MoneyZone_Upper2.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("MZ_Lower2", "VTMoneyZoneTwo100.CMoneyZone", "Plugins", "", "Money Zone 2", "", CProperty.enuLongsShorts.Shorts)> _
    Public Function MoneyZone_Lower2(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer, ByVal nBoundary As enuMoneyZoneBoundaries) As Single()
        Dim ret() As Single
        Dim sNativeStack As String = String.Empty
        Try
            ret = PluginData("Money Zone 2", False, New Single() {fSize, nUnit, nLookbackEOD, nLookbackRT, nBoundary, 1})
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try

        Return ret
    End Function

#Region "Developing Volume At Price"

    ''' <summary>
    ''' Registered against a VTMoneyZoneTwo100 class, but it looks up "Developing Volume At Price"
    ''' with the same four values as DevelopingVolumeAtPrice.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("DVAP2", "VTMoneyZoneTwo100.CDevelopingVolumeAtPrice", "Plugins", "", "Developing Volume At Price 2", "", CProperty.enuLongsShorts.Both)> _
    Public Function DevelopingVolumeAtPrice2(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()
        Dim ret() As Single
        Dim sNativeStack As String = String.Empty
        Try
            ret = PluginData("Developing Volume At Price", True, New Single() {fSize, nUnit, nLookbackEOD, nLookbackRT})
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try

        Return ret
    End Function

#End Region

    ''' <summary>
    ''' Second Volume At Price with a boundary argument; it sends six values ending in a constant 1,
    ''' with the flag True.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("VAP2", "VTMoneyZoneTwo100.CVolumeAtPrice", "Plugins", "", "Volume At Price 2", "", CProperty.enuLongsShorts.Both)> _
    Public Function VolumeAtPrice2(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer, ByVal nBoundary As enuMoneyZoneBoundaries) As Single()
        Dim ret() As Single
        Dim sNativeStack As String = String.Empty
        Try
            ret = PluginData("Volume At Price 2", True, New Single() {fSize, nUnit, nLookbackEOD, nLookbackRT, nBoundary, 1})
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Upper Value Line Confluence, registered for longs; beyond the usual four money zone
    ''' arguments and the boundary, it takes ATR periods, a confluence lookback, a buffer, a minimum
    ''' confluence count and a level duration.
    ''' </summary>
    <CProperty("VL_Conf_Upper", "VTMoneyZoneThree100.CValueLineConfluence", "Plugins", "", "Value Line Confluence", "", CProperty.enuLongsShorts.Longs)> _
    <COTLanguageFunctions()> _
    Public Function ValueLine_Conf_Upper(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer, ByVal nBoundary As enuMoneyZoneBoundaries, ByVal nATRPeriods As Integer, ByVal nConfluenceLookback As Integer, ByVal fConfluenceBuffer As Single, ByVal nMinConfluence As Integer, ByVal nLevelDuration As Integer) As Single()
        Dim ret() As Single
        Dim sNativeStack As String = String.Empty
        Try
            ' All ten arguments are sent in declaration order, with integers and enums widened to
            ' Single and no trailing constant.
            ret = PluginData("Value Line Confluence", True, New Single() {fSize, nUnit, nLookbackEOD, nLookbackRT, nBoundary, nATRPeriods, nConfluenceLookback, fConfluenceBuffer, nMinConfluence, nLevelDuration})
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, False)
        End Try

        ' Nothing when the exception filter handled an error, otherwise the series PluginData
        ' produced.
        Return ret
    End Function


#End Region

#End Region

End Module
