''' <summary>Value Line Confluence (VL_Conf_Upper, VL_Conf_Lower): where recent value lines gather.</summary>
Public Class CValueLineConfluence
    Inherits CConfluenceIndicator

    Public Sub New()
        MyBase.New(False)
    End Sub
End Class
