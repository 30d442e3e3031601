''' <summary>Base of a plug-in library (a set of systems); the licence check names it by Name.</summary>
Public MustInherit Class CLibraryBase

    Public MustOverride ReadOnly Property Name() As String

End Class
