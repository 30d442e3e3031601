''' <summary>
''' A hidden form made on the UI thread; other threads pass calls to that thread through its
''' Invoke/BeginInvoke (InvokeRequired tells whether they must).
''' </summary>
Public Class frmThreadSynch
    Inherits Form

    Public Sub New()
        Me.ShowInTaskbar = False
        Me.Text = "ThreadSynch"
        ' The handle is made now, so Invoke works before the form is ever shown.
        Dim h As IntPtr = Me.Handle
    End Sub

End Class
