Public MustInherit Class COTDPBase
    Inherits CNSDPBase
End Class
