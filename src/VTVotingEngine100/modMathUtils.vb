' Provides tolerance-based comparisons of Single and Double values, a price-precision estimate for
' a data series, and small numeric and string helpers. ComparePrices and CompareSinglesPct
' delegate to CompareSingles. The two mixed-type comparers widen to Double and delegate to
' CompareDoubles. GetDPPricePrecission relies on NumDecimals. Every routine wraps its body in a
' Try whose Catch filter calls FilterNativeException. If the filter accepts the exception, it is
' logged with the native details appended, and the routine returns whatever its result held so
' far, normally 0 or False. If the filter rejects it, the exception propagates.
Option Strict Off
Option Explicit On

Imports DravoNo

Public Module modMathUtils

	''' <summary>
	''' Prices whose difference is strictly below 0.01 compare as equal. The Single literal 0.01 is
	''' not exact in binary, so differences right at the boundary can go either way.
	''' </summary>
	Public Const PRICE_EPSILON As Single = 0.01
	''' <summary>
	''' Only CompareDoubles uses this, as the fallback when it receives a precision of zero or less.
	''' </summary>
	Public Const DEFAULT_DOUBLE_PRECISION As Double = 0.00001

	''' <summary>
	''' Returns -1, 0 or 1 by the sign of fPrice1 minus fPrice2. For example, 10.004 against 10.0
	''' differs by 0.004, which is below 0.01, so the result is 0; 10.02 against 10.0 gives 1.
	''' </summary>
	Public Function ComparePrices(ByVal fPrice1 As Single, ByVal fPrice2 As Single) As Integer
		Dim sNatErr As String = vbNullString

		Try

			ComparePrices = CompareSingles(fPrice1, fPrice2, PRICE_EPSILON)


		Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNatErr)
			modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNatErr, False)
		End Try

	End Function

	''' <summary>
	''' The Single widens exactly but keeps its binary error. CSng(0.1) becomes 0.100000001490116 as
	''' a Double, so against the Double 0.1 with precision 1E-9 the result is 1, not 0.
	''' </summary>
	Public Function CompareDoubleToSingle(ByVal dDouble As Double, ByVal fSingle As Single, ByVal dPrecision As Double) As Integer
		Dim sNatErr As String = vbNullString

		Try

			CompareDoubleToSingle = CompareDoubles(dDouble, fSingle, dPrecision)

		Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNatErr)
			modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNatErr, False)
		End Try

	End Function

	''' <summary>
	''' Mirror of CompareDoubleToSingle, so the sign of the result describes the first argument
	''' relative to the second.
	''' </summary>
	Public Function CompareSingleToDouble(ByVal fSingle As Single, ByVal dDouble As Double, ByVal dPrecision As Double) As Integer
		Dim sNatErr As String = vbNullString

		Try

			CompareSingleToDouble = CompareDoubles(fSingle, dDouble, dPrecision)

		Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNatErr)
			modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNatErr, False)
		End Try

	End Function


	''' <summary>
	''' The test is strict "&lt;", so a difference exactly equal to the precision is not equal. A
	''' precision of zero or less is not replaced, so nothing counts as equal, and CompareSingles(5,
	''' 5, 0) returns 1. A NaN difference also falls through to 1.
	''' </summary>
	Public Function CompareSingles(ByVal fValue1 As Single, ByVal fValue2 As Single, ByVal fPrecission As Single) As Integer

		Dim sNatErr As String = vbNullString

		Try
			Dim fDiff As Single

			fDiff = fValue1 - fValue2
			If System.Math.Abs(fDiff) < fPrecission Then
				CompareSingles = 0
				Exit Function
			End If

			If fDiff < 0 Then
				CompareSingles = -1
			Else
				CompareSingles = 1
			End If
		Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNatErr)
			modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNatErr, False)
		End Try

	End Function

	Public Function CompareDoubles(ByVal dValue1 As Double, ByVal dValue2 As Double, ByVal dPrecision As Double) As Integer

		Dim sNatErr As String = vbNullString

		Try
			Dim dDiff As Double

			' The parameter is ByVal, so replacing a non-positive precision with the default does
			' not affect the caller's variable.
			If dPrecision <= 0 Then
				dPrecision = DEFAULT_DOUBLE_PRECISION
			End If

			dDiff = dValue1 - dValue2

			If System.Math.Abs(dDiff) < dPrecision Then
				CompareDoubles = 0
				Exit Function
			End If

			If dDiff < 0 Then
				CompareDoubles = -1
			Else
				CompareDoubles = 1
			End If

		Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNatErr)
			modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNatErr, False)
		End Try

	End Function


	''' <summary>
	''' Returns the larger of two values. The first is the most decimals among the Open, High, Low
	''' and Close of record nRec. The second is a level chosen from the series' last Close. With
	''' NumDecimals capped at 8, an in-range record yields a value from 2 to 8.
	''' </summary>
	Public Function GetDPPricePrecission(ByVal oDP As CNSDPBase, ByVal nRec As Integer) As Integer

		Dim sNatErr As String = vbNullString

		Try
			Dim nPrecission As Integer
			Dim nDPPrecission As Integer
			Dim fverage As Single

			If nRec < 0 Or nRec >= oDP.NumRec Then
				GetDPPricePrecission = 2
				Exit Function
			End If

			nPrecission = Math.Max(NumDecimals(oDP.Open(nRec)), Math.Max(NumDecimals(oDP.High(nRec)), Math.Max(NumDecimals(oDP.Low(nRec)), NumDecimals(oDP.Close(nRec)))))

			' Always reads the last record's Close, whatever nRec is.
			fverage = oDP.Close(oDP.NumRec - 1)
			' Select Case True takes the first case that holds, so the thresholds must stay in
			' ascending order. A last close of 1.35 gives 4, 7.5 gives 3 and 125 gives 2. A bar
			' quoted to 5 decimals lifts the result to 5.
			Select Case True
				Case fverage < 2
					nDPPrecission = 4
				Case fverage < 10
					nDPPrecission = 3
				Case Else
					nDPPrecission = 2
			End Select
			GetDPPricePrecission = Math.Max(nDPPrecission, nPrecission)

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNatErr)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNatErr, False)
		End Try

	End Function


	Public Function MakePercent(ByVal fValue As Single) As Single

		Dim sNatErr As String = vbNullString

		Try

			' Turns a ratio into a percent change: 1.05 gives about 5, and 0.9 gives about -10.
			MakePercent = (fValue - 1) * 100
		Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNatErr)
			modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNatErr, False)
		End Try

	End Function

	Public Function CompareSinglesPct(ByVal fValue1 As Single, ByVal fValue2 As Single, ByVal fMaxPct As Single) As Integer

		Dim sNatErr As String = vbNullString

		Try
			Dim fDiff As Single

			' The relative change from fValue1 to fValue2 is a fraction, so fMaxPct must be a
			' fraction too, e.g. 0.05 for five percent. A zero fValue1 gives an Infinity or NaN
			' Single rather than an exception.
			fDiff = (fValue2 - fValue1) / fValue1

			' The PRICE_EPSILON tolerance also applies to the fraction, so 100 to 105.5 (0.055
			' against 0.05, difference 0.005) still returns 0. 100 to 110 returns 1, and 100 to 90
			' returns -1.
			If CompareSingles(System.Math.Abs(fDiff), fMaxPct, PRICE_EPSILON) <= 0 Then
				CompareSinglesPct = 0
				Exit Function
			End If

			If fDiff < 0 Then
				CompareSinglesPct = -1
			Else
				CompareSinglesPct = 1
			End If

		Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNatErr)
			modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNatErr, False)
		End Try

	End Function

	Public Sub IntRangeCheck(ByRef val As Integer, ByVal min As Integer, ByVal max As Integer)
		Dim sNatErr As String = vbNullString

		Try

			' The max check runs first, so when min exceeds max the result is min. For val 5, min
			' 10 and max 3, the value becomes 3 and then 10.
			If val > max Then val = max
			If val < min Then val = min

		Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNatErr)
			modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNatErr, False)
		End Try

	End Sub

	Public Function Factorial(ByVal nBase As Integer) As Double
		Dim sNatErr As String = vbNullString

		Try
			Dim nCurFactor As Integer
			Dim dFactorial As Double

			dFactorial = 1
			' The loop counts down and never runs when nBase is 1 or less, so 0, 1 and negative
			' inputs return 1. The product is a Double, so 5 gives 120, and inputs above 170 give
			' positive Infinity instead of an exception.
			For nCurFactor = nBase To 2 Step -1
				dFactorial = dFactorial * nCurFactor
			Next nCurFactor

			Factorial = dFactorial

		Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNatErr)
			modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNatErr, False)
		End Try
	End Function

	Public Function IsBool(ByVal sData As String) As Boolean

		Dim sNatErr As String = vbNullString

		Try

			' Compares case-insensitively with "False" and "True", so "TRUE" passes but " true"
			' with padding does not. Or evaluates both comparisons.
			IsBool = StrComp(Boolean.FalseString, sData, CompareMethod.Text) = 0 Or StrComp(Boolean.TrueString, sData, CompareMethod.Text) = 0

		Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNatErr)
			modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNatErr, False)
		End Try
	End Function

	''' <summary>
	''' Multiplies by ten until no fraction remains, capped at 8. For example, 1.25 gives 2. A value
	''' that is exactly a Single is first taken at its decimal form.
	''' </summary>
	Public Function NumDecimals(ByVal fNumber As Double) As Integer

		Dim sNatErr As String = vbNullString

		Try
			Const MAX_PRECISSION As Integer = 8
			Dim nDecimals As Integer

			' Converting through Decimal keeps about seven significant digits. CSng(0.1), which is
			' 0.100000001490116 as a Double, becomes 0.1 and counts 1 decimal instead of 8. The
			' magnitude check keeps CDec from overflowing.
			If fNumber = CSng(fNumber) AndAlso Math.Abs(fNumber) < Decimal.MaxValue Then fNumber = CDbl(CDec(CSng(fNumber)))
			' The 1E-8 tolerance applies to the scaled value, so 2.5 becomes 25 after one step and
			' returns 1. Abs makes negative inputs count the same as positive ones.
			Do While nDecimals < MAX_PRECISSION And Math.Abs(fNumber - Math.Round(fNumber)) > 0.00000001
				fNumber = fNumber * 10
				nDecimals = nDecimals + 1
			Loop

			NumDecimals = nDecimals

		Catch exc As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNatErr)
			modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNatErr, False)
		End Try

	End Function

End Module
