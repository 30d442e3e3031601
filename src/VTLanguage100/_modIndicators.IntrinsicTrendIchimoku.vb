' Forwards each indicator request to PluginData. Every function converts its numeric arguments to
' Single, packs them into an array in a fixed order, and passes that array with a string key and a
' Boolean flag, returning the resulting Single() unchanged. The functions share no state, and each
' keeps its own local string for native error details. Some pairs, such as the upper and lower
' trend lines or the two leading spans, send the same key and arguments and differ only in the
' Boolean and in the enuLongsShorts value on the attribute. Every body uses the same filtered
' Catch, which logs native exception details and then yields Nothing instead of an array.
Imports System.Runtime.InteropServices

Imports DravoNo.modOTError
Imports Editor

Partial Public Module _modIndicators

    'SPECTRUM
    'Returns a spectrum with a maximum of max cycles
    <CProperty("SPECTRUM", "VTAdvancedCycleTrader100.CSpectrumIndicator", "Plugins", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()>
    Function SPECTRUM(ByVal nPeriods As Integer, ByVal nMaxCycles As Integer) As Single()

        ' Starts empty, is passed to the exception filter, and is then appended to the log text.
        ' If nothing has written to it by then, the native section of the log holds only its
        ' header line.
        Dim strErrorPointer As String = String.Empty

        Try

            ' Both integers are converted with CSng, so they reach the plugin as Singles:
            ' SPECTRUM(64, 5) sends {64.0, 5.0}. Integers above 16,777,216 lose precision as
            ' Single, so 16777217 would arrive as 16777216.
            Return PluginData("Spectrum", True, {CSng(nPeriods), CSng(nMaxCycles)})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            ' Reached only when FilterNativeException returns True. The When filter runs before
            ' the stack unwinds, which is why DravoNo.modOTError.GetExceptionPointers can still see the
            ' exception record. Any exception the filter rejects passes on to the caller. After
            ' logging, control falls off End Function, so the caller gets Nothing rather than an
            ' array.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function

    ''' <summary>
    ''' MFLO sends a one-element array: MFLO(14) passes {14.0} under the key "MFLO" with the flag
    ''' True.
    ''' </summary>
    <CProperty("MFLO", "VTTopGunTraining100.CMFLO", "Plugins", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()>
    Function MFLO(ByVal nPeriods As Integer) As Single()

        Dim strErrorPointer As String = String.Empty

        Try

            Return PluginData("MFLO", True, {CSng(nPeriods)})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            ' Inside a Catch block VB sets the Err object from the caught exception, so Err.Number
            ' and Err.Description here describe ex.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function

    'SRBreak
    'Returns a support/resistance breakout
    <CProperty("SRBreak", "VTOTUPatterns101100.COTUSRBreak", "Plugins", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()>
    Function SRBreak(ByVal nPeriods As Integer, ByVal fDivisor As Single) As Single()

        Dim strErrorPointer As String = String.Empty

        Try

            ' The Single divisor goes in as is, after the period count: SRBreak(20, 2.5) sends
            ' {20.0, 2.5}.
            Return PluginData("SRBreak", True, {CSng(nPeriods), fDivisor})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function

    ''' <summary>
    ''' This overload has no divisor parameter and calls PluginData directly with 4 rather than
    ''' calling the two-argument SRBreak. SRBreak(20) therefore sends {20.0, 4.0}, the same array as
    ''' SRBreak(20, 4), and a change to that default has to be made here.
    ''' </summary>
    <CProperty("SRBreak", "VTOTUPatterns101100.COTUSRBreak", "Plugins", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()>
    Function SRBreak(ByVal nPeriods As Integer) As Single()

        Dim strErrorPointer As String = String.Empty

        Try

            ' The literal 4 is an Integer, but the array literal also holds a Single, so its
            ' element type is Single and 4 widens to 4.0.
            Return PluginData("SRBreak", True, {CSng(nPeriods), 4})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function

    ''' <summary>
    ''' GapDistance takes no arguments and sends an empty array with the flag False. The key "Gap
    ''' Distance" contains a space and does not match the attribute's GAP_DIST text, so the two
    ''' strings cannot be assumed to match.
    ''' </summary>
    <CProperty("GAP_DIST", "VTGapTrader100.CIndicatorGapDistance", "Plugins", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()>
    Function GapDistance() As Single()

        Dim strErrorPointer As String = String.Empty

        Try

            Return PluginData("Gap Distance", False, {})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function

    ''' <summary>
    ''' Same shape as GapDistance: no inputs, an empty array and the flag False, with only the key
    ''' string changed.
    ''' </summary>
    <CProperty("GAP_SIZE", "VTGapTrader100.CIndicatorGapSize", "Plugins", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()>
    Function GapSize() As Single()

        Dim strErrorPointer As String = String.Empty

        Try

            Return PluginData("Gap Size", False, {})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function

    ''' <summary>
    ''' The percentage passes through with no conversion or range check, so whatever scale the
    ''' caller uses (50 or 0.5) reaches the plugin exactly as given.
    ''' </summary>
    <CProperty("GAP_FL", "VTGapTrader100.CIndicatorGapFillLevel", "Plugins", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()>
    Function GapFillLevel(fPartialPercentage As Single) As Single()

        Dim strErrorPointer As String = String.Empty

        Try

            Return PluginData("Gap Fill Level", False, {fPartialPercentage})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function

    ''' <summary>
    ''' Hour and minute travel as two separate Singles in that order: GapOpenRangeLower(9, 30) sends
    ''' {9.0, 30.0}. Nothing checks the range here, so a minute value of 75 is forwarded as 75.0.
    ''' </summary>
    <CProperty("GAP_RNG_DOWN", "VTGapTrader100.CIndicatorOpenRangeLower", "Plugins", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()>
    Function GapOpenRangeLower(ByVal nAfterHour As Integer, ByVal nAfterMin As Integer) As Single()

        Dim strErrorPointer As String = String.Empty

        Try

            Return PluginData("Open Range Lower", False, {CSng(nAfterHour), CSng(nAfterMin)})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function

    ''' <summary>
    ''' Identical to GapOpenRangeLower except for the key string. Both send the flag False, so the
    ''' lower and upper requests differ only by key.
    ''' </summary>
    <CProperty("GAP_RNG_UP", "VTGapTrader100.CIndicatorOpenRangeUpper", "Plugins", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()>
    Function GapOpenRangeUpper(ByVal nAfterHour As Integer, ByVal nAfterMin As Integer) As Single()

        Dim strErrorPointer As String = String.Empty

        Try

            Return PluginData("Open Range Upper", False, {CSng(nAfterHour), CSng(nAfterMin)})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function


    ''' <summary>
    ''' The key and flag True match IntrinsicTrendUpper. The three-slot layout keeps the pivot sense
    ''' first, and the second slot, which carries the bandwidth in the upper and lower variants, is
    ''' 0 here, as is the third.
    ''' </summary>
    <CProperty("IT_CENTER", "VTIntrinsicTrend100.CIntrinsicTrendIndLine", "Plugins", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()>
    Function IntrinsicTrend(fMajorPivotSense As Single,
                            fBandwidth As Single) As Single()

        Dim strErrorPointer As String = String.Empty

        Try

            Return PluginData("Intrinsic Trend Line", True, {fMajorPivotSense, 0, 0})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function

    ''' <summary>
    ''' Uses the same key and array layout as IntrinsicTrendUpper, with fBandwidth in slot two and a
    ''' trailing 0. The flag is False and the attribute's enuLongsShorts is Shorts, so
    ''' IntrinsicTrendLower(2.5, 1.5) sends {2.5, 1.5, 0.0}.
    ''' </summary>
    <CProperty("IT_LOWER", "VTIntrinsicTrend100.CIntrinsicTrendIndLine", "Plugins", "", "", "", CProperty.enuLongsShorts.Shorts), COTLanguageFunctions()>
    Function IntrinsicTrendLower(ByVal fMajorPivotSense As Single,
                                 ByVal fBandwidth As Single) As Single()

        Dim strErrorPointer As String = String.Empty

        Try

            Return PluginData("Intrinsic Trend Line", False, {fMajorPivotSense, fBandwidth, 0})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function

    ''' <summary>
    ''' Mirrors IntrinsicTrendLower, but with the flag True and Longs on the attribute. The flag is
    ''' the only argument that differs, so changing it to False would make this PluginData call
    ''' identical to IntrinsicTrendLower's.
    ''' </summary>
    <CProperty("IT_UPPER", "VTIntrinsicTrend100.CIntrinsicTrendIndLine", "Plugins", "", "", "", CProperty.enuLongsShorts.Longs), COTLanguageFunctions()>
    Function IntrinsicTrendUpper(fMajorPivotSense As Single,
                                 ByVal fBandwidth As Single) As Single()

        Dim strErrorPointer As String = String.Empty

        Try

            Return PluginData("Intrinsic Trend Line", True, {fMajorPivotSense, fBandwidth, 0})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function

    ''' <summary>
    ''' Sends only the pivot sense as a one-element array: IntrinsicTrendLength(2.5) sends {2.5}
    ''' with the flag True.
    ''' </summary>
    <CProperty("IT_LENGTH", "VTIntrinsicTrend100.CIntrinsicTrendIndLength", "Plugins", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()>
    Function IntrinsicTrendLength(ByVal fMajorPivotSense As Single) As Single()

        Dim strErrorPointer As String = String.Empty

        Try

            Return PluginData("Intrinsic Trend Length", True, {fMajorPivotSense})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function


    ''' <summary>
    ''' Same single-slot layout and flag as IntrinsicTrendLength; only the key string differs.
    ''' </summary>
    <CProperty("IT_SMOOTH", "VTIntrinsicTrend100.CIntrinsicTrendIndSmoothness", "Plugins", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()>
    Function IntrinsicTrendSmooth(ByVal fMajorPivotSense As Single) As Single()

        Dim strErrorPointer As String = String.Empty

        Try

            Return PluginData("Intrinsic Trend Smoothness", True, {fMajorPivotSense})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function

    ''' <summary>
    ''' nPeriods is an Integer but widens to Single inside the array literal, because the other two
    ''' elements are Single. IntrinsicTrendQuality(2.5, 1.5, 14) sends {2.5, 1.5, 14.0}, so the
    ''' third slot carries a period count where the trend-line functions put 0.
    ''' </summary>
    <CProperty("IT_QUALITY", "VTIntrinsicTrend100.CIntrinsicTrendIndTrendQuality", "Plugins", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()>
    Function IntrinsicTrendQuality(ByVal fMajorPivotSense As Single,
                                   ByVal fBandwidth As Single,
                                   ByVal nPeriods As Integer) As Single()

        Dim strErrorPointer As String = String.Empty

        Try

            Return PluginData("Intrinsic Trend Quality", True, {fMajorPivotSense, fBandwidth, nPeriods})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function

    ''' <summary>
    ''' Two slots, the pivot sense then the period count, with the Integer widened to Single as in
    ''' IntrinsicTrendQuality. IntrinsicTrendSlope(2.5, 10) sends {2.5, 10.0}.
    ''' </summary>
    <CProperty("IT_SLOPE", "VTIntrinsicTrend100.CIntrinsicTrendIndTrendSlope", "Plugins", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()>
    Function IntrinsicTrendSlope(ByVal fMajorPivotSense As Single,
                                 ByVal nPeriods As Integer) As Single()

        Dim strErrorPointer As String = String.Empty

        Try

            Return PluginData("Intrinsic Trend Slope", True, {fMajorPivotSense, nPeriods})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function

    ''' <summary>
    ''' Same arguments, order and flag as IntrinsicTrendSlope; only the key differs, so callers can
    ''' swap between the two without changing argument order.
    ''' </summary>
    <CProperty("IT_STRENGTH", "VTIntrinsicTrend100.CIntrinsicTrendIndStrength", "Plugins", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()>
    Function IntrinsicTrendStrength(ByVal fMajorPivotSense As Single,
                                    ByVal nPeriods As Integer) As Single()

        Dim strErrorPointer As String = String.Empty

        Try

            Return PluginData("Intrinsic Trend Strength", True, {fMajorPivotSense, nPeriods})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function

    ''' <summary>
    ''' Sends one period count converted with CSng: ConversionLine(9) sends {9.0} under "Ichi
    ''' Conversion Line" with the flag True.
    ''' </summary>
    <CProperty("IC_CONV", "VTIchiCloud100.CConversionLine", "Plugins", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()>
    Function ConversionLine(ByVal nPeriods As Integer) As Single()

        Dim strErrorPointer As String = String.Empty

        Try

            Return PluginData("Ichi Conversion Line", True, {CSng(nPeriods)})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function

    ''' <summary>
    ''' Same one-slot layout and flag as ConversionLine, differing only in key: BaseLine(26) sends
    ''' {26.0}.
    ''' </summary>
    <CProperty("IC_BASE", "VTIchiCloud100.CBaseLine", "Plugins", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()>
    Function BaseLine(ByVal nPeriods As Integer) As Single()

        Dim strErrorPointer As String = String.Empty

        Try

            Return PluginData("Ichi Base Line", True, {CSng(nPeriods)})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function

    ''' <summary>
    ''' All four integers are converted with CSng and kept in parameter order: conversion, base,
    ''' span B periods, then shift. LeadingSpanA(9, 26, 52, 26) sends {9.0, 26.0, 52.0, 26.0} under
    ''' "Ichi Cloud" with the flag True.
    ''' </summary>
    <CProperty("IC_LSA", "VTIchiCloud100.CIchiCloud", "Plugins", "", "", "", CProperty.enuLongsShorts.Longs), COTLanguageFunctions()>
    Function LeadingSpanA(ByVal nConversionPeriods As Integer, ByVal nBasePeriods As Integer, ByVal nSpanBPeriods As Integer, ByVal nLeadShift As Integer) As Single()

        Dim strErrorPointer As String = String.Empty

        Try

            Return PluginData("Ichi Cloud", True, {CSng(nConversionPeriods), CSng(nBasePeriods), CSng(nSpanBPeriods), CSng(nLeadShift)})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function

    ''' <summary>
    ''' Sends the same key and the same array as LeadingSpanA; only the flag False and the
    ''' attribute's Shorts value differ. Reordering the packed parameters in one of the two
    ''' functions but not the other would make the spans send different arrays for the same call.
    ''' </summary>
    <CProperty("IC_LSB", "VTIchiCloud100.CIchiCloud", "Plugins", "", "", "", CProperty.enuLongsShorts.Shorts), COTLanguageFunctions()>
    Function LeadingSpanB(ByVal nConversionPeriods As Integer, ByVal nBasePeriods As Integer, ByVal nSpanBPeriods As Integer, ByVal nLeadShift As Integer) As Single()

        Dim strErrorPointer As String = String.Empty

        Try

            Return PluginData("Ichi Cloud", False, {CSng(nConversionPeriods), CSng(nBasePeriods), CSng(nSpanBPeriods), CSng(nLeadShift)})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function

    ''' <summary>
    ''' The minimum comes first, then the maximum period count. Nothing here checks that the minimum
    ''' does not exceed the maximum, so FCCI(30, 10) sends {30.0, 10.0} as given.
    ''' </summary>
    <CProperty("FCCI", "VTAdvancedCycleTraderTwo100.CFocusedCCI", "Plugins", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()>
    Function FCCI(ByVal nMinPeriods As Integer, ByVal nMaxPeriods As Integer) As Single()

        Dim strErrorPointer As String = String.Empty

        Try

            Return PluginData("Focused CCI", True, {CSng(nMinPeriods), CSng(nMaxPeriods)})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function

    ''' <summary>
    ''' Same two-slot layout and flag as FCCI, with only the key changed: FRSI(10, 30) sends {10.0,
    ''' 30.0}.
    ''' </summary>
    <CProperty("FRSI", "VTAdvancedCycleTraderTwo100.CFocusedRelStrengthIndex", "Plugins", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()>
    Function FRSI(ByVal nMinPeriods As Integer, ByVal nMaxPeriods As Integer) As Single()

        Dim strErrorPointer As String = String.Empty

        Try

            Return PluginData("Focused RSI", True, {CSng(nMinPeriods), CSng(nMaxPeriods)})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function

    ''' <summary>
    ''' Sends a single period count under "OptiSmooth Filter" with the flag True: OSF(20) sends
    ''' {20.0}.
    ''' </summary>
    <CProperty("OSF", "VTAdvancedCycleTraderTwo100.COptiSmooth", "Plugins", "", "", "", CProperty.enuLongsShorts.Both), COTLanguageFunctions()>
    Function OSF(ByVal nPeriods As Integer) As Single()

        Dim strErrorPointer As String = String.Empty

        Try

            Return PluginData("OptiSmooth Filter", True, {CSng(nPeriods)})

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, strErrorPointer)

            ' As in every function here, logging ends the function without a Return, so OSF yields
            ' Nothing after a filtered native failure. A caller that indexes the result must test
            ' it for Nothing first.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strErrorPointer, False)

        End Try

    End Function

End Module
