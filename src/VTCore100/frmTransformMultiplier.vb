Imports DravoNo
Imports VTUtility100

''' <summary>Edit Transform Multiplier: the map's transform multiplier (CTransformMultiplier).</summary>
Public Class frmTransformMultiplier
    Inherits frmBase

    Private ReadOnly nudMultiplier As NumericUpDown

    Public Sub New(ByVal fMultiplier As Single)
        nudMultiplier = AddLine(Me, "Multiplier:", New NumericUpDown With {.Name = "nudMultiplier", .DecimalPlaces = 1, .Minimum = 0.1D, .Maximum = 1000D}, 0)
        ' The multiplier is clamped into the control's 0.1 to 1000 range before it is set, since
        ' NumericUpDown throws when Value falls outside Minimum and Maximum; 5000 becomes 1000 and
        ' 0 becomes 0.1.
        nudMultiplier.Value = CDec(Math.Max(0.1F, Math.Min(1000.0F, fMultiplier)))
        AddButtons(Me, "Transform Multiplier", 1)
    End Sub

    Public ReadOnly Property Multiplier() As Single
        Get
            Return CSng(nudMultiplier.Value)
        End Get
    End Property

End Class
