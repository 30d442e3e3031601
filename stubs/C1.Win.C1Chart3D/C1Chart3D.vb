' Stand-in for ComponentOne Chart 3D for WinForms (C1.Win.C1Chart3D.C1Chart3D), outside code that
' can't be had here: a control that holds its chart's data (a grid of Z values over X and Y), its
' axes and its view, and draws the grid seen from above as a heat map (no 3-D renderer), with the
' Z axis range deciding the colours. The members are those the program calls.
Namespace C1.Win.C1Chart3D

    Public Class C1Chart3D
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Private ReadOnly moChartArea As New ChartArea
        Private ReadOnly moChartGroups As New ChartGroupsCollection(Me)

        Public Sub New()
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)
        End Sub

        Public ReadOnly Property ChartArea() As ChartArea
            Get
                Return moChartArea
            End Get
        End Property

        Public ReadOnly Property ChartGroups() As ChartGroupsCollection
            Get
                Return moChartGroups
            End Get
        End Property

        ''' <summary>The designer's saved layout; kept, not read.</summary>
        Public Property PropBag() As String

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            Invalidate()
        End Sub

        ''' <summary>
        ''' Only AxisZ's Min and Max and the grid's Values and Hole reach the drawing. The view's
        ''' rotations and text rotation, the X and Y axes, the axis titles, ChartType and the
        ''' Contour settings are kept but never read, whereas the library draws its 3-D chart from
        ''' them. X0, Y0, DX and DY do not place anything either, since every cell gets an equal
        ''' share of the client area.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim oGrid As Chart3DDataSetGrid = moChartGroups(0).ChartData.SetGrid
            If oGrid Is Nothing OrElse oGrid.Values Is Nothing Then Return
            Dim nX As Integer = oGrid.Values.GetLength(0)
            Dim nY As Integer = oGrid.Values.GetLength(1)
            If nX = 0 OrElse nY = 0 Then Return
            Dim fMin As Double = moChartArea.AxisZ.Min
            Dim fMax As Double = moChartArea.AxisZ.Max
            If fMax <= fMin Then fMax = fMin + 1
            Dim fCellW As Single = CSng(ClientSize.Width / nX)
            Dim fCellH As Single = CSng(ClientSize.Height / nY)
            For i As Integer = 0 To nX - 1
                For j As Integer = 0 To nY - 1
                    Dim fValue As Single = oGrid.Values(i, j)
                    If fValue = oGrid.Hole Then Continue For
                    Dim fShare As Double = Math.Max(0, Math.Min(1, (fValue - fMin) / (fMax - fMin)))
                    Using oBrush As New SolidBrush(Color.FromArgb(CInt(255 * fShare), 0, CInt(255 * (1 - fShare))))
                        e.Graphics.FillRectangle(oBrush, i * fCellW, (nY - 1 - j) * fCellH, fCellW + 1, fCellH + 1)
                    End Using
                Next
            Next
        End Sub

    End Class

    Public Class ChartArea
        Public ReadOnly Property AxisX() As Chart3DAxis = New Chart3DAxis
        Public ReadOnly Property AxisY() As Chart3DAxis = New Chart3DAxis
        Public ReadOnly Property AxisZ() As Chart3DAxis = New Chart3DAxis
        Public ReadOnly Property View() As Chart3DView = New Chart3DView
    End Class

    Public Class Chart3DAxis
        Public Property Title() As String = String.Empty
        Public Property Min() As Double
        Public Property Max() As Double = 1
    End Class

    Public Class Chart3DView
        Public Property RotationX() As Integer = 45
        Public Property RotationZ() As Integer = 45
        Public Property TextRotation() As TextRotationEnum
    End Class

    Public Enum TextRotationEnum
        Rotate0
        Rotate90
        Rotate180
        Rotate270
    End Enum

    Public Enum Chart3DTypeEnum
        Surface
        Bar
        Scatter
    End Enum

    Public Class ChartGroupsCollection
        Private ReadOnly moGroups As New List(Of Chart3DGroup)
        Private ReadOnly moChart As C1Chart3D

        Friend Sub New(ByVal oChart As C1Chart3D)
            moChart = oChart
            moGroups.Add(New Chart3DGroup(oChart))
        End Sub

        Default Public ReadOnly Property Item(ByVal nIndex As Integer) As Chart3DGroup
            Get
                Return moGroups(nIndex)
            End Get
        End Property
    End Class

    Public Class Chart3DGroup
        Private ReadOnly moChartData As Chart3DData

        Friend Sub New(ByVal oChart As C1Chart3D)
            moChartData = New Chart3DData(oChart)
        End Sub

        Public Property ChartType() As Chart3DTypeEnum
        Public ReadOnly Property Contour() As Chart3DContour = New Chart3DContour

        Public ReadOnly Property ChartData() As Chart3DData
            Get
                Return moChartData
            End Get
        End Property
    End Class

    Public Class Chart3DContour
        Public Property IsZoned() As Boolean
        Public Property IsContoured() As Boolean
        Public Property NumLevels() As Integer = 10
    End Class

    Public Class Chart3DData
        Private ReadOnly moChart As C1Chart3D
        Private moGrid As Chart3DDataSetGrid

        Friend Sub New(ByVal oChart As C1Chart3D)
            moChart = oChart
        End Sub

        ''' <summary>The chart's data; setting it redraws the chart.</summary>
        Public Property SetGrid() As Chart3DDataSetGrid
            Get
                Return moGrid
            End Get
            Set(ByVal value As Chart3DDataSetGrid)
                moGrid = value
                moChart.Invalidate()
            End Set
        End Property
    End Class

    ''' <summary>Z values on a regular X-Y grid: X from dX0 in steps of dDX, Y from dY0 in steps of dDY.</summary>
    Public Class Chart3DDataSetGrid
        Public ReadOnly Property X0() As Double
        Public ReadOnly Property Y0() As Double
        Public ReadOnly Property DX() As Double
        Public ReadOnly Property DY() As Double
        Public ReadOnly Property Values() As Single(,)
        ''' <summary>A Z value that marks a point with no data.</summary>
        Public Property Hole() As Single

        Public Sub New(ByVal dX0 As Double, ByVal dY0 As Double, ByVal dDX As Double, ByVal dDY As Double, ByVal afValues As Single(,))
            X0 = dX0
            Y0 = dY0
            DX = dDX
            DY = dDY
            Values = afValues
        End Sub
    End Class

End Namespace
