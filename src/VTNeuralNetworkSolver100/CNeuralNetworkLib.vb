''' <summary>
''' The neural-network solver library object that the voting engine keeps in
''' modVotingEngine.goNeuralNetworkLib. Nothing in the repository calls a member of it yet.
''' </summary>
Public Class CNeuralNetworkLib
End Class
