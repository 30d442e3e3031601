''' <summary>
''' The program's mouse pointer: the busy cursor while work runs, the default cursor after it.
''' Busy calls nest; the pointer comes back on the last Done.
''' </summary>
Public Class CBusy
    Implements DravoNo.INSMouse

    Private mnBusy As Integer
    Private mbDragging As Boolean

    Public Sub Busy() Implements DravoNo.INSMouse.Busy
        mnBusy += 1
        Cursor.Current = Cursors.WaitCursor
        Application.UseWaitCursor = True
    End Sub

    Public Sub Done() Implements DravoNo.INSMouse.Done
        If mnBusy > 0 Then mnBusy -= 1
        If mnBusy = 0 Then
            Application.UseWaitCursor = False
            Cursor.Current = Cursors.Default
        End If
    End Sub

    Public Property Dragging() As Boolean Implements DravoNo.INSMouse.Dragging
        Get
            Return mbDragging
        End Get
        Set(ByVal value As Boolean)
            mbDragging = value
        End Set
    End Property

End Class
