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

End Class
