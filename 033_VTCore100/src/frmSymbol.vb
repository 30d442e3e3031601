Imports DravoNo

''' <summary>A symbol that the user types (Find Symbol looks for it on the map).</summary>
Public Class frmSymbol
    Inherits frmBase

    Private ReadOnly txtSymbol As TextBox

    Public Sub New(ByVal sCaption As String)
        txtSymbol = AddLine(Me, "Symbol:", New TextBox With {.Name = "txtSymbol"}, 0)
        AddButtons(Me, sCaption, 1)
    End Sub

    Public ReadOnly Property Symbol() As String
        Get
            Return txtSymbol.Text.Trim()
        End Get
    End Property

End Class
