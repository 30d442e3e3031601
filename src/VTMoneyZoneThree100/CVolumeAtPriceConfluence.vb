''' <summary>Volume At Price Confluence (VAP_Conf_Upper, VAP_Conf_Lower): where recent money-zone edges gather.</summary>
Public Class CVolumeAtPriceConfluence
    Inherits CConfluenceIndicator

    Public Sub New()
        MyBase.New(True)
    End Sub
End Class
