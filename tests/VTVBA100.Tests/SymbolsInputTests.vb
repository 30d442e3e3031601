Imports System.Reflection
Imports System.Windows.Forms
Imports VTVBA100
Imports Xunit

Public Class SymbolsInputTests

    Private Shared Function Member(ByVal frm As Form, ByVal sName As String) As Object
        Return frm.GetType.GetProperty(sName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm, Nothing)
    End Function

    <Fact>
    Public Sub ReturnsTheSymbolSpecifiedOrEmptyForCurrent()
        Using frm As New frmSymbolsInput
            frm.Show()
            frm.GetType.GetMethod("Initialize", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, New Object() {"MSFT"})
            CType(Member(frm, "cmdOK"), Button).PerformClick()
            Assert.Equal("MSFT", frm.Symbol)

            CType(Member(frm, "optCurrent"), RadioButton).Checked = True
            CType(Member(frm, "cmdOK"), Button).PerformClick()
            Assert.Equal("", frm.Symbol)
        End Using
    End Sub

End Class
