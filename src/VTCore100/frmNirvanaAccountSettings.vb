Imports DravoNo
Imports VTUtility100

''' <summary>
''' Help &gt; Registration: the user ID and password of the user's account, which the Elite
''' services sign in with; the controller keeps them in the settings (section Registration).
''' </summary>
Public Class frmNirvanaAccountSettings
    Inherits frmBase

    Private ReadOnly txtUserID As TextBox
    Private ReadOnly txtPassword As TextBox

    Public Sub New()
        txtUserID = AddLine(Me, "User ID:", New TextBox With {.Name = "txtUserID"}, 0)
        txtPassword = AddLine(Me, "Password:", New TextBox With {.Name = "txtPassword", .UseSystemPasswordChar = True}, 1)
        AddButtons(Me, "Registration", 2)
    End Sub

    Public Property UserID() As String
        Get
            Return txtUserID.Text.Trim()
        End Get
        Set(ByVal value As String)
            txtUserID.Text = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return txtPassword.Text
        End Get
        Set(ByVal value As String)
            txtPassword.Text = value
        End Set
    End Property

End Class
