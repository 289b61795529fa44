' Sign-in dialog that enables the login button only while both the name and password fields hold
' text, re-checking at construction and after every edit; the login and close buttons set
' DialogResult to True or False.
Imports System.Windows

Public Class Login

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        CheckButtonStatus()

    End Sub

    ''' <summary>
    ''' If either field has length zero, such as an empty password with a typed name, the button is
    ''' disabled.
    ''' </summary>
    Private Sub CheckButtonStatus()
        btnLogin.IsEnabled = (txtLogin.Text.Length > 0 AndAlso _
                                txtPassword.Password.Length > 0)
    End Sub


    Private Sub btnLogin_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnLogin.Click
        Me.DialogResult = True
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnClose.Click
        Me.DialogResult = False
    End Sub

    Private Sub txtLogin_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs) Handles txtLogin.TextChanged
        CheckButtonStatus()
    End Sub

    Private Sub txtPassword_PasswordChanged(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles txtPassword.PasswordChanged
        CheckButtonStatus()
    End Sub
End Class
