Imports DravoNo
Imports VTUtility100

''' <summary>
''' Bookmarks: the playback's bookmarked dates. Add bookmarks the date above the list (at first the
''' map's current bar), Delete drops the bookmark selected; OK keeps the bookmarks and goes to the
''' one selected.
''' </summary>
Public Class frmDateBookmarks
    Inherits frmBase

    Private ReadOnly dtpDate As DateTimePicker
    Private ReadOnly lstBookmarks As ListBox
    Private ReadOnly mcolBookmarks As List(Of Date)

    Public Sub New(ByVal colBookmarks As List(Of Date), ByVal dDate As Date)
        mcolBookmarks = New List(Of Date)(colBookmarks)
        dtpDate = AddLine(Me, "Date:", New DateTimePicker With {.Name = "dtpDate", .Format = DateTimePickerFormat.Short, .Value = dDate}, 0)
        lstBookmarks = AddLine(Me, "Bookmarks:", New ListBox With {.Name = "lstBookmarks", .Height = 84}, 1)
        Dim cmdAdd As New Button With {.Name = "cmdAdd", .Text = modLocalize.TL("Add"), .Location = New Drawing.Point(12, 72), .Width = 75}
        Dim cmdDelete As New Button With {.Name = "cmdDelete", .Text = modLocalize.TL("Delete"), .Location = New Drawing.Point(12, 102), .Width = 75}
        AddHandler cmdAdd.Click, AddressOf cmdAdd_Click
        AddHandler cmdDelete.Click, AddressOf cmdDelete_Click
        Controls.Add(cmdAdd)
        Controls.Add(cmdDelete)
        AddButtons(Me, "Bookmarks", 4)
        ShowBookmarks()
    End Sub

    ''' <summary>The bookmarks as the dialog leaves them.</summary>
    Public ReadOnly Property Bookmarks() As List(Of Date)
        Get
            Return mcolBookmarks
        End Get
    End Property

    ''' <summary>The bookmark selected; Nothing when none is.</summary>
    Public ReadOnly Property SelectedDate() As Date?
        Get
            If lstBookmarks.SelectedIndex < 0 Then Return Nothing
            Return mcolBookmarks(lstBookmarks.SelectedIndex)
        End Get
    End Property

    Private Sub ShowBookmarks()
        lstBookmarks.Items.Clear()
        For Each dDate As Date In mcolBookmarks
            lstBookmarks.Items.Add(dDate.ToShortDateString())
        Next
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim dDate As Date = dtpDate.Value.Date
        If Not mcolBookmarks.Contains(dDate) Then mcolBookmarks.Add(dDate)
        mcolBookmarks.Sort()
        ShowBookmarks()
        lstBookmarks.SelectedIndex = mcolBookmarks.IndexOf(dDate)
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As EventArgs)
        If lstBookmarks.SelectedIndex < 0 Then Return
        mcolBookmarks.RemoveAt(lstBookmarks.SelectedIndex)
        ShowBookmarks()
    End Sub

End Class
