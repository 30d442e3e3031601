''' <summary>Add Correlated Group: the symbol whose correlated symbols make the group, how many, over how many bars.</summary>
<ComClass(frmAddCorrelatedGroupClassID, frmAddCorrelatedGroupInterfaceID, frmAddCorrelatedGroupEventID)>
Public Class frmAddCorrelatedGroup
    Inherits frmBase

    Private ReadOnly txtSymbol As TextBox
    Private ReadOnly nudCount As NumericUpDown
    Private ReadOnly nudBars As NumericUpDown

    Public Sub New(ByVal sSymbol As String)
        txtSymbol = AddLine(Me, "Symbol:", New TextBox With {.Name = "txtSymbol", .Text = sSymbol}, 0)
        nudCount = AddLine(Me, "Correlated symbols:", New NumericUpDown With {.Name = "nudCount", .Minimum = 1, .Maximum = 100, .Value = 5}, 1)
        nudBars = AddLine(Me, "Bars:", New NumericUpDown With {.Name = "nudBars", .Minimum = 3, .Maximum = 10000, .Value = 20}, 2)
        AddButtons(Me, "Add Correlated Group", 3)
    End Sub

    ''' <summary>
    ''' Leading and trailing spaces are dropped, so " ABC " gives "ABC"; a blank box gives an empty
    ''' string, which nothing here rejects.
    ''' </summary>
    Public ReadOnly Property Symbol() As String
        Get
            Return txtSymbol.Text.Trim()
        End Get
    End Property

    ''' <summary>
    ''' The control holds Value between 1 and 100 (5 at start), so the conversion to Integer cannot
    ''' overflow.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Return CInt(nudCount.Value)
        End Get
    End Property

    ''' <summary>
    ''' Value stays between 3 and 10000 and starts at 20.
    ''' </summary>
    Public ReadOnly Property Bars() As Integer
        Get
            Return CInt(nudBars.Value)
        End Get
    End Property

End Class
