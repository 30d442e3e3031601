Imports System.IO
Imports DravoNo
Imports VTUtility100

''' <summary>
''' Picks a sound file for alerts: the chosen WAV file is copied into the program's WAV folder, where
''' the alert dialog lists the sounds by name, and GetValue gives that name (without ".wav").
''' </summary>
Friend Class frmAlertSounds
    Inherits DravoNo.frmBase

    Friend WithEvents lblFile As Label
    Friend WithEvents txtFile As TextBox
    Friend WithEvents cmdBrowse As Button
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdCancel As Button
    ''' <summary>
    ''' Only a successful OK sets this value. Initialize clears it so that a reused dialog does not
    ''' return the last sound.
    ''' </summary>
    Private msValue As String = String.Empty

    Friend Sub New()
        lblFile = New Label
        txtFile = New TextBox
        cmdBrowse = New Button
        cmdOK = New Button
        cmdCancel = New Button
        lblFile.SetBounds(8, 12, 80, 20)
        txtFile.SetBounds(90, 10, 250, 20)
        cmdBrowse.SetBounds(346, 8, 70, 24)
        cmdOK.SetBounds(266, 44, 70, 24)
        cmdCancel.SetBounds(346, 44, 70, 24)
        ' The layout is fixed in pixels, and the captions are set in TranslateForm.
        Controls.AddRange(New Control() {lblFile, txtFile, cmdBrowse, cmdOK, cmdCancel})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(424, 76)
    End Sub

    Protected Overrides Sub TranslateForm()
        Text = TL("Alert Sounds")
        lblFile.Text = TL("Sound file")
        cmdBrowse.Text = TL("&Browse...")
        cmdOK.Text = TL("&OK")
        cmdCancel.Text = TL("&Cancel")
    End Sub

    Friend Sub Initialize()
        msValue = String.Empty
        txtFile.Text = String.Empty
    End Sub

    ''' <summary>The chosen sound's name in the WAV folder; empty when none was chosen.</summary>
    Friend Sub GetValue(ByRef sValue As String)
        sValue = msValue
    End Sub

    Private Shared Function WAVFolder() As String
        Return Path.Combine(AppPath(), "WAV")
    End Function

    Private Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBrowse.Click
        Using oDialog As New OpenFileDialog
            oDialog.Filter = TL("Sound files") & " (*.wav)|*.wav"
            ' The browse dialog accepts only files that exist, but a path typed into the box is
            ' checked again at OK.
            oDialog.CheckFileExists = True
            If oDialog.ShowDialog(Me) = DialogResult.OK Then txtFile.Text = oDialog.FileName
        End Using
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Dim sFile As String = txtFile.Text.Trim
        ' Rejects a missing file or any extension other than .wav (in any letter case) and keeps
        ' the dialog open.
        If Not File.Exists(sFile) OrElse Not String.Equals(Path.GetExtension(sFile), ".wav", StringComparison.OrdinalIgnoreCase) Then
            MsgBox(TL("Please choose an existing WAV file."), MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, TL("Alert Sounds"))
            Exit Sub
        End If
        ' Creates the WAV folder when it does not exist yet and does nothing when it does.
        Directory.CreateDirectory(WAVFolder())
        Dim sTarget As String = Path.Combine(WAVFolder(), Path.GetFileName(sFile))
        ' Skips the copy when both full paths are identical, because copying a file onto itself
        ' fails. Otherwise an existing sound with the same file name is overwritten.
        If Not String.Equals(Path.GetFullPath(sFile), Path.GetFullPath(sTarget), StringComparison.Ordinal) Then File.Copy(sFile, sTarget, True)
        ' Only the bare name is returned, so Bell.wav gives Bell. Two files with the same name
        ' from different folders end up as one sound.
        msValue = Path.GetFileNameWithoutExtension(sFile)
        ' Setting DialogResult ends ShowDialog with OK for the caller.
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

End Class
