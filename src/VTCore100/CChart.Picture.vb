' STAND-IN: this file stands in for the program's chart renderer, which is not rebuilt. It draws a
' chart plainly with GDI+: the bars of the chart's data as OHLC bars, a price scale at the right,
' a date scale at the bottom and the symbol's name at the top, and it is the chart's IOTPicture,
' on which graphs and plots draw: the user scale (bars across, prices up) and the device scale it
' maps onto (the picture's pixels, across from the left and down from the top; the price zone's
' origin is its bottom-left corner and its height runs up, negative), drawing buffers
' that record drawing calls and replay them, lines, boxes, polygons and text.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports DravoNo

Partial Public Class CChart
    Implements IOTPicture

    ''' <summary>The price scale's width, the date scale's and the title's height, in pixels.</summary>
    Private Const PRICE_SCALE_WIDTH As Integer = 60
    Private Const DATE_SCALE_HEIGHT As Integer = 20
    Private Const TITLE_HEIGHT As Integer = 18
    ''' <summary>The pixels from one bar to the next, the empty bars right of the last, the room above and below the prices.</summary>
    Private Const BAR_SPACING As Integer = 6
    Private Const RIGHT_MARGIN_BARS As Integer = 2
    Private Const PRICE_MARGIN As Single = 0.05!

    Private Shared ReadOnly moBackColor As Color = Color.White
    Private Shared ReadOnly moUpColor As Color = Color.DarkGreen
    Private Shared ReadOnly moDownColor As Color = Color.Firebrick
    Private Shared ReadOnly moScaleColor As Color = Color.Black
    Private Shared ReadOnly moGridColor As Color = Color.Gainsboro

    Private msSize As Size
    Private mtScale As TypeUserScale
    Private mnStartRec As Integer
    Private mnEndRec As Integer = -1
    Private mnBarSpacing As Integer = BAR_SPACING
    Private mnChevronAreaWidth As Integer
    Private ReadOnly moFont As New Font(FontFamily.GenericSansSerif, 8.0!)

    ''' <summary>The surface that drawing calls draw on while the chart is painted.</summary>
    Private moGraphics As Graphics
    Private mnDrawScale As enuScaleTypes = enuScaleTypes.enuScaleDevice
    Private mnLineWidth As Integer = 1
    Private mnLineStyle As enuLineStyle = enuLineStyle.enuLineStyleSolid

    ''' <summary>A drawing buffer: the drawing calls made while it was enabled, replayed by DrawBuffer.</summary>
    Private Class CBuffer
        Public Owner As Object
        Public ZOrder As enuZOrder
        Public Name As String
        Public Offset As Integer
        Public ReadOnly Calls As New List(Of Action(Of Graphics))
    End Class

    Private ReadOnly mcolBuffers As New Dictionary(Of Integer, CBuffer)
    Private mnNextBuffer As Integer = 1
    ''' <summary>The enabled buffer that drawing calls go into; Nothing: they draw on the surface.</summary>
    Private moTarget As CBuffer
    Private ReadOnly mcolTextures As New List(Of Bitmap)

    ' ---- the layout and the chart itself ----

    ''' <summary>
    ''' Lays the chart out at the size oSize: the price zone left of the price scale and the
    ''' broker's chevron area, between the date scale and the title; the bars shown are the last
    ''' that fit (the one at RightDate on the right when it is set), and the prices shown run from
    ''' their lowest low to their highest high with a margin.
    ''' </summary>
    Private Sub Layout(ByVal oSize As Size)
        msSize = oSize
        Dim fWidth As Single = Math.Max(1, oSize.Width - PRICE_SCALE_WIDTH - mnChevronAreaWidth)
        Dim fHeight As Single = Math.Max(1, oSize.Height - DATE_SCALE_HEIGHT - TITLE_HEIGHT)
        mtScale.tDevScale.fOriginX = 0
        mtScale.tDevScale.fOriginY = oSize.Height - DATE_SCALE_HEIGHT
        mtScale.tDevScale.fWidth = fWidth
        mtScale.tDevScale.fHeight = -fHeight
        mtScale.bUsed = True
        mtScale.bUseThisScale = True
        mtScale.nChartZone = enuPCDChartZone.enuChartZonePricePlot

        mnEndRec = -1
        If moDP IsNot Nothing Then mnEndRec = If(mdRightDate = Date.MinValue, moDP.NumRec - 1, moDP.FindRecordByDate(mdRightDate))
        Dim nRightTBO As Integer = RIGHT_MARGIN_BARS
        If mnEndRec >= 0 Then nRightTBO = moDP.TBO(mnEndRec) + RIGHT_MARGIN_BARS
        mtScale.tUserScale.fWidth = fWidth / mnBarSpacing
        mtScale.tUserScale.fOriginX = nRightTBO - mtScale.tUserScale.fWidth
        mnStartRec = mnEndRec + 1
        Do While mnStartRec > 0 AndAlso moDP.TBO(mnStartRec - 1) >= mtScale.tUserScale.fOriginX
            mnStartRec -= 1
        Loop

        Dim fLow As Single = Single.MaxValue, fHigh As Single = Single.MinValue
        For nRec As Integer = mnStartRec To mnEndRec
            fLow = Math.Min(fLow, moDP.Low(nRec))
            fHigh = Math.Max(fHigh, moDP.High(nRec))
        Next
        If fLow > fHigh Then fLow = 0 : fHigh = 1
        If fLow = fHigh Then fLow -= 1 : fHigh += 1
        Dim fMargin As Single = (fHigh - fLow) * PRICE_MARGIN
        mtScale.tUserScale.fOriginY = fLow - fMargin
        mtScale.tUserScale.fHeight = fHigh - fLow + 2 * fMargin
    End Sub

    Private mdRightDate As Date = Date.MinValue

    ''' <summary>The bar shown at the right: the last bar at or before it; Date.MinValue shows the last bar.</summary>
    Public Property RightDate() As Date Implements INSChart.RightDate
        Get
            If moDP Is Nothing OrElse mnEndRec < 0 Then Return Date.MinValue
            Return moDP.Date(mnEndRec)
        End Get
        Set(ByVal value As Date)
            mdRightDate = value
            SetDirty("RightDate")
        End Set
    End Property

    ''' <summary>The device X of a bar's TBO, the pixel row of a device Y.</summary>
    Private Function DevX(ByVal fTBO As Single) As Single
        Return mtScale.tDevScale.fOriginX + (fTBO - mtScale.tUserScale.fOriginX) * mtScale.tDevScale.fWidth / mtScale.tUserScale.fWidth
    End Function

    Private Function Row(ByVal fDevY As Single) As Single
        Return fDevY
    End Function

    Private Sub BeginDraw(ByVal g As Graphics)
        moGraphics = g
        moTarget = Nothing
    End Sub

    Private Sub EndDraw()
        moGraphics = Nothing
        moTarget = Nothing
    End Sub

    ''' <summary>The background, the grid and the bars, the scales and the title.</summary>
    Private Sub DrawChart()
        Dim g As Graphics = moGraphics
        Dim tZone As tScale = mtScale.tDevScale
        Dim nRight As Integer = CInt(tZone.fOriginX + tZone.fWidth)
        Dim nTop As Integer = CInt(Row(tZone.fOriginY + tZone.fHeight)), nBottom As Integer = CInt(Row(tZone.fOriginY))
        g.Clear(moBackColor)
        g.SmoothingMode = SmoothingMode.None

        Using oGrid As New Pen(moGridColor), oScale As New Pen(moScaleColor), oText As New SolidBrush(moScaleColor)
            ' The price scale: about one level every 40 pixels, at round steps.
            Dim fStep As Single = RoundStep(mtScale.tUserScale.fHeight * 40 / Math.Max(1, Math.Abs(tZone.fHeight)))
            Dim fLevel As Single = CSng(Math.Ceiling(mtScale.tUserScale.fOriginY / fStep) * fStep)
            Do While fLevel <= mtScale.tUserScale.fOriginY + mtScale.tUserScale.fHeight
                Dim nRow As Integer = CInt(Row(YUserToDev(fLevel, enuScaleTypes.enuScaleDevice)))
                g.DrawLine(oGrid, 0, nRow, nRight, nRow)
                g.DrawLine(oScale, msSize.Width - PRICE_SCALE_WIDTH, nRow, msSize.Width - PRICE_SCALE_WIDTH + 4, nRow)
                g.DrawString(fLevel.ToString("0.####"), moFont, oText, msSize.Width - PRICE_SCALE_WIDTH + 6, nRow - 7)
                fLevel += fStep
            Loop

            ' The date scale: a date about every 80 pixels.
            If moDP IsNot Nothing Then
                Dim nEvery As Integer = Math.Max(1, 80 \ mnBarSpacing)
                For nRec As Integer = mnEndRec To mnStartRec Step -nEvery
                    Dim nX As Integer = CInt(DevX(moDP.TBO(nRec)))
                    g.DrawLine(oGrid, nX, nTop, nX, nBottom)
                    g.DrawLine(oScale, nX, nBottom, nX, nBottom + 4)
                    g.DrawString(DateText(moDP.Date(nRec)), moFont, oText, nX - 20, nBottom + 5)
                Next

                ' The bars: high to low, the open to the left, the close to the right.
                For nRec As Integer = mnStartRec To mnEndRec
                    Dim nX As Integer = CInt(DevX(moDP.TBO(nRec)))
                    Using oBar As New Pen(If(moDP.Close(nRec) >= moDP.Open(nRec), moUpColor, moDownColor))
                        g.DrawLine(oBar, nX, PriceRow(moDP.High(nRec)), nX, PriceRow(moDP.Low(nRec)))
                        g.DrawLine(oBar, nX - 2, PriceRow(moDP.Open(nRec)), nX, PriceRow(moDP.Open(nRec)))
                        g.DrawLine(oBar, nX, PriceRow(moDP.Close(nRec)), nX + 2, PriceRow(moDP.Close(nRec)))
                    End Using
                Next
            End If

            g.DrawRectangle(oScale, 0, nTop, nRight, nBottom - nTop)
            g.DrawLine(oScale, msSize.Width - PRICE_SCALE_WIDTH, nTop, msSize.Width - PRICE_SCALE_WIDTH, nBottom)
            Dim sTitle As String = Caption()
            If moDP IsNot Nothing AndAlso mnEndRec >= 0 Then
                sTitle &= String.Format("  {0}  O {1}  H {2}  L {3}  C {4}", DateText(moDP.Date(mnEndRec)), moDP.Open(mnEndRec), moDP.High(mnEndRec), moDP.Low(mnEndRec), moDP.Close(mnEndRec))
            End If
            g.DrawString(sTitle, moFont, oText, 2, 2)
        End Using
    End Sub

    ''' <summary>The pixel row of a price.</summary>
    Private Function PriceRow(ByVal fPrice As Single) As Integer
        Return CInt(Math.Round(Row(YUserToDev(fPrice, enuScaleTypes.enuScaleDevice))))
    End Function

    ''' <summary>1, 2 or 5 times a power of ten, the least at or above fStep.</summary>
    Private Shared Function RoundStep(ByVal fStep As Single) As Single
        Dim fPower As Double = Math.Pow(10, Math.Floor(Math.Log10(Math.Max(fStep, 0.000001))))
        For Each nFactor As Integer In {1, 2, 5, 10}
            If nFactor * fPower >= fStep Then Return CSng(nFactor * fPower)
        Next
        Return CSng(10 * fPower)
    End Function

    Private Function DateText(ByVal dDate As Date) As String
        Select Case Periodicity
            Case enuPeriodicity.enuPeriodTicks, enuPeriodicity.enuPeriodMinutes
                Return dDate.ToString("MM/dd HH:mm")
            Case enuPeriodicity.enuPeriodMonthly, enuPeriodicity.enuPeriodQuarterly, enuPeriodicity.enuPeriodYearly
                Return dDate.ToString("yyyy/MM")
            Case Else
                Return dDate.ToString("yy/MM/dd")
        End Select
    End Function

    ' ---- IOTPicture: scales ----

    ''' <summary>
    ''' The price zone's scale; both scale types map prices the same way (EvenPixels rounds to whole
    ''' pixels). Across, the EvenPixels scale's device origin is the column of trade plan markers
    ''' beside the price scale, right of the price zone, where the markers are laid out.
    ''' </summary>
    Public ReadOnly Property UserScales(ByVal nScale As enuScaleTypes) As TypeUserScale Implements IOTPicture.UserScales
        Get
            If nScale <> enuScaleTypes.enuScaleEvenPixels Then Return mtScale
            Dim tScale As TypeUserScale = mtScale
            tScale.tDevScale.fOriginX = mtScale.tDevScale.fOriginX + mtScale.tDevScale.fWidth
            Return tScale
        End Get
    End Property

    ''' <summary>The scale that the drawing calls' device coordinates are in: EvenPixels rounds them to whole pixels.</summary>
    Public Property DrawScale() As enuScaleTypes Implements IOTPicture.DrawScale
        Get
            Return mnDrawScale
        End Get
        Set(ByVal value As enuScaleTypes)
            mnDrawScale = value
        End Set
    End Property

    Public Sub GetScaleInfo(ByVal nScale As enuScaleTypes, ByVal bUser As Boolean, ByRef fOriginX As Single, ByRef fOriginY As Single, ByRef fWidth As Single, ByRef fHeight As Single) Implements IOTPicture.GetScaleInfo
        Dim tScale As tScale = If(bUser, mtScale.tUserScale, mtScale.tDevScale)
        fOriginX = tScale.fOriginX
        fOriginY = tScale.fOriginY
        fWidth = tScale.fWidth
        fHeight = tScale.fHeight
    End Sub

    Public Function YUserToDev(ByVal fY As Single, ByVal nScale As enuScaleTypes) As Single Implements IOTPicture.YUserToDev
        Dim fX As Single, fDev As Single
        CScaling.ConvertCoordinates(mtScale, True, mtScale.tUserScale.fOriginX, fY, fX, fDev)
        Return If(nScale = enuScaleTypes.enuScaleEvenPixels, CSng(Math.Round(fDev)), fDev)
    End Function

    Public Function YDevToUser(ByVal fY As Single, ByVal nScale As enuScaleTypes) As Single Implements IOTPicture.YDevToUser
        Dim fX As Single, fUser As Single
        If nScale = enuScaleTypes.enuScaleEvenPixels Then fY = CSng(Math.Round(fY))
        CScaling.ConvertCoordinates(mtScale, False, mtScale.tDevScale.fOriginX, fY, fX, fUser)
        Return fUser
    End Function

    ''' <summary>A device point to the screen's (bToScreen), or a screen point to the device's.</summary>
    Public Sub ScaleScreenCoordinates(ByVal bToScreen As Boolean, ByVal fX As Single, ByVal fY As Single, ByRef fScreenX As Single, ByRef fScreenY As Single) Implements IOTPicture.ScaleScreenCoordinates
        Dim oPoint As Point
        If bToScreen Then
            oPoint = New Point(CInt(fX), CInt(Row(fY)))
            If moWindow IsNot Nothing Then oPoint = moWindow.PointToScreen(oPoint)
            fScreenX = oPoint.X
            fScreenY = oPoint.Y
        Else
            oPoint = New Point(CInt(fX), CInt(fY))
            If moWindow IsNot Nothing Then oPoint = moWindow.PointToClient(oPoint)
            fScreenX = oPoint.X
            fScreenY = Row(oPoint.Y)
        End If
    End Sub

    ''' <summary>True when the point (a user point with bUser, else a device point) lies in the price zone.</summary>
    Public Function WithinArea(ByVal nScale As enuScaleTypes, ByVal fX As Single, ByVal fY As Single, ByVal bUser As Boolean) As Boolean Implements IOTPicture.WithinArea
        If bUser Then CScaling.ConvertCoordinates(mtScale, True, fX, fY, fX, fY)
        With mtScale.tDevScale
            Return fX >= .fOriginX AndAlso fX <= .fOriginX + .fWidth AndAlso fY >= Math.Min(.fOriginY, .fOriginY + .fHeight) AndAlso fY <= Math.Max(.fOriginY, .fOriginY + .fHeight)
        End With
    End Function

    Public ReadOnly Property OnePixelSizeX() As Single Implements IOTPicture.OnePixelSizeX
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property OnePixelSizeY() As Single Implements IOTPicture.OnePixelSizeY
        Get
            Return 1
        End Get
    End Property

    ''' <summary>The TBO at the price zone's right edge.</summary>
    Public ReadOnly Property RightTBO() As Integer Implements IOTPicture.RightTBO
        Get
            Return CInt(Math.Floor(mtScale.tUserScale.fOriginX + mtScale.tUserScale.fWidth))
        End Get
    End Property

    Public ReadOnly Property BackColor() As Integer Implements IOTPicture.BackColor
        Get
            Return ColorTranslator.ToOle(moBackColor)
        End Get
    End Property

    Public ReadOnly Property PriceScalePosition() As enuPriceScalePosition Implements IOTPicture.PriceScalePosition
        Get
            Return enuPriceScalePosition.enuPriceScaleRight
        End Get
    End Property

    ' ---- IOTPicture: buffers ----

    Public Function CreateBuffer(ByVal oOwner As Object, ByVal nZOrder As enuZOrder, ByVal sName As String) As Integer Implements IOTPicture.CreateBuffer
        CreateBuffer = mnNextBuffer
        mnNextBuffer += 1
        mcolBuffers.Add(CreateBuffer, New CBuffer With {.Owner = oOwner, .ZOrder = nZOrder, .Name = sName})
    End Function

    ''' <summary>While a buffer is enabled the drawing calls go into it (drawn nOffset pixels to the right when replayed).</summary>
    Public Sub EnableBuffer(ByVal nBuffer As Integer, ByVal bEnable As Boolean, ByVal nOffset As Integer) Implements IOTPicture.EnableBuffer
        Dim oBuffer As CBuffer = Nothing
        If Not mcolBuffers.TryGetValue(nBuffer, oBuffer) Then Return
        oBuffer.Offset = nOffset
        If bEnable Then
            moTarget = oBuffer
        ElseIf moTarget Is oBuffer Then
            moTarget = Nothing
        End If
    End Sub

    Public Sub ClearBuffer(ByVal nBuffer As Integer) Implements IOTPicture.ClearBuffer
        Dim oBuffer As CBuffer = Nothing
        If mcolBuffers.TryGetValue(nBuffer, oBuffer) Then oBuffer.Calls.Clear()
    End Sub

    ''' <summary>Replays the buffer's drawing on the chart being painted.</summary>
    Public Sub DrawBuffer(ByVal nBuffer As Integer) Implements IOTPicture.DrawBuffer
        Dim oBuffer As CBuffer = Nothing
        If moGraphics Is Nothing OrElse Not mcolBuffers.TryGetValue(nBuffer, oBuffer) Then Return
        Dim oState As GraphicsState = moGraphics.Save()
        moGraphics.TranslateTransform(oBuffer.Offset, 0)
        For Each oCall As Action(Of Graphics) In oBuffer.Calls
            oCall(moGraphics)
        Next
        moGraphics.Restore(oState)
    End Sub

    Public Sub DestroyBuffer(ByVal nBuffer As Integer) Implements IOTPicture.DestroyBuffer
        Dim oBuffer As CBuffer = Nothing
        If Not mcolBuffers.TryGetValue(nBuffer, oBuffer) Then Return
        If moTarget Is oBuffer Then moTarget = Nothing
        mcolBuffers.Remove(nBuffer)
    End Sub

    ''' <summary>A drawing call: into the enabled buffer, else on the chart being painted.</summary>
    Private Sub Draw(ByVal oCall As Action(Of Graphics))
        If moTarget IsNot Nothing Then
            moTarget.Calls.Add(oCall)
        ElseIf moGraphics IsNot Nothing Then
            oCall(moGraphics)
        End If
    End Sub

    ' ---- IOTPicture: drawing, in device coordinates ----

    Public Property LineWidth() As Integer Implements IOTPicture.LineWidth
        Get
            Return mnLineWidth
        End Get
        Set(ByVal value As Integer)
            mnLineWidth = value
        End Set
    End Property

    Public Property LineStyle() As enuLineStyle Implements IOTPicture.LineStyle
        Get
            Return mnLineStyle
        End Get
        Set(ByVal value As enuLineStyle)
            mnLineStyle = value
        End Set
    End Property

    ''' <summary>A Win32/OLE colour number as a colour (the top byte is left out).</summary>
    Private Shared Function ToColor(ByVal nColor As Integer) As Color
        Return ColorTranslator.FromOle(nColor And &HFFFFFF)
    End Function

    ''' <summary>The pixel point of a device point, rounded to whole pixels in the EvenPixels scale.</summary>
    Private Function ToPixel(ByVal fX As Single, ByVal fY As Single) As PointF
        If mnDrawScale = enuScaleTypes.enuScaleEvenPixels Then
            fX = CSng(Math.Round(fX))
            fY = CSng(Math.Round(fY))
        End If
        Return New PointF(fX, Row(fY))
    End Function

    Private Function NewPen(ByVal nColor As Integer) As Pen
        NewPen = New Pen(ToColor(nColor), Math.Max(1, mnLineWidth))
        Select Case mnLineStyle
            Case enuLineStyle.enuLineStyleDash : NewPen.DashStyle = DashStyle.Dash
            Case enuLineStyle.enuLineStyleDot : NewPen.DashStyle = DashStyle.Dot
            Case enuLineStyle.enuLineStyleDashDot : NewPen.DashStyle = DashStyle.DashDot
            Case enuLineStyle.enuLineStyleDashDotDot : NewPen.DashStyle = DashStyle.DashDotDot
        End Select
    End Function

    ''' <summary>
    ''' A line from (fX1, fY1) to (fX2, fY2) in the current line width and style; with
    ''' genuLineRaised a box filled with the colour and a raised edge, with genuLineInset the
    ''' box's sunken edge in the colour.
    ''' </summary>
    Public Sub Line(ByVal nScale As Integer, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal nColor As Integer) Implements IOTPicture.Line
        Dim oFrom As PointF = ToPixel(fX1, fY1), oTo As PointF = ToPixel(fX2, fY2)
        Dim oBox As New RectangleF(Math.Min(oFrom.X, oTo.X), Math.Min(oFrom.Y, oTo.Y), Math.Abs(oTo.X - oFrom.X), Math.Abs(oTo.Y - oFrom.Y))
        Dim oPen As Pen = NewPen(nColor)
        Select Case nScale
            Case enuLineStyle.genuLineRaised
                Draw(Sub(g)
                         Using oFill As New SolidBrush(ToColor(nColor))
                             g.FillRectangle(oFill, oBox)
                         End Using
                         ControlPaint.DrawBorder3D(g, Rectangle.Round(oBox), Border3DStyle.Raised)
                     End Sub)
            Case enuLineStyle.genuLineInset
                Draw(Sub(g) g.DrawRectangle(oPen, oBox.X, oBox.Y, oBox.Width, oBox.Height))
            Case Else
                Draw(Sub(g) g.DrawLine(oPen, oFrom, oTo))
        End Select
    End Sub

    Public Sub Triangle(ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal fX3 As Single, ByVal fY3 As Single, ByVal nBorderColor As Integer, ByVal nFillColor As Integer) Implements IOTPicture.Triangle
        Polygon({fX1, fX2, fX3}, {fY1, fY2, fY3}, 3, nBorderColor, nFillColor)
    End Sub

    Public Sub Polygon(ByVal afX() As Single, ByVal afY() As Single, ByVal nNumPoints As Integer, ByVal nBorderColor As Integer, ByVal nFillColor As Integer) Implements IOTPicture.Polygon
        Dim aoPoints(nNumPoints - 1) As PointF
        For i As Integer = 0 To nNumPoints - 1
            aoPoints(i) = ToPixel(afX(i), afY(i))
        Next
        Dim oPen As Pen = NewPen(nBorderColor)
        Draw(Sub(g)
                 Using oFill As New SolidBrush(ToColor(nFillColor))
                     g.FillPolygon(oFill, aoPoints)
                 End Using
                 g.DrawPolygon(oPen, aoPoints)
             End Sub)
    End Sub

    ''' <summary>A line through the points, which may run on into the margins beside the price zone.</summary>
    Public Sub PolyLineIntoMargin(ByVal afY() As Single, ByVal afX() As Single, ByVal nNumPoints As Integer, ByVal nColor As Integer) Implements IOTPicture.PolyLineIntoMargin
        If nNumPoints < 2 Then Return
        Dim aoPoints(nNumPoints - 1) As PointF
        For i As Integer = 0 To nNumPoints - 1
            aoPoints(i) = ToPixel(afX(i), afY(i))
        Next
        Dim oPen As Pen = NewPen(nColor)
        Draw(Sub(g) g.DrawLines(oPen, aoPoints))
    End Sub

    ''' <summary>A font object of the callers as a GDI+ font: a Font, or one with the properties of the host's font objects.</summary>
    Private Function ToFont(ByVal oFont As Object) As Font
        If TypeOf oFont Is Font Then Return CType(oFont, Font)
        If oFont Is Nothing Then Return moFont
        Return CType(oFont, CChartFont).Font
    End Function

    Private Shared Function NewFormat(ByVal nFormat As enuTextFormat) As StringFormat
        NewFormat = New StringFormat
        If (nFormat And enuTextFormat.enuTextFormatHCenter) <> 0 Then
            NewFormat.Alignment = StringAlignment.Center
        ElseIf (nFormat And enuTextFormat.enuTextFormatRightTop) <> 0 Then
            NewFormat.Alignment = StringAlignment.Far
        End If
        If (nFormat And enuTextFormat.enuTextFormatVCenter) <> 0 Then
            NewFormat.LineAlignment = StringAlignment.Center
        ElseIf (nFormat And enuTextFormat.enuTextFormatLeftBottom) <> 0 Then
            NewFormat.LineAlignment = StringAlignment.Far
        End If
    End Function

    ''' <summary>Text in the box from (fX, fY) to (fX + fWidth, fY + fHeight), placed in it as nFormat says.</summary>
    Public Sub Text(ByVal sText As String, ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nColor As Integer, ByVal oFont As Object, Optional ByVal nFormat As enuTextFormat = enuTextFormat.enuTextFormatLeftTop) Implements IOTPicture.Text
        Dim oCorner As PointF = ToPixel(fX, If(Row(fY) <= Row(fY + fHeight), fY, fY + fHeight))
        Dim oBox As New RectangleF(oCorner.X, oCorner.Y, fWidth, fHeight)
        Dim oGdiFont As Font = ToFont(oFont)
        Draw(Sub(g)
                 Using oBrush As New SolidBrush(ToColor(nColor)), oStringFormat As StringFormat = NewFormat(nFormat)
                     g.DrawString(sText, oGdiFont, oBrush, oBox, oStringFormat)
                 End Using
             End Sub)
    End Sub

    ''' <summary>Text at (fX, fY) placed as nFormat says, cut off outside the box from fLeft to fRight and fBottom to fTop.</summary>
    Public Sub ClipText(ByVal fX As Single, ByVal fY As Single, ByVal nFormat As enuTextFormat, ByVal fLeft As Single, ByVal fRight As Single, ByVal fTop As Single, ByVal fBottom As Single, ByVal sText As String, ByVal nColor As Integer, ByVal oFont As Object) Implements IOTPicture.ClipText
        Dim oPoint As PointF = ToPixel(fX, fY)
        Dim oCorner1 As PointF = ToPixel(fLeft, fTop), oCorner2 As PointF = ToPixel(fRight, fBottom)
        Dim oClip As RectangleF = RectangleF.FromLTRB(oCorner1.X, Math.Min(oCorner1.Y, oCorner2.Y), oCorner2.X, Math.Max(oCorner1.Y, oCorner2.Y))
        Dim oGdiFont As Font = ToFont(oFont)
        Draw(Sub(g)
                 Dim oState As GraphicsState = g.Save()
                 g.SetClip(oClip)
                 Using oBrush As New SolidBrush(ToColor(nColor)), oStringFormat As StringFormat = NewFormat(nFormat)
                     g.DrawString(sText, oGdiFont, oBrush, oPoint, oStringFormat)
                 End Using
                 g.Restore(oState)
             End Sub)
    End Sub

    Private Function MeasureText(ByVal sText As String, ByVal oFont As Object) As SizeF
        If moGraphics IsNot Nothing Then Return moGraphics.MeasureString(sText, ToFont(oFont))
        Using oBitmap As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(oBitmap)
            Return g.MeasureString(sText, ToFont(oFont))
        End Using
    End Function

    Public Function TextWidthEx(ByVal sText As String, ByVal oFont As Object) As Single Implements IOTPicture.TextWidthEx
        Return MeasureText(sText, oFont).Width
    End Function

    Public Function TextHeightEx(ByVal sText As String, ByVal oFont As Object) As Single Implements IOTPicture.TextHeightEx
        Return MeasureText(sText, oFont).Height
    End Function

    ''' <summary>The chart's font, as the host's font object (stdole).</summary>
    Public Function GetGraphFont() As Object Implements IOTPicture.GetGraphFont
        Return New CChartFont(moFont)
    End Function

    ''' <summary>Loads a square bitmap of nSize pixels, nTransparentColor see-through; its handle, 0 when the file is missing.</summary>
    Public Function LoadTexture(ByVal sPath As String, ByVal nSize As Integer, ByVal nTransparentColor As Integer) As Integer Implements IOTPicture.LoadTexture
        If Not IO.File.Exists(sPath) Then Return 0
        Dim oTexture As Bitmap
        Using oImage As Image = Image.FromFile(sPath)
            oTexture = New Bitmap(oImage, nSize, nSize)
        End Using
        oTexture.MakeTransparent(ToColor(nTransparentColor))
        mcolTextures.Add(oTexture)
        Return mcolTextures.Count
    End Function

End Class
