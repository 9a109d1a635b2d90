' The lock list on the lock selection tab, without a connected lock.
Public Class LockListTests

    ''' <summary>
    ''' Flattens the lock table from GetQTDL into "ID=name" pairs joined by commas, in the order the
    ''' rows come back, so one string assertion checks the whole table. For example, the initial
    ''' lock plus lock 12 gives "0=初期ドアロック,12=倉庫".
    ''' </summary>
    Private Shared Function Names() As String
        Return String.Join(",", GetQTDL().Rows.Cast(Of DataRow).Select(Function(r) r("DL_ID") & "=" & r("DL_NM")))
    End Function

    <Fact>
    Public Sub Register_rename_and_pick_a_lock()
        Ui.LoggedIn(Sub(m)
                        Dim sh = m.spdDLList.ActiveSheet
                        m.txtInfo01.Text = "12"
                        m.txtInfo06.Text = "倉庫"
                        ' The Yes is queued before the click so that it answers the
                        ' register-new-lock question. Without a queued answer, Ui presses the
                        ' box's first button.
                        Ui.Answer("Yes")
                        m.btnDLListUpd.PerformClick()
                        Assert.Equal("0=初期ドアロック,12=倉庫", Names())
                        Assert.Equal(2, sh.RowCount)
                        ' The ID typed as "12" is stored as 12 but shown in column 1 of the second
                        ' row padded to four digits.
                        Assert.Equal("0012", sh.Cells(1, 1).Text)
                        Assert.Equal("倉庫", sh.Cells(1, 2).Text)
                        ' Last() is the completion box, which follows the confirmation that was
                        ' answered Yes.
                        Assert.Equal("登録が完了しました。", Ui.Shown.Last())
                        ' The lock combo lists each lock as its padded ID followed by its name in
                        ' brackets.
                        Assert.Contains("0012[倉庫]", m.cmbCondDLId.Items.Cast(Of Object).Select(Function(i) i.ToString()))

                        ' picking the initial lock shows it; typing the new one's ID back brings its name
                        Pick(m.spdDLList, 0)
                        Assert.Equal("0000", m.txtInfo01.Text)
                        Assert.Equal("初期ドアロック", m.txtInfo06.Text)
                        ' The name lookup is expected only after focus leaves the ID box, so focus
                        ' is moved into the ID box and then on to the name box. That lookup also
                        ' moves the grid's active row to the matching lock, row 1.
                        m.txtInfo01.Focus()
                        m.txtInfo01.Text = "12"
                        m.txtInfo06.Focus()
                        Assert.Equal("倉庫", m.txtInfo06.Text)
                        Assert.Equal(1, sh.ActiveRowIndex)

                        ' renaming asks to overwrite
                        m.txtInfo06.Text = "第二倉庫"
                        Ui.Answer("Yes")
                        m.btnDLListUpd.PerformClick()
                        ' The overwrite question is the second-to-last box, because one more box
                        ' follows the Yes.
                        Assert.Equal("入力されたドアロックIDは既に登録されています。上書きしますか？", Ui.Shown(Ui.Shown.Count - 2))
                        Assert.Equal("0=初期ドアロック,12=第二倉庫", Names())
                        Assert.Equal("第二倉庫", sh.Cells(1, 2).Text)
                    End Sub)
    End Sub

    ''' <summary>
    ''' The first three clicks each stop at a check that asks nothing, so no answer is queued for
    ''' them. Only the fourth reaches a question, and it gets No.
    ''' </summary>
    <Fact>
    Public Sub Register_refuses_empty_fields_a_quote_and_the_initial_lock()
        Ui.LoggedIn(Sub(m)
                        m.txtInfo01.Text = "5"
                        ' The name is still empty here, which gives the first expected message.
                        m.btnDLListUpd.PerformClick()
                        m.txtInfo06.Text = "A'B"
                        m.btnDLListUpd.PerformClick()
                        m.txtInfo01.Text = "0"
                        m.txtInfo06.Text = "入口"
                        m.btnDLListUpd.PerformClick()
                        ' No to the new-registration question stores nothing, so only the initial
                        ' lock remains.
                        Ui.Answer("No")
                        m.txtInfo01.Text = "7"
                        m.btnDLListUpd.PerformClick()
                        Assert.Equal({"ドアロック名称が入力されていません。", "ドアロック名称に「'」は使用できません。",
                                      "初期ドアロックは登録できません。", "新規に登録します。よろしいですか？"}, Ui.Shown)
                        Assert.Equal("0=初期ドアロック", Names())
                    End Sub)
    End Sub

    <Fact>
    Public Sub Delete_a_lock_but_not_the_initial_or_the_connected_one()
        Ui.LoggedIn(Sub(m)
                        Dim sh = m.spdDLList.ActiveSheet
                        m.txtInfo01.Text = "3"
                        m.txtInfo06.Text = "裏口"
                        Ui.Answer("Yes")
                        m.btnDLListUpd.PerformClick()
                        ' Clearing Shown keeps the registration messages out of the final list.
                        Ui.Shown.Clear()
                        ' Row 0 is the initial lock, whose refusal needs no answer.
                        Pick(m.spdDLList, 0)
                        m.btnDLListDelete.PerformClick()
                        ' the connected lock carries the mark ○
                        sh.Cells(1, 0).Text = "○"
                        Pick(m.spdDLList, 1)
                        m.btnDLListDelete.PerformClick()
                        ' Replacing the mark lets the delete reach its confirmation question.
                        sh.Cells(1, 0).Text = "×"
                        Ui.Answer("Yes")
                        m.btnDLListDelete.PerformClick()
                        Assert.Equal({"初期ドアロックは削除できません。", "接続中のドアロックは削除できません。",
                                      "ドアロックＩＤ「0003」を削除します。よろしいですか？", "削除が完了しました。"}, Ui.Shown)
                        Assert.Equal("0=初期ドアロック", Names())
                        Assert.Equal(1, sh.RowCount)
                        ' After the delete the combo holds two items, one more than the remaining
                        ' lock.
                        Assert.Equal(1, m.cmbCondDLId.Items.Count - 1)
                    End Sub)
    End Sub
End Class
