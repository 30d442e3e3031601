Imports VTUtility100

Public Class ContextMenuTests

    Private msClicked As String

    ''' <summary>
    ''' Records both ids as "parent/leaf", so one assert checks the parent id and the item id
    ''' together.
    ''' </summary>
    Private Sub OnClick(ByVal sParentId As String, ByVal sId As String)
        msClicked = sParentId & "/" & sId
    End Sub

    ''' <summary>
    ''' The whole item tree is built before Initialize. Clicking a leaf two levels down must raise
    ''' Click with its direct parent's id, mnuStops, not the root's id.
    ''' </summary>
    <Fact>
    Public Sub ClickOnANestedItemIsRaisedWithItsParentId()
        Dim oRoot As New CMenuItem
        oRoot.Initialize("Chevron Menu", "mnuChartMenu", False)
        oRoot.AddItem("Orders", "mnuEditTradePlan", False)
        Dim oSub As CMenuItem = oRoot.AddItem("Stops", "mnuStops", False)
        Dim oLeaf As CMenuItem = oSub.AddItem("Remove Condition", "mnuRemoveStop", False)

        Dim oMenu As New CContextMenu
        AddHandler oMenu.Click, AddressOf OnClick
        oMenu.Initialize(oRoot)

        oLeaf.Menu.PerformClick()
        Assert.Equal("mnuStops/mnuRemoveStop", msClicked)
        oMenu.Dispose()
    End Sub

End Class
