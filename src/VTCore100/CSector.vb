''' <summary>A sector of the world map: a named area holding groups of symbols.</summary>
Public Class CSector

    Public Property Name() As String
    Public ReadOnly Property Groups() As New List(Of CGroup)
    ''' <summary>Where the last layout (CWorld.UpdateWorld) put the sector.</summary>
    Public Property Bounds() As Drawing.Rectangle

    Public Sub New(ByVal sName As String)
        Name = sName
    End Sub

    Public Function AddGroup(ByVal sName As String) As CGroup
        Dim oGroup As New CGroup(sName)
        Groups.Add(oGroup)
        Return oGroup
    End Function

End Class
