' Declares the entry points of the native VTIndi100.dll and supplies CopyArray overloads that
' clone Single, Integer and Date arrays. Each array parameter in the declarations is a ByRef
' scalar, which marshals as a pointer to one value, so an array reaches the native code only when
' its first element is passed. The native side gets no length except the lNumRec argument. Every
' declaration returns an Integer status, and goSecurity is one public reference shared by all code
' that reads it.
Option Strict Off
Option Explicit On

Module modMain

    ''' <summary>
    ''' Being a module field, there is one reference for the whole program; it stays Nothing until
    ''' some code assigns it, and any member access before then raises a NullReferenceException.
    ''' </summary>
    Public goSecurity As CSecurity

    'The Indicators DLL function declarations ----------------------------------
    '
    'Most functions in the dll are prototypted to take a single price input array
    'as well as parameter values, and return a single output array.  However,
    'there are exceptions that range from a single array in/multiple arrays out
    'to multiple arrays in/multiple arrays out.

    Friend Declare Function indAccumDistCPP Lib "VTIndi100.dll" Alias "indAccumDist" (ByRef afHigh As Single, ByRef afLow As Single, ByRef afClose As Single, ByRef afVolume As Single, ByRef afAccumDist As Single, ByVal lNumRec As Integer) As Integer
    ''' <summary>
    ''' One of the few declarations that fills several outputs in one call: four output arrays
    ''' follow the period, so a caller must supply four distinct buffers, with lNumRec last.
    ''' </summary>
    Friend Declare Function indADXCPP Lib "VTIndi100.dll" Alias "indADX" (ByRef afHigh As Single, ByRef afLow As Single, ByRef afClose As Single, ByVal nPeriods As Integer, ByRef afAccumDist As Single, ByRef afPlusDIp As Single, ByRef afMinusDIp As Single, ByRef afADXR As Single, ByVal lNumRec As Integer) As Integer
    ''' <summary>
    ''' Two arrays come before the output and there is no period argument, so the moving-average
    ''' series is something the caller supplies rather than something this routine derives.
    ''' </summary>
    Friend Declare Function indBearPowerCPP Lib "VTIndi100.dll" Alias "indBearPower" (ByRef afLow As Single, ByRef afExpMovAvg As Single, ByRef afBearPower As Single, ByVal lNumRec As Integer) As Integer
    Friend Declare Function indBullPowerCPP Lib "VTIndi100.dll" Alias "indBullPower" (ByRef afHigh As Single, ByRef afExpMovAvg As Single, ByRef afBullPower As Single, ByVal lNumRec As Integer) As Integer
    Friend Declare Function indCCICPP Lib "VTIndi100.dll" Alias "indCci" (ByRef afHigh As Single, ByRef afLow As Single, ByRef afClose As Single, ByVal nPeriods As Integer, ByRef afCCI As Single, ByVal lNumRec As Integer) As Integer
    ''' <summary>
    ''' Has exactly the same signature as indCCICPP, so the two can be swapped at a call site; only
    ''' the Alias decides which native routine runs.
    ''' </summary>
    Friend Declare Function indCCINirvanaCPP Lib "VTIndi100.dll" Alias "indCciNirvana" (ByRef afHigh As Single, ByRef afLow As Single, ByRef afClose As Single, ByVal nPeriods As Integer, ByRef afCCI As Single, ByVal lNumRec As Integer) As Integer
    Friend Declare Function indChaikinOscCPP Lib "VTIndi100.dll" Alias "indChaikinOsc" (ByRef afHigh As Single, ByRef afLow As Single, ByRef afClose As Single, ByRef afVolume As Single, ByRef afChaikinOsc As Single, ByVal lNumRec As Integer) As Integer
    Friend Declare Function indExpMovAvgCPP Lib "VTIndi100.dll" Alias "indExpMovAvg" (ByRef afHigh As Single, ByVal lPeriod As Integer, ByRef afExpMovAvg As Single, ByVal lNumRec As Integer) As Integer
    Friend Declare Function indMacdCPP Lib "VTIndi100.dll" Alias "indMacd" (ByRef afHigh As Single, ByVal nPeriod1 As Integer, ByVal nPeriod2 As Integer, ByRef afMACD As Single, ByVal lNumRec As Integer) As Integer
    Friend Declare Function indMomentumCPP Lib "VTIndi100.dll" Alias "indMomentum" (ByRef afClose As Single, ByVal nPeriods As Integer, ByRef afMomentum As Single, ByVal lNumRec As Integer) As Integer
    Friend Declare Function indMoneyFlowIndexCPP Lib "VTIndi100.dll" Alias "indMoneyFlowIndex" (ByRef afHigh As Single, ByRef afLow As Single, ByRef afClose As Single, ByRef afVolume As Single, ByVal nPeriods As Integer, ByRef afMOneyFlowIndex As Single, ByVal lNumRec As Integer) As Integer
    Friend Declare Function indNegVolIndexCPP Lib "VTIndi100.dll" Alias "indNegVolIndex" (ByRef afClose As Single, ByRef afVolume As Single, ByRef afNegVolIndex As Single, ByVal lNumRec As Integer) As Integer
    Friend Declare Function indPosVolIndexCPP Lib "VTIndi100.dll" Alias "indPosVolIndex" (ByRef afClose As Single, ByRef afVolume As Single, ByRef afPosVolIndex As Single, ByVal lNumRec As Integer) As Integer
    Friend Declare Function indOnBalanceVolCPP Lib "VTIndi100.dll" Alias "indOnBalanceVol" (ByRef afClose As Single, ByRef afVolume As Single, ByRef afOnBalanceVol As Single, ByVal lNumRec As Integer) As Integer
    Friend Declare Function indPriceRateOfChangeCPP Lib "VTIndi100.dll" Alias "indPriceRateOfChange" (ByRef afClose As Single, ByVal nPeriods As Integer, ByRef afPriceRateOfChange As Single, ByVal lNumRec As Integer) As Integer
    ''' <summary>
    ''' anTBO is declared Short, so it marshals as a pointer to 16-bit values and an element of an
    ''' Integer array would not match. Slope and intercept come back in two separate output arrays.
    ''' </summary>
    Friend Declare Function indRegLineCPP Lib "VTIndi100.dll" Alias "indRegLine" (ByRef afClose As Single, ByRef anTBO As Short, ByVal nPeriods As Integer, ByRef afSlope As Single, ByRef afIntercept As Single, ByVal lNumRec As Integer) As Integer
    Friend Declare Function indRelStrengthIndexCPP Lib "VTIndi100.dll" Alias "indRelStrengthIndex" (ByRef afClose As Single, ByVal nPeriods As Integer, ByRef afRelStrengthIndex As Single, ByVal lNumRec As Integer) As Integer
    Friend Declare Function indSimpleMovAvgCPP Lib "VTIndi100.dll" Alias "indSimpleMovAvg" (ByRef afHigh As Single, ByVal lPeriod As Integer, ByRef afMovAvg As Single, ByVal lNumRec As Integer) As Integer
    Friend Declare Function indStdDevCPP Lib "VTIndi100.dll" Alias "indStdDev" (ByRef afClose As Single, ByVal nPeriods As Integer, ByRef afStdDev As Single, ByVal lNumRec As Integer) As Integer
    Friend Declare Function indStdErrCPP Lib "VTIndi100.dll" Alias "indStdErr" (ByRef afClose As Single, ByVal nPeriods As Integer, ByRef afStdErrReg As Single, ByVal lNumRec As Integer) As Integer
    Friend Declare Function indStdErrRegCPP Lib "VTIndi100.dll" Alias "indStdErrReg" (ByRef afClose As Single, ByVal nPeriods As Integer, ByRef afStdErrReg As Single, ByVal lNumRec As Integer) As Integer
    Friend Declare Function indStochasticCPP Lib "VTIndi100.dll" Alias "indStochastic" (ByRef afHigh As Single, ByRef afLow As Single, ByRef afClose As Single, ByVal nKPeriods As Integer, ByVal nKSlowingPeriods As Integer, ByVal nDPeriods As Integer, ByRef afPercK As Single, ByRef afPercD As Single, ByVal lNumRec As Integer) As Integer
    Friend Declare Function indTrixCPP Lib "VTIndi100.dll" Alias "indTrix" (ByRef afClose As Single, ByVal nPeriods As Integer, ByRef afTrix As Single, ByVal lNumRec As Integer) As Integer
    Friend Declare Function indTrixMomentumCPP Lib "VTIndi100.dll" Alias "indTrixMomentum" (ByRef afClose As Single, ByVal nPeriods As Integer, ByRef afTrixMomentum As Single, ByVal lNumRec As Integer) As Integer
    Friend Declare Function indVarianceCPP Lib "VTIndi100.dll" Alias "indVariance" (ByRef afValues As Single, ByVal nPeriods As Integer, ByRef afVariance As Single, ByVal lNumRec As Integer) As Integer
    ''' <summary>
    ''' This is the only declaration with an argument after lNumRec, and its inputs run open, close,
    ''' high, low, volume. The native routine reads its arguments by position, so a call must follow
    ''' this order exactly.
    ''' </summary>
    Friend Declare Function indVolAccumulationCPP Lib "VTIndi100.dll" Alias "indVolAccumulation" (ByRef afOpen As Single, ByRef afClose As Single, ByRef afHigh As Single, ByRef afLow As Single, ByRef afVolume As Single, ByVal nPeriods As Integer, ByRef afVolAccumulation As Single, ByVal lNumRec As Integer, ByVal nType As Integer) As Integer
    Friend Declare Function indVolOscCPP Lib "VTIndi100.dll" Alias "indVolOsc" (ByRef afVolume As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByRef afVolOsc As Single, ByVal lNumRec As Integer) As Integer
    Friend Declare Function indWeightedMovAvgCPP Lib "VTIndi100.dll" Alias "indWeightedMovAvg" (ByRef afHigh As Single, ByVal lPeriod As Integer, ByRef afWeightedMovAvg As Single, ByVal lNumRec As Integer) As Integer
    ''' <summary>
    ''' The output is named afExpMovAvg even though the Alias is indWILLR; parameter names play no
    ''' part in marshaling, so the name has no effect on what the native code writes.
    ''' </summary>
    Friend Declare Function indWILLRCPP Lib "VTIndi100.dll" Alias "indWILLR" (ByRef afHigh As Single, ByRef afLow As Single, ByRef afClose As Single, ByVal nPeriods As Integer, ByRef afExpMovAvg As Single, ByVal lNumRec As Integer) As Integer
    ''' <summary>
    ''' Unlike the rest, the outputs here are Integer arrays and the scale is a Single passed by
    ''' value, so peaks and valleys come back as integers rather than as price values.
    ''' </summary>
    Friend Declare Function indZigZagOldCPP Lib "VTIndi100.dll" Alias "indZigZagOld" (ByRef afHigh As Single, ByRef afLow As Single, ByVal fScalePercent As Single, ByRef anPeaks As Integer, ByRef anValleys As Integer, ByVal lNumRec As Integer) As Integer


    '----------------------------------------------------------------------------
    Public Function CopyArray(ByVal afData() As Single) As Single()
        '----------------------------------------------------------------------------
        'Given an array, return it's copy.
        '----------------------------------------------------------------------------
        '----------------------------------------------------------------------------
        Dim afCsDatCopy() As Single

        ' A Nothing input yields Nothing rather than an exception. An empty array passes this
        ' test, and ReDim to -1 then gives a new zero-length array.
        If afData Is Nothing Then Return Nothing

        ' The upper bound is Length - 1: a 5-element input gives ReDim (4), indices 0 to 4, so the
        ' sizes match and Array.Copy cannot overrun.
        ReDim afCsDatCopy(afData.Length - 1)

        ' Single is a value type, so the copied elements share no storage with the input; later
        ' writes to either array leave the other unchanged.
        Array.Copy(afData, afCsDatCopy, afData.Length)

        Return afCsDatCopy

    End Function

    '------------------------------------------------------------------------------
    Public Function CopyArray(ByVal anData() As Integer) As Integer()
        '------------------------------------------------------------------------------
        'Given an array, return it's copy.
        '----------------------------------------------------------------------------
        '----------------------------------------------------------------------------
        Dim anCsDatCopy() As Integer

        ' Same steps as the Single overload. The compiler picks the overload from the argument's
        ' element type, so an Integer array comes here.
        If anData Is Nothing Then Return Nothing

        ReDim anCsDatCopy(anData.Length - 1)

        Array.Copy(anData, anCsDatCopy, anData.Length)

        Return anCsDatCopy

    End Function

    '------------------------------------------------------------------------------
    Public Function CopyArray(ByVal adData() As Date) As Date()
        '------------------------------------------------------------------------------
        'Given an array, return it's copy.
        '----------------------------------------------------------------------------
        '----------------------------------------------------------------------------
        Dim adCsDatCopy() As Date

        ' Date is also a value type, so, as with the Single overload, the copy is independent of
        ' the input.
        If adData Is Nothing Then Return Nothing

        ReDim adCsDatCopy(adData.Length - 1)

        Array.Copy(adData, adCsDatCopy, adData.Length)

        Return adCsDatCopy

    End Function

End Module
