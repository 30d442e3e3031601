Option Strict On
Option Explicit On

Imports DravoNo
Imports VTIndi100
Imports VTIndi100.CIndicatorLib
Imports Editor


<CLSCompliant(False)> _
Partial Public Module _modIndicators

    Private Const FLT_FLOOR As Single = -3.4028235E+38F

    ''' <summary>
    ''' Set only by _Initialize. Every indicator below dereferences this field, so _Initialize must
    ''' run before a script calls any indicator; otherwise the call fails with a
    ''' NullReferenceException here.
    ''' </summary>
    Private moIndicators As CIndicatorLibBase

    Private moSeasonality As New CSeasonalityIndicator
    Private moNetLongs As New CCOTNetLongs
    Private moCOTIndex As New CCOTIndex

    ''' <summary>
    ''' Cache of parameter descriptions, keyed by string and shared by every caller of this module.
    ''' Entries are added once and are never replaced or removed.
    ''' </summary>
    Private moParamsList As New SortedList

    ''' <summary>
    ''' Keeps the reference it is given, so a later call switches every indicator to the new library
    ''' at once. Passing Nothing is accepted here and only fails at the next indicator call.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Sub _Initialize(ByVal oIndicators As CIndicatorLibBase)
        Dim sTrace As String = String.Empty

        ' The filter runs before the stack unwinds, which is why DravoNo.modOTError.GetExceptionPointers can
        ' still be read inside it. Only exceptions the filter accepts are logged here; the rest
        ' propagate to the caller. The same handler pattern is used in every member of this
        ' module.
        Try

            moIndicators = oIndicators

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
        End Try
    End Sub

    Public Property ParamsInfo(ByVal sKey As String) As ParameterInfo()
        Get
            Dim sTrace As String = String.Empty

            ' Returns Nothing both for a key that was never set and after a logged exception.
            Try

                ' A Nothing key makes SortedList throw ArgumentNullException. Whether that is
                ' caught depends on the filter.
                If moParamsList.ContainsKey(sKey) Then
                    ' Only the setter adds to moParamsList, always with the result of
                    ' CopyParamInfo. This cast holds only while nothing else puts other types into
                    ' the list.
                    Return CType(moParamsList.Item(sKey), ParameterInfo())
                Else
                    Return Nothing
                End If

            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
            End Try
        End Get
        Set(ByVal Value As ParameterInfo())
            ' First write wins. Assigning again to an existing key is ignored without error, and
            ' the cached value keeps the first description.
            If Not moParamsList.ContainsKey(sKey) Then
                ' The setter has no Try block, so an exception from CopyParamInfo or from Add
                ' reaches the caller directly.
                moParamsList.Add(sKey, CopyParamInfo(Value))
            End If
        End Set
    End Property

    <CLSCompliant(False)> _
    Public ReadOnly Property _IndicatorLibBase() As CIndicatorLibBase
        Get
            Dim sTrace As String = String.Empty

            Try

                ' The same instance set by _Initialize. It is Nothing until then.
                Return moIndicators

            Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sTrace)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
            End Try
        End Get
    End Property


    ' ************************************************************************************************

