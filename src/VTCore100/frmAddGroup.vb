Imports DravoNo
Imports VTUtility100

''' <summary>Add Group: the name of a new group of the map and its symbols (separated by commas or spaces).</summary>
Public Class frmAddGroup
    Inherits frmBase

    Private ReadOnly txtName As TextBox
    Private ReadOnly txtSymbols As TextBox

    Public Sub New()
        txtName = AddLine(Me, "Group name:", New TextBox With {.Name = "txtName"}, 0)
        txtSymbols = AddLine(Me, "Symbols:", New TextBox With {.Name = "txtSymbols"}, 1)
        AddButtons(Me, "Add Group", 2)
    End Sub

    Public ReadOnly Property GroupName() As String
        Get
            Return txtName.Text
        End Get
    End Property

    Public ReadOnly Property Symbols() As String()
        Get
            Return txtSymbols.Text.Split(New Char() {","c, " "c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
        End Get
    End Property

End Class
