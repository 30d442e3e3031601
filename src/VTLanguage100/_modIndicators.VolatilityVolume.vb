' Exposes volatility and volume indicators as script-language functions, each as a pair of
' overloads. The short overload reads the current symbol's price or volume arrays from SymbolData
' and forwards them. The array overload calls the matching moIndicators routine with bar 0 and a
' bar count taken from its first array, then takes the output array the call leaves in its result
' variable. A successful result goes through CIndicatorLib.CleanData. A failed call returns a
' zero-filled array of input length. In both failures _SetVBAFailure(True) flags the problem.
' Exceptions pass a When filter that captures native stack details before LogError records them.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DravoNo
Imports Editor
Imports VTIndi100

Partial Public Module _modIndicators

  ''' <summary>
  ''' Computes the filter over a single caller-supplied series; unlike every other indicator here it
  ''' has no overload that reads SymbolData, so the caller chooses which array to pass.
  ''' </summary>
  <COTLanguageFunctions(), CProperty("VHF", "VTIndi100.CVerticalHorizontalFilter", "Indicator", "", "", "C", CProperty.enuLongsShorts.Shorts)> _
  Public Function VerticalHorizontalFilter(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
    ' FilterNativeException fills this in the When filter, before the stack unwinds.
    ' DravoNo.modOTError.GetExceptionPointers describes the current exception only while the filter runs, so
    ' this capture cannot move into the Catch body.
    Dim sStack As String = String.Empty
    Try
      '--- Local Variables
      Dim nBar As Integer
      ' The bar count is the whole length of afData and nBar starts at 0, so the call spans every
      ' element; with 50 bars it covers indices 0 through 49.
      Dim nBars As Integer
      '--- Local Result
      Dim afVHF() As Single
      '--- Initialize variables
      nBar = 0
      '--- Initialize Bars
      nBars = afData.Length
      '--- Get Result
      If moIndicators.indVerticalHorizontalFilter(nBar, nBars, afData, nPeriods, afVHF) Then
        ' After a successful call the result still goes through CleanData; if that returns False
        ' the failure flag is raised, but the array as CleanData left it is still returned, so the
        ' caller gets both data and the flag.
        If Not CIndicatorLib.CleanData(afVHF) Then _SetVBAFailure(True)
      Else
        ' A False return from the indicator routine means its output cannot be used, so the flag
        ' is raised and the result is rebuilt below.
        _SetVBAFailure(True)
        ' ReDim creates a fresh Single array, all zeros, one slot per input bar, so the result
        ' stays aligned with the input: 50 bars give indices 0 to 49, all 0. An empty afData gives
        ' upper bound -1, which is an empty array.
        ReDim afVHF(afData.Length - 1)
      End If
      '--- Clean (Remove Phantom of the Opera)
      VerticalHorizontalFilter = afVHF
    Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
      ' Only exceptions the filter accepted reach here; the entry joins the managed stack trace
      ' with the native details the filter wrote into sStack. No Throw follows and the result was
      ' never assigned, so the caller receives Nothing rather than a series.
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
    End Try
  End Function

  ''' <summary>
  ''' Reads open, high, low and close from SymbolData in that order and forwards them with both
  ''' periods; the attribute's input list "O,H,L,C" names the same four series.
  ''' </summary>
  <COTLanguageFunctions(), CProperty("VTY_BREAK", "VTIndi100.CVolatilityBreakout", "Indicator", "", "", "O,H,L,C", CProperty.enuLongsShorts.Shorts)> _
  Public Function VolatilityBreakout(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
    Dim sStack As String = String.Empty
    Try
      ' The array overload has its own handler, so an exception logged there comes back through
      ' this assignment as Nothing; this outer handler sees what escapes it, such as an exception
      ' while reading SymbolData.
      VolatilityBreakout = VolatilityBreakout(SymbolData.ArrOpen, SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods1, nPeriods2)
    Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
    End Try
  End Function

  ''' <summary>
  ''' Core overload for callers holding their own arrays; it passes all four series plus both
  ''' periods to indVolatilityBreakout and returns a single series.
  ''' </summary>
  <COTLanguageFunctions(), CProperty("VTY_BREAK", "VTIndi100.CVolatilityBreakout", "Indicator", "", "", "O,H,L,C", CProperty.enuLongsShorts.Shorts)> _
  Public Function VolatilityBreakout(ByVal afOpen() As Single, ByVal afHigh() As Single, _
                                     ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
    Dim sStack As String = String.Empty
    Try
      '--- Local Variables
      Dim nBar As Integer
      ' Only afOpen's length is measured; it sets the bar count and the size of the fallback
      ' array, so the high, low and close arrays are taken to be the same length.
      Dim nBars As Integer
      '--- Local Result
      Dim afVTY_BREAK() As Single
      '--- Initialize variables
      nBar = 0
      '--- Initialize Bars
      nBars = afOpen.Length
      '--- Get Result
      If moIndicators.indVolatilityBreakout(nBar, nBars, afOpen, afHigh, afLow, afClose, nPeriods1, nPeriods2, afVTY_BREAK) Then
        ' Same cleaning rule as the other indicators: a False from CleanData sets the flag but the
        ' array is still returned.
        If Not CIndicatorLib.CleanData(afVTY_BREAK) Then _SetVBAFailure(True)
      Else
        ' The fallback array is sized from afOpen, matching the bar count handed to the routine.
        _SetVBAFailure(True)
        ReDim afVTY_BREAK(afOpen.Length - 1)
      End If
      '--- Clean (Remove Phantom of the Opera)
      VolatilityBreakout = afVTY_BREAK
    Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
    End Try
  End Function

  ''' <summary>
  ''' Its second argument, named fPercent here, is forwarded in the position the array overload
  ''' calls fRange, so it carries the same meaning as fRange in VolatilityBreakoutUpper. This band's
  ''' attribute lists Longs, the upper band's lists Both.
  ''' </summary>
  <CProperty("VTYB_LOWER", "VTIndi100.CVolatilityBreakoutBands", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Longs), COTLanguageFunctions()> _
  Public Function VolatilityBreakoutLower(ByVal nPeriods As Integer, ByVal fPercent As Single) As Single()
    Dim sStack As String = String.Empty
    Try
      ' Forwards high, low and close, matching the "H,L,C" input list in the attribute.
      VolatilityBreakoutLower = VolatilityBreakoutLower(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods, fPercent)
    Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
    End Try
  End Function

  ''' <summary>
  ''' The shared range routine fills both band arrays in one call and this overload keeps only the
  ''' lower one; VolatilityBreakoutUpper repeats the same call for the upper band, so charting both
  ''' bands runs the calculation twice.
  ''' </summary>
  <COTLanguageFunctions(), CProperty("VTYB_LOWER", "VTIndi100.CVolatilityBreakoutBands", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Longs)> _
  Public Function VolatilityBreakoutLower(ByVal afHigh() As Single, ByVal afLow() As Single, _
                                          ByVal afClose() As Single, ByVal nPeriods As Integer, ByVal fRange As Single) As Single()
    Dim sStack As String = String.Empty
    Try
      '--- Local Variables
      Dim nBar As Integer
      ' The bar count comes from afHigh, which also sizes the fallback array.
      Dim nBars As Integer
      '--- Local Result
      Dim afVTYB_UPPER() As Single
      ' The upper band array exists only because indVolatilityBreakoutRange takes both outputs; it
      ' is dropped at return. The trailing argument of that call is passed as Nothing.
      Dim afVTYB_LOWER() As Single
      '--- Initialize variables
      nBar = 0
      '--- Initialize Bars
      nBars = afHigh.Length
      '--- Get Result
      If moIndicators.indVolatilityBreakoutRange(nBar, nBars, _
                                                     afHigh, afLow, afClose, nPeriods, fRange, afVTYB_UPPER, afVTYB_LOWER, Nothing) Then
        ' Only the lower band is passed to CleanData, since it is the only array returned.
        If Not CIndicatorLib.CleanData(afVTYB_LOWER) Then _SetVBAFailure(True)
      Else
        ' On failure only the returned lower band is rebuilt as zeros; the unused upper array is
        ' left as it is.
        _SetVBAFailure(True)
        ReDim afVTYB_LOWER(afHigh.Length - 1)
      End If
      '--- Clean (Remove Phantom of the Opera)
      VolatilityBreakoutLower = afVTYB_LOWER
    Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
    End Try
  End Function

  ''' <summary>
  ''' Upper band from the current symbol's high, low and close; fRange is forwarded unchanged.
  ''' </summary>
  <COTLanguageFunctions(), CProperty("VTYB_UPPER", "VTIndi100.CVolatilityBreakoutBands", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Both)> _
  Public Function VolatilityBreakoutUpper(ByVal nPeriods As Integer, ByVal fRange As Single) As Single()
    Dim sStack As String = String.Empty
    Try
      ' Forwarding leaves error handling to the array overload, which logs and yields Nothing on a
      ' caught exception.
      VolatilityBreakoutUpper = VolatilityBreakoutUpper(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods, fRange)
    Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
    End Try
  End Function

  ''' <summary>
  ''' Mirror of the lower-band overload: same call and arguments, but it keeps and cleans the upper
  ''' output.
  ''' </summary>
  <COTLanguageFunctions(), CProperty("VTYB_UPPER", "VTIndi100.CVolatilityBreakoutBands", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Both)> _
  Public Function VolatilityBreakoutUpper(ByVal afHigh() As Single, ByVal afLow() As Single, _
                                          ByVal afClose() As Single, ByVal nPeriods As Integer, ByVal fRange As Single) As Single()
    Dim sStack As String = String.Empty
    Try
      '--- Local Variables
      Dim nBar As Integer
      Dim nBars As Integer
      '--- Local Result
      Dim afVTYB_UPPER() As Single
      ' Receives the lower band from the shared call and is discarded here.
      Dim afVTYB_LOWER() As Single
      '--- Initialize variables
      nBar = 0
      '--- Initialize Bars
      nBars = afHigh.Length
      '--- Get Result
      If moIndicators.indVolatilityBreakoutRange(nBar, nBars, _
                       afHigh, afLow, afClose, nPeriods, fRange, afVTYB_UPPER, afVTYB_LOWER, Nothing) Then
        ' CleanData runs on the upper band alone; a False return flags failure but still returns
        ' the cleaned array.
        If Not CIndicatorLib.CleanData(afVTYB_UPPER) Then _SetVBAFailure(True)
      Else
        ' A failed routine gives zeros sized to afHigh, so the band keeps one value per bar.
        _SetVBAFailure(True)
        ReDim afVTYB_UPPER(afHigh.Length - 1)
      End If
      '--- Clean (Remove Phantom of the Opera)
      VolatilityBreakoutUpper = afVTYB_UPPER
    Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
    End Try
  End Function

  ''' <summary>
  ''' Forwards high, low and close with both periods to the array overload.
  ''' </summary>
  <COTLanguageFunctions(), CProperty("VTY_PRICE", "VTIndi100.CVolatilityPriceRatio", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Shorts)> _
  Public Function VolatilityPriceRatio(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
    Dim sStack As String = String.Empty
    Try
      ' The two period counts keep their order; nPeriods1 and nPeriods2 reach
      ' indVolatilityPriceRatio in the same positions.
      VolatilityPriceRatio = VolatilityPriceRatio(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods1, nPeriods2)
    Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
    End Try
  End Function

  ''' <summary>
  ''' Array overload passing three series and two periods to indVolatilityPriceRatio for a single
  ''' output series.
  ''' </summary>
  <COTLanguageFunctions(), CProperty("VTY_PRICE", "VTIndi100.CVolatilityPriceRatio", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Shorts)> _
  Public Function VolatilityPriceRatio(ByVal afHigh() As Single, ByVal afLow() As Single, _
                                       ByVal afClose() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
    Dim sStack As String = String.Empty
    Try
      '--- Local Variables
      Dim nBar As Integer
      ' Bar count from afHigh; low and close are taken to be the same length.
      Dim nBars As Integer
      '--- Local Result
      Dim afVTY_PRICE() As Single
      '--- Initialize variables
      nBar = 0
      '--- Initialize Bars
      nBars = afHigh.Length
      '--- Get Result
      If moIndicators.indVolatilityPriceRatio(nBar, nBars, afHigh, afLow, afClose, nPeriods1, nPeriods2, afVTY_PRICE) Then
        ' A False from CleanData raises the failure flag without discarding the result.
        If Not CIndicatorLib.CleanData(afVTY_PRICE) Then _SetVBAFailure(True)
      Else
        ' Failure yields a zero series as long as afHigh instead of Nothing.
        _SetVBAFailure(True)
        ReDim afVTY_PRICE(afHigh.Length - 1)
      End If
      '--- Clean (Remove Phantom of the Opera)
      VolatilityPriceRatio = afVTY_PRICE
    Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
    End Try
  End Function

  ''' <summary>
  ''' Single-period ratio over the symbol's high, low and close.
  ''' </summary>
  <CProperty("VTY_RATIO", "VTIndi100.CVolatilityRatio", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Shorts), COTLanguageFunctions()> _
  Public Function VolatilityRatio(ByVal nPeriods As Integer) As Single()
    Dim sStack As String = String.Empty
    Try
      ' Forwards three SymbolData arrays and nPeriods; a caught exception in the array overload
      ' surfaces here as Nothing.
      VolatilityRatio = VolatilityRatio(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods)
    Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
    End Try
  End Function

  ''' <summary>
  ''' Array overload: one period count, three input series, one output series from
  ''' indVolatilityRatio.
  ''' </summary>
  <COTLanguageFunctions(), CProperty("VTY_RATIO", "VTIndi100.CVolatilityRatio", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Shorts)> _
  Public Function VolatilityRatio(ByVal afHigh() As Single, ByVal afLow() As Single, _
                                  ByVal afClose() As Single, ByVal nPeriods As Integer) As Single()
    Dim sStack As String = String.Empty
    Try
      '--- Local Variables
      Dim nBar As Integer
      ' Bar count from afHigh.Length; for an empty afHigh the routine is called with zero bars.
      Dim nBars As Integer
      '--- Local Result
      Dim afVTY_RATIO() As Single
      '--- Initialize variables
      nBar = 0
      '--- Initialize Bars
      nBars = afHigh.Length
      '--- Get Result
      If moIndicators.indVolatilityRatio(nBar, nBars, afHigh, afLow, afClose, nPeriods, afVTY_RATIO) Then
        ' Same cleaning rule: the flag is raised on a False return but the array is kept.
        If Not CIndicatorLib.CleanData(afVTY_RATIO) Then _SetVBAFailure(True)
      Else
        ' On failure the flag goes up and a zero series of afHigh's length replaces the missing
        ' result.
        _SetVBAFailure(True)
        ReDim afVTY_RATIO(afHigh.Length - 1)
      End If
      '--- Clean (Remove Phantom of the Opera)
      VolatilityRatio = afVTY_RATIO
    Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
    End Try
  End Function

  ''' <summary>
  ''' Uses all five SymbolData series, open, high, low, close and volume, matching the "O,H,L,C,V"
  ''' input list.
  ''' </summary>
  <CProperty("VACC", "VTIndi100.CVolAccumulation", "Indicator", "", "", "O,H,L,C,V", CProperty.enuLongsShorts.Shorts), COTLanguageFunctions()> _
  Public Function VolumeAccumulation(ByVal nPeriods As Integer) As Single()
    Dim sStack As String = String.Empty
    Try
      ' Arguments are forwarded in attribute order, with volume last before the period count.
      VolumeAccumulation = VolumeAccumulation(SymbolData.ArrOpen, SymbolData.ArrHigh, _
                                              SymbolData.ArrLow, SymbolData.ArrClose, SymbolData.ArrVolume, nPeriods)
    Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
    End Try
  End Function

  ''' <summary>
  ''' Array overload; besides the five series and period count it supplies a fixed calculation
  ''' source to indVolAccumulation.
  ''' </summary>
  <CProperty("VACC", "VTIndi100.CVolAccumulation", "Indicator", "", "", "O,H,L,C,V", CProperty.enuLongsShorts.Shorts), COTLanguageFunctions()> _
  Public Function VolumeAccumulation(ByVal afOpen() As Single, ByVal afHigh() As Single, ByVal afLow() As Single, _
                                     ByVal afClose() As Single, ByVal afVolume() As Single, ByVal nPeriods As Integer) As Single()
    Dim sStack As String = String.Empty
    Try
      '--- Local Variables
      Dim nBar As Integer
      Dim nBars As Integer
      '--- Local Result
      Dim afVACC() As Single
      ' nCalculationSource is set to 0 for every call from this wrapper, so script callers cannot
      ' choose another source through it.
      Dim nCalculationSource As Integer
      '--- Initialize variables
      nCalculationSource = 0
      nBar = 0
      '--- Initialize Bars
      nBars = afOpen.Length
      '--- Get Result
      If moIndicators.indVolAccumulation(nBar, nBars, afOpen, afHigh, afLow, afClose, afVolume, _
                                         nPeriods, nCalculationSource, afVACC) Then
        ' A False from CleanData only flags the failure; the accumulation series is still
        ' returned.
        If Not CIndicatorLib.CleanData(afVACC) Then _SetVBAFailure(True)
      Else
        ' The fallback array is sized from afOpen, the array that set the bar count.
        _SetVBAFailure(True)
        ReDim afVACC(afOpen.Length - 1)
      End If
      '--- Clean (Remove Phantom of the Opera)
      VolumeAccumulation = afVACC
    Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
    End Try
  End Function

  ''' <summary>
  ''' Reads only the volume array from SymbolData; the two periods pass through unchanged.
  ''' </summary>
  <COTLanguageFunctions(), CProperty("VOSC", "VTIndi100.CVolOsc", "Indicator", "", "", "V", CProperty.enuLongsShorts.Shorts)> _
  Public Function VolumeOscillator(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
    Dim sStack As String = String.Empty
    Try
      ' The short overload always feeds volume, but the array overload accepts any series.
      VolumeOscillator = VolumeOscillator(SymbolData.ArrVolume, nPeriods1, nPeriods2)
    Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
    End Try
  End Function

  ''' <summary>
  ''' afData may be any Single series; the "V" input list describes only what the short overload
  ''' supplies.
  ''' </summary>
  <COTLanguageFunctions(), CProperty("VOSC", "VTIndi100.CVolOsc", "Indicator", "", "", "V", CProperty.enuLongsShorts.Shorts)> _
  Public Function VolumeOscillator(ByVal afData() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
    Dim sStack As String = String.Empty
    Try
      '--- Local Variables
      Dim nBar As Integer
      ' The bar count spans all of afData starting at bar 0.
      Dim nBars As Integer
      '--- Local Result
      Dim afVOSC() As Single
      '--- Initialize variables
      nBar = 0
      '--- Initialize Bars
      nBars = afData.Length
      '--- Get Result
      If moIndicators.indVolOsc(nBar, nBars, afData, nPeriods1, nPeriods2, afVOSC) Then
        ' The oscillator series is cleaned; a False return raises the flag but the array is kept.
        If Not CIndicatorLib.CleanData(afVOSC) Then _SetVBAFailure(True)
      Else
        ' On failure a zero series of afData's length is returned with the flag set.
        _SetVBAFailure(True)
        ReDim afVOSC(afData.Length - 1)
      End If
      '--- Clean (Remove Phantom of the Opera)
      VolumeOscillator = afVOSC
    Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
    End Try
  End Function

  ''' <summary>
  ''' Combines close and volume from SymbolData with one period count.
  ''' </summary>
  <COTLanguageFunctions(), CProperty("VPTR", "VTIndi100.CVolPriceTrend", "Indicator", "", "", "C,V", CProperty.enuLongsShorts.Shorts)> _
  Public Function VolumePriceTrend(ByVal nPeriods As Integer) As Single()
    Dim sStack As String = String.Empty
    Try
      ' Close is passed before volume, matching the "C,V" input list and the array overload's
      ' parameter order.
      VolumePriceTrend = VolumePriceTrend(SymbolData.ArrClose, SymbolData.ArrVolume, nPeriods)
    Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
    End Try
  End Function

  ''' <summary>
  ''' Array overload: bar count from afClose, afVolume taken to be the same length.
  ''' </summary>
  <CProperty("VPTR", "VTIndi100.CVolPriceTrend", "Indicator", "", "", "C,V", CProperty.enuLongsShorts.Shorts), COTLanguageFunctions()> _
  Public Function VolumePriceTrend(ByVal afClose() As Single, ByVal afVolume() As Single, ByVal nPeriods As Integer) As Single()
    Dim sStack As String = String.Empty
    Try
      '--- Local Variables
      Dim nBar As Integer
      ' nBar 0 and nBars equal to afClose.Length cover the entire close series.
      Dim nBars As Integer
      '--- Local Result
      Dim afVPTR() As Single
      '--- Initialize variables
      nBar = 0
      '--- Initialize Bars
      nBars = afClose.Length
      '--- Get Result
      If moIndicators.indVolumePriceTrend(nBar, nBars, afClose, afVolume, nPeriods, afVPTR) Then
        ' Cleaning failure only sets the flag; the trend series is still returned.
        If Not CIndicatorLib.CleanData(afVPTR) Then _SetVBAFailure(True)
      Else
        ' A failed routine gives zeros sized to afClose.
        _SetVBAFailure(True)
        ReDim afVPTR(afClose.Length - 1)
      End If
      '--- Clean (Remove Phantom of the Opera)
      VolumePriceTrend = afVPTR
    Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
    End Try
  End Function

  ''' <summary>
  ''' Takes no parameters: the result depends only on the symbol's high, low and close.
  ''' </summary>
  <CProperty("WCLOSE", "VTIndi100.CWeightedClose", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Shorts), COTLanguageFunctions()> _
  Public Function WeightedClose() As Single()
    Dim sStack As String = String.Empty
    Try
      ' Forwards the three SymbolData arrays; no period count is involved.
      WeightedClose = WeightedClose(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose)
    Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
    End Try
  End Function

  ''' <summary>
  ''' Array overload passing high, low and close to indWeightedClose with no period argument.
  ''' </summary>
  <COTLanguageFunctions(), CProperty("WCLOSE", "VTIndi100.CWeightedClose", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Shorts)> _
  Public Function WeightedClose(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single) As Single()
    Dim sStack As String = String.Empty
    Try
      '--- Local Variables
      Dim nBar As Integer
      ' The bar count is afHigh's length.
      Dim nBars As Integer
      '--- Local Result
      Dim afWCLOSE() As Single
      '--- Initialize variables
      nBar = 0
      '--- Initialize Bars
      nBars = afHigh.Length
      '--- Get Result
      If moIndicators.indWeightedClose(nBar, nBars, afHigh, afLow, afClose, afWCLOSE) Then
        ' A False from CleanData flags failure while the cleaned series is returned.
        If Not CIndicatorLib.CleanData(afWCLOSE) Then _SetVBAFailure(True)
      Else
        ' On failure the result is a zero series with one entry per afHigh bar.
        _SetVBAFailure(True)
        ReDim afWCLOSE(afHigh.Length - 1)
      End If
      '--- Clean (Remove Phantom of the Opera)
      WeightedClose = afWCLOSE
    Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
    End Try
  End Function

  ''' <summary>
  ''' Registered under the name "ATR" in its attribute; reads high, low and close from SymbolData.
  ''' </summary>
  <CProperty("ATR", "VTIndi100.CWildersVolatility", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Shorts), COTLanguageFunctions()> _
  Public Function WildersVolatility(ByVal nPeriods As Integer) As Single()
    Dim sStack As String = String.Empty
    Try
      ' Forwards with nPeriods; a caught exception in the array overload comes back here as
      ' Nothing.
      WildersVolatility = WildersVolatility(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods)
    Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
    End Try
  End Function

  ''' <summary>
  ''' Array overload calling indWildersVolatility with three series and one period count.
  ''' </summary>
  <COTLanguageFunctions(), CProperty("ATR", "VTIndi100.CWildersVolatility", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Shorts)> _
  Public Function WildersVolatility(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, _
                                    ByVal nPeriods As Integer) As Single()
    Dim sStack As String = String.Empty
    Try
      '--- Local Variables
      Dim nBar As Integer
      ' Bar count from afHigh; low and close are taken to be the same length.
      Dim nBars As Integer
      '--- Local Result
      Dim afATR() As Single
      '--- Initialize variables
      nBar = 0
      '--- Initialize Bars
      nBars = afHigh.Length
      '--- Get Result
      If moIndicators.indWildersVolatility(nBar, nBars, afHigh, afLow, afClose, nPeriods, afATR) Then
        ' The result is cleaned before return; a False return sets the flag but keeps the array.
        If Not CIndicatorLib.CleanData(afATR) Then _SetVBAFailure(True)
      Else
        ' A failed routine returns zeros sized to afHigh, with the failure flag raised.
        _SetVBAFailure(True)
        ReDim afATR(afHigh.Length - 1)
      End If
      '--- Clean (Remove Phantom of the Opera)
      WildersVolatility = afATR
    Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
    End Try
  End Function

End Module