#Region "ACCUMULATION DISTRIBUTION LINE"
    ''' <summary>Gets the accumulation distribution indicator for the loaded symbol.
    ''' </summary>
    ''' <remarks>
    ''' <para>[Category: One Tick]</para>
    ''' </remarks>
    ''' <example>    
    ''' <code>
    ''' <![CDATA[
    ''' Retrieving the indicator values for the accumulation distribution line:
    ''' 
    ''' Dim afAccumDist() As Single    
    ''' afAccumDist() = AccumulationDistribution() 
    ''' ]]>
    ''' </code>
    ''' </example>
    <CProperty("AD", "VTIndi100.CAccumDist", "Indicator", _
      "", "", "H,L,C,V", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function AccumulationDistribution() As Single()
        Dim sTrace As String = String.Empty

        Try

            ' The outer handler covers exceptions from reading the SymbolData arrays. When it
            ' catches one, the Function ends without a Return and the script receives Nothing
            ' rather than an array.
            Return AccumulationDistribution(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, SymbolData.ArrVolume)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
        End Try
    End Function

    ''' <summary>Gets the accumulation distribution indicator.
    ''' </summary>
    ''' <param name="afHigh">Array containing high values.</param>
    ''' <param name="afLow">Array containing low values.</param>
    ''' <param name="afClose">Array containing close values.</param>
    ''' <param name="afVolume">Array containing volume values.</param>
    ''' <remarks>
    ''' <para>[Category: One Tick]</para>
    ''' </remarks>
    ''' <example>    
    ''' <code>
    ''' <![CDATA[
    ''' Retrieving the indicator values for an accumulation distribution line:
    ''' 
    ''' Dim afHigh() As Single
    ''' Dim afLow() As Single
    ''' Dim afClose() As Single
    ''' Dim afVolume() As Single
    ''' Dim afAccumDist() As Single
    ''' 
    ''' afHigh() = .GetHighArray(oChart, 0)
    ''' afLow() = .GetLowArray(oChart, 0)
    ''' afClose() = .GetCloseArray(oChart, 0)
    ''' afVolume() = .GetVolumeArray(oChart)
    ''' 
    ''' afAccumDist() = AccumulationDistribution(afHigh(), afLow(), afClose(), afVolume())
    ''' ]]>
    ''' </code>
    ''' </example>
    <COTLanguageFunctions()> _
    <CProperty("AD", "VTIndi100.CAccumDist", "Indicator", _
        "", "", "H,L,C,V", CProperty.enuLongsShorts.Both)> _
    Public Function AccumulationDistribution(ByVal afHigh() As Single, ByVal afLow() As Single, _
        ByVal afClose() As Single, ByVal afVolume() As Single) As Single()
        Dim sTrace As String = String.Empty

        Try

            ' lIndex stays 0 and lData is the length of afHigh alone. afLow, afClose and afVolume
            ' are expected to be at least that long, since no other length reaches the library
            ' call.
            Dim lIndex As Integer = 0
            ' A Nothing afHigh throws here, before the library is called.
            Dim lData As Integer = afHigh.Length
            ' Left unallocated. On success the library call supplies it; on failure the ReDim
            ' below allocates it.
            Dim afAccumDist() As Single

            ' Three outcomes reach the script. Success returns the cleaned array. A library
            ' failure returns zeros and sets the failure flag. A caught exception returns Nothing
            ' without setting the flag.
            If moIndicators.indAccumDist(lIndex, lData, afHigh, afLow, afClose, afVolume, afAccumDist) Then
                ' When CleanData reports False, the array is still returned. The script gets the
                ' values and the failure flag together.
                If Not CleanData(afAccumDist) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Keeps the result the same length as the input, so scripts that index by bar stay
                ' in range. For 250 bars this is ReDim (249), giving 250 zeros. An empty input
                ' gives ReDim (-1), an empty array.
                ReDim afAccumDist(afHigh.Length - 1)
            End If

            Return afAccumDist

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
        End Try
    End Function
#End Region

