' Compares Single and Double values within a tolerance and provides small numeric helpers: percent
' conversion, integer clamping, factorial, boolean-text checking and decimal-place counting. The
' comparers return -1, 0 or 1 as the sign of the first value minus the second. The price and
' mixed-type comparers forward to CompareSingles or CompareDoubles. GetDPPricePrecission combines
' NumDecimals over one bar's prices with a floor chosen from the last record's close. Each routine
' wraps its body in a Try whose Catch filter calls FilterNativeException to collect native
' details; when the filter accepts, LogError records the exception and it is not rethrown, so a
' function returns its type's default value.
Imports System.Runtime.InteropServices
Imports DravoNo.modOTError

Public Module modMathUtils
    ''' <summary>
    ''' The tolerance for ComparePrices and CompareSinglesPct. Two prices closer than 0.01 compare
    ''' equal, so 10.004 against 10.0 gives 0, while 10.02 against 10.0 gives 1.
    ''' </summary>
    Public Const PRICE_EPSILON As Single = 0.01
    ''' <summary>
    ''' Used by CompareDoubles whenever the precision passed is zero or negative, and by
    ''' CompareDoubles, CompareDoubleToSingle and CompareSingles when none is passed.
    ''' </summary>
    Public Const DEFAULT_DOUBLE_PRECISION As Double = 0.00001

    Public Function ComparePrices(ByVal fPrice1 As Single, _
                        ByVal fPrice2 As Single) As Integer
        Const sPROC As String = "ComparePrices"
        Dim sNativeException As String
        sNativeException = String.Empty
        Try
            ' Only the difference decides the result. For example, 4.98 against 5.0 differs by
            ' 0.02, which is not under 0.01, so the result is -1.
            ComparePrices = CompareSingles(fPrice1, fPrice2, PRICE_EPSILON)
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, False)
        End Try
    End Function

    Public Function CompareDoubleToSingle(ByVal dDouble As Double, _
                        ByVal fSingle As Single, _
                        Optional ByVal dPrecision As Double = DEFAULT_DOUBLE_PRECISION) As Integer
        Const sPROC As String = "CompareDoubleToSingle"
        Dim sNativeException As String
        sNativeException = String.Empty
        Try
            ' The Single widens to Double without change, so its binary rounding error stays. 0.1F
            ' becomes about 0.100000001490116, which is within the default 1E-5 of 0.1 and gives
            ' 0. A precision of zero or less falls back to the default inside CompareDoubles.
            CompareDoubleToSingle = CompareDoubles(dDouble, fSingle, dPrecision)
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, False)
        End Try
    End Function

    Public Function CompareSingleToDouble(ByVal fSingle As Single, _
                        ByVal dDouble As Double, _
                        ByVal dPrecision As Double) As Integer
        Const sPROC As String = "CompareSingleToDouble"
        Dim sNativeException As String
        sNativeException = String.Empty
        Try
            ' The precision here has no default and must be supplied. The sign follows fSingle
            ' minus dDouble, so swapping the arguments compared with CompareDoubleToSingle flips
            ' the result.
            CompareSingleToDouble = CompareDoubles(fSingle, dDouble, dPrecision)
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Unlike CompareDoubles, a precision of zero or less is used as given, so with such a
    ''' precision no pair compares equal.
    ''' </summary>
    Public Function CompareSingles(ByVal fValue1 As Single, _
                    ByVal fValue2 As Single, _
                    Optional ByVal fPrecission As Single = CSng(DEFAULT_DOUBLE_PRECISION)) As Integer
        Const sPROC As String = "CompareSingles"
        Dim sNativeException As String
        Dim fDiff As Single
        sNativeException = String.Empty
        Try
            fDiff = fValue1 - fValue2
            ' The test is strictly less than, so a difference exactly equal to the precision
            ' counts as unequal.
            If Math.Abs(fDiff) < fPrecission Then
                CompareSingles = 0
            ElseIf fDiff < 0 Then
                CompareSingles = -1
            Else
                CompareSingles = 1
            End If
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, False)
        End Try
    End Function

    Public Function CompareDoubles(ByVal dValue1 As Double, _
                    ByVal dValue2 As Double, _
                    Optional ByVal dPrecision As Double = DEFAULT_DOUBLE_PRECISION) As Integer
        Const sPROC As String = "CompareDoubles"
        Dim sNativeException As String
        Dim dDiff As Double
        sNativeException = String.Empty
        Try
            ' dPrecision is passed ByVal, so replacing it here does not affect the caller's value.
            If dPrecision <= 0@ Then dPrecision = DEFAULT_DOUBLE_PRECISION
            dDiff = dValue1 - dValue2
            ' A NaN on either side fails both tests and falls through to 1.
            If Math.Abs(dDiff) < dPrecision Then
                CompareDoubles = 0
            ElseIf dDiff < 0 Then
                CompareDoubles = -1
            Else
                CompareDoubles = 1
            End If
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, False)
        End Try
    End Function

    'NOTE: ASSUME DP IS SORTED ASCENDING (BACKWARD IN TIME)
    Public Function GetDPPricePrecission(ByVal oDP As DravoNo.CNSDPBase, _
                    ByVal nRec As Integer) As Integer
        Const sPROC As String = "GetDPPricePrecission"
        Dim sNativeException As String
        Dim fClose As Single
        Dim fMax As Single
        sNativeException = String.Empty
        Try
            ' For an index outside the data, 2 is returned without reading any prices.
            If nRec < 0 Or nRec >= oDP.NumRec Then
                GetDPPricePrecission = 2
                Exit Function
            End If
            ' The greatest number of decimal places among the open, high, low and close of the
            ' requested record.
            fMax = Math.Max(NumDecimals(oDP.Open(nRec)), Math.Max(NumDecimals(oDP.High(nRec)), Math.Max(NumDecimals(oDP.Low(nRec)), NumDecimals(oDP.Close(nRec)))))
            ' The floor comes from the close of the last record, not of record nRec.
            fClose = oDP.Close(oDP.NumRec - 1)
            ' For example, a last close of 1.35 with 2-decimal bar prices gives Max(4, 2) = 4. A
            ' close of 7.5 gives at least 3. A close of 125 with a bar price of 125.125 gives
            ' Max(2, 3) = 3.
            Select Case True
                Case fClose < 2
                    GetDPPricePrecission = Math.Max(4, fMax)
                Case fClose < 10
                    GetDPPricePrecission = Math.Max(3, fMax)
                Case Else
                    GetDPPricePrecission = Math.Max(2, fMax)
            End Select
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, False)
        End Try
    End Function

    Public Function MakePercent(ByVal fValue As Single) As Single
        Const sPROC As String = "MakePercent"
        Dim sNativeException As String
        sNativeException = String.Empty
        Try
            ' Turns a ratio into a percent change, so 1.25 gives 25 and 0.9 gives about -10.
            MakePercent = (fValue - 1) * 100
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, False)
        End Try
    End Function

    Public Function CompareSinglesPct(ByVal fValue1 As Single, _
                       ByVal fValue2 As Single, _
                       ByVal fMaxPct As Single) As Integer
        Const sPROC As String = "CompareSinglesPct"
        Dim sNativeException As String
        Dim fPctChg As Single
        sNativeException = String.Empty
        Try
            ' This is the fractional change from fValue1 to fValue2. A zero fValue1 makes the
            ' Single division infinite rather than throwing, so the sign decides the result.
            fPctChg = (fValue2 - fValue1) / fValue1
            ' fMaxPct is a fraction, and the 0.01 tolerance is added on top of it. For example,
            ' with a limit of 0.05, a move from 100 to 105.5 gives 0.055 and still returns 0, but
            ' a move to 107 gives 0.07 and returns 1.
            If CompareSingles(Math.Abs(fPctChg), fMaxPct, PRICE_EPSILON) <= 0 Then
                CompareSinglesPct = 0
            ElseIf fPctChg < 0 Then
                CompareSinglesPct = -1
            Else
                CompareSinglesPct = 1
            End If
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, False)
        End Try
    End Function

    Public Sub IntRangeCheck(ByRef val As Integer, ByVal min As Integer, ByVal max As Integer)
        Const sPROC As String = "IntRangeCheck"
        Dim sNativeException As String
        sNativeException = String.Empty
        Try
            ' The minimum is applied last, so if min exceeds max, val ends at min. For example,
            ' with min 10 and max 5, a val of 7 becomes 5 and then 10.
            If val > max Then val = max
            If val < min Then val = min
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, False)
        End Try
    End Sub

    Public Function Factorial(ByVal nBase As Integer) As Double
        Const sPROC As String = "Factorial"
        Dim sNativeException As String
        Dim i As Integer
        Dim dRet As Double
        sNativeException = String.Empty
        Try
            dRet = 1
            ' For nBase of 1, 0 or below, the loop does not run and 1 is returned. From 171
            ' upward, the Double product overflows to infinity instead of raising an error.
            For i = nBase To 2 Step -1
                dRet = dRet * i
            Next i
            Factorial = dRet
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, False)
        End Try
    End Function
    Public Function IsBool(ByVal sData As String) As Boolean
        Const sPROC As String = "IsBool"
        Dim sNativeException As String
        sNativeException = String.Empty
        Try
            ' Matches "True" or "False" in any letter case, but surrounding spaces make it fail.
            ' StrComp treats Nothing as an empty string, so Nothing gives False.
            IsBool = ((StrComp(Boolean.FalseString, sData, vbTextCompare) = 0) Or (StrComp(Boolean.TrueString, sData, vbTextCompare) = 0))
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, False)
        End Try
    End Function

    'ASCERTAINS NUM DECIMAL DIGITS.
    Public Function NumDecimals(ByVal fNumber As Double) As Integer
        Const sPROC As String = "NumDecimals"
        Dim sNativeException As String
        Dim i As Integer
        sNativeException = String.Empty
        Try
            ' Shifts one decimal place per pass until the value is whole within 1E-8, stopping at
            ' 8. For example, 1.25 becomes 12.5 and then 125, giving 2. Negatives work because the
            ' distance to the nearest whole number is the same on either side of zero. A value
            ' that is exactly a Single is first taken at its decimal form.
            If fNumber = CSng(fNumber) AndAlso Math.Abs(fNumber) < Decimal.MaxValue Then fNumber = CDbl(CDec(CSng(fNumber)))
            ' Values that never become whole, such as one third, stop at the cap and return 8.
            Do While i < 8 And Math.Abs(fNumber - Math.Round(fNumber)) > 0.00000001
                fNumber = fNumber * 10
                i = i + 1
            Loop
            NumDecimals = i
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, False)
        End Try
    End Function

End Module
