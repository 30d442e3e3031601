Imports System.Runtime.InteropServices
Imports DravoNo

''' <summary>
''' A price target: one point (Date1, Value1), drawn as a box of BOX_DIM pixels around it.
''' </summary>
<Guid(CDrawTargetClassID)> _
Public Class CDrawTarget
    Inherits CDrawBase

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Target"
        End Get
    End Property

    Public Overrides ReadOnly Property Type() As enuGraphType
        Get
            Return enuGraphType.enuGraphTypeTarget
        End Get
    End Property

    Protected Overrides Function Lines() As List(Of Tuple(Of Single, Single, Single, Single))
        Dim fBar As Single = BarProperty(enuOPProperties.Date1)
        Dim fLeft As Single = fBar - 1, fRight As Single = fBar + 1
        Dim fValue As Single = ValueProperty(enuOPProperties.Value1)
        Dim fHalf As Single = BOX_DIM * moPicture.OnePixelSizeY
        Return New List(Of Tuple(Of Single, Single, Single, Single)) From { _
            Segment(fLeft, fValue + fHalf, fRight, fValue + fHalf), _
            Segment(fRight, fValue + fHalf, fRight, fValue - fHalf), _
            Segment(fRight, fValue - fHalf, fLeft, fValue - fHalf), _
            Segment(fLeft, fValue - fHalf, fLeft, fValue + fHalf)}
    End Function

End Class
