' Jobs 1-3: start, terms and login, through the program's own forms.
Public Class LoginTests

    <Fact>
    Public Sub Login_refuses_empty_unknown_and_wrong_password_then_opens_the_main_window()
        Ui.Run(Sub()
                   Dim f As New frmLogin
                   f.Show()
                   f.btnOK.PerformClick()
                   f.txtUserId.Text = "9"
                   f.txtPassword.Text = "1"
                   f.btnOK.PerformClick()
                   f.txtUserId.Text = "1"
                   f.txtPassword.Text = "x"
                   f.btnOK.PerformClick()
                   Assert.Equal(3, Ui.Shown.Count)
                   Dim main As frmMain = Nothing
                   Ui.OnForm(Of frmMain)(Sub(m)
                                             main = m
                                             m.Close()
                                         End Sub)
                   f.txtPassword.Text = "1"
                   f.btnOK.PerformClick()
                   Assert.NotNull(main)
                   Assert.Contains("1：管理者", main.lblLogin.Text)
               End Sub)
    End Sub
End Class
