' Declares lookups of line width, color and style by section and item. Each lookup takes a default
' of its own return type, so callers always supply a fallback.
Option Strict On
Option Explicit On

<System.Runtime.InteropServices.Guid("5F355311-CC21-4DB5-A0AD-951AF394145D")> _
Public Interface INSDisplaySettings

	Function LineWidth(ByVal sSection As String, ByVal sItem As String, ByVal nDefaultLineWidth As Short) As Short
	Function LineColor(ByVal sSection As String, ByVal sItem As String, ByVal lDefaultColor As Integer) As Integer

	Function LineStyle(ByVal sSection As String, ByVal sItem As String, ByVal nDefaultLineStyle As enuLineStyle) As enuLineStyle

End Interface
