Imports DravoNo

''' <summary>
''' A chart's window: a child window of the main window that the chart (CChart) draws in, and whose
''' mouse events and Delete key go to the chart.
''' </summary>
Public Class frmChart
    Inherits frmBase

    Private ReadOnly moChart As CChart

    Public Sub New(ByVal oChart As CChart)
        moChart = oChart
        DoubleBuffered = True
        ResizeRedraw = True
        KeyPreview = True
        MinimumSize = New Drawing.Size(200, 150)
        Text = oChart.Caption()
    End Sub

    Public ReadOnly Property Chart() As CChart
        Get
            Return moChart
        End Get
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        moChart.Paint(e.Graphics, ClientSize)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        moChart.MouseDown(e.Button, ModifierKeys, e.X, e.Y)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        moChart.MouseMove(e.Button, ModifierKeys, e.X, e.Y)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        moChart.MouseUp(e.Button, ModifierKeys, e.X, e.Y)
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        If CType(moChart, IOTGraphManager).KeyDown(CShort(e.KeyCode), 0) Then e.Handled = True
    End Sub

    ''' <summary>A window the user closes takes its chart off its page; one the program closes keeps it.</summary>
    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        Dim bByUser As Boolean = moChart.Window Is Me AndAlso e.CloseReason = CloseReason.UserClosing
        moChart.Closed()
        If bByUser Then moChart.OnClosedByUser()
        MyBase.OnFormClosed(e)
    End Sub

End Class
