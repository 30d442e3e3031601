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

    ''' <summary>
    ''' The box spans one bar to each side of Date1's bar, taken through the chart's bar scale,
    ''' while its height comes from the pixel size, so wider bar spacing widens the box but never
    ''' makes it taller.
    ''' </summary>
    Protected Overrides Function Lines() As List(Of Tuple(Of Single, Single, Single, Single))
        Dim fBar As Single = BarProperty(enuOPProperties.Date1)
        Dim fValue As Single = ValueProperty(enuOPProperties.Value1)
        Dim fLeft As Single = ToDevice(fBar - 1, fValue).X, fRight As Single = ToDevice(fBar + 1, fValue).X
        Dim fY As Single = ToDevice(fBar, fValue).Y
        ' Half the box height in device units: with OnePixelSizeY at 2, each pixel of BOX_DIM adds
        ' 2 units above and 2 below the target's price line.
        Dim fHalf As Single = BOX_DIM * moPicture.OnePixelSizeY
        ' Four edges, each starting where the previous one ends, so MouseDown's hit test can take
        ' hold of the box by any side.
        Return New List(Of Tuple(Of Single, Single, Single, Single)) From { _
            Tuple.Create(fLeft, fY + fHalf, fRight, fY + fHalf), _
            Tuple.Create(fRight, fY + fHalf, fRight, fY - fHalf), _
            Tuple.Create(fRight, fY - fHalf, fLeft, fY - fHalf), _
            Tuple.Create(fLeft, fY - fHalf, fLeft, fY + fHalf)}
    End Function

    ''' <summary>
    ''' Unlike Lines, this stays in bar and price terms rather than device units.
    ''' </summary>
    Protected Overrides Function TargetPoints() As Drawing.PointF()
        Return Points(BarProperty(enuOPProperties.Date1), ValueProperty(enuOPProperties.Value1))
    End Function

    ''' <summary>A point target as the option finder takes it: the one point (fTBO, fValue).</summary>
    Public Shared Function Points(ByVal fTBO As Single, ByVal fValue As Single) As Drawing.PointF()
        Return New Drawing.PointF() {New Drawing.PointF(fTBO, fValue)}
    End Function

End Class
