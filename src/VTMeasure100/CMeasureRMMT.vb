' Computes a relative momentum measurement: the percentage change of the instrument's close over
' Periods bars, minus the same change for a market close series fetched through a data cache that
' is created lazily. Transform produces one record and, when asked, a second and earlier record
' into fGhostValue. TransformAll fills a whole array, and Plot then draws it. Periods is set
' through Parameter(0) and must be in place before any calculation, because every value looks
' Periods bars back.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.DateAndTime
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports DravoNo
Imports VTUtility100

<ComClass(CMeasureRMMT.ClassId, CMeasureRMMT.InterfaceId)> _
Public Class CMeasureRMMT
    Inherits CMeasurementBase
    'local variable(s) to hold property value(s)

    Private Periods As Integer

    Private moDataCache As CCustomDataCache

    Public Overrides ReadOnly Property PositiveThreshold() As Single
        Get

            Dim sNATIVESTACK As String = String.Empty

            Try

                PositiveThreshold = 0

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNATIVESTACK)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNATIVESTACK, False)
            End Try

        End Get
    End Property

    Public Overrides ReadOnly Property NegativeThreshold() As Single
        Get

            Dim sNATIVESTACK As String = String.Empty

            Try

                NegativeThreshold = 0

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNATIVESTACK)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNATIVESTACK, False)
            End Try

        End Get
    End Property

    Public Overrides Function Transform(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal lRec As Integer, ByVal bCalculateMaxValue As Boolean, ByVal dLastTick As Date, ByRef fValue As Single, ByRef fGhostValue As Single) As Boolean

        Dim sNATIVESTACK As String = String.Empty

        Try

            Dim arrSP500() As Single
            Dim fFullScale As Single
            Dim sSymbol As String
            Dim fGhostSingle As Single

            ' Rejecting lRec < Periods keeps lRec - Periods from going negative. In both rejected
            ' cases fValue and fGhostValue are left untouched.
            If (lRec >= oDP.NumRec) OrElse (lRec < Periods) Then
                Transform = False
                Exit Function
            End If

            fFullScale = GetFullScale(oDP.Period)

            If moDataCache Is Nothing Then moDataCache = New CCustomDataCache

            'get "market symbol" from the ini settings
            sSymbol = goGlobals.goIni.LoadData("Options", "MarketSymbol", "SPY")
            ' An ini entry that exists but is empty falls back to SPY, the same as a missing
            ' Options/MarketSymbol entry.
            If sSymbol.Length = 0 Then sSymbol = "SPY"

            ' The market series is read with oDP's record numbers, so it has to line up bar for
            ' bar with oDP and hold at least lRec + 1 entries.
            arrSP500 = moDataCache.GetData(oDP, sSymbol, oDP.Country, "", enuSymbolType.Market, CCustomDataCache.enuField.Close)

            ' Both base closes must be positive so that no division by zero occurs. Example: the
            ' instrument at 110 now against 100 Periods ago gives 1.10, and the market at 105
            ' against 100 gives 1.05, so fValue = 100 * (1.10 - 1.05) = 5. A negative value means
            ' the instrument lagged the market.
            If (arrSP500(lRec - Periods) > 0) And (oDP.Close(lRec - Periods) > 0) Then
                fValue = 100 * ((oDP.Close(lRec) / oDP.Close(lRec - Periods)) - (arrSP500(lRec) / arrSP500(lRec - Periods)))
            Else
                fValue = 0
            End If

            ' The same calculation runs Bars_Back records earlier and writes into fGhostValue. The
            ' nested call passes False, so it goes only one level deep. If that earlier record is
            ' out of range, the nested call returns False before assigning, and fGhostValue keeps
            ' whatever the caller passed.
            If bCalculateMaxValue Then
                fGhostSingle = 0
                Transform(oDP, oIndicators, lRec - Bars_Back, False, dLastTick, fGhostValue, fGhostSingle)
            Else
                fGhostValue = 0
            End If

            Transform = True

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNATIVESTACK)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNATIVESTACK, False)
        End Try

    End Function

    Public Overrides Function TransformAll(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByRef afValues() As Single) As Boolean

        Dim sNATIVESTACK As String = String.Empty

        Try

            Dim arrClose() As Single
            Dim arrSP500() As Single
            Dim fFullScale As Single
            Dim sSymbol As String

            Dim lRec As Integer

            If oDP.NumRec < Periods Then
                TransformAll = False
                Exit Function
            End If

            fFullScale = GetFullScale(oDP.Period)

            If moDataCache Is Nothing Then moDataCache = New CCustomDataCache

            arrClose = oDP.ArrClose()

            'get "market symbol" from the ini settings
            sSymbol = goGlobals.goIni.LoadData("Options", "MarketSymbol", "SPY")
            If sSymbol.Length = 0 Then sSymbol = "SPY"

            arrSP500 = moDataCache.GetData(oDP, sSymbol, oDP.Country, "", enuSymbolType.Market, CCustomDataCache.enuField.Close)

            ' ReDim without Preserve yields NumRec zeroed entries, so records 0 to Periods - 1,
            ' which have no bar Periods back, stay 0. With exactly Periods records the loop never
            ' runs, and True is returned with an all-zero array.
            ReDim afValues(oDP.NumRec - 1)

            For lRec = Periods To oDP.NumRec - 1
                If (arrSP500(lRec - Periods) > 0) And (arrClose(lRec - Periods) > 0) Then
                    afValues(lRec) = 100 * ((arrClose(lRec) / arrClose(lRec - Periods)) - (arrSP500(lRec) / arrSP500(lRec - Periods)))
                Else
                    afValues(lRec) = 0
                End If
            Next

            TransformAll = True

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNATIVESTACK)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNATIVESTACK, False)
        End Try

    End Function

    Public Overrides Sub Plot(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotExBase)

        Dim sNATIVESTACK As String = String.Empty

        Try

            Dim arrValues() As Single

            If TransformAll(oDP, oIndicators, arrValues) Then

                oPlot.PlotFullScaleAuto(arrValues, arrValues)
                ' Drawing starts at record Periods, which skips the zero-filled leading records.
                ' The same array is passed as the values and as the scale inputs, and the first
                ' line's color, style and width are used.
                oPlot.PlotFullIndicator(Periods, oDP.NumRec - 1, arrValues, ColorTranslator.ToWin32(LineColor(0)), LineStyle(0), LineWidth(0), arrValues, arrValues)

            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNATIVESTACK)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNATIVESTACK, False)
        End Try

    End Sub

    ''' <summary>
    ''' Time-based periods use their own periodicity and compression; other periods use their base
    ''' ones. Intraday gives 0.5. Quarter_Hour gives 0.5 below compression 5 and 2 from 5 up
    ''' (compression 3 gives 0.5, compression 15 gives 2). Every other periodicity gives 10.
    ''' </summary>
    Private Function GetFullScale(ByVal oPeriod As IPeriod) As Single

        Dim eType As enuPeriodicity
        Dim nComp As Short

        If oPeriod.TimeBased Then

            eType = oPeriod.Periodicity
            nComp = oPeriod.Compression

        Else

            eType = oPeriod.BasePeriodicity
            nComp = oPeriod.BaseCompression

        End If

        Select Case eType
            Case enuPeriodicity.Daily
                Return 10
            Case enuPeriodicity.Hourly
                Return 10
            Case enuPeriodicity.Minute
                Return 10
            Case enuPeriodicity.Monthly
                Return 10
            Case enuPeriodicity.Weekly
                Return 10
            Case enuPeriodicity.Intraday
                Return 0.5
            Case enuPeriodicity.Quarter_Hour
                If nComp < 5 Then
                    Return 0.5
                Else
                    Return 2
                End If
            Case Else
                Return 10
        End Select

    End Function

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            '*****
            'Returns the name displayed to the user
            '*****
            Dim sNATIVESTACK As String = String.Empty

            Try

                DisplayName = TL("Relative Momentum (M)")

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNATIVESTACK)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNATIVESTACK, False)
            End Try

        End Get
    End Property

    Public Overrides Property Parameter(ByVal nParameter As Short) As Single
        Get

            Dim sNATIVESTACK As String = String.Empty

            Try

                Select Case nParameter
                    Case 0
                        Parameter = Periods
                End Select

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNATIVESTACK)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNATIVESTACK, False)
            End Try

        End Get
        Set(ByVal fValue As Single)

            Select Case nParameter
                Case 0
                    ' Only index 0 is stored, and other indexes read back as 0. Assigning the
                    ' Single to the Integer field rounds halves to the even neighbor (14.5 becomes
                    ' 14, 15.5 becomes 16), and the base class receives that rounded value.
                    Periods = fValue
                    MyBase.Parameter(0) = CSng(Periods)
            End Select

        End Set
    End Property

    ''' <summary>
    ''' The ComClass attribute uses these GUIDs as the COM class and interface identifiers, so
    ''' changing them changes the identity that COM clients bind to.
    ''' </summary>
    Friend Const ClassId As String = "08605143-206B-484A-980C-21C961966C8F"
    Friend Const InterfaceId As String = "B2FA0B9E-35BD-4E74-8ED1-7BDD3DBDD040"

End Class
