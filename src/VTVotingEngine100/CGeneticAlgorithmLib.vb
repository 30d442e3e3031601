Namespace Global.VTGeneticAlgorithmSolver100

	''' <summary>
	''' The genetic-algorithm solver library object that modVotingEngine.goGeneticAlgorithmLib holds. No
	''' part holds this namespace, so the type lives with its one user; nothing calls a member yet.
	''' </summary>
	Public Class CGeneticAlgorithmLib
	End Class

End Namespace