#Region "ACCUMULATION SWING INDEX"
    ''' <summary>Gets the accumulation swing index indicator for the loaded symbol.
    ''' </summary>
    ''' <param name="nPeriods">Number of periods</param>
    ''' <param name="fLimitMove">Up or down limit move range</param>
    ''' <remarks>
    ''' <para>[Category: One Tick]</para>
    ''' </remarks>
    ''' <example>    
    ''' <code>
    ''' <![CDATA[
    ''' Retrieving the indicator values for the accumulation swing index:
    ''' 
    ''' Dim afAccumSwingIndex() As Single    
    ''' afAccumSwingIndex() = AccumulationSwingIndex(14, 1.0) 
    ''' ]]>
    ''' </code>
    ''' </example>
    <CProperty("ASWING", "VTIndi100.CAccumulationSwingIndex", "Indicator", _
        "", "", "O,H,L,C", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function AccumulationSwingIndex(ByVal nPeriods As Integer, ByVal fLimitMove As Single) As Single()
        Dim sTrace As String = String.Empty

        Try

            ' Open, high, low and close of the loaded symbol, in the order the array overload
            ' expects. A caught exception returns Nothing.
            Return AccumulationSwingIndex(SymbolData.ArrOpen, SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods, fLimitMove)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
        End Try
    End Function

    ''' <summary>Gets the accumulation swing index indicator.
    ''' </summary>    
    ''' <param name="afOpen">Array containing open values.</param>
    ''' <param name="afHigh">Array containing high values.</param>
    ''' <param name="afLow">Array containing low values.</param>
    ''' <param name="afClose">Array containing close values.</param>
    ''' <param name="nPeriods">Number of periods</param>
    ''' <param name="fLimitMove">Up or down limit move range</param>
    ''' <remarks>
    ''' <para>[Category: One Tick]</para>
    ''' </remarks>
    ''' <example>    
    ''' <code>
    ''' <![CDATA[
    ''' Retrieving the indicator values for an accumulation swing index:
    ''' 
    ''' Dim afOpen() As Single
    ''' Dim afHigh() As Single
    ''' Dim afLow() As Single
    ''' Dim afClose() As Single
    ''' Dim afAccumSwingIndex() As Single
    ''' 
    ''' afOpen() = .GetOpenArray(oChart, 0)
    ''' afHigh() = .GetHighArray(oChart, 0)
    ''' afLow() = .GetLowArray(oChart, 0)
    ''' afClose() = .GetCloseArray(oChart, 0)
    ''' 
    ''' afAccumSwingIndex() = AccumulationSwingIndex(afOpen(), afHigh(), afLow(), afClose(), 14, 1.0)
    ''' ]]>
    ''' </code>
    ''' </example>
    <COTLanguageFunctions()> _
    <CProperty("ASWING", "VTIndi100.CAccumulationSwingIndex", "Indicator", _
         "", "", "O,H,L,C", CProperty.enuLongsShorts.Both)> _
    Public Function AccumulationSwingIndex(ByVal afOpen() As Single, ByVal afHigh() As Single, ByVal afLow() As Single, _
                ByVal afClose() As Single, ByVal nPeriods As Integer, ByVal fLimitMove As Single) As Single()
        Dim sTrace As String = String.Empty

        Try

            Dim lIndex As Integer = 0
            ' The length is taken from afOpen. The high, low and close arrays must be at least as
            ' long.
            Dim lData As Integer = afOpen.Length
            Dim afAccumSwingIndex() As Single

            ' nPeriods and fLimitMove are passed on unchecked. A value that makes the library
            ' return False takes the zero-filled failure branch.
            If moIndicators.indAccumulationSwingIndex(lIndex, lData, afOpen, afHigh, afLow, afClose, nPeriods, fLimitMove, afAccumSwingIndex) Then
                If Not CleanData(afAccumSwingIndex) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Same length as afOpen, so the failure result lines up bar for bar with the
                ' input.
                ReDim afAccumSwingIndex(afOpen.Length - 1)
            End If

            Return afAccumSwingIndex

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
        End Try
    End Function
#End Region

