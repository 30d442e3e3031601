Namespace Global.VTVotingEngineResource100

	''' <summary>
	''' Marks the assembly that carries the voting engine's embedded icons
	''' (VTVotingEngineResource100.Long.ico, Short.ico, X.ico); ctlBlockARM2R3Probe reads them
	''' through this type's assembly. The icons are blank placeholders.
	''' </summary>
	Public Class VotingEngineResource
	End Class

End Namespace
