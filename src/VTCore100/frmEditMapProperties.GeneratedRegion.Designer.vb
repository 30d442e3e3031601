Partial Class frmEditMapProperties
	Inherits DravoNo.frmBase
#Region "Windows Form Designer generated code "
#End Region
End Class
