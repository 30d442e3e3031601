' STAND-IN: this file stands in for the world map's Direct3D renderer, which is not rebuilt (there
' is no Direct3D here). It draws a plain 2-D view of the map into a window of the program: the
' background colour or image, the floor, the grid, the sectors and the groups as labelled boxes in
' the map's colours (a group's label names its shape), each symbol as its text on a flat cylinder of
' the cylinders' shape in the colour of its change at the map's bar, a colour legend as the map's
' control, the playback's control and the leading-indicator clocks beside it, and the chart book
' beside the world (its pages, the current one marked).
Imports System.Drawing
Imports DravoNo
Imports VTUtility100

''' <summary>The map drawn flat into a window (CUserInterface.Initialize); Render draws it again.</summary>
Friend Class CMapView
    Implements INSAnalyzeNotify

    Private Const GRID_STEP As Integer = 50
    Private Const CLOCK_WIDTH As Integer = 130

    Private WithEvents moWindow As Control
    Private msImagePath As String = String.Empty
    Private moImage As Image
    Private ReadOnly moCentred As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}

    Public Sub New(ByVal oWindow As Control)
        moWindow = oWindow
        moWindow.Invalidate()
        If Not VTProcess100.modMain.goAnalyzeServer Is Nothing Then VTProcess100.modMain.goAnalyzeServer.Notify(Me)
    End Sub

    Public Sub Render()
        moWindow.Invalidate()
    End Sub

    Private Sub moWindow_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles moWindow.Resize
        moWindow.Invalidate()
    End Sub

    ''' <summary>The group that the left button holds, where it took it, and whether it moved it.</summary>
    Private moDragGroup As CGroup
    Private moDragOffset As Size
    Private mbDragged As Boolean

    ''' <summary>The left button on a group's plate takes hold of it.</summary>
    Private Sub moWindow_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles moWindow.MouseDown
        Dim oWorld As CWorld = TryCast(modUtilityMain.goWorld, CWorld)
        moDragGroup = Nothing
        mbDragged = False
        If e.Button <> MouseButtons.Left OrElse oWorld Is Nothing Then Return
        moDragGroup = oWorld.Sectors.SelectMany(Function(s) s.Groups).FirstOrDefault(Function(g) g.Bounds.Contains(e.Location))
        If Not moDragGroup Is Nothing Then moDragOffset = New Size(e.X - moDragGroup.Bounds.X, e.Y - moDragGroup.Bounds.Y)
    End Sub

    ''' <summary>The plate held follows the mouse in its sector.</summary>
    Private Sub moWindow_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles moWindow.MouseMove
        If moDragGroup Is Nothing OrElse e.Button <> MouseButtons.Left Then Return
        If e.Location - moDragOffset = moDragGroup.Bounds.Location Then Return
        CType(modUtilityMain.goWorld, CWorld).MoveGroup(moDragGroup, e.Location - moDragOffset)
        mbDragged = True
    End Sub

    ''' <summary>The plate is let go where it is; the map keeps its place.</summary>
    Private Sub moWindow_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles moWindow.MouseUp
        If e.Button <> MouseButtons.Left OrElse moDragGroup Is Nothing Then Return
        moDragGroup = Nothing
        If mbDragged Then CType(modUtilityMain.goWorld, CWorld).Save()
    End Sub

    ''' <summary>A colour of the settings (&amp;HAABBGGRR) at the opacity fOpacity (0 to 1).</summary>
    Private Shared Function ToColor(ByVal nColor As Integer, Optional ByVal fOpacity As Single = 1.0!) As Color
        Return Color.FromArgb(CInt(Math.Max(0.0!, Math.Min(1.0!, fOpacity)) * 255), Color.FromArgb(CUtility.ReverseColor(nColor) Or &HFF000000))
    End Function

    ''' <summary>oColor in the ambient light: from half its brightness (no light) to all of it.</summary>
    Private Shared Function Lit(ByVal oColor As Color) As Color
        Dim fLight As Double = 0.5 + (goUserInterface.D3DAmbientLight And &HFF) / 510.0
        Return Color.FromArgb(oColor.A, CInt(oColor.R * fLight), CInt(oColor.G * fLight), CInt(oColor.B * fLight))
    End Function

    ''' <summary>Fills and outlines a shape of nSides sides (0: round) inside oBounds.</summary>
    Private Shared Sub DrawShape(ByVal g As Graphics, ByVal oFill As Color, ByVal oEdge As Color, ByVal oBounds As Rectangle, ByVal nSides As Integer)
        Using oBrush As New SolidBrush(oFill), oPen As New Pen(oEdge)
            If nSides < 3 Then
                g.FillEllipse(oBrush, oBounds)
                g.DrawEllipse(oPen, oBounds)
                Return
            End If
            Dim aoPoints(nSides - 1) As PointF
            For i As Integer = 0 To nSides - 1
                Dim fAngle As Double = 2 * Math.PI * i / nSides - Math.PI / 2 + If(nSides = 4, Math.PI / 4, 0)
                aoPoints(i) = New PointF(CSng(oBounds.X + oBounds.Width / 2 * (1 + Math.Cos(fAngle))), CSng(oBounds.Y + oBounds.Height / 2 * (1 + Math.Sin(fAngle))))
            Next
            g.FillPolygon(oBrush, aoPoints)
            g.DrawPolygon(oPen, aoPoints)
        End Using
    End Sub

    Private Sub moWindow_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles moWindow.Paint
        Dim g As Graphics = e.Graphics
        Dim oUI As IVTUserInterface = goUserInterface
        Dim oWorld As CWorld = TryCast(modUtilityMain.goWorld, CWorld)
        Dim anBar() As Integer = CType(oUI, CUserInterface).TranslateColors
        Dim oMedian As Color = If(anBar Is Nothing, ToColor(oUI.ControlColor), ToColor(anBar(anBar.Length \ 2)))
        Dim oHighLight As Color = ToColor(goTransform.ColorHighLight)
        Dim oFont As Font = moWindow.Font

        g.Clear(ToColor(oUI.BackgroundColor))
        If oUI.BackgroundImageEnabled AndAlso Not String.IsNullOrEmpty(oUI.BackgroundImage) Then
            If oUI.BackgroundImage <> msImagePath Then
                msImagePath = oUI.BackgroundImage
                moImage = If(IO.File.Exists(msImagePath), Image.FromFile(msImagePath), Nothing)
            End If
            If Not moImage Is Nothing Then g.DrawImage(moImage, moWindow.ClientRectangle)
        End If
        If oWorld Is Nothing Then Return

        Dim nRed, nGreen, nBlue As Byte
        oUI.PlaneGetColor(nRed, nGreen, nBlue)
        Using oFloor As New SolidBrush(Lit(Color.FromArgb(CInt(oUI.PlaneOpaqueness * 255), nRed, nGreen, nBlue)))
            g.FillRectangle(oFloor, oWorld.Bounds)
        End Using
        If oUI.DisplayWorldGrid Then
            Using oPen As New Pen(ToColor(oUI.GridColor))
                For nX As Integer = 0 To moWindow.ClientSize.Width Step GRID_STEP
                    g.DrawLine(oPen, nX, 0, nX, moWindow.ClientSize.Height)
                Next
                For nY As Integer = 0 To moWindow.ClientSize.Height Step GRID_STEP
                    g.DrawLine(oPen, 0, nY, moWindow.ClientSize.Width, nY)
                Next
            End Using
        End If

        ' With the debug colours on, the groups show the colour bar from down to up, one step each.
        Dim nGroups As Integer = oWorld.Sectors.Sum(Function(s) s.Groups.Count)
        Dim nGroup As Integer = 0
        For Each oSector As CSector In oWorld.Sectors
            Using oFill As New SolidBrush(Lit(ToColor(oUI.SectorColor))), oEdge As New Pen(If(oSector Is oWorld.SelectedSector, oHighLight, ToColor(oUI.SectorBodyColor)), 2), oText As New SolidBrush(ToColor(oUI.SectorTextColor))
                g.FillRectangle(oFill, oSector.Bounds)
                g.DrawRectangle(oEdge, oSector.Bounds)
                g.DrawString(oSector.Name, oFont, oText, oSector.Bounds.X + 4, oSector.Bounds.Y + 3)
            End Using
            For Each oGroup As CGroup In oSector.Groups
                Dim oPlate As Color = oMedian
                If oUI.DisplayDebugColors AndAlso Not anBar Is Nothing Then oPlate = ToColor(anBar((anBar.Length - 1) * nGroup \ Math.Max(1, nGroups - 1)))
                nGroup += 1
                Using oFill As New SolidBrush(Color.FromArgb(CInt(oUI.GroupOpaqueness * 255), oPlate)), oEdge As New Pen(If(oGroup Is oWorld.SelectedGroup, oHighLight, ToColor(oUI.TextColor))), oText As New SolidBrush(ToColor(oUI.TextColor))
                    g.FillRectangle(oFill, oGroup.Bounds)
                    g.DrawRectangle(oEdge, oGroup.Bounds)
                    If oUI.TextVisible Then g.DrawString(oGroup.Name & " (" & GetShapeText(oUI.GroupShape) & ")", oFont, oText, oGroup.Bounds.Location)
                    Dim asCylinders As List(Of String) = oGroup.Cylinders()
                    For i As Integer = 0 To asCylinders.Count - 1
                        Dim oCylinder As Rectangle = oGroup.CylinderBounds(i)
                        oCylinder.Inflate(-2, -2)
                        DrawShape(g, If(asCylinders(i) = oWorld.SelectedSymbol AndAlso oGroup Is oWorld.SelectedGroup, oHighLight, SymbolColor(oWorld, asCylinders(i), anBar, oMedian)), ToColor(oUI.TextColor), oCylinder, oUI.CylinderShape)
                        g.DrawString(asCylinders(i), oFont, oText, oCylinder, moCentred)
                        If CType(oUI, CUserInterface).PatternsFeature Then DrawPatterns(g, asCylinders(i), oCylinder)
                    Next
                End Using
            Next
        Next
        DrawChartBook(g, oWorld.Book, oHighLight)
        DrawLegend(g, anBar)
        If CType(oUI, CUserInterface).PlaybackFeature Then DrawPlayback(g, oWorld.Playback)
        DrawClocks(g, oWorld.Clocks, oHighLight)
    End Sub

    ''' <summary>Where the map shows its leading-indicator clocks: in a row right of the playback's control.</summary>
    Friend ReadOnly Property ClocksBounds() As Rectangle
        Get
            Return New Rectangle(PlaybackBounds.Right + 8, PlaybackBounds.Y, Math.Max(0, moWindow.ClientSize.Width - PlaybackBounds.Right - 8), PlaybackBounds.Height)
        End Get
    End Property

    ''' <summary>Where the map shows its nIndex'th clock: the clocks share the row, narrower than CLOCK_WIDTH where that many do not fit.</summary>
    Friend Function ClockBounds(ByVal nIndex As Integer) As Rectangle
        Dim nWidth As Integer = Math.Min(CLOCK_WIDTH, (ClocksBounds.Width + 8) \ Math.Max(1, CType(modUtilityMain.goWorld, CWorld).Clocks.Items.Count) - 8)
        Return New Rectangle(ClocksBounds.X + nIndex * (nWidth + 8), ClocksBounds.Y, nWidth, ClocksBounds.Height)
    End Function

    ''' <summary>
    ''' Each clock: a dial whose hand stands at its value (0 at the lower left, 100 at the lower
    ''' right), its name and value (off while the geometry server is disabled); grey while disabled,
    ''' flashing in the highlight colour while it blinks. Without clocks, their place says so.
    ''' </summary>
    Private Sub DrawClocks(ByVal g As Graphics, ByVal oClocks As CClocks, ByVal oHighLight As Color)
        Dim oUI As IVTUserInterface = goUserInterface
        Dim colClocks As List(Of CClock) = oClocks.Items
        If colClocks.Count = 0 Then
            Using oFill As New SolidBrush(ToColor(oUI.ControlColor, oUI.Opaqueness)), oText As New SolidBrush(ToColor(oUI.ControlTextColor, oUI.Opaqueness))
                g.FillRectangle(oFill, ClockBounds(0))
                g.DrawString(modLocalize.TL("No clocks"), moWindow.Font, oText, ClockBounds(0).X + 6, ClockBounds(0).Y + 10)
            End Using
        End If
        For i As Integer = 0 To colClocks.Count - 1
            Dim oClock As CClock = colClocks(i)
            Dim oBox As Rectangle = ClockBounds(i)
            Dim fValue As Single? = If(oClock.Enabled AndAlso oClocks.GeometryServer, oClock.Value(), Nothing)
            Dim oFill As Color = If(Not oClock.Enabled, Color.LightGray, If(oClock.Blinking() AndAlso Now.Second Mod 2 = 0, oHighLight, ToColor(oUI.ControlColor, oUI.Opaqueness)))
            Using oBrush As New SolidBrush(oFill), oText As New SolidBrush(ToColor(oUI.ControlTextColor)), oPen As New Pen(ToColor(oUI.ControlTextColor))
                g.SetClip(oBox)
                g.FillRectangle(oBrush, oBox)
                Dim oDial As New Rectangle(oBox.X + 3, oBox.Y + 3, oBox.Height - 6, oBox.Height - 6)
                g.DrawEllipse(oPen, oDial)
                If fValue.HasValue Then
                    Dim fAngle As Double = (225 - 270 * Math.Max(0, Math.Min(100, fValue.Value)) / 100) * Math.PI / 180
                    Dim oCentre As New PointF(oDial.X + oDial.Width / 2.0F, oDial.Y + oDial.Height / 2.0F)
                    g.DrawLine(oPen, oCentre, New PointF(CSng(oCentre.X + oDial.Width / 2 * Math.Cos(fAngle)), CSng(oCentre.Y - oDial.Height / 2 * Math.Sin(fAngle))))
                End If
                g.DrawString(oClock.Name, moWindow.Font, oText, oDial.Right + 3, oBox.Y + 2)
                g.DrawString(If(fValue.HasValue, fValue.Value.ToString("0.#"), modLocalize.TL("off")) & If(oClock.Silenced, " " & modLocalize.TL("(silent)"), ""), moWindow.Font, oText, oDial.Right + 3, oBox.Y + 18)
                g.ResetClip()
            End Using
        Next
    End Sub

    ''' <summary>The symbol's colour: its change at the map's bar on the colour bar (CTransformMultiplier); the median where it has none.</summary>
    Private Shared Function SymbolColor(ByVal oWorld As CWorld, ByVal sSymbol As String, ByVal anBar() As Integer, ByVal oMedian As Color) As Color
        Dim fChange As Single? = oWorld.SymbolChange(sSymbol)
        If anBar Is Nothing OrElse Not fChange.HasValue Then Return oMedian
        Return ToColor(anBar(oWorld.TransformMultiplier.ColorIndex(fChange.Value, anBar.Length)))
    End Function

    ''' <summary>Where the map shows its control, the colour bar from down to up (the transform's).</summary>
    Friend ReadOnly Property LegendBounds() As Rectangle
        Get
            Dim anBar() As Integer = CType(goUserInterface, CUserInterface).TranslateColors
            Return New Rectangle(8, moWindow.ClientSize.Height - 44, 2 * (If(anBar Is Nothing, 0, anBar.Length)) + 100, 36)
        End Get
    End Property

    ''' <summary>Where the map shows the playback's control, right of the colour bar.</summary>
    Friend ReadOnly Property PlaybackBounds() As Rectangle
        Get
            Return New Rectangle(LegendBounds.Right + 8, LegendBounds.Y, 200, LegendBounds.Height)
        End Get
    End Property

    ''' <summary>The playback's control: its state and the date of the bar the map shows.</summary>
    Private Sub DrawPlayback(ByVal g As Graphics, ByVal oPlayback As CPlayback)
        Dim oUI As IVTUserInterface = goUserInterface
        Dim sText As String
        Select Case oPlayback.State
            Case CPlayback.enuPlaybackState.Playing : sText = modLocalize.TL("Playing %1", oPlayback.CurrentDate.Value.ToShortDateString())
            Case CPlayback.enuPlaybackState.Paused : sText = modLocalize.TL("Paused at %1", oPlayback.CurrentDate.Value.ToShortDateString())
            Case Else : sText = modLocalize.TL("Playback stopped")
        End Select
        Using oFill As New SolidBrush(ToColor(oUI.ControlColor, oUI.Opaqueness)), oText As New SolidBrush(ToColor(oUI.ControlTextColor, oUI.Opaqueness))
            g.FillRectangle(oFill, PlaybackBounds)
            g.DrawString(sText, moWindow.Font, oText, PlaybackBounds.X + 6, PlaybackBounds.Y + 10)
        End Using
    End Sub

    ''' <summary>
    ''' The patterns that the program's analysis found on the symbol's last analysed bar in the
    ''' program's period (daily where none is set), by their short names under the symbol: a long
    ''' pattern in the long signal colour, a short one in the short signal colour.
    ''' </summary>
    Private Sub DrawPatterns(ByVal g As Graphics, ByVal sSymbol As String, ByVal oCylinder As Rectangle)
        If VTProcess100.modMain.goAnalyzeServer Is Nothing OrElse modUtilityMain.goOTUtility Is Nothing Then Return
        Dim oAnalyze As VTProcess100.CAnalyze = VTProcess100.modMain.goAnalyzeServer.Analyses().FirstOrDefault(Function(a) String.Equals(a.Symbol, sSymbol, StringComparison.OrdinalIgnoreCase))
        If oAnalyze Is Nothing Then Return
        Dim nPeriodicity As enuPeriodicity, nCompression As Short
        modUtilityMain.goOTUtility.GetCurrentPC(nPeriodicity, nCompression)
        Dim atPatterns() As TypePatternInfo = Nothing
        oAnalyze.GetPatternInfo(nPeriodicity, nCompression, atPatterns)
        Dim oLine As New Rectangle(oCylinder.X, oCylinder.Y + oCylinder.Height * 2 \ 3, oCylinder.Width, oCylinder.Height \ 3)
        For Each tPattern As TypePatternInfo In atPatterns
            Dim bLong As Boolean = tPattern.nDirection = enuPatternDirection.enuLongCurrent OrElse tPattern.nDirection = enuPatternDirection.enuLongRecent OrElse tPattern.nDirection = enuPatternDirection.enuLongDistant
            Using oBrush As New SolidBrush(ToColor(If(bLong, goUserInterface.LongSignalColor, goUserInterface.ShortSignalColor)))
                g.DrawString(tPattern.sShortName, moWindow.Font, oBrush, oLine, moCentred)
            End Using
            oLine.Offset(0, oLine.Height)
        Next
    End Sub

    ''' <summary>The analysis found a pattern: the map shows it (on the window's thread) while it shows the patterns.</summary>
    Private Sub NotifyPattern(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sProfile As String, ByRef atPatterns() As TypePatternInfo) Implements INSAnalyzeNotify.NotifyPattern
        If CType(goUserInterface, CUserInterface).PatternsFeature AndAlso moWindow.IsHandleCreated Then moWindow.BeginInvoke(New MethodInvoker(AddressOf moWindow.Invalidate))
    End Sub

    Private ReadOnly Property Name() As String Implements INSAnalyzeNotify.Name
        Get
            Return "Map"
        End Get
    End Property

    Private Sub NotifyVote(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sProfile As String, ByVal sStrategy As String, ByVal nCurrentSignal As Integer, ByVal nCurrentAdv As Short, ByVal nPreviousSignal As Integer, ByVal nPreviousAdv As Short, ByVal nCurrentOP As Integer, ByVal nPreviousOP As Integer, ByVal nEnumCurrentSignal As enuSignals, ByVal nEnumPreviousSignal As enuSignals) Implements INSAnalyzeNotify.NotifyVote
    End Sub

    Private Sub NotifyThrottle() Implements INSAnalyzeNotify.NotifyThrottle
    End Sub

    ''' <summary>The chart book: its title, then each page's name and number of charts, the current page marked.</summary>
    Private Sub DrawChartBook(ByVal g As Graphics, ByVal oBook As CBook, ByVal oHighLight As Color)
        Dim oUI As IVTUserInterface = goUserInterface
        Dim oBounds As Rectangle = oBook.Bounds
        Using oFill As New SolidBrush(ToColor(oUI.ControlColor, oUI.ChartBookOpaqueness)), oEdge As New Pen(ToColor(oUI.ControlTextColor)), oText As New SolidBrush(ToColor(oUI.ControlTextColor)), oTitle As New Font(moWindow.Font, FontStyle.Bold)
            g.FillRectangle(oFill, oBounds)
            g.DrawRectangle(oEdge, oBounds)
            g.DrawString(modLocalize.TL("Chart Book"), oTitle, oText, oBounds.X + 4, oBounds.Y + 3)
            For Each oPage As CPage In oBook.Pages
                Dim oLine As Rectangle = oBook.PageBounds(oPage)
                If oPage Is oBook.CurrentPage Then
                    Using oMark As New Pen(oHighLight, 2)
                        g.DrawRectangle(oMark, oLine.X + 2, oLine.Y + 1, oLine.Width - 4, oLine.Height - 2)
                    End Using
                End If
                g.DrawString(oPage.Name & " (" & oPage.Charts.Count & ")", moWindow.Font, oText, oLine.X + 8, oLine.Y + 3)
            Next
        End Using
    End Sub

    ''' <summary>The map's control: the colour bar from down to up, in the control's colours.</summary>
    Private Sub DrawLegend(ByVal g As Graphics, ByVal anBar() As Integer)
        Dim oUI As IVTUserInterface = goUserInterface
        Dim oBox As Rectangle = LegendBounds
        Using oFill As New SolidBrush(ToColor(oUI.ControlColor, oUI.Opaqueness)), oText As New SolidBrush(ToColor(oUI.ControlTextColor, oUI.Opaqueness))
            g.FillRectangle(oFill, oBox)
            g.DrawString(modLocalize.TL("Down"), moWindow.Font, oText, oBox.X + 4, oBox.Y + 10)
            g.DrawString(modLocalize.TL("Up"), moWindow.Font, oText, oBox.Right - 30, oBox.Y + 10)
        End Using
        If anBar Is Nothing Then Return
        For i As Integer = 0 To anBar.Length - 1
            Using oPen As New Pen(ToColor(anBar(i)), 2)
                g.DrawLine(oPen, oBox.X + 50 + 2 * i, oBox.Y + 6, oBox.X + 50 + 2 * i, oBox.Bottom - 6)
            End Using
        Next
    End Sub

End Class
