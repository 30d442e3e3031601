Partial Public Class ctlNNSettings
    Inherits DravoNo.ctlBase

    ''' <summary>
    ''' Creates the panel's controls (InitializeComponent in ctlNNSettings.Layout.designer.vb); the host
    ''' then calls Initialize with the two networks.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

End Class
