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

End Class
