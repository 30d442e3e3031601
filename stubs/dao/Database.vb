' Stand-in for DAO 3.6's Database (Microsoft DAO is COM and Windows-only). A database file of
' the program, opened through DBEngine; the members that the program calls are added as its
' parts come in.
Namespace dao

    Public Class Database
        Implements IDisposable

        Private ReadOnly msName As String

        Public Sub New(ByVal sName As String)
            msName = sName
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return msName
            End Get
        End Property

        Public Sub Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

    End Class

End Namespace
