''' <summary>
''' Stands in for the FIX engine's message, which is not in the repository (see CFixConnection). A
''' CFixWorkMsg carries it; nothing calls a member of it yet.
''' </summary>
Public Class CMessage
End Class