#Region "AVERAGE DIRECTIONAL MOVEMENT INDEX (ADX)"
    ''' <summary>Gets the average directional movement index indicator for the loaded symbol.
    ''' </summary>
    ''' <param name="nPeriods">Number of periods</param>
    ''' <remarks>
    ''' <para>[Category: One Tick]</para>
    ''' </remarks>
    ''' <example>    
    ''' <code>
    ''' <![CDATA[
    ''' Retrieving the indicator values for the average directional movement index:
    ''' 
    ''' Dim afADX() As Single    
    ''' afADX() = AverageDirectionalMovementIndex(14)
    ''' ]]>
    ''' </code>
    ''' </example>
    <CProperty("ADX", "VTIndi100.CADX", "Indicator", _
        "", "", "H,L,C", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function AverageDirectionalMovementIndex(ByVal nPeriods As Integer) As Single()
        Dim sTrace As String = String.Empty

        Try

            ' High, low and close of the loaded symbol. A caught exception returns Nothing.
            Return AverageDirectionalMovementIndex(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
        End Try
    End Function

    ''' <summary>Gets the average directional movement index indicator.
    ''' </summary>
    ''' <param name="afHigh">Array containing high values.</param>
    ''' <param name="afLow">Array containing low values.</param>
    ''' <param name="afClose">Array containing close values.</param>
    ''' <param name="nPeriods">Number of periods</param>
    ''' <remarks>
    ''' <para>[Category: One Tick]</para>
    ''' </remarks>
    ''' <example>    
    ''' <code>
    ''' <![CDATA[
    ''' Retrieving the indicator values for an average directional movement index:
    ''' 
    ''' Dim afHigh() As Single
    ''' Dim afLow() As Single
    ''' Dim afClose() As Single
    ''' Dim afADX() As Single
    ''' 
    ''' afHigh() = .GetHighArray(oChart, 0)
    ''' afLow() = .GetLowArray(oChart, 0)
    ''' afClose() = .GetCloseArray(oChart, 0)
    ''' 
    ''' afADX = AverageDirectionalMovementIndex(afHigh(), afLow(), afClose(), 14)
    ''' ]]>
    ''' </code>
    ''' </example>
    <COTLanguageFunctions()> _
    <CProperty("ADX", "VTIndi100.CADX", "Indicator", _
        "", "", "H,L,C", CProperty.enuLongsShorts.Both)> _
    Public Function AverageDirectionalMovementIndex(ByVal afHigh() As Single, ByVal afLow() As Single, _
            ByVal afClose() As Single, ByVal nPeriods As Integer) As Single()
        Dim sTrace As String = String.Empty

        Try

            Dim lIndex As Integer = 0
            ' The length is taken from afHigh. afLow and afClose must be at least as long.
            Dim lData As Integer = afHigh.Length
            ' indADX fills all four of these arrays in one call. This function and
            ' AverageDirectionalMovementRating make the identical call and differ only in which
            ' output they clean and return. A change to the argument list in one must be matched
            ' in the other.
            Dim afAdxTr() As Single
            Dim afAdxSum() As Single
            Dim afAdxRating() As Single
            Dim afAverageDirectionalMovementIndex() As Single

            If moIndicators.indADX(lIndex, lData, afHigh, afLow, afClose, nPeriods, afAdxTr, afAdxSum, afAverageDirectionalMovementIndex, afAdxRating) Then
                ' Only the returned array goes through CleanData; the other three outputs are
                ' discarded unchecked.
                If Not CleanData(afAdxTr) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Same length as afHigh. An empty input yields an empty array.
                ReDim afAdxTr(afHigh.Length - 1)
            End If

            Return afAdxTr

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
        End Try
    End Function
#End Region

#Region "AVERAGE DIRECTIONAL MOVEMENT INDEX RATING (ADX Rating)"
    ''' <summary>Gets the average directional movement index rating indicator for the loaded symbol.
    ''' </summary>
    ''' <param name="nPeriods">Number of periods</param>
    ''' <remarks>
    ''' <para>[Category: One Tick]</para>
    ''' </remarks>
    ''' <example>    
    ''' <code>
    ''' <![CDATA[
    ''' Retrieving the indicator values for the average directional movement index rating:
    ''' 
    ''' Dim afADXRating() As Single    
    ''' afADXRating() = AverageDirectionalMovementRating(14)
    ''' ]]>
    ''' </code>
    ''' </example>
    <CProperty("ADX_R", "VTIndi100.CADX", "Indicator", _
      "", "", "H,L,C", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function AverageDirectionalMovementRating(ByVal nPeriods As Integer) As Single()
        Dim sTrace As String = String.Empty

        Try

            ' High, low and close of the loaded symbol. A caught exception returns Nothing.
            Return AverageDirectionalMovementRating(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
        End Try
    End Function

    ''' <summary>Gets the average directional movement index rating indicator.
    ''' </summary>
    ''' <param name="afHigh">Array containing high values.</param>
    ''' <param name="afLow">Array containing low values.</param>
    ''' <param name="afClose">Array containing close values.</param>
    ''' <param name="nPeriods">Number of periods</param>
    ''' <remarks>
    ''' <para>[Category: One Tick]</para>
    ''' </remarks>
    ''' <example>    
    ''' <code>
    ''' <![CDATA[
    ''' Retrieving the indicator values for an average directional movement index rating:
    ''' 
    ''' Dim afHigh() As Single
    ''' Dim afLow() As Single
    ''' Dim afClose() As Single
    ''' Dim afADXRating() As Single
    ''' 
    ''' afHigh() = .GetHighArray(oChart, 0)
    ''' afLow() = .GetLowArray(oChart, 0)
    ''' afClose() = .GetCloseArray(oChart, 0)
    ''' afADXRating = AverageDirectionalMovementRating(afHigh(), afLow(), afClose(), 14)
    ''' ]]>
    ''' </code>
    ''' </example>
    <CProperty("ADX_R", "VTIndi100.CADX", "Indicator", _
        "", "", "H,L,C", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function AverageDirectionalMovementRating(ByVal afHigh() As Single, ByVal afLow() As Single, _
            ByVal afClose() As Single, ByVal nPeriods As Integer) As Single()
        Dim sTrace As String = String.Empty

        Try

            Dim lIndex As Integer = 0
            Dim lData As Integer = afHigh.Length
            Dim afAdxTr() As Single
            Dim afAdxSum() As Single
            Dim afAdxRating() As Single
            Dim afAverageDirectionalMovementIndex() As Single

            ' Same call and arguments as in AverageDirectionalMovementIndex; here afAdxSum is the
            ' output kept.
            If moIndicators.indADX(lIndex, lData, afHigh, afLow, afClose, nPeriods, afAdxTr, afAdxSum, afAverageDirectionalMovementIndex, afAdxRating) Then
                If Not CleanData(afAdxSum) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Same length as afHigh, so the failure result lines up bar for bar with the
                ' input.
                ReDim afAdxSum(afHigh.Length - 1)
            End If

            Return afAdxSum

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
        End Try
    End Function
#End Region

#Region "AROON DOWN"
    ''' <summary>Gets the aroon-down indicator for the loaded symbol.
    ''' </summary>
    ''' <param name="nPeriods">Number of periods</param>
    ''' <remarks>
    ''' <para>[Category: One Tick]</para>
    ''' </remarks>
    ''' <example>    
    ''' <code>
    ''' <![CDATA[
    ''' Retrieving the indicator values for the aroon-down:
    ''' 
    ''' Dim afAroonDown() As Single    
    ''' afAroonDown() = AroonDown(14)
    ''' ]]>
    ''' </code>
    ''' </example>
    <COTLanguageFunctions()> _
    <CProperty("AR_DOWN", "VTIndi100.CAroon", "Indicator", _
      "", "", "C", CProperty.enuLongsShorts.Shorts)> _
    Public Function AroonDown(ByVal nPeriods As Integer) As Single()
        Dim sTrace As String = String.Empty

        Try

            ' Only the loaded symbol's closes are used. A caught exception returns Nothing.
            Return AroonDown(SymbolData.ArrClose, nPeriods)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
        End Try
    End Function

    ''' <summary>Gets the aroon-down indicator.
    ''' </summary>
    ''' <param name="nPeriods">Number of periods</param>
    ''' <param name="afData">Array containing second variable values.</param>
    ''' <remarks>
    ''' <para>[Category: One Tick]</para>
    ''' </remarks>
    ''' <example>    
    ''' <code>
    ''' <![CDATA[
    ''' Retrieving the indicator values for an aroon-down:
    ''' 
    ''' Dim afClose() As Single
    ''' Dim afAroonDown() As Single
    ''' 
    ''' afClose() = .GetCloseArray(oChart, 0)
    ''' 
    ''' afAroonDown() = AroonDown(afClose(), 14)
    ''' ]]>
    ''' </code>
    ''' </example>
    <CProperty("AR_DOWN", "VTIndi100.CAroon", "Indicator", _
             "", "", "C", CProperty.enuLongsShorts.Shorts)> _
    <COTLanguageFunctions()> _
    Public Function AroonDown(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Dim sTrace As String = String.Empty

        Try

            Dim lIndex As Integer = 0
            ' The single input array sets the length passed to the library.
            Dim lData As Integer = afData.Length
            Dim afAroonUp() As Single
            Dim afAroonDown() As Single
            Dim afAroonOscillator() As Single

            ' indAroonOscillator computes the up, down and oscillator series together. AroonUp,
            ' AroonDown and AroonOscillator each repeat the full call and keep one output. A
            ' script that needs all three runs the computation three times.
            If moIndicators.indAroonOscillator(lIndex, lData, afData, nPeriods, afAroonUp, afAroonDown, afAroonOscillator) Then
                If Not CleanData(afAroonDown) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Same length as afData. An empty input yields an empty array.
                ReDim afAroonDown(afData.Length - 1)
            End If

            Return afAroonDown

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
        End Try
    End Function
#End Region

#Region "AROON UP"
    ''' <summary>Gets the aroon-up indicator for the loaded symbol.
    ''' </summary>
    ''' <param name="nPeriods">Number of periods</param>
    ''' <remarks>
    ''' <para>[Category: One Tick]</para>
    ''' </remarks>
    ''' <example>    
    ''' <code>
    ''' <![CDATA[
    ''' Retrieving the indicator values for the aroon-up:
    ''' 
    ''' Dim afAroonUp() As Single    
    ''' afAroonUp() = AroonUp(14)
    ''' ]]>
    ''' </code>
    ''' </example>
    <CProperty("AR_UP", "VTIndi100.CAroon", "Indicator", _
        "", "", "C", CProperty.enuLongsShorts.Longs)> _
    <COTLanguageFunctions()> _
    Public Function AroonUp(ByVal nPeriods As Integer) As Single()
        Dim sTrace As String = String.Empty

        Try

            ' Only the loaded symbol's closes are used. A caught exception returns Nothing.
            Return AroonUp(SymbolData.ArrClose, nPeriods)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
        End Try
    End Function

    ''' <summary>Gets the aroon-up indicator.
    ''' </summary>
    ''' <param name="nPeriods">Number of periods</param>
    ''' <param name="afData">Array containing second variable values.</param>
    ''' <remarks>
    ''' <para>[Category: One Tick]</para>
    ''' </remarks>
    ''' <example>    
    ''' <code>
    ''' <![CDATA[
    ''' Retrieving the indicator values for an aroon-up:
    ''' 
    ''' Dim afClose() As Single
    ''' Dim afAroonUp() As Single
    ''' 
    ''' afClose() = .GetCloseArray(oChart, 0)
    ''' 
    ''' afAroonUp() = AroonUp(afClose(), 14)
    ''' ]]>
    ''' </code>
    ''' </example>
    <COTLanguageFunctions()> _
    <CProperty("AR_UP", "VTIndi100.CAroon", "Indicator", _
          "", "", "C", CProperty.enuLongsShorts.Longs)> _
    Public Function AroonUp(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Dim sTrace As String = String.Empty

        Try

            Dim lIndex As Integer = 0
            Dim lData As Integer = afData.Length
            Dim afAroonUp() As Single
            Dim afAroonDown() As Single
            Dim afAroonOscillator() As Single

            ' Same call as in AroonDown; here the up series is kept and the other two are
            ' discarded.
            If moIndicators.indAroonOscillator(lIndex, lData, afData, nPeriods, afAroonUp, afAroonDown, afAroonOscillator) Then
                If Not CleanData(afAroonUp) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ReDim afAroonUp(afData.Length - 1)
            End If

            Return afAroonUp

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
        End Try
    End Function
#End Region

#Region "AROON OSCILLATOR (AROONOSC)"
    ''' <summary>Gets the aroon oscillator indicator for the loaded symbol.
    ''' </summary>
    ''' <param name="nPeriods">Number of periods</param>
    ''' <remarks>
    ''' <para>[Category: One Tick]</para>
    ''' </remarks>
    ''' <example>
    ''' <code>
    ''' <![CDATA[
    ''' Dim afAroonOSC() As Single
    ''' 
    ''' afAroonOSC() = AroonOscillator(14)
    ''' ]]>
    ''' </code>
    ''' </example>
    <COTLanguageFunctions()> _
    <CProperty("AROSC", "VTIndi100.CAroonOscillator", "Indicator", _
        "", "", "C", CProperty.enuLongsShorts.Both)> _
    Public Function AroonOscillator(ByVal nPeriods As Integer) As Single()
        Dim sTrace As String = String.Empty

        Try

            ' Only the loaded symbol's closes are used. A caught exception returns Nothing.
            Return AroonOscillator(SymbolData.ArrClose, nPeriods)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
        End Try
    End Function

    ''' <summary>Gets the aroon oscillator indicator.
    ''' </summary>
    ''' <param name="nPeriods">Number of periods</param>
    ''' <param name="afData">Array containing second variable values.</param>
    ''' <remarks>
    ''' <para>[Category: One Tick]</para>
    ''' </remarks>
    ''' <example>    
    ''' <code>
    ''' <![CDATA[
    ''' Retrieving the indicator values for an aroon oscillator:
    ''' 
    ''' Dim afClose() As Single
    ''' Dim afAroonOSC() As Single 
    ''' 
    ''' afClose() = .GetCloseArray(oChart, 0)
    ''' afAroonOSC() = AroonOscillator(afClose(), 14)
    ''' ]]>
    ''' </code>
    ''' </example>
    <COTLanguageFunctions()> _
    <CProperty("AROSC", "VTIndi100.CAroonOscillator", "Indicator", _
         "", "", "C", CProperty.enuLongsShorts.Both)> _
    Public Function AroonOscillator(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Dim sTrace As String = String.Empty

        Try

            Dim lIndex As Integer = 0
            Dim lData As Integer = afData.Length
            Dim afAroonUp() As Single
            Dim afAroonDown() As Single
            Dim afAroonOscillator() As Single

            ' Same call as in AroonDown and AroonUp; here the oscillator series is kept.
            If moIndicators.indAroonOscillator(lIndex, lData, afData, nPeriods, afAroonUp, afAroonDown, afAroonOscillator) Then
                If Not CleanData(afAroonOscillator) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ReDim afAroonOscillator(afData.Length - 1)
            End If

            Return afAroonOscillator

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
        End Try
    End Function
#End Region

#Region "BALANCE OF POWER"
    ''' <summary>Gets the balance of power indicator for the loaded symbol.
    ''' </summary>
    ''' <param name="nPeriods">Number of periods</param>
    ''' <remarks>
    ''' <para>[Category: One Tick]</para>
    ''' </remarks>
    ''' <example>
    ''' <code>
    ''' <![CDATA[
    ''' Dim afBalanceOfPower() As Single
    ''' 
    ''' afBalanceOfPower() = BalanceOfPower(14)
    ''' ]]>
    ''' </code>
    ''' </example>
    <CProperty("BOP", "VTIndi100.CBalanceOfPower", "Indicator", _
         "", "", "O,H,L,C", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function BalanceOfPower(ByVal nPeriods As Integer) As Single()
        Dim sTrace As String = String.Empty

        Try

            ' Open, high, low and close of the loaded symbol, in the order the array overload
            ' expects. A caught exception returns Nothing.
            Return BalanceOfPower(SymbolData.ArrOpen, SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, _
                                  nPeriods)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
        End Try
    End Function

    ''' <summary>Gets the balance of power indicator.
    ''' </summary>
    ''' <param name="afOpen">Array containing open values.</param>
    ''' <param name="afHigh">Array containing high values.</param>
    ''' <param name="afLow">Array containing low values.</param>
    ''' <param name="afClose">Array containing close values.</param>
    ''' <param name="nPeriods">Number of periods</param>
    ''' <remarks>
    ''' <para>[Category: One Tick]</para>
    ''' </remarks>
    ''' <example>    
    ''' <code>
    ''' <![CDATA[
    ''' Retrieving the indicator values for balance of power:
    ''' 
    ''' Dim afOpen() As Single
    ''' Dim afHigh() As Single
    ''' Dim afLow() As Single
    ''' Dim afClose() As Single
    ''' Dim afBalanceOfPower() As Single
    ''' 
    ''' afOpen() = .GetOpenArray(oChart, 0)
    ''' afHigh() = .GetHighArray(oChart, 0)
    ''' afLow() = .GetLowArray(oChart, 0)
    ''' afClose() = .GetCloseArray(oChart, 0)
    ''' afBalanceOfPower() = BalanceOfPower(afOpen(), afHigh(), afLow(), afClose(), 14)
    ''' ]]>
    ''' </code>
    ''' </example>
    <COTLanguageFunctions()> _
    <CProperty("BOP", "VTIndi100.CBalanceOfPower", "Indicator", _
     "", "", "O,H,L,C", CProperty.enuLongsShorts.Both)> _
    Public Function BalanceOfPower(ByVal afOpen() As Single, ByVal afHigh() As Single, ByVal afLow() As Single, _
                        ByVal afClose() As Single, ByVal nPeriods As Integer) As Single()
        Dim sTrace As String = String.Empty

        Try

            Dim lIndex As Integer = 0
            ' The length is taken from afOpen. The high, low and close arrays must be at least as
            ' long.
            Dim lData As Integer = afOpen.Length
            Dim afBalanceOfPower() As Single

            ' nPeriods is passed on unchecked. A value that makes the library return False takes
            ' the failure branch below.
            If moIndicators.indBalanceOfPower(lIndex, lData, afOpen, afHigh, afLow, afClose, nPeriods, afBalanceOfPower) Then
                If Not CleanData(afBalanceOfPower) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Same length as afOpen, so the failure result lines up bar for bar with the
                ' input.
                ReDim afBalanceOfPower(afOpen.Length - 1)
            End If

            Return afBalanceOfPower

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
        End Try
    End Function
#End Region

#Region "BEAR POWER INDICATOR"
    ''' <summary>Gets the bear power indicator for the loaded symbol.
    ''' </summary>
    ''' <param name="nPeriods">Number of periods</param>
    ''' <remarks>
    ''' <para>[Category: One Tick]</para>
    ''' </remarks>
    ''' <example>
    ''' <code>
    ''' <![CDATA[
    ''' Dim afBearPower() As Single
    ''' 
    ''' afBearPower() = BearPower(13)
    ''' ]]>
    ''' </code>
    ''' </example>
    <CProperty("BEAR", "VTIndi100.CBearPower", "Indicator", _
         "", "", "L,C", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function BearPower(ByVal nPeriods As Integer) As Single()
        Dim sTrace As String = String.Empty

        Try

            ' Low then close, matching the parameter order of the array overload. A caught
            ' exception returns Nothing.
            Return BearPower(SymbolData.ArrLow, SymbolData.ArrClose, nPeriods)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
        End Try
    End Function

    ''' <summary>Gets the bear power indicator.
    ''' </summary>
    ''' <param name="afLow">Array containing low values.</param>
    ''' <param name="afClose">Array containing close values.</param>
    ''' <param name="nPeriods">Number of periods</param>
    ''' <remarks>
    ''' <para>[Category: One Tick]</para>
    ''' </remarks>
    ''' <example>    
    ''' <code>
    ''' <![CDATA[
    ''' Retrieving the indicator values for a bear power:
    ''' 
    ''' Dim afLow() As Single
    ''' Dim afClose() As Single
    ''' Dim afBearPower() As Single
    ''' 
    ''' afLow() = .GetLowArray(oChart, 0)
    ''' afClose() = .GetCloseArray(oChart, 0)
    ''' afBearPower() = BearPower(afLow(), afClose(), 13)
    ''' ]]>
    ''' </code>
    ''' </example>
    <COTLanguageFunctions()> _
    <CProperty("BEAR", "VTIndi100.CBearPower", "Indicator", _
          "", "", "L,C", CProperty.enuLongsShorts.Both)> _
    Public Function BearPower(ByVal afLow() As Single, ByVal afClose() As Single, _
                                   ByVal nPeriods As Integer) As Single()
        Dim sTrace As String = String.Empty

        Try

            Dim lIndex As Integer = 0
            ' The length is taken from afLow. afClose must be at least as long.
            Dim lData As Integer = afLow.Length
            Dim afBearPower() As Single

            ' nPeriods is passed on unchecked. A value that makes the library return False takes
            ' the failure branch below.
            If moIndicators.indBearPower(lIndex, lData, afLow, afClose, nPeriods, afBearPower) Then
                If Not CleanData(afBearPower) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Same length as afLow. An empty input yields an empty array.
                ReDim afBearPower(afLow.Length - 1)
            End If

            Return afBearPower

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
        End Try
    End Function
#End Region

#Region "BETA VALUES BY STOCK"
    ''' <summary>Gets beta values by stock.
    ''' </summary>
    ''' <param name="nPeriods">Number of periods</param>
    ''' <param name="sRefSymbol">Reference Symbol.</param>
    ''' <remarks>
    ''' <para>[Category: One Tick]</para>
    ''' </remarks>
    ''' <example>    
    ''' <code>
    ''' <![CDATA[
    ''' Dim afBeta() As Single
    ''' 
    ''' afBeta = Beta(14, "AMEX.SPY")
    ''' ]]>
    ''' </code>
    ''' </example>
    <CProperty("BETA", "VTIndi100.CBeta", "Indicator", _
            "", "", "", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function Beta(ByVal nPeriods As Integer, _
        ByVal sRefSymbol As String) As Single()
        Dim sTrace As String = String.Empty

        Try

            ' Only the loaded symbol's closes are passed, and sRefSymbol is forwarded unchanged.
            ' Nothing here looks up the reference symbol; that happens in the overload called. A
            ' caught exception returns Nothing.
            Return Beta(SymbolData.ArrClose, nPeriods, sRefSymbol)

        Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)
        End Try
    End Function
#End Region

End Module
