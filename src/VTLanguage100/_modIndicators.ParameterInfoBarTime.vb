' Produces per-bar time series for the indicator language. Each function reads the shared
' SymbolData date array and returns one Single per record, so the result lines up index for index
' with the bars. The calendar functions pull one component from each bar's Date. NumBarsSinceOpen
' instead uses trade-period objects from SymbolData to measure each bar's distance from the start
' of its trading day. Every function has the same filtered catch, and if that catch runs, the
' function ends without a Return and yields Nothing.
Imports System.Math
Imports DravoNo.modOTError
Partial Public Module _modIndicators

    ''' <summary>
    ''' The constructor sets only the name and type, so sValue stays Nothing and nValue stays 0
    ''' until they are assigned elsewhere.
    ''' </summary>
    Public Structure ParameterInfo
        Public nType As DravoNo.enuParamType
        Public sName As String
        Public sValue As String
        Public nValue As Single
        Public Sub New(ByVal sName As String, ByVal nType As DravoNo.enuParamType)
            Me.sName = sName
            Me.nType = nType
        End Sub
    End Structure


    <Editor.CProperty("BarDayOfMonth", "", "Time", "", "", "", Editor.CProperty.enuLongsShorts.Both)> <Editor.COTLanguageFunctions()> Function BarDayOfMonth() As Single()
        Dim sFailText As String = String.Empty
        Try

            Dim adateData() As Date = SymbolData.ArrDate
            ' The upper bound is NumRec - 1, so a NumRec of 0 gives an empty array, the loop is
            ' skipped, and an empty result is returned.
            Dim adDayOfMonth(SymbolData.NumRec - 1) As Single

            For i As Integer = 0 To SymbolData.NumRec - 1
                ' Day ranges from 1 to 31 and is widened to Single with no loss.
                adDayOfMonth(i) = adateData(i).Day
            Next

            Return (adDayOfMonth)


        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sFailText)
            ' This runs only when FilterNativeException returns True. Otherwise the exception is
            ' not caught here and propagates to the caller.
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFailText, False)
        End Try
    End Function

    <Editor.CProperty("BarDayOfWeek", "", "Time", "", "", "", Editor.CProperty.enuLongsShorts.Both)> <Editor.COTLanguageFunctions()> Function BarDayOfWeek() As Single()
        Dim sFailText As String = String.Empty
        Try

            Dim adateData() As Date = SymbolData.ArrDate
            Dim adDayOfWeek(SymbolData.NumRec - 1) As Single

            For i As Integer = 0 To SymbolData.NumRec - 1
                ' The DayOfWeek enum runs from Sunday = 0 to Saturday = 6, so a Monday bar yields
                ' 1.
                adDayOfWeek(i) = CInt(adateData(i).DayOfWeek)
            Next

            Return (adDayOfWeek)


        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sFailText)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFailText, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()> <Editor.CProperty("BarDayOfYear", "", "Time", "", "", "", Editor.CProperty.enuLongsShorts.Both)> Function BarDayOfYear() As Single()
        Dim sFailText As String = String.Empty
        Try

            Dim adateData() As Date = SymbolData.ArrDate
            Dim adDayOfYear(SymbolData.NumRec - 1) As Single

            For i As Integer = 0 To SymbolData.NumRec - 1
                ' DayOfYear runs from 1 to 366, and 366 occurs only on 31 December of a leap year.
                adDayOfYear(i) = adateData(i).DayOfYear
            Next

            Return (adDayOfYear)


        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sFailText)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFailText, False)
        End Try
    End Function

    <Editor.CProperty("BarHour", "", "Time", "", "", "", Editor.CProperty.enuLongsShorts.Both)> <Editor.COTLanguageFunctions()> Function BarHour() As Single()
        Dim sFailText As String = String.Empty
        Try

            Dim adateData() As Date = SymbolData.ArrDate
            Dim adHour(SymbolData.NumRec - 1) As Single

            For i As Integer = 0 To SymbolData.NumRec - 1
                ' Hour uses the 24-hour clock, 0 to 23, so a 2:30 PM bar yields 14.
                adHour(i) = adateData(i).Hour
            Next

            Return (adHour)


        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sFailText)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFailText, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()> <Editor.CProperty("BarMinute", "", "Time", "", "", "", Editor.CProperty.enuLongsShorts.Both)> Function BarMinute() As Single()
        Dim sFailText As String = String.Empty
        Try

            Dim adateData() As Date = SymbolData.ArrDate
            Dim adMinute(SymbolData.NumRec - 1) As Single

            For i As Integer = 0 To SymbolData.NumRec - 1
                ' Minute is 0 to 59 and ignores the hour, so 14:05 and 9:05 both yield 5.
                adMinute(i) = adateData(i).Minute
            Next

            Return (adMinute)


        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sFailText)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFailText, False)
        End Try
    End Function

    <Editor.COTLanguageFunctions()> <Editor.CProperty("NumBarsSinceOpen", "", "Time", "", "", "", Editor.CProperty.enuLongsShorts.Both)> Function NumBarsSinceOpen() As Single()
        Dim sFailText As String = String.Empty
        Try
            Dim adateData() As Date
            Dim adNumBarsSinceOpen() As Single
            Dim i As Integer
            Dim dTradeDate As Date
            Dim iStartRecord As Integer
            With SymbolData

                ' tp follows the chart's own periodicity and compression, while tpIntraday is a
                ' daily period with compression 1 that is used only to derive each bar's trade
                ' date.
                Dim tp As DravoNo.INSTradePeriodPC = .TradePeriod(.Periodicity, .Compression)
                Dim tpIntraday As DravoNo.INSTradePeriodPC = .TradePeriod(DravoNo.enuPeriodicity.DailyBars, 1)
                adateData = .ArrDate()
                ReDim adNumBarsSinceOpen(.NumRec - 1)


                For i = 0 To .NumRec - 1

                    dTradeDate = tpIntraday.MakeTradeDate(adateData(i))

                    ' dTradeDate serves as the search key here and as the TBO base in the fallback
                    ' branch.
                    iStartRecord = (.FindRecordByDate(dTradeDate))

                    ' If the trade date's record exists, the count is a plain index difference.
                    ' For example, if the day starts at record 40, bar 43 yields 3 and the opening
                    ' bar yields 0.
                    If iStartRecord >= 0 Then
                        adNumBarsSinceOpen(i) = i - iStartRecord
                    Else
                        ' A negative index means no loaded record matches the trade date. The
                        ' count then comes from the bar's TBO value minus the TBO that tp computes
                        ' for that date, so it does not need the opening record. The cast throws
                        ' if SymbolData is not a COTDPBase, which sends control to the catch.
                        adNumBarsSinceOpen(i) = CType(SymbolData, DravoNo.COTDPBase).TBO(i) - tp.ConvertDateToTBO(dTradeDate)
                    End If
                Next

            End With

            Return adNumBarsSinceOpen

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sFailText)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFailText, False)
        End Try
    End Function

End Module
