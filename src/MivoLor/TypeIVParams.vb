' Defines a value type holding eight Single figures: five implied-volatility values, their
' average, and a volume sum and an open-interest sum. The price type decides the record's shape.
' For enuOptionableStatsV2 all eight fields are read, written, counted and compared, while any
' other price type handles only the first six. FromBinary, ToBinary and Size must agree on field
' order and byte count, so a change to one needs the same change in the other two. Every method
' runs its body inside a filtered Try and logs what the filter accepts.
Option Strict On
Option Explicit On

Imports VTB = DravoNo.modVTBase
Imports VTS = DravoNo.modVTStrings
Imports VTDt = DravoNo.modVTDate


''' <summary>
''' Being a Structure, assigning or passing a TypeIVParams by value copies all eight fields, so
''' changing a copy leaves the original untouched.
''' </summary>
Public Structure TypeIVParams
    Implements IComparable

    ''' <summary>
    ''' The six IV fields are the base record and are present for every price type, in the order A,
    ''' B, C, D, E, Avg.
    ''' </summary>
    Public fIVA As Single
    Public fIVB As Single
    Public fIVC As Single
    Public fIVD As Single
    Public fIVE As Single
    Public fIVAvg As Single

    ''' <summary>
    ''' These two sums are persisted and used in IsEmpty and the rounded comparison only for
    ''' enuOptionableStatsV2, but the IComparable comparison and ToString always use them.
    ''' </summary>
    Public fVolSum As Single
    Public fOISum As Single

    ''' <summary>
    ''' For V2 the record counts as empty only when all eight fields are zero; for other types only
    ''' the six IV fields are checked, so nonzero sums with zero IVs still count as empty there.
    ''' </summary>
    Public Function IsEmpty(ByVal nPriceType As modNSDataStorage.enuPriceType) As Boolean
        Dim sErrInfo As String = String.Empty
        Try

            If nPriceType = modNSDataStorage.enuPriceType.enuOptionableStatsV2 Then
                Return (fIVA = 0 AndAlso fIVB = 0 AndAlso fIVC = 0 AndAlso fIVD = 0 AndAlso fIVE = 0 AndAlso fIVAvg = 0 AndAlso fVolSum = 0 AndAlso fOISum = 0)
            End If

            Return (fIVA = 0 AndAlso fIVB = 0 AndAlso fIVC = 0 AndAlso fIVD = 0 AndAlso fIVE = 0 AndAlso fIVAvg = 0)

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrInfo)
            ' When the filter accepts the exception, execution leaves the Catch without a Return,
            ' so the function yields its type's default (False here, 0 for the comparisons,
            ' Nothing for ToString).
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrInfo, False)
        End Try

    End Function


    ''' <summary>
    ''' Reads 4-byte Singles in exactly the order ToBinary writes them, 24 bytes for other price
    ''' types and 32 for V2.
    ''' </summary>
    Public Sub FromBinary(ByVal oBin As IO.BinaryReader, ByVal nPriceType As modNSDataStorage.enuPriceType)
        Dim sErrInfo As String = String.Empty
        Try

            fIVA = oBin.ReadSingle
            fIVB = oBin.ReadSingle
            fIVC = oBin.ReadSingle
            fIVD = oBin.ReadSingle
            fIVE = oBin.ReadSingle
            fIVAvg = oBin.ReadSingle


            ' For non-V2 types the sum fields are not reset, so they keep whatever values this
            ' instance already held before the call.
            If nPriceType = modNSDataStorage.enuPriceType.enuOptionableStatsV2 Then
                fVolSum = oBin.ReadSingle
                fOISum = oBin.ReadSingle
            End If

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Writes six Singles, then the two sums only for V2. Size must report the same count for
    ''' callers that step through fixed-length records.
    ''' </summary>
    Public Sub ToBinary(ByVal oBin As IO.BinaryWriter, ByVal nPriceType As modNSDataStorage.enuPriceType)
        Dim sErrInfo As String = String.Empty
        Try

            oBin.Write(fIVA)
            oBin.Write(fIVB)
            oBin.Write(fIVC)
            oBin.Write(fIVD)
            oBin.Write(fIVE)
            oBin.Write(fIVAvg)


            If nPriceType = modNSDataStorage.enuPriceType.enuOptionableStatsV2 Then
                oBin.Write(fVolSum)
                oBin.Write(fOISum)
            End If

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Len(New Single) is 4 in VB, so this returns 8*4 = 32 bytes for V2 and 6*4 = 24 bytes
    ''' otherwise.
    ''' </summary>
    Public Shared Function Size(ByVal nPriceType As modNSDataStorage.enuPriceType) As Integer
        Dim sErrInfo As String = String.Empty
        Try

            If nPriceType = modNSDataStorage.enuPriceType.enuOptionableStatsV2 Then
                Return 8 * Len(New Single) ' 8 Single Types
            End If

            Return 6 * Len(New Single) ' 6 Single Types

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrInfo, False)
        End Try
    End Function


    ''' <summary>
    ''' Compares field by field in declaration order after rounding both sides to nDecimals, and the
    ''' first unequal field decides. For example, with nDecimals = 2, fIVA values of 0.12345 and
    ''' 0.1249 both round to 0.12, so fIVB decides. Math.Round uses banker's rounding on the widened
    ''' Double and requires nDecimals from 0 to 15.
    ''' </summary>
    Public Function CompareTo(ByVal tParams As TypeIVParams, ByVal nPriceType As modNSDataStorage.enuPriceType, ByVal nDecimals As Integer) As Integer
        Dim sErrInfo As String = String.Empty
        Try

            Dim nRet As Integer

            nRet = (Math.Round(fIVA, nDecimals)).CompareTo(Math.Round(tParams.fIVA, nDecimals))
            If nRet <> 0 Then Return nRet

            nRet = (Math.Round(fIVB, nDecimals)).CompareTo(Math.Round(tParams.fIVB, nDecimals))
            If nRet <> 0 Then Return nRet

            nRet = (Math.Round(fIVC, nDecimals)).CompareTo(Math.Round(tParams.fIVC, nDecimals))
            If nRet <> 0 Then Return nRet

            nRet = (Math.Round(fIVD, nDecimals)).CompareTo(Math.Round(tParams.fIVD, nDecimals))
            If nRet <> 0 Then Return nRet

            nRet = (Math.Round(fIVE, nDecimals)).CompareTo(Math.Round(tParams.fIVE, nDecimals))
            If nRet <> 0 Then Return nRet

            nRet = (Math.Round(fIVAvg, nDecimals)).CompareTo(Math.Round(tParams.fIVAvg, nDecimals))
            If nRet <> 0 Then Return nRet

            ' The sums take part only for V2, so two non-V2 records that differ only in their sums
            ' compare equal.
            If nPriceType = modNSDataStorage.enuPriceType.enuOptionableStatsV2 Then
                nRet = (Math.Round(fVolSum, nDecimals)).CompareTo(Math.Round(tParams.fVolSum, nDecimals))
                If nRet <> 0 Then Return nRet

                nRet = (Math.Round(fOISum, nDecimals)).CompareTo(Math.Round(tParams.fOISum, nDecimals))
                If nRet <> 0 Then Return nRet
            End If

            Return 0 'If all is equal, then return 0.

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrInfo, False)
        End Try
    End Function


    ''' <summary>
    ''' The IComparable form uses no rounding and no price type. It always compares all eight
    ''' fields, sums included, in the same lexicographic order. Single.CompareTo orders NaN below
    ''' every number and treats two NaNs as equal.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        Dim sErrInfo As String = String.Empty
        Try

            Dim nRet As Integer
            Dim tParams As TypeIVParams
            ' obj must box a TypeIVParams. A boxed value of any other type makes CType throw
            ' InvalidCastException.
            tParams = CType(obj, TypeIVParams)

            nRet = fIVA.CompareTo(tParams.fIVA)
            If nRet <> 0 Then Return nRet

            nRet = fIVB.CompareTo(tParams.fIVB)
            If nRet <> 0 Then Return nRet

            nRet = fIVC.CompareTo(tParams.fIVC)
            If nRet <> 0 Then Return nRet

            nRet = fIVD.CompareTo(tParams.fIVD)
            If nRet <> 0 Then Return nRet

            nRet = fIVE.CompareTo(tParams.fIVE)
            If nRet <> 0 Then Return nRet

            nRet = fIVAvg.CompareTo(tParams.fIVAvg)
            If nRet <> 0 Then Return nRet

            nRet = fVolSum.CompareTo(tParams.fVolSum)
            If nRet <> 0 Then Return nRet

            nRet = fOISum.CompareTo(tParams.fOISum)
            If nRet <> 0 Then Return nRet

            Return 0 'If all is equal, then return 0.

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' All eight fields are printed in "G" general format whatever the price type, so the sums show
    ''' even for records that never read them.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sErrInfo As String = String.Empty
        Try
            Return String.Format("IVA={0},IVB={1},IVC={2},IVD={3},IVE={4},IVAvg={5},VolAvg={6},OIAvg={7}", _
                 Format$(fIVA, "G"), Format$(fIVB, "G"), Format$(fIVC, "G"), Format$(fIVD, "G"), Format$(fIVE, "G"), Format$(fIVAvg, "G"), Format$(fVolSum, "G"), Format$(fOISum, "G"))
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sErrInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrInfo, False)
        End Try
    End Function

End Structure
