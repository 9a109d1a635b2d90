' Start (mdlMain.Main), the terms of use and the login, through the program's own forms.
Public Class LoginTests

    ''' <summary>Runs mdlMain.Main as the program starts: on a thread of its own, whose message loops are its
    ''' Application.Run calls (under Mono a second Application.Run nested in another loop returns at once).</summary>
    Private Shared Sub Start()
        ' The test's connection is closed while Main runs and is reopened to g_MdbPath afterward,
        ' so the assertions after Start read the database Main left behind.
        MDB_Disconnect()
        Dim t As New Threading.Thread(AddressOf Main)
        ' Windows Forms needs an STA thread to show forms.
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        ' This thread keeps pumping its own messages until Main's thread ends, while the handlers
        ' queued with OnForm drive the forms that end it.
        Do While t.IsAlive
            Ui.Pump(20)
        Loop
        MDB_Disconnect()
        MDB_Connect(g_MdbPath)
    End Sub

    <Fact>
    Public Sub Start_shows_the_terms_once_then_the_login_and_fixes_the_event_names()
        Ui.Run(Sub()
                   Dim seen As New List(Of String)
                   ' Each handler runs once, on the first shown form of its type. The three
                   ' handlers here cover the terms, login and main windows in turn.
                   Ui.OnForm(Of frmAgree)(Sub(a)
                                              ' This records whether the terms text starts with
                                              ' its heading and whether OK is enabled. The
                                              ' expected "agree True False" means OK stays
                                              ' disabled until the box is ticked.
                                              seen.Add("agree " & a.txtRules.Text.StartsWith("ソフトウェア使用許諾契約") & " " & a.btnOK.Enabled)
                                              a.chkAccept.Checked = True
                                              seen.Add("ok " & a.btnOK.Enabled)
                                              a.btnOK.PerformClick()
                                          End Sub)
                   Ui.OnForm(Of frmLogin)(Sub(l)
                                              seen.Add("login")
                                              l.txtUserId.Text = "1"
                                              l.txtPassword.Text = "1"
                                              l.btnOK.PerformClick()
                                          End Sub)
                   Ui.OnForm(Of frmMain)(Sub(m)
                                             seen.Add("main")
                                             ' Closing the main window asks whether to exit, and
                                             ' Yes lets it close.
                                             Ui.Answer("Yes")
                                             m.Close()
                                         End Sub)
                   ' Temp is removed so the test can check that Main creates it again.
                   Directory.Delete(Ui.Dir & "Temp", True)
                   Start()
                   Assert.Equal({"agree True False", "ok True", "login", "main"}, seen)
                   ' The acceptance is saved under ACCSEPT as the machine name, and the second
                   ' Start below shows that the terms are then skipped.
                   Assert.Equal(Environment.MachineName, IniFileGet("ACCSEPT"))
                   Assert.True(Directory.Exists(Ui.Dir & "Temp"))
                   ' Events 144, 154 and 159 are read in number order and must carry these names
                   ' after Main has run.
                   Dim names = ExecuteSql("SELECT EVENT_NM FROM QTEVENT WHERE EVENT_NO IN (144, 154, 159) ORDER BY EVENT_NO").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)))
                   Assert.Equal({"マネージャーカード開錠", "マネージャーカード登録", "マネージャーカード削除"}, names)

                   ' the next start goes straight to the login
                   seen.Clear()
                   ' This handler should never fire; it only records a terms window if one
                   ' appears.
                   Ui.OnForm(Of frmAgree)(Sub(a) seen.Add("agree"))
                   Ui.OnForm(Of frmLogin)(Sub(l)
                                              seen.Add("login")
                                              ' Cancelling the login ends Main, so Start returns.
                                              l.btnCancel.PerformClick()
                                          End Sub)
                   Start()
                   Assert.Equal({"login"}, seen)
               End Sub)
    End Sub

    <Fact>
    Public Sub Terms_cancelled_end_the_start_without_login()
        Ui.Run(Sub()
                   Dim seen As New List(Of String)
                   Ui.OnForm(Of frmAgree)(Sub(a)
                                              seen.Add("agree")
                                              ' Cancelling the terms ends Main before any login
                                              ' and writes no acceptance, leaving ACCSEPT empty.
                                              a.btnCancel.PerformClick()
                                          End Sub)
                   Ui.OnForm(Of frmLogin)(Sub(l) seen.Add("login"))
                   Start()
                   Assert.Equal({"agree"}, seen)
                   Assert.Equal("", IniFileGet("ACCSEPT"))
               End Sub)
    End Sub

    <Fact>
    Public Sub Login_refuses_empty_fields_unknown_user_and_wrong_password_then_opens_the_main_window()
        Ui.Run(Sub()
                   Dim f As New frmLogin
                   f.Show()
                   ' Each failing click shows one message and leaves the login window open. The
                   ' four messages follow the order of the checks: empty ID, empty password,
                   ' unknown user, wrong password.
                   f.btnOK.PerformClick()
                   f.txtUserId.Text = "1"
                   f.btnOK.PerformClick()
                   ' User 9 does not exist in the fresh database.
                   f.txtUserId.Text = "9"
                   f.txtPassword.Text = "1"
                   f.btnOK.PerformClick()
                   f.txtUserId.Text = "1"
                   f.txtPassword.Text = "x"
                   f.btnOK.PerformClick()
                   Assert.Equal({"ユーザーIDが入力されていません。", "パスワードが入力されていません。",
                                 "ユーザーが登録されていません。", "パスワードが正しくありません。"}, Ui.Shown)
                   Assert.True(f.Visible)
                   Dim main As frmMain = Nothing
                   ' The handler is queued before the last OK click, because that click opens the
                   ' main window.
                   Ui.OnForm(Of frmMain)(Sub(m)
                                             main = m
                                             Ui.Answer("Yes")
                                             m.Close()
                                         End Sub)
                   f.txtPassword.Text = "1"
                   f.btnOK.PerformClick()
                   Assert.NotNull(main)
                   Assert.Equal("ログイン情報 ［ 1：管理者 ］", main.lblLogin.Text)
                   ' A successful login disposes the login window.
                   Assert.True(f.IsDisposed)
               End Sub)
    End Sub
End Class
