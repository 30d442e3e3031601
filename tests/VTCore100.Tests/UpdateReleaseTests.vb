Imports VTCore100

Public Class UpdateReleaseTests

    ''' <summary>Update Now answers True; Remind me again answers False with the days of the chosen reminder.</summary>
    <Fact>
    Public Sub UpdateReleaseAnswersUpdateNowOrTheReminderDays()
        ' Starts at -1 so that the later assertion shows UpdateRelease wrote the days.
        Dim nDays As Integer = -1
        Using oForm As New frmUpdateRelease
            ' UpdateRelease does not return until the form closes, so the clicks are made from the
            ' Shown handler; reminder entry 2 yields 14 days.
            AddHandler oForm.Shown, Sub()
                                        oForm.cmbRemindMeLater.SelectedIndex = 2
                                        oForm.cmdRemindMeLater.PerformClick()
                                    End Sub
            Assert.False(oForm.UpdateRelease("10.1", False, nDays))
            Assert.Equal(14, nDays)
        End Using
        Using oForm As New frmUpdateRelease
            AddHandler oForm.Shown, Sub() oForm.cmdUpdate.PerformClick()
            Assert.True(oForm.UpdateRelease("10.1", True, nDays))
            Assert.Equal("Update to 10.1?", oForm.Text)
        End Using
    End Sub

End Class
