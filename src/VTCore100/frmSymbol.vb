Imports DravoNo
Imports VTUtility100

''' <summary>A symbol that the user types (Find Symbol looks for it on the map, Add Clocks puts a clock on it).</summary>
Public Class frmSymbol
    Inherits frmBase

    Private ReadOnly txtSymbol As TextBox

    Public Sub New(ByVal sCaption As String, Optional ByVal sSymbol As String = "")
        txtSymbol = AddLine(Me, "Symbol:", New TextBox With {.Name = "txtSymbol", .Text = sSymbol}, 0)
        AddButtons(Me, sCaption, 1)
    End Sub

    Public ReadOnly Property Symbol() As String
        Get
            Return txtSymbol.Text.Trim()
        End Get
    End Property

End Class
