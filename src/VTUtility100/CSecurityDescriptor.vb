''' <summary>
''' Goes with one authorization request to the host's handler, beside the request's random key.
''' Nothing marks a descriptor authorized, so Authorized() is always False and the licence check
''' stays in force: the program grants no licence itself.
''' </summary>
Public Class CSecurityDescriptor

    ''' <summary>Takes the request's key, abKey, which the descriptor does not keep.</summary>
    Public Sub New(ByVal abKey() As Byte)
    End Sub

    Public Function Authorized() As Boolean
        Return False
    End Function

End Class
