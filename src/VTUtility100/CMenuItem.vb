''' <summary>
''' One item of a menu tree: its caption and id, a WinForms MenuItem that shows it, and its
''' sub-items. A click on the item raises Click with the parent's id and the item's id.
''' </summary>
Public Class CMenuItem
    Implements IDisposable

    Public Event Click(ByVal sParentId As String, ByVal sId As String)

    Private msId As String = String.Empty
    Private msParentId As String = String.Empty
    Private WithEvents moMenu As MenuItem = New MenuItem
    Private ReadOnly mcolItems As New List(Of CMenuItem)

    Public Sub Initialize(ByVal sCaption As String, ByVal sId As String, ByVal bChecked As Boolean)
        msId = sId
        moMenu.Text = sCaption
        moMenu.Checked = bChecked
    End Sub

    ''' <summary>Adds a sub-item ("-" as caption gives a separator) and returns it.</summary>
    Public Function AddItem(ByVal sCaption As String, ByVal sId As String, ByVal bChecked As Boolean) As CMenuItem
        Dim oItem As New CMenuItem
        oItem.Initialize(sCaption, sId, bChecked)
        oItem.msParentId = msId
        ' The same id may be added twice (two items doing one thing); each is its own entry.
        mcolItems.Add(oItem)
        moMenu.MenuItems.Add(oItem.Menu)
        Return oItem
    End Function

    Public ReadOnly Property Count() As Integer
        Get
            Return mcolItems.Count
        End Get
    End Property

    Public ReadOnly Property Id() As String
        Get
            Return msId
        End Get
    End Property

    Public ReadOnly Property Menu() As MenuItem
        Get
            Return moMenu
        End Get
    End Property

    ''' <summary>The sub-items in the order they were added.</summary>
    Public ReadOnly Property Items() As List(Of CMenuItem)
        Get
            Return mcolItems
        End Get
    End Property

    Private Sub moMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles moMenu.Click
        RaiseEvent Click(msParentId, msId)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each oItem As CMenuItem In mcolItems
            oItem.Dispose()
        Next
        mcolItems.Clear()
        If Not moMenu Is Nothing Then
            moMenu.Dispose()
            moMenu = Nothing
        End If
    End Sub

End Class
