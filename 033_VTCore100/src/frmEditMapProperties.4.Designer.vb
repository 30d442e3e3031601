Partial Class frmEditMapProperties
    Inherits DravoNo.frmBase

End Class
