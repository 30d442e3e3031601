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

    Protected Overrides Function Lines() As List(Of Tuple(Of Date, Single, Date, Single))
        Dim oDP As IOTDP = CType(moDP, IOTDP)
        Dim nTBO As Integer = oDP.ConvertDateToTBO(DateProperty(enuOPProperties.Date1), oDP.Periodicity, oDP.Compression)
        Dim dLeft As Date = oDP.ConvertTBOToDate(nTBO - 1, oDP.Periodicity, oDP.Compression)
        Dim dRight As Date = oDP.ConvertTBOToDate(nTBO + 1, oDP.Periodicity, oDP.Compression)
        Dim fValue As Single = ValueProperty(enuOPProperties.Value1)
        Dim fHalf As Single = BOX_DIM * moPicture.OnePixelSizeY
        Return New List(Of Tuple(Of Date, Single, Date, Single)) From { _
            Segment(dLeft, fValue + fHalf, dRight, fValue + fHalf), _
            Segment(dRight, fValue + fHalf, dRight, fValue - fHalf), _
            Segment(dRight, fValue - fHalf, dLeft, fValue - fHalf), _
            Segment(dLeft, fValue - fHalf, dLeft, fValue + fHalf)}
    End Function

End Class
