' Exposes plugin-backed indicators as public functions of the _modIndicators module, each
' returning a Single array. Every function works the same way: it passes a plugin display name, a
' Boolean flag and its own parameters, sometimes with fixed literals, to PluginData and returns
' that result unchanged. Shorter overloads supply fixed values for the arguments they leave out,
' so each one sends the same argument list as a longer overload called with those values. Each
' call sits in a Try whose When filter screens exceptions through DravoNo.modOTError. When an
' exception is accepted, it is logged with native details and the function returns Nothing. The
' functions share no state with one another.
Imports System.Runtime.InteropServices

Partial Public Module _modIndicators

#Region " Indicator Functions "

    '**
    '- Begin Function Group -
    '*

	<Editor.COTLanguageFunctions(), Editor.CProperty("VL_Conf_Lower", "VTMoneyZoneThree100.CValueLineConfluence", "Plugins", "", "Value Line Confluence", "", Editor.CProperty.enuLongsShorts.Shorts)> _
	Public Function ValueLine_Conf_Lower(ByVal fSize As Single, ByVal nUnit As DravoNo.enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer, ByVal nBoundary As DravoNo.enuMoneyZoneBoundaries, ByVal nATRPeriods As Integer, ByVal nConfluenceLookback As Integer, ByVal fConfluenceBuffer As Single, ByVal nMinConfluence As Integer, ByVal nLevelDuration As Integer) As Single()
		' Declared before the Try so that both the When filter and the Catch body can reach it.
		' Starting it as an empty string means the logged text is still well formed if nothing is
		' written into it.
		Dim sNativeInfo As String = String.Empty
		Try
			' The ten settings go to PluginData by position, in the same order as the signature.
			' Reordering the parameters here would change what the plugin receives.
			Return PluginData("Value Line Confluence", False, fSize, nUnit, nLookbackEOD, nLookbackRT, nBoundary, nATRPeriods, nConfluenceLookback, fConfluenceBuffer, nMinConfluence, nLevelDuration)
		Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
			' The When filter runs before the stack unwinds, so DravoNo.modOTError.GetExceptionPointers is
			' read while the failing frames still exist. Exceptions the filter rejects are not
			' caught here and pass on to the caller. Entering a VB Catch loads the Err object from
			' ex, so Err.Number and Err.Description describe this same exception. After logging,
			' execution falls off the end of the function, which makes it return Nothing.
			DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	''' <summary>
	''' Marked Longs, while VolumeAtPrice_Conf_Lower is marked Shorts. The pair shares one plugin
	''' class string and differs only in the Boolean it passes to PluginData.
	''' </summary>
	<Editor.COTLanguageFunctions(), Editor.CProperty("VAP_Conf_Upper", "VTMoneyZoneThree100.CVolumeAtPriceConfluence", "Plugins", "", "Volume At Price Confluence", "", Editor.CProperty.enuLongsShorts.Longs)> _
	Public Function VolumeAtPrice_Conf_Upper(ByVal fSize As Single, ByVal nUnit As DravoNo.enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer, ByVal nBoundary As DravoNo.enuMoneyZoneBoundaries, ByVal nATRPeriods As Integer, ByVal nConfluenceLookback As Integer, ByVal fConfluenceBuffer As Single, ByVal nMinConfluence As Integer, ByVal nLevelDuration As Integer) As Single()
		Dim sNativeInfo As String = String.Empty
		Try
			' Passes True where VolumeAtPrice_Conf_Lower passes False. The ten settings that
			' follow are forwarded identically in both functions.
			Return PluginData("Volume at Price Confluence", True, fSize, nUnit, nLookbackEOD, nLookbackRT, nBoundary, nATRPeriods, nConfluenceLookback, fConfluenceBuffer, nMinConfluence, nLevelDuration)
		Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
			' Uses the same filter-then-log pattern as ValueLine_Conf_Lower. After a filtered
			' exception the function returns Nothing, so callers must allow for a Nothing array.
			DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	<Editor.COTLanguageFunctions(), Editor.CProperty("VAP_Conf_Lower", "VTMoneyZoneThree100.CVolumeAtPriceConfluence", "Plugins", "", "Volume At Price Confluence", "", Editor.CProperty.enuLongsShorts.Shorts)> _
	Public Function VolumeAtPrice_Conf_Lower(ByVal fSize As Single, ByVal nUnit As DravoNo.enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer, ByVal nBoundary As DravoNo.enuMoneyZoneBoundaries, ByVal nATRPeriods As Integer, ByVal nConfluenceLookback As Integer, ByVal fConfluenceBuffer As Single, ByVal nMinConfluence As Integer, ByVal nLevelDuration As Integer) As Single()
		Dim sNativeInfo As String = String.Empty
		Try
			' Passes False, which is the only difference from the call in
			' VolumeAtPrice_Conf_Upper.
			Return PluginData("Volume at Price Confluence", False, fSize, nUnit, nLookbackEOD, nLookbackRT, nBoundary, nATRPeriods, nConfluenceLookback, fConfluenceBuffer, nMinConfluence, nLevelDuration)
		Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
			DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	''' <summary>
	''' Both VolumeWeightedAveragePrice overloads carry the same CProperty values, so they map to
	''' the same plugin class string. The language picks between them by argument count.
	''' </summary>
	<Editor.COTLanguageFunctions(), Editor.CProperty("VWAP", "VTProfitBands100.CVWAPIndicator", "Plugins", "", "VWAP Indicator", "", Editor.CProperty.enuLongsShorts.Both)> _
	Public Function VolumeWeightedAveragePrice(ByVal nBoundary As Integer) As Single()
		Dim sNativeInfo As String = String.Empty
		Try
			' The literal 1 fills the boundary-periods slot. So VolumeWeightedAveragePrice(b)
			' sends exactly the same list as VolumeWeightedAveragePrice(b, 1).
			Return PluginData("VWAP", True, nBoundary, 1)
		Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
			DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	<Editor.CProperty("VWAP", "VTProfitBands100.CVWAPIndicator", "Plugins", "", "VWAP Indicator", "", Editor.CProperty.enuLongsShorts.Both)> _
	<Editor.COTLanguageFunctions()> _
	Public Function VolumeWeightedAveragePrice(ByVal nBoundary As Integer, ByVal nBoundaryPeriods As Integer) As Single()
		Dim sNativeInfo As String = String.Empty
		Try
			' No range check is made on nBoundary or nBoundaryPeriods here; both reach PluginData
			' exactly as the caller gave them.
			Return PluginData("VWAP", True, nBoundary, nBoundaryPeriods)
		Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
			DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	''' <summary>
	''' Shares the plugin class string with the VWAPHighPivot and VWAPLowPivot functions, and all
	''' six call PluginData with the name "VWAP Pivots".
	''' </summary>
	<Editor.COTLanguageFunctions(), Editor.CProperty("VWAPPivot", "VTProfitBands100.CVWAPPivotsIndicator", "Plugins", "", "VWAP Pivots Indicator", "", Editor.CProperty.enuLongsShorts.Both)> _
	Public Function VWAPPivot(ByVal nBoundary As Integer, ByVal nMethod As Integer, ByVal nPeriods As Integer) As Single()
		Dim sNativeInfo As String = String.Empty
		Try
			' Seven values follow the flag. The first two literals stand in for nBoundaryPeriods =
			' 1 and fDeviationFactor = 1, so VWAPPivot(b, m, p) sends the same list as
			' VWAPPivot(b, 1, m, p, 1). The final pair, 1 and 5, is fixed here as in the
			' five-argument overload.
			Return PluginData("VWAP Pivots", True, nBoundary, 1, nMethod, nPeriods, 1, 1, 5)
		Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
			' As in every function in this module, a logged failure ends with the function
			' returning Nothing rather than an empty array.
			DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	<Editor.CProperty("VWAPPivot", "VTProfitBands100.CVWAPPivotsIndicator", "Plugins", "", "VWAP Pivots Indicator", "", Editor.CProperty.enuLongsShorts.Both)> _
	<Editor.COTLanguageFunctions()> _
	Public Function VWAPPivot(ByVal nBoundary As Integer, ByVal nBoundaryPeriods As Integer, ByVal nMethod As Integer, ByVal nPeriods As Integer, ByVal fDeviationFactor As Single) As Single()
		Dim sNativeInfo As String = String.Empty
		Try
			' The sixth value, the literal 1, is the only thing separating this call from the
			' high-pivot and low-pivot calls, which pass 3 and 2 there instead. The trailing 5 is
			' the same in all six pivot functions.
			Return PluginData("VWAP Pivots", True, nBoundary, nBoundaryPeriods, nMethod, nPeriods, fDeviationFactor, 1, 5)
		Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
			DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	<Editor.COTLanguageFunctions(), Editor.CProperty("VWAPHighPivot", "VTProfitBands100.CVWAPPivotsIndicator", "Plugins", "", "VWAP Pivots Indicator", "", Editor.CProperty.enuLongsShorts.Both)> _
	Public Function VWAPHighPivot(ByVal nBoundary As Integer, ByVal nMethod As Integer, ByVal nPeriods As Integer) As Single()
		Dim sNativeInfo As String = String.Empty
		Try
			' Identical to the three-argument VWAPPivot except that the sixth value is 3. For
			' example, VWAPHighPivot(b, m, p) sends b, 1, m, p, 1, 3, 5.
			Return PluginData("VWAP Pivots", True, nBoundary, 1, nMethod, nPeriods, 1, 3, 5)
		Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
			DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	<Editor.CProperty("VWAPHighPivot", "VTProfitBands100.CVWAPPivotsIndicator", "Plugins", "", "VWAP Pivots Indicator", "", Editor.CProperty.enuLongsShorts.Both)> _
	<Editor.COTLanguageFunctions()> _
	Public Function VWAPHighPivot(ByVal nBoundary As Integer, ByVal nBoundaryPeriods As Integer, ByVal nMethod As Integer, ByVal nPeriods As Integer, ByVal fDeviationFactor As Single) As Single()
		Dim sNativeInfo As String = String.Empty
		Try
			' Keeps 3 in the sixth slot, matching the three-argument VWAPHighPivot. Changing it in
			' only one overload would make the two overloads ask the plugin for different things.
			Return PluginData("VWAP Pivots", True, nBoundary, nBoundaryPeriods, nMethod, nPeriods, fDeviationFactor, 3, 5)
		Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
			DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	<Editor.COTLanguageFunctions(), Editor.CProperty("VWAPLowPivot", "VTProfitBands100.CVWAPPivotsIndicator", "Plugins", "", "VWAP Pivots Indicator", "", Editor.CProperty.enuLongsShorts.Both)> _
	Public Function VWAPLowPivot(ByVal nBoundary As Integer, ByVal nMethod As Integer, ByVal nPeriods As Integer) As Single()
		Dim sNativeInfo As String = String.Empty
		Try
			' Sends b, 1, m, p, 1, 2, 5. The 2 in the sixth slot is what sets it apart from
			' VWAPPivot and VWAPHighPivot.
			Return PluginData("VWAP Pivots", True, nBoundary, 1, nMethod, nPeriods, 1, 2, 5)
		Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
			DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	<Editor.CProperty("VWAPLowPivot", "VTProfitBands100.CVWAPPivotsIndicator", "Plugins", "", "VWAP Pivots Indicator", "", Editor.CProperty.enuLongsShorts.Both)> _
	<Editor.COTLanguageFunctions()> _
	Public Function VWAPLowPivot(ByVal nBoundary As Integer, ByVal nBoundaryPeriods As Integer, ByVal nMethod As Integer, ByVal nPeriods As Integer, ByVal fDeviationFactor As Single) As Single()
		Dim sNativeInfo As String = String.Empty
		Try
			' Keeps 2 in the sixth slot, consistent with the three-argument VWAPLowPivot, while
			' passing the caller's boundary periods and deviation factor through.
			Return PluginData("VWAP Pivots", True, nBoundary, nBoundaryPeriods, nMethod, nPeriods, fDeviationFactor, 2, 5)
		Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
			DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	''' <summary>
	''' The band functions use their own plugin class string and the name "VWAP Bands". The four
	''' VWAPLowBand and VWAPHighBand functions use both.
	''' </summary>
	<Editor.COTLanguageFunctions(), Editor.CProperty("VWAPLowBand", "VTProfitBands100.CVWAPBandsIndicator", "Plugins", "", "VWAP Bands Indicator", "", Editor.CProperty.enuLongsShorts.Both)> _
	Public Function VWAPLowBand(ByVal nBoundary As Integer, ByVal nMethod As Integer, ByVal nPeriods As Integer, ByVal nBand As Integer) As Single()
		Dim sNativeInfo As String = String.Empty
		Try
			' nBand goes last, after the default 1 for boundary periods and the default 1 for
			' deviation factor. Unlike the pivot calls, no fixed literal follows it. So
			' VWAPLowBand(b, m, p, n) matches VWAPLowBand(b, 1, m, p, 1, n).
			Return PluginData("VWAP Bands", True, nBoundary, 1, nMethod, nPeriods, 1, nBand)
		Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
			DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	<Editor.CProperty("VWAPLowBand", "VTProfitBands100.CVWAPBandsIndicator", "Plugins", "", "VWAP Bands Indicator", "", Editor.CProperty.enuLongsShorts.Both)> _
	<Editor.COTLanguageFunctions()> _
	Public Function VWAPLowBand(ByVal nBoundary As Integer, ByVal nBoundaryPeriods As Integer, ByVal nMethod As Integer, ByVal nPeriods As Integer, ByVal fDeviationFactor As Single, ByVal nBand As Integer) As Single()
		Dim sNativeInfo As String = String.Empty
		Try
			' Passes True. Both VWAPHighBand overloads send the same argument layout with False.
			Return PluginData("VWAP Bands", True, nBoundary, nBoundaryPeriods, nMethod, nPeriods, fDeviationFactor, nBand)
		Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
			DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	''' <summary>
	''' Applies the same two attributes as the other band functions, only in a different order. The
	''' order of attributes does not change how they apply.
	''' </summary>
	<Editor.CProperty("VWAPHighBand", "VTProfitBands100.CVWAPBandsIndicator", "Plugins", "", "VWAP Bands Indicator", "", Editor.CProperty.enuLongsShorts.Both)> _
	<Editor.COTLanguageFunctions()> _
	Public Function VWAPHighBand(ByVal nBoundary As Integer, ByVal nMethod As Integer, ByVal nPeriods As Integer, ByVal nBand As Integer) As Single()
		Dim sNativeInfo As String = String.Empty
		Try
			' Passes False with the same defaults as the three-argument VWAPLowBand, so
			' VWAPHighBand(b, m, p, n) sends b, 1, m, p, 1, n.
			Return PluginData("VWAP Bands", False, nBoundary, 1, nMethod, nPeriods, 1, nBand)
		Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
			DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	<Editor.CProperty("VWAPHighBand", "VTProfitBands100.CVWAPBandsIndicator", "Plugins", "", "VWAP Bands Indicator", "", Editor.CProperty.enuLongsShorts.Both)> _
	<Editor.COTLanguageFunctions()> _
	Public Function VWAPHighBand(ByVal nBoundary As Integer, ByVal nBoundaryPeriods As Integer, ByVal nMethod As Integer, ByVal nPeriods As Integer, ByVal fDeviationFactor As Single, ByVal nBand As Integer) As Single()
		Dim sNativeInfo As String = String.Empty
		Try
			' Passes all six caller values through unchanged, with False as the flag.
			Return PluginData("VWAP Bands", False, nBoundary, nBoundaryPeriods, nMethod, nPeriods, fDeviationFactor, nBand)
		Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
			DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	''' <summary>
	''' Marked Longs, while HurstShiftedMA_Lower is marked Shorts. Both use the plugin name "Shifted
	''' Moving Average Envelope".
	''' </summary>
	<Editor.COTLanguageFunctions(), Editor.CProperty("HSMA_Upper", "VTHurstCycleTrader100.CShiftedMA", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Longs)> _
	Public Function HurstShiftedMA_Upper(ByVal nPeriods As Integer, ByVal fShift As Single, ByVal fOffset As Single, ByVal nInterpolationBars As Integer, ByVal nType As Integer) As Single()
		Dim sNativeInfo As String = String.Empty
		Try
			' Sends the five settings in signature order followed by a fixed -1. The Lower version
			' sends the same six values, and only the flag differs.
			Return PluginData("Shifted Moving Average Envelope", True, nPeriods, fShift, fOffset, nInterpolationBars, nType, -1)
		Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
			DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	<Editor.COTLanguageFunctions(), Editor.CProperty("HSMA_Lower", "VTHurstCycleTrader100.CShiftedMA", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Shorts)> _
	Public Function HurstShiftedMA_Lower(ByVal nPeriods As Integer, ByVal fShift As Single, ByVal fOffset As Single, ByVal nInterpolationBars As Integer, ByVal nType As Integer) As Single()
		Dim sNativeInfo As String = String.Empty
		Try
			' Passes False with the same five settings and the trailing -1 used by
			' HurstShiftedMA_Upper.
			Return PluginData("Shifted Moving Average Envelope", False, nPeriods, fShift, fOffset, nInterpolationBars, nType, -1)
		Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
			DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	<Editor.COTLanguageFunctions(), Editor.CProperty("MTI", "VTARMSupport100.CMarketIndicator", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
	Public Function MarketTimingIndicator() As Single()
		Dim sNativeInfo As String = String.Empty
		Try
			' The function takes no parameters and passes Nothing as its only extra argument, so
			' every call sends PluginData the same request.
			Return PluginData("Market Timing Indicator", True, Nothing)
		Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
			DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	''' <summary>
	''' Marked Longs, while HigherLow_Short is marked Shorts, and both use the plugin name "Higher
	''' Low Indicator".
	''' </summary>
	<Editor.COTLanguageFunctions(), Editor.CProperty("HLLH_Long", "VTARMSupport100.CHigherLow", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Longs)> _
	Public Function HigherLow_Long(ByVal fSensitivity As Single, ByVal nATRPeriods As Integer, ByVal fAnchor As Single, ByVal nLookback As Integer, ByVal fMinimumHump As Single) As Single()
		Dim sNativeInfo As String = String.Empty
		Try
			' The five settings are forwarded in signature order with True. HigherLow_Short passes
			' the same values with False.
			Return PluginData("Higher Low Indicator", True, fSensitivity, nATRPeriods, fAnchor, nLookback, fMinimumHump)
		Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
			DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	<Editor.COTLanguageFunctions(), Editor.CProperty("HLLH_Short", "VTARMSupport100.CHigherLow", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Shorts)> _
	Public Function HigherLow_Short(ByVal fSensitivity As Single, ByVal nATRPeriods As Integer, ByVal fAnchor As Single, ByVal nLookback As Integer, ByVal fMinimumHump As Single) As Single()
		Dim sNativeInfo As String = String.Empty
		Try
			' Passes False where HigherLow_Long passes True, and nothing else changes.
			Return PluginData("Higher Low Indicator", False, fSensitivity, nATRPeriods, fAnchor, nLookback, fMinimumHump)
		Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
			DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	''' <summary>
	''' Marked Both, yet the call passes the flag as False. The attribute marking and the Boolean
	''' sent to PluginData are set independently.
	''' </summary>
	<Editor.COTLanguageFunctions(), Editor.CProperty("R2VRatio", "VTARMSupport100.CR2VRatio", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Both)> _
	Public Function R2V(ByVal nPeriods As Integer) As Single()
		Dim sNativeInfo As String = String.Empty
		Try
			' nPeriods is the only setting forwarded, with no default or bounds applied here.
			Return PluginData("R2V Ratio", False, nPeriods)
		Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
			' On a filtered failure the exception is logged and R2V returns Nothing, matching
			' every other function in this module.
			DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

#End Region

End Module
