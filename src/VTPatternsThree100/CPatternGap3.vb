Option Explicit On
Option Strict On

Imports DravoNo

''' <summary>
''' The gap: a bar that trades wholly above the previous bar's high (a gap up, long) or wholly below
''' its low (a gap down, short). Its power grows with the gap measured in the previous bar's ranges.
''' </summary>
<ComClass(CPatternGap3ClassId, CPatternGap3InterfaceId)> _
Public Class CPatternGap3
    Inherits CPatternBase

    Public Sub New()
        Name = "Gap"
    End Sub

    Public Overrides Function FindPatterns(ByVal oDP As CNSDPBase, ByVal nStartRec As Integer, ByVal nEndRec As Integer) As TypePatternResult()
        Dim colResults As New List(Of TypePatternResult)
        Dim tResult As TypePatternResult
        Dim fGap As Single
        Dim fRange As Single

        For nRec As Integer = Math.Max(1, nStartRec) To Math.Min(nEndRec, oDP.NumRec - 1)
            If oDP.Low(nRec) > oDP.High(nRec - 1) Then
                fGap = oDP.Low(nRec) - oDP.High(nRec - 1)
                tResult.tPattern.sPattern = "Gap Up"
                tResult.tPattern.sShortName = "GU"
                tResult.tPattern.nDirection = enuPatternDirection.enuLongCurrent
            ElseIf oDP.High(nRec) < oDP.Low(nRec - 1) Then
                fGap = oDP.Low(nRec - 1) - oDP.High(nRec)
                tResult.tPattern.sPattern = "Gap Down"
                tResult.tPattern.sShortName = "GD"
                tResult.tPattern.nDirection = enuPatternDirection.enuShortCurrent
            Else
                Continue For
            End If
            fRange = oDP.High(nRec - 1) - oDP.Low(nRec - 1)
            tResult.nRec = nRec
            tResult.tPattern.dDate = oDP.Date(nRec)
            tResult.tPattern.nStrength = CType(If(fRange <= 0, 5, Math.Min(5, 1 + CInt(Math.Floor(2 * fGap / fRange)))), enuPatternPower)
            colResults.Add(tResult)
        Next
        Return colResults.ToArray()
    End Function

End Class
