Imports System.Runtime.InteropServices
Imports DravoNo

''' <summary>
''' A target outside a range: from Date1 to Date2, the levels Value1 to Value4 drawn across.
''' </summary>
<Guid(CDrawOutsideRangeClassID)> _
Public Class CDrawOutsideRange
    Inherits CDrawBase

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Outside Range"
        End Get
    End Property

    Public Overrides ReadOnly Property Type() As enuGraphType
        Get
            Return enuGraphType.enuGraphTypeOutsideRange
        End Get
    End Property

    Protected Overrides Function Lines() As List(Of Tuple(Of Single, Single, Single, Single))
        Dim fX1 As Single = BarProperty(enuOPProperties.Date1), fX2 As Single = BarProperty(enuOPProperties.Date2)
        Lines = New List(Of Tuple(Of Single, Single, Single, Single))
        For Each nLevel As enuOPProperties In {enuOPProperties.Value1, enuOPProperties.Value2, enuOPProperties.Value3, enuOPProperties.Value4}
            If GetProperties(nLevel) IsNot Nothing Then Lines.Add(Segment(fX1, ValueProperty(nLevel), fX2, ValueProperty(nLevel)))
        Next
    End Function

    Protected Overrides Function TargetPoints() As Drawing.PointF()
        Return Points(BarProperty(enuOPProperties.Date1), BarProperty(enuOPProperties.Date2), ValueProperty(enuOPProperties.Value1), _
                      ValueProperty(enuOPProperties.Value2), ValueProperty(enuOPProperties.Value3), ValueProperty(enuOPProperties.Value4))
    End Function

    ''' <summary>
    ''' A target outside a range as the option finder takes it: two bands, the upper from f1 (its far
    ''' level) to f2, the lower from f4 (its far level) to f3, each as 8 points over the time from
    ''' fTBO1 to fTBO2. Point j of a band lies at the start, the middle, the end and the middle of the
    ''' time for j Mod 4 = 0 to 3, on the far level for j = 0, 1, 6 and 7, on the near one for j = 2
    ''' to 5: point 0 is (fTBO1, f1), point 2 (fTBO2, f2), point 11 on f3 and point 15 on f4.
    ''' </summary>
    Public Shared Function Points(ByVal fTBO1 As Single, ByVal fTBO2 As Single, ByVal f1 As Single, ByVal f2 As Single, ByVal f3 As Single, ByVal f4 As Single) As Drawing.PointF()
        Dim aPoints(15) As Drawing.PointF
        Dim afTimes() As Single = {fTBO1, (fTBO1 + fTBO2) / 2, fTBO2, (fTBO1 + fTBO2) / 2}
        Dim afBands()() As Single = {New Single() {f1, f2}, New Single() {f4, f3}}
        For nBand As Integer = 0 To 1
            For j As Integer = 0 To 7
                Dim fLevel As Single = afBands(nBand)(If((j \ 2) Mod 2 = j \ 4, 0, 1))
                aPoints(8 * nBand + j) = New Drawing.PointF(afTimes(j Mod 4), fLevel)
            Next
        Next
        Return aPoints
    End Function

End Class
