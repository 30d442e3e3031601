Imports System.Runtime.InteropServices
Imports DravoNo

''' <summary>
''' A target range: the rectangle from (Date1, Value1) to (Date2, Value2).
''' </summary>
<Guid(CDrawRectangleClassID)> _
Public Class CDrawRectangle
    Inherits CDrawBase

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Rectangle"
        End Get
    End Property

    Public Overrides ReadOnly Property Type() As enuGraphType
        Get
            Return enuGraphType.enuGraphTypeRectangle
        End Get
    End Property

    Protected Overrides Function Lines() As List(Of Tuple(Of Single, Single, Single, Single))
        Dim fX1 As Single = BarProperty(enuOPProperties.Date1), fX2 As Single = BarProperty(enuOPProperties.Date2)
        Dim f1 As Single = ValueProperty(enuOPProperties.Value1), f2 As Single = ValueProperty(enuOPProperties.Value2)
        Return New List(Of Tuple(Of Single, Single, Single, Single)) From { _
            Segment(fX1, f1, fX2, f1), Segment(fX2, f1, fX2, f2), Segment(fX2, f2, fX1, f2), Segment(fX1, f2, fX1, f1)}
    End Function

    Protected Overrides Function TargetPoints() As Drawing.PointF()
        Return Points(BarProperty(enuOPProperties.Date1), ValueProperty(enuOPProperties.Value1), BarProperty(enuOPProperties.Date2), ValueProperty(enuOPProperties.Value2))
    End Function

    ''' <summary>
    ''' A range target as the option finder takes it: 3 by 3 points from (fTBO1, f1) to (fTBO2, f2),
    ''' point 3 * i + j at the i-th time and the j-th price (point 0 is the first corner, 8 the other).
    ''' </summary>
    Public Shared Function Points(ByVal fTBO1 As Single, ByVal f1 As Single, ByVal fTBO2 As Single, ByVal f2 As Single) As Drawing.PointF()
        Dim aPoints(8) As Drawing.PointF
        For i As Integer = 0 To 2
            For j As Integer = 0 To 2
                aPoints(3 * i + j) = New Drawing.PointF(fTBO1 + (fTBO2 - fTBO1) * i / 2, f1 + (f2 - f1) * j / 2)
            Next
        Next
        Return aPoints
    End Function

End Class
