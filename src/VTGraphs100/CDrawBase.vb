Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports DravoNo

''' <summary>
''' What the drawing objects of the option finder (CDrawTarget, CDrawRectangle,
''' CDrawOutsideRange) share: the properties that their owner sets on them (the dates and values
''' of their corners, zone, line style; keyed by property number, enuOPProperties), the chart
''' zone they are drawn in (GraphScale), drawing their lines on the chart's picture, with
''' the dates placed by the chart's data (IOTDP), and being dragged there with the mouse.
''' </summary>
Public MustInherit Class CDrawBase
    Inherits CGraphBase

    ''' <summary>How near (in pixels) to one of its lines a click takes hold of the drawing.</summary>
    Private Const HIT_PIXELS As Single = 4

    Private mcolProperties As New Dictionary(Of Short, Object)
    Private mnGraphScale As Integer
    Private moTag As Object
    Private mbSelected As Boolean
    ''' <summary>While the drawing is dragged: the device point that the corners have been moved to so far.</summary>
    Private mbDragging As Boolean
    Private mfDragX As Single
    Private mfDragY As Single

    Protected moPicture As IOTPicture

    ''' <summary>The lines of the drawing in the chart's device scale, from one corner to the next.</summary>
    Protected MustOverride Function Lines() As List(Of Tuple(Of Single, Single, Single, Single))

    Public Overrides Sub Initialize(ByVal oPicture As IOTPicture, ByVal oGraphManager As IOTGraphManager, ByVal oDP As COTDPBase)
        moPicture = oPicture
        moDP = oDP
    End Sub

    Public Overrides Sub Terminate()
        moPicture = Nothing
        moDP = Nothing
        mbDragging = False
    End Sub

    ''' <summary>
    ''' The value last set under nPropID; Nothing for a property never set. The option finder's
    ''' target (enuTargetPoints, TargetArea) is the drawing's TargetPoints.
    ''' </summary>
    Public Overrides Function GetProperties(ByVal nPropID As Short) As Object
        Dim oValue As Object = Nothing
        If nPropID = enuIOTGraphProperty.enuTargetPoints OrElse nPropID = IOTGraph.enuGraphUtilityType.TargetArea Then
            If IsEmpty OrElse Not TypeOf moDP Is IOTDP Then Return Nothing
            Return TargetPoints()
        End If
        mcolProperties.TryGetValue(nPropID, oValue)
        Return oValue
    End Function

    ''' <summary>The target the drawing marks, as points (TBO of the chart's data, price); Nothing for a drawing that marks none.</summary>
    Protected Overridable Function TargetPoints() As Drawing.PointF()
        Return Nothing
    End Function

    Public Overrides Sub SetProperties(ByVal nPropID As Short, ByVal Value As Object)
        mcolProperties(nPropID) = Value
    End Sub

    Public Overrides Property GraphScale() As Integer
        Get
            Return mnGraphScale
        End Get
        Set(ByVal value As Integer)
            mnGraphScale = value
        End Set
    End Property

    Public Overrides Function GetTag() As Object
        Return moTag
    End Function

    Public Overrides Sub SetTag(ByVal oTag As Object)
        moTag = oTag
    End Sub

    Public Overrides Property Selected() As Boolean
        Get
            Return mbSelected
        End Get
        Set(ByVal value As Boolean)
            mbSelected = value
        End Set
    End Property

    ''' <summary>The properties set on the drawing, to be given back to SetSettings.</summary>
    Public Overrides Function GetSettings() As Byte()
        Using oStream As New MemoryStream
            Call New BinaryFormatter().Serialize(oStream, mcolProperties)
            Return oStream.ToArray
        End Using
    End Function

    Public Overrides Sub SetSettings(ByVal oSettings() As Byte)
        Using oStream As New MemoryStream(oSettings)
            mcolProperties = CType(New BinaryFormatter().Deserialize(oStream), Dictionary(Of Short, Object))
        End Using
    End Sub

    ''' <summary>True until the first corner (Date1) is set.</summary>
    Public Overrides ReadOnly Property IsEmpty() As Boolean
        Get
            Return Not mcolProperties.ContainsKey(enuOPProperties.Date1)
        End Get
    End Property

    ''' <summary>
    ''' Draws the lines of the drawing in the chart's device scale, in the selection colour while
    ''' selected. Nothing is drawn before the drawing has its picture and data, or while it is empty.
    ''' </summary>
    Public Overrides Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer)
        If Not CanDraw() Then Exit Sub

        Dim nColor As Integer = If(mbSelected, SELECTEDCOLOR, 0)
        moPicture.DrawScale = enuScaleTypes.enuScaleDevice
        If mcolProperties.ContainsKey(enuOPProperties.AllowChanged) Then
            moPicture.LineStyle = CType(mcolProperties(enuOPProperties.AllowChanged), enuLineStyle)
        End If
        For Each tLine As Tuple(Of Single, Single, Single, Single) In Lines()
            moPicture.Line(0, tLine.Item1, tLine.Item2, tLine.Item3, tLine.Item4, nColor)
        Next
    End Sub

    Private Function CanDraw() As Boolean
        Return moPicture IsNot Nothing AndAlso TypeOf moDP Is IOTDP AndAlso Not IsEmpty
    End Function

    ''' <summary>
    ''' A left click near one of the drawing's lines selects it and takes hold of it to be dragged;
    ''' a left click elsewhere unselects it. True when the drawing took the click.
    ''' </summary>
    Public Overrides Function MouseDown(ByVal nButton As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        If nButton <> enuMouseButtons.enuLeftButton OrElse Not CanDraw() Then Return False
        mbDragging = Lines().Any(Function(t) Distance(fX, fY, t) <= HIT_PIXELS * Math.Max(moPicture.OnePixelSizeX, moPicture.OnePixelSizeY))
        mbSelected = mbDragging
        mfDragX = fX
        mfDragY = fY
        Return mbDragging
    End Function

    ''' <summary>
    ''' While the drawing is held, moves its corners with the mouse: the dates by whole bars, the
    ''' values by the prices the mouse moved over. True while the drawing is held.
    ''' </summary>
    Public Overrides Function MouseMove(ByVal nButton As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        If Not mbDragging OrElse Not CanDraw() Then Return False
        Dim tScale As TypeUserScale = moPicture.UserScales(enuScaleTypes.enuScaleDevice)
        Dim fFromBar, fFromValue, fToBar, fToValue As Single
        CScaling.ConvertCoordinates(tScale, False, mfDragX, mfDragY, fFromBar, fFromValue)
        CScaling.ConvertCoordinates(tScale, False, fX, fY, fToBar, fToValue)
        Dim nBars As Integer = CInt(Math.Round(fToBar - fFromBar))
        Dim oDP As IOTDP = CType(moDP, IOTDP)
        For Each nDate As enuOPProperties In {enuOPProperties.Date1, enuOPProperties.Date2}
            If nBars <> 0 AndAlso mcolProperties.ContainsKey(nDate) Then
                mcolProperties(nDate) = oDP.ConvertTBOToDate(oDP.ConvertDateToTBO(CDate(mcolProperties(nDate)), oDP.Periodicity, oDP.Compression) + nBars, oDP.Periodicity, oDP.Compression)
            End If
        Next
        For Each nValue As enuOPProperties In {enuOPProperties.Value1, enuOPProperties.Value2, enuOPProperties.Value3, enuOPProperties.Value4}
            If mcolProperties.ContainsKey(nValue) Then mcolProperties(nValue) = ValueProperty(nValue) + (fToValue - fFromValue)
        Next
        ' The part of a bar not moved yet stays for the next move.
        CScaling.ConvertCoordinates(tScale, True, fFromBar + nBars, fToValue, mfDragX, mfDragY)
        Return True
    End Function

    ''' <summary>Lets go of a held drawing; True when it was held.</summary>
    Public Overrides Function MouseUp(ByVal nButton As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        MouseUp = mbDragging
        mbDragging = False
    End Function

    ''' <summary>The distance from (fX, fY) to the line tLine.</summary>
    Private Shared Function Distance(ByVal fX As Single, ByVal fY As Single, ByVal tLine As Tuple(Of Single, Single, Single, Single)) As Single
        Dim fDX As Single = tLine.Item3 - tLine.Item1, fDY As Single = tLine.Item4 - tLine.Item2
        Dim fT As Single = 0
        If fDX <> 0 OrElse fDY <> 0 Then fT = Math.Max(0, Math.Min(1, ((fX - tLine.Item1) * fDX + (fY - tLine.Item2) * fDY) / (fDX * fDX + fDY * fDY)))
        Return CSng(Math.Sqrt((fX - tLine.Item1 - fT * fDX) ^ 2 + (fY - tLine.Item2 - fT * fDY) ^ 2))
    End Function

    ''' <summary>The bar of the chart's data at the date set under nPropID.</summary>
    Protected Function BarProperty(ByVal nPropID As enuOPProperties) As Single
        Dim oDP As IOTDP = CType(moDP, IOTDP)
        Return ConvertDateToTBO(CDate(GetProperties(nPropID)), oDP, False, oDP.Periodicity, oDP.Compression)
    End Function

    Protected Function ValueProperty(ByVal nPropID As enuOPProperties) As Single
        Return CSng(GetProperties(nPropID))
    End Function

    ''' <summary>The line from (bar, value) (fX1, f1) to (fX2, f2), in the chart's device scale.</summary>
    Protected Function Segment(ByVal fX1 As Single, ByVal f1 As Single, ByVal fX2 As Single, ByVal f2 As Single) As Tuple(Of Single, Single, Single, Single)
        Dim oFrom As Drawing.PointF = ToDevice(fX1, f1), oTo As Drawing.PointF = ToDevice(fX2, f2)
        Return Tuple.Create(oFrom.X, oFrom.Y, oTo.X, oTo.Y)
    End Function

    ''' <summary>The point of the chart's device scale at (bar, value) (fBar, fValue).</summary>
    Protected Function ToDevice(ByVal fBar As Single, ByVal fValue As Single) As Drawing.PointF
        Dim fX, fY As Single
        CScaling.ConvertCoordinates(moPicture.UserScales(enuScaleTypes.enuScaleDevice), True, fBar, fValue, fX, fY)
        Return New Drawing.PointF(fX, fY)
    End Function

End Class
