Imports System.IO
Imports System.Reflection
Imports DravoNo
Imports VTCore100
Imports VTUtility100

''' <summary>The world map's model, as the program's start creates it, and the Map Properties dialog on it.</summary>
Public Class MapTests

    ''' <summary>
    ''' xUnit builds a new MapTests for each test, so this runs before every one: the file is
    ''' deleted before the world loads, and the first test relies on a load in that state giving a
    ''' single sector named Default.
    ''' </summary>
    Public Sub New()
        File.Delete(Path.Combine(modAppUtils.AppPath, "VelmeVik.otd"))
        ' The security, transform and user-interface globals are set up, with their saved
        ' preferences loaded, before the world is loaded and published in goWorld, where the tests
        ' read it back.
        VTVotingEngine100.modVotingEngine.goSecurity = New VTVotingEngine100.CSecurity
        modCore.goTransform = New CTransform
        modCore.goTransform.LoadUserPreferences(False)
        modCore.goUserInterface = New CUserInterface
        modCore.goUserInterface.LoadUserPreferences()
        Dim oWorld As New CWorld
        oWorld.Load()
        modUtilityMain.goWorld = oWorld
    End Sub

    ''' <summary>
    ''' Calls the ScrollBar's protected OnScroll through reflection with a ThumbPosition event, so
    ''' the Scroll event fires as if the thumb were dragged to nValue; setting Value alone would not
    ''' raise Scroll, and the form's handlers would not run.
    ''' </summary>
    Private Shared Sub Scroll(ByVal oBar As ScrollBar, ByVal nValue As Integer)
        GetType(ScrollBar).GetMethod("OnScroll", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oBar, {New ScrollEventArgs(ScrollEventType.ThumbPosition, nValue)})
    End Sub

    ''' <summary>
    ''' Checks the first-start state, then that a save followed by a load into a new CWorld brings
    ''' back the sectors in the order they were added and a group's symbols in the order given.
    ''' </summary>
    <Fact>
    Public Sub TheMapIsKeptAndAFirstStartHasOneDefaultSector()
        Dim oWorld As CWorld = CType(modUtilityMain.goWorld, CWorld)
        Assert.Equal("Default", oWorld.Sectors.Single().Name)
        oWorld.Sectors(0).AddGroup("Software").Symbols.AddRange({"ORCL", "MSFT"})
        oWorld.AddSector("Energy")
        oWorld.Save()

        oWorld = New CWorld
        oWorld.Load()
        Assert.Equal({"Default", "Energy"}, oWorld.Sectors.Select(Function(s) s.Name))
        Assert.Equal({"ORCL", "MSFT"}, oWorld.Sectors(0).Groups.Single().Symbols)
    End Sub

    ''' <summary>A right-click selects the symbol under it (on its sorted plate), else its group, else its sector.</summary>
    <Fact>
    Public Sub HitTestSelectsTheSymbolGroupOrSectorUnderTheMouse()
        Dim oWorld As CWorld = CType(modUtilityMain.goWorld, CWorld)
        Dim oGroup As CGroup = oWorld.Sectors(0).AddGroup("Software")
        oGroup.Symbols.AddRange({"ORCL", "MSFT"})
        ' The bounds that the hit tests read come from this layout pass.
        oWorld.UpdateWorld(False)

        ' Slot 0 holds MSFT although ORCL was added first, because the plate is sorted; a point
        ' one pixel inside that slot selects the symbol and its group.
        Dim oFirst As Drawing.Rectangle = oGroup.CylinderBounds(0)
        Assert.True(oWorld.HitTest(oFirst.X + 1, oFirst.Y + 1))
        Assert.Equal("MSFT", oWorld.SelectedSymbol)
        Assert.Same(oGroup, oWorld.SelectedGroup)
        Assert.True(oWorld.HitTest(oGroup.Bounds.X + 1, oGroup.Bounds.Y + 1))
        Assert.Null(oWorld.SelectedSymbol)
        Assert.True(oWorld.HitTest(oWorld.Sectors(0).Bounds.X + 1, oWorld.Sectors(0).Bounds.Y + 1))
        Assert.Null(oWorld.SelectedGroup)
        ' A point to the right of the world's bounds hits nothing, so HitTest answers False.
        Assert.False(oWorld.HitTest(oWorld.Bounds.Right + 1, 1))
    End Sub

    ''' <summary>A sector's groups are laid out within SectorMaxCols columns, or SectorMaxRows rows.</summary>
    <Fact>
    Public Sub SectorGroupsAreLaidOutWithinTheMaxColumnsOrRows()
        Dim oWorld As CWorld = CType(modUtilityMain.goWorld, CWorld)
        Dim oSector As CSector = oWorld.AddSector("Energy")
        For i As Integer = 1 To 5
            oSector.AddGroup("G" & i)
        Next
        modCore.goUserInterface.SectorPlacement = enuSectorPlacement.enuSectorPlacementMaxColumns
        modCore.goUserInterface.SectorMaxCols = 2
        oWorld.UpdateWorld(False)
        ' Five groups in at most two columns give two distinct X positions and ceiling(5/2) = 3
        ' rows.
        Assert.Equal(2, oSector.Groups.Select(Function(g) g.Bounds.X).Distinct().Count())
        Assert.Equal(3, oSector.Groups.Select(Function(g) g.Bounds.Y).Distinct().Count())
        ' The sector's bounds enclose its last group, which sits alone on the third row.
        Assert.True(oSector.Bounds.Contains(oSector.Groups(4).Bounds))

        modCore.goUserInterface.SectorPlacement = enuSectorPlacement.enuSectorPlacementMaxRows
        modCore.goUserInterface.SectorMaxRows = 2
        oWorld.UpdateWorld(False)
        ' With two rows at most, the same five groups take only two distinct Y positions.
        Assert.Equal(2, oSector.Groups.Select(Function(g) g.Bounds.Y).Distinct().Count())
    End Sub

    ''' <summary>OK keeps a skin's colour and a group spacing; the next start's dialog shows them.</summary>
    <Fact>
    Public Sub OkSavesTheEditsThatANewDialogReadsBack()
        Using oForm As New frmEditMapProperties
            oForm.Show()
            oForm.mnuSkinStealth.PerformClick()
            ' The value goes through Scroll so that the form's handler sees it.
            Scroll(oForm.hscGroupSpacingX, 50)
            oForm.cmdOK.PerformClick()
        End Using

        ' A fresh CUserInterface that loads its preferences stands for the next start, so the
        ' second dialog reads what OK stored rather than what is still in memory.
        modCore.goUserInterface = New CUserInterface
        modCore.goUserInterface.LoadUserPreferences()
        Using oForm As New frmEditMapProperties
            oForm.Show()
            Assert.Equal(Drawing.Color.Black.ToArgb(), oForm.lblBackgroundColor.BackColor.ToArgb())
            Assert.Equal(50, oForm.hscGroupSpacingX.Value)
        End Using
    End Sub

    ''' <summary>
    ''' A max-rows entry that is no number (or below 1) is refused; Cancel, answered Yes to its question, restores
    ''' the saved value.
    ''' </summary>
    <Fact>
    Public Sub MaxRowsTakesANumberAndCancelRestoresIt()
        ' The timer ticks on the UI thread's message loop, which keeps running while the Cancel
        ' question is shown modally; each tick finds the form titled Cancel? and clicks its button
        ' whose DialogResult is Yes.
        Using oForm As New frmEditMapProperties, oAnswer As New Timer With {.Interval = 100}
            oForm.Show()
            oForm.txtMaxRows.Text = "x"
            ' 3 is the value loaded by the constructor; text that is no number, or 0, leaves it
            ' unchanged, while 7 is written through as soon as the text changes.
            Assert.Equal(3, modCore.goUserInterface.SectorMaxRows)
            oForm.txtMaxRows.Text = "0"
            Assert.Equal(3, modCore.goUserInterface.SectorMaxRows)
            oForm.txtMaxRows.Text = "7"
            Assert.Equal(7, modCore.goUserInterface.SectorMaxRows)
            AddHandler oAnswer.Tick, Sub()
                                         For Each oQuestion As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Text = "Cancel?").ToList()
                                             oQuestion.Controls.OfType(Of Button)().First(Function(b) b.DialogResult = DialogResult.Yes).PerformClick()
                                         Next
                                     End Sub
            oAnswer.Start()
            oForm.cmdCancel.PerformClick()
        End Using
        Assert.Equal(3, modCore.goUserInterface.SectorMaxRows)
    End Sub

End Class
