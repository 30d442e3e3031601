''' <summary>
''' Converts a point between a chart's user scale (bars across, prices up) and its device scale
''' (the picture's drawing units), as the chart's UserScales give them; a log scale maps prices by
''' their logarithm.
''' </summary>
Friend Class CScaling

    ''' <summary>bUserToDevice: (fX, fY) in user units to (fOutX, fOutY) in device units; else the other way.</summary>
    Friend Shared Sub ConvertCoordinates(ByVal tScale As TypeUserScale, ByVal bUserToDevice As Boolean, ByVal fX As Single, ByVal fY As Single, _
                                         ByRef fOutX As Single, ByRef fOutY As Single)
        Dim tFrom As tScale = If(bUserToDevice, tScale.tUserScale, tScale.tDevScale)
        Dim tTo As tScale = If(bUserToDevice, tScale.tDevScale, tScale.tUserScale)
        Dim bLog As Boolean = tScale.bLogScale AndAlso tScale.tUserScale.fOriginY > 0 AndAlso tScale.tUserScale.fOriginY + tScale.tUserScale.fHeight > 0

        fOutX = Map(fX, tFrom.fOriginX, tFrom.fWidth, tTo.fOriginX, tTo.fWidth)
        If bLog Then
            If bUserToDevice Then
                fOutY = Map(CSng(Math.Log(Math.Max(fY, Single.Epsilon))), CSng(Math.Log(tFrom.fOriginY)), CSng(Math.Log(tFrom.fOriginY + tFrom.fHeight) - Math.Log(tFrom.fOriginY)), tTo.fOriginY, tTo.fHeight)
            Else
                fOutY = CSng(Math.Exp(Map(fY, tFrom.fOriginY, tFrom.fHeight, CSng(Math.Log(tTo.fOriginY)), CSng(Math.Log(tTo.fOriginY + tTo.fHeight) - Math.Log(tTo.fOriginY)))))
            End If
        Else
            fOutY = Map(fY, tFrom.fOriginY, tFrom.fHeight, tTo.fOriginY, tTo.fHeight)
        End If
    End Sub

    Private Shared Function Map(ByVal fValue As Single, ByVal fFromOrigin As Single, ByVal fFromSize As Single, ByVal fToOrigin As Single, ByVal fToSize As Single) As Single
        If fFromSize = 0 Then Return fToOrigin
        Return fToOrigin + (fValue - fFromOrigin) * fToSize / fFromSize
    End Function

End Class
