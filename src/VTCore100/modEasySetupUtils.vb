' Writes line breaks with indentation into an XmlTextWriter.
Option Strict Off
Option Explicit On 

Imports stdole
Imports DravoNo
Imports Microsoft.Win32

Module modEasySetupUtils

	Public Sub XMLNewLine(ByVal xmlFile As System.Xml.XmlTextWriter, ByVal nIndent As Integer)
		If (nIndent > 0) Then
			' Example: nIndent 2 writes CRLF then six spaces.
			xmlFile.WriteWhitespace(vbCrLf & New String(" "c, 3 * nIndent))
		Else
			xmlFile.WriteWhitespace(vbCrLf)
		End If
	End Sub
	
End Module
