Option Strict Off
Option Explicit On

''' <summary>
''' The ARM2 knowledge base. A lookup answers with an ARM2_KBOutput, or Nothing when there is no
''' match.
''' </summary>
Friend Class CARM2KB

	''' <summary>
	''' One knowledge-base answer; skbInfo is the text shown to the user.
	''' </summary>
	Friend Class ARM2_KBOutput
		Friend skbInfo As String
	End Class

End Class
