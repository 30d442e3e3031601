''' <summary>
''' Converts a point between a chart's user scale (bars across, values up) and its device scale,
''' which a TypeUserScale maps onto each other: tUserScale's rectangle onto tDevScale's.
''' </summary>
Public Class CScaling

    ''' <summary>With bToDevice (fX, fY) is a user point and (fOutX, fOutY) its device point; else the reverse.</summary>
    Public Shared Sub ConvertCoordinates(ByVal tScale As TypeUserScale, ByVal bToDevice As Boolean, ByVal fX As Single, ByVal fY As Single, ByRef fOutX As Single, ByRef fOutY As Single)
        Dim tFrom As tScale = If(bToDevice, tScale.tUserScale, tScale.tDevScale)
        Dim tTo As tScale = If(bToDevice, tScale.tDevScale, tScale.tUserScale)
        fOutX = tTo.fOriginX + (fX - tFrom.fOriginX) * tTo.fWidth / tFrom.fWidth
        fOutY = tTo.fOriginY + (fY - tFrom.fOriginY) * tTo.fHeight / tFrom.fHeight
    End Sub

End Class
