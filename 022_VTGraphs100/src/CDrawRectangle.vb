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

    Protected Overrides Function Lines() As List(Of Tuple(Of Date, Single, Date, Single))
        Dim d1 As Date = DateProperty(enuOPProperties.Date1), d2 As Date = DateProperty(enuOPProperties.Date2)
        Dim f1 As Single = ValueProperty(enuOPProperties.Value1), f2 As Single = ValueProperty(enuOPProperties.Value2)
        Return New List(Of Tuple(Of Date, Single, Date, Single)) From { _
            Segment(d1, f1, d2, f1), Segment(d2, f1, d2, f2), Segment(d2, f2, d1, f2), Segment(d1, f2, d1, f1)}
    End Function

End Class
