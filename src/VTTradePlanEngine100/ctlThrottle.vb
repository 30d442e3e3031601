''' <summary>
''' A vertical meter of the Trade Throttle: up to three coloured bars (each a top and a height in
''' the meter's pixels) and an optional line at the expected value, drawn in a frame of
''' MeterHeight pixels.
''' </summary>
Public Class ctlThrottle
    Inherits DravoNo.ctlBase

    Public Property ExpectedValue() As Integer
    Public Property LineVisible() As Boolean
    Public Property MeterHeight() As Integer = 175
    Public Property Value1FillColor() As Color = Color.Green
    Public Property Value1Top() As Integer
    Public Property Value1Height() As Integer
    Public Property Value2FillColor() As Color = Color.Red
    Public Property Value2Top() As Integer
    Public Property Value2Height() As Integer
    Public Property Value3FillColor() As Color = Color.Yellow
    Public Property Value3Top() As Integer
    Public Property Value3Height() As Integer
    Public Property Value3Visible() As Boolean = True

    ''' <summary>The bottom of the first bar.</summary>
    Public ReadOnly Property Value1Bottom() As Integer
        Get
            Return Value1Top + Value1Height
        End Get
    End Property

    Public Sub New()
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim nWidth As Integer = ClientSize.Width - 1
        FillBar(e.Graphics, Value1FillColor, Value1Top, Value1Height, nWidth)
        FillBar(e.Graphics, Value2FillColor, Value2Top, Value2Height, nWidth)
        If Value3Visible Then FillBar(e.Graphics, Value3FillColor, Value3Top, Value3Height, nWidth)
        e.Graphics.DrawRectangle(Pens.Black, 0, 0, nWidth, Math.Min(MeterHeight, ClientSize.Height - 1))
        If LineVisible Then e.Graphics.DrawLine(Pens.Black, 0, ExpectedValue, nWidth, ExpectedValue)
    End Sub

    Private Shared Sub FillBar(ByVal g As Graphics, ByVal oColor As Color, ByVal nTop As Integer, ByVal nHeight As Integer, ByVal nWidth As Integer)
        If nHeight <= 0 Then Exit Sub
        Using oBrush As New SolidBrush(oColor)
            g.FillRectangle(oBrush, 0, nTop, nWidth, nHeight)
        End Using
    End Sub

End Class
