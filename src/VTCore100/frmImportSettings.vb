Imports DravoNo
Imports VTUtility100

''' <summary>
''' Tools &gt; Import Prior Settings: the folder of an earlier install (Browse picks it), whose
''' settings (the INI table of its VelmeVik.otd) take the place of this install's.
''' </summary>
Public Class frmImportSettings
    Inherits frmBase

    Private ReadOnly txtFolder As TextBox
    Private WithEvents cmdBrowse As Button

    Public Sub New()
        txtFolder = AddLine(Me, "Earlier install:", New TextBox With {.Name = "txtFolder"}, 0)
        cmdBrowse = AddLine(Me, String.Empty, New Button With {.Name = "cmdBrowse", .Text = modLocalize.TL("Browse...")}, 1)
        cmdBrowse.Width = 75
        AddButtons(Me, "Import Prior Settings", 2)
    End Sub

    Public Property Folder() As String
        Get
            Return txtFolder.Text.Trim()
        End Get
        Set(ByVal value As String)
            txtFolder.Text = value
        End Set
    End Property

    Private Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBrowse.Click
        Using oDialog As New FolderBrowserDialog With {.Description = modLocalize.TL("The folder of the earlier install"), .SelectedPath = Folder}
            If oDialog.ShowDialog(Me) = DialogResult.OK Then Folder = oDialog.SelectedPath
        End Using
    End Sub

    ''' <summary>The settings file of the install in sFolder.</summary>
    Public Shared Function SettingsFile(ByVal sFolder As String) As String
        Return IO.Path.Combine(sFolder, OTMDB.TrimStart("\"c))
    End Function

    ''' <summary>
    ''' The settings of the install in sFolder take the place of this install's (every row of the
    ''' INI table of its settings file); False, with the reason in sError, when the folder holds no
    ''' settings file or is this install's own.
    ''' </summary>
    Public Shared Function ImportSettings(ByVal sFolder As String, ByRef sError As String) As Boolean
        Dim sSource As String = SettingsFile(sFolder)
        If Not IO.File.Exists(sSource) Then
            sError = modLocalize.TL("%1 holds no settings (%2).", sFolder, OTMDB.TrimStart("\"c))
            Return False
        End If
        If String.Equals(IO.Path.GetFullPath(sSource), IO.Path.GetFullPath(SettingsPath().Replace("\"c, IO.Path.DirectorySeparatorChar)), StringComparison.OrdinalIgnoreCase) Then
            sError = modLocalize.TL("%1 is this install's own folder.", sFolder)
            Return False
        End If
        Dim oDB As dao.Database = New dao.DBEngineClass().OpenDatabase(SettingsPath())
        Try
            Dim oIni As New CIni
            oIni.Initialize(oDB, "INI")
            oDB.Execute("DELETE FROM [INI]")
            Return oIni.CopyTableDataFromExternalDB(oDB, "INI", sSource, Nothing)
        Finally
            oDB.Close()
        End Try
    End Function

End Class
