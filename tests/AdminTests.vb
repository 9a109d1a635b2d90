' Administrator users, database backup and restore.
Public Class AdminTests

    ''' <summary>
    ''' Returns "" when no row exists for the ID. Otherwise it joins eight columns in this fixed
    ''' order, so an expected string such as "受付,ab12,0,1,0,0,1,1" reads as name, password, four
    ''' AUTH flags, AUTH_SETCHG and CRE_USERID.
    ''' </summary>
    Private Shared Function User(id As String) As String
        Dim t = GetQTUSER(id)
        If t.Rows.Count = 0 Then Return ""
        Dim r = t.Rows(0)
        Return String.Join(",", {"USERNM", "USERPASSWORD", "AUTH_USER", "AUTH_REFER", "AUTH_KEY", "AUTH_DATA", "AUTH_SETCHG", "CRE_USERID"}.Select(Function(c) CStr(r(c))))
    End Function

    <Fact>
    Public Sub Users_new_save_pick_edit_and_delete()
        Ui.LoggedIn(Sub(m)
                        m.tlsMenuFunc05.PerformClick()
                        Dim sh = m.spdUser.ActiveSheet
                        m.btnUserNew.PerformClick()
                        m.txtUserId.Text = "2"
                        m.txtUserNm.Text = "受付"
                        m.txtPwd.Text = "ab12"
                        m.txtPwdConfirm.Text = "ab12"
                        m.chkAuth2.Checked = True
                        m.chkUpdate1.Checked = True
                        Ui.Answer("Yes")
                        m.btnUserSave.PerformClick()
                        ' chkAuth2 and chkUpdate1 were ticked, so AUTH_REFER (the second AUTH
                        ' flag) and AUTH_SETCHG are 1. The first three AUTH flags and AUTH_DATA
                        ' stay 0, and CRE_USERID is 1.
                        Assert.Equal("受付,ab12,0,1,0,0,1,1", User("2"))
                        Assert.Equal({"新規に登録します。よろしいですか？", "登録が完了しました。"}, Ui.Shown)
                        ' The two rows are user "1", which still exists at the end, and the new
                        ' user "2".
                        Assert.Equal(2, sh.RowCount)
                        Assert.Equal("", m.txtUserId.Text)

                        ' picking the row shows the user with the permissions ticked
                        Pick(m.spdUser, 1)
                        Assert.Equal("2", m.txtUserId.Text)
                        Assert.True(m.txtUserId.ReadOnly)
                        Assert.Equal("受付", m.txtUserNm.Text)
                        Assert.Equal("ab12", m.txtPwd.Text)
                        ' The five boxes line up with AUTH_USER, AUTH_REFER, AUTH_SETCHG's
                        ' neighbours in User(): chkAuth1 to chkAuth4 are the four AUTH flags and
                        ' chkUpdate1 is AUTH_SETCHG.
                        Assert.Equal({False, True, False, False, True}, {m.chkAuth1.Checked, m.chkAuth2.Checked, m.chkAuth3.Checked, m.chkAuth4.Checked, m.chkUpdate1.Checked})
                        Assert.True(m.btnUserDel.Enabled)

                        ' edit: overwrite after confirmation
                        m.txtUserNm.Text = "受付係"
                        ' The confirmation is typed again before saving, as on the first save.
                        m.txtPwdConfirm.Text = "ab12"
                        m.chkAuth4.Checked = True
                        Ui.Answer("Yes")
                        m.btnUserSave.PerformClick()
                        ' Ticking chkAuth4 turns the fourth flag (AUTH_DATA) from 0 to 1. The new
                        ' name is saved, and the password and CRE_USERID are unchanged.
                        Assert.Equal("受付係,ab12,0,1,0,1,1,1", User("2"))
                        Assert.Equal("受付係", sh.Cells(1, 1).Text)

                        ' typing an existing ID selects its row
                        m.btnUserNew.PerformClick()
                        ' Focus is set on the ID box before typing and moved away after it, as a
                        ' user leaving the field would do. The asserts that follow expect the
                        ' existing user to be loaded by then.
                        m.txtUserId.Focus()
                        m.txtUserId.Text = "2"
                        m.txtUserNm.Focus()
                        Assert.True(m.txtUserId.ReadOnly)
                        Assert.Equal("受付係", m.txtUserNm.Text)
                        Assert.True(m.chkAuth4.Checked)

                        ' delete it; the logged-in user cannot be deleted
                        Ui.Shown.Clear()
                        Ui.Answer("Yes")
                        m.btnUserDel.PerformClick()
                        Assert.Equal("", User("2"))
                        Assert.Equal(1, sh.RowCount)
                        ' After the delete, row 0 is the only user left, "1". The expected
                        ' messages show that this second attempt is refused at once, with no
                        ' confirmation question.
                        Pick(m.spdUser, 0)
                        m.btnUserDel.PerformClick()
                        Assert.Equal({"ユーザーＩＤ「2」を削除します。よろしいですか？", "削除が完了しました。", "ログイン中のユーザーIDは削除できません。"}, Ui.Shown)
                        Assert.NotEqual("", User("1"))
                    End Sub)
    End Sub

    <Fact>
    Public Sub User_save_refuses_bad_input()
        ' No answer is queued. Each click stops at the first check that fails, giving one message
        ' per click in the order asserted below.
        Ui.LoggedIn(Sub(m)
                        m.tlsMenuFunc05.PerformClick()
                        m.btnUserSave.PerformClick()
                        ' The hyphen is what makes "a-1" fail the half-width alphanumeric check.
                        m.txtUserId.Text = "a-1"
                        m.btnUserSave.PerformClick()
                        m.txtUserId.Text = "3"
                        m.btnUserSave.PerformClick()
                        m.txtUserNm.Text = "O'Neil"
                        m.btnUserSave.PerformClick()
                        m.txtUserNm.Text = "山田"
                        m.btnUserSave.PerformClick()
                        m.txtPwd.Text = "pass"
                        ' The two passwords differ only in case, and that is enough to refuse
                        ' them.
                        m.txtPwdConfirm.Text = "pasS"
                        m.btnUserSave.PerformClick()
                        ' None of the six attempts saved user "3".
                        Assert.Equal("", User("3"))
                        ' With every other field now valid, only the ID itself is refused.
                        m.txtUserId.Text = "1"
                        m.btnUserSave.PerformClick()
                        Assert.Equal({"ユーザーIDが入力されていません。", "ユーザーIDは半角英数字で入力してください。",
                                      "ユーザー名称が入力されていません。",
                                      "ユーザー名称に「'」は使用できません。", "パスワードが入力されていません。",
                                      "パスワードと確認用のパスワードが一致しません。", "初期ユーザーIDは登録できません。"}, Ui.Shown)
                    End Sub)
    End Sub

    <Fact>
    Public Sub Backup_then_restore_brings_the_data_back()
        ' A fresh folder for each run, so the single-file check at 705 cannot see files from an
        ' earlier run. The Finally deletes it with its contents.
        Dim dir = Path.Combine(Path.GetTempPath(), "il-backup-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Try
            Ui.LoggedIn(Sub(m)
                            m.tlsMenuFunc06.PerformClick()
                            ' back up into a chosen folder
                            Ui.FileAnswer(dir)
                            m.btnFolderOpen1.PerformClick()
                            Assert.Equal(dir, m.txtDataBackup.Text)
                            Ui.Answer("Yes")
                            m.btnDataBackup.PerformClick()
                            ' The backup writes exactly one file matching iNAHOIL_*.back into the
                            ' chosen folder.
                            Dim files = Directory.GetFiles(dir, "iNAHOIL_*.back")
                            Assert.Single(files)
                            Assert.Equal("データベースのバックアップが完了しました。", Ui.Shown.Last())
                            ' the program keeps working on its own database
                            Assert.True(InsertQTDL("44", "後で追加", ""))

                            ' restore it; the lock added after the backup is gone
                            Ui.FileAnswer(files(0))
                            m.btnFolderOpen2.PerformClick()
                            Assert.Equal(files(0), m.txtDataRestore.Text)
                            Ui.Answer("Yes")
                            m.btnDataRestore.PerformClick()
                            Assert.Equal("データベースのリストアが完了しました。", Ui.Shown.Last())
                            Assert.Equal(1, GetQTDL().Rows.Count)
                            ' The list on the form is reloaded after the restore, not only the
                            ' table.
                            Assert.Equal(1, m.spdDLList.ActiveSheet.RowCount)
                            Assert.Equal(1, GetQTUSERList().Rows.Count)
                            ' After the restore, at least one file is left in the DB_BK folder
                            ' under the test directory.
                            Assert.NotEmpty(Directory.GetFiles(Ui.Dir & "DB_BK"))
                        End Sub)
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub Backup_and_restore_refuse_an_empty_field_and_a_file_that_is_not_a_backup()
        ' GetTempFileName creates the file. Overwriting it with plain text gives a file that
        ' exists but is not a database.
        Dim bad = Path.GetTempFileName()
        File.WriteAllText(bad, "not a database")
        Try
            Ui.LoggedIn(Sub(m)
                            m.tlsMenuFunc06.PerformClick()
                            ' Both fields are still empty here, so each click stops at its own
                            ' "not specified" message without asking a question.
                            m.btnDataBackup.PerformClick()
                            m.btnDataRestore.PerformClick()
                            m.txtDataRestore.Text = bad
                            Ui.Answer("Yes")
                            ' The one queued "Yes" answers the restore question. The file is
                            ' refused only after that, as the message order shows.
                            m.btnDataRestore.PerformClick()
                            Assert.Equal({"バップアップ先が指定されていません。バックアップ先を選択してください。",
                                          "バップアップデータが指定されていません。バップアップデータを選択してください。",
                                          "データベースのリストアを実行します。現在のデータは置き換えられます。よろしいですか？",
                                          "不正なファイルが指定されました。正しいファイルを指定してください。"}, Ui.Shown)
                            ' still connected to its own database
                            Assert.Equal(1, GetQTUSERList().Rows.Count)
                            ' a backup into a folder that is not there, and a restore that breaks off after the
                            ' database was put aside, fail with the program back on its own database
                            m.txtDataBackup.Text = Path.Combine(Path.GetTempPath(), "il-no-folder")
                            Ui.Answer("Yes")
                            Assert.ThrowsAny(Of Exception)(Sub() m.btnDataBackup.PerformClick())
                            Assert.Equal(ConnectionState.Open, Db_cn.State)
                            ' Restoring from the program's own database path throws
                            ' FileNotFoundException. The connection must still be open afterwards,
                            ' and the user table readable.
                            m.txtDataRestore.Text = g_MdbPath
                            Ui.Answer("Yes")
                            Assert.Throws(Of FileNotFoundException)(Sub() m.btnDataRestore.PerformClick())
                            Assert.Equal(ConnectionState.Open, Db_cn.State)
                            Assert.Equal(1, GetQTUSERList().Rows.Count)
                        End Sub)
        Finally
            ' Removes the temporary file even when an assertion failed.
            File.Delete(bad)
        End Try
    End Sub
End Class
