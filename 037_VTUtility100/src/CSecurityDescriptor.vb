''' <summary>
''' What one authorization request carries to the host's handler: the random key of the request.
''' Authorized() answers only what an authorization handler marked on the descriptor; nothing in
''' the program marks one, so the licence check stays in force (PLAN.md decided mend 3).
''' </summary>
Public Class CSecurityDescriptor

    Private ReadOnly mabKey() As Byte
    Private ReadOnly mbAuthorized As Boolean

    Public Sub New(ByVal abKey() As Byte)
        mabKey = abKey
    End Sub

    Public Function Authorized() As Boolean
        Return mbAuthorized
    End Function

End Class
