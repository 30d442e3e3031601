Imports DravoNo

''' <summary>A window of the program as plug-ins see it: its handle (the main window, a chart).</summary>
Public Class CWindowInfo
    Implements IWindowInfo

    Private ReadOnly moForm As Form

    Public Sub New(ByVal oForm As Form)
        moForm = oForm
    End Sub

    Public ReadOnly Property Form() As Form
        Get
            Return moForm
        End Get
    End Property

    Public ReadOnly Property Handle() As Integer Implements IWindowInfo.Handle
        Get
            Return moForm.Handle.ToInt32()
        End Get
    End Property

    Public Sub Refresh() Implements IWindowInfo.Refresh
        moForm.Refresh()
    End Sub

End Class
