' The key database tab (search, sort, register/edit, delete) and the edit list.
Imports System.Reflection

Public Class KeyDatabaseTests
    ''' <summary>
    ''' Holds the first exception thrown inside a dialog callback. Dialog sets it only while it is
    ''' still Nothing, and OnDbTab clears it before a test and rethrows it afterwards.
    ''' </summary>
    Private failure As Exception

    <Fact>
    Public Sub Register_a_key_from_the_card_reader_with_a_photo_then_edit_it()
        ' The card file stands in for the reader. Its path goes into SONY_IDM_CARD, and btnRead is
        ' expected to return its lowercase hex line in uppercase.
        Dim card = Path.Combine(Path.GetTempPath(), "keydb_card")
        Dim png = Path.Combine(Path.GetTempPath(), "keydb_photo.png")
        Dim enc = Path.Combine(Path.GetTempPath(), "keydb_encrypted.png")
        ' An 8x8 image with one red pixel at (1,1). After the photo has been stored, re-encrypted
        ' and decrypted, this pixel is checked again to show the content survived.
        Using bmp As New Bitmap(8, 8)
            bmp.SetPixel(1, 1, Color.Red)
            bmp.Save(png, Imaging.ImageFormat.Png)
        End Using
        File.WriteAllText(card, "0123456789abcdef" & vbLf)
        Environment.SetEnvironmentVariable("SONY_IDM_CARD", card)
        Try
            OnDbTab(Sub(m)
                        ' a backup that failed just before (its error is still in Err) does not stop the photo pick
                        m.tlsMenuFunc06.PerformClick()
                        ' The backup target is a folder the test expects not to exist, so the
                        ' backup click below throws. The point is that the exception left behind
                        ' does not block the later photo pick.
                        m.txtDataBackup.Text = Path.Combine(Path.GetTempPath(), "il-no-folder")
                        ' Answers the backup confirmation, which is why the backup question is the
                        ' first entry in Ui.Shown at the end.
                        Ui.Answer("Yes")
                        Assert.ThrowsAny(Of Exception)(Sub() m.btnDataBackup.PerformClick())
                        ' Goes back to the key database tab, the same menu item OnDbTab uses,
                        ' after the backup attempt on the other function.
                        m.tlsMenuFunc04.PerformClick()
                        ' The dialog handler is registered before the button that opens the dialog
                        ' is pressed (btnDBUpd below). The callback then runs while frmUserEdit is
                        ' shown.
                        Dialog(Of frmUserEdit)(Sub(f)
                                                   f.btnRead.PerformClick()
                                                   Assert.Equal("0123456789ABCDEF", f.txtIDm.Text)
                                                   f.txtName.Text = "Suzuki"
                                                   ' Selecting index 1 in both combos makes the saved
                                                   ' row show the "[タグキー]" suffix on the name and "2"
                                                   ' in the rank column.
                                                   f.cmbKeyKbn.SelectedIndex = 1
                                                   f.cmbRank.SelectedIndex = 1
                                                   f.txtCtrlNo.Text = "7"
                                                   ' Queues the path the file dialog opened by
                                                   ' btnImgSel will return. The 300 ms pump gives the
                                                   ' preview time to load before it is checked.
                                                   Ui.FileAnswer(png)
                                                   f.btnImgSel.PerformClick()
                                                   Ui.Pump(300)
                                                   Assert.NotNull(f.PicPreview.Image)
                                                   ' Saves the new key, which adds "新規に登録します。よろしいですか？"
                                                   ' and "登録が完了しました。" to Ui.Shown.
                                                   f.btnPro_1.PerformClick()
                                               End Sub)
                        m.btnDBUpd.PerformClick()
                        Dim sh = m.spdDb.ActiveSheet
                        ' Row 0, cells 1 to 4 hold the name with its kind suffix, the IDm, the
                        ' rank and the control number.
                        Assert.Equal({"Suzuki [タグキー]", "0123456789ABCDEF", "2", "7"}, Enumerable.Range(1, 4).Select(Function(c) sh.Cells(0, c).Text))
                        ' Cell 8 holds the stored photo's file name, relative to the Img folder
                        ' under Ui.Dir.
                        Assert.True(File.Exists(Ui.Dir & "Img/" & sh.Cells(0, 8).Text))
                        ' an encrypted photo from outside Img (a copy of a stored one) is stored encrypted once
                        File.Copy(Ui.Dir & "Img/" & sh.Cells(0, 8).Text, enc, True)
                        ' a double click on the row opens it again, loaded from the database
                        Dialog(Of frmUserEdit)(Sub(f)
                                                   ' These values come from the stored key, not from
                                                   ' the earlier dialog. An existing key's IDm cannot
                                                   ' be re-read, so btnRead is disabled.
                                                   Assert.Equal({"Suzuki", "7"}, {f.txtName.Text, f.txtCtrlNo.Text})
                                                   Assert.Equal(1, f.cmbRank.SelectedIndex)
                                                   Assert.NotNull(f.PicPreview.Image)
                                                   Assert.False(f.btnRead.Enabled)
                                                   f.txtName.Text = "Sato"
                                                   ' The chosen photo is the already encrypted stored
                                                   ' file. The check after saving shows it is not
                                                   ' encrypted a second time.
                                                   Ui.FileAnswer(enc)
                                                   f.btnImgSel.PerformClick()
                                                   Ui.Pump(300)
                                                   f.btnPro_1.PerformClick()
                                               End Sub)
                        ' The double click on row 0 opens the dialog whose handler was registered
                        ' just above.
                        Mouse(m.spdDb, 0, 1, True)
                        Assert.Equal("Sato [タグキー]", sh.Cells(0, 1).Text)
                        ' Decrypting the newly stored photo once over png must give back the
                        ' red-pixel image. If the copy had been encrypted again, a single
                        ' decryption would not restore it.
                        Assert.True(DecryptFile(Ui.Dir & "Img/" & sh.Cells(0, 8).Text, png))
                        Using photo As New Bitmap(png)
                            Assert.Equal(Color.Red.ToArgb(), photo.GetPixel(1, 1).ToArgb())
                        End Using
                        ' The overwrite question appears because the second save targets a key
                        ' that is already registered. No answer is queued for either confirmation,
                        ' yet both saves complete.
                        Assert.Equal({"データベースのバックアップを実行します。よろしいですか？", "新規に登録します。よろしいですか？", "登録が完了しました。", "入力されたカギ情報は既に登録されています。上書きしますか？", "登録が完了しました。"}, Ui.Shown)
                    End Sub)
        Finally
            ' Clears the reader variable so later tests see no card.
            Environment.SetEnvironmentVariable("SONY_IDM_CARD", Nothing)
            File.Delete(card) : File.Delete(png) : File.Delete(enc)
        End Try
    End Sub

    <Fact>
    Public Sub User_edit_refuses_bad_input()
        OnDbTab(Sub(m)
                    ' Seeds the key whose IDm is typed later in lowercase, to trigger the
                    ' duplicate check.
                    AddKey("00000000000000A1", "Tanaka", "4", "3")
                    Dialog(Of frmUserEdit)(Sub(f)
                                               f.btnRead.PerformClick()          ' no card on the reader
                                               Assert.Equal("", f.txtIDm.Text)
                                               ' Each refused save shows one message and leaves the
                                               ' dialog open, so the same form is reused for the
                                               ' next bad value.
                                               f.txtName.Text = ""
                                               f.btnPro_1.PerformClick()
                                               f.txtName.Text = "O'Hara"
                                               f.btnPro_1.PerformClick()
                                               f.txtName.Text = "Ohara"
                                               f.btnPro_1.PerformClick()
                                               f.txtIDm.Text = "0123"
                                               f.btnPro_1.PerformClick()
                                               f.txtIDm.Text = "0123456789ABCDEG"
                                               f.btnPro_1.PerformClick()
                                               ' A control number above 250 is cut back to 250 as
                                               ' it is typed, before any save.
                                               f.txtCtrlNo.Text = "300"
                                               Assert.Equal("250", f.txtCtrlNo.Text)
                                               ' The lowercase IDm matches the stored uppercase
                                               ' key, so the overwrite question appears. Answering
                                               ' No keeps the stored name "Tanaka", as the last
                                               ' assert shows.
                                               f.txtIDm.Text = "00000000000000a1"
                                               Ui.Answer("No")
                                               f.btnPro_1.PerformClick()
                                               ' btnPro_0 closes the dialog without saving. The
                                               ' following btnDBUpd click only reloads the grid.
                                               f.btnPro_0.PerformClick()
                                           End Sub)
                    m.btnDBUpd.PerformClick()
                    Assert.Equal({"名前が入力されていません。", "名前に「'」は使用できません。", "カギ情報が入力されていません。",
                                  "カギ情報は16桁入力してください。", "カギ情報は半角英数字(0～9,A～F)で入力してください。",
                                  "入力されたカギ情報は既に登録されています。上書きしますか？"}, Ui.Shown)
                    Assert.Equal("Tanaka", GetUserNm("00000000000000A1"))
                End Sub)
    End Sub

    <Fact>
    Public Sub Search_and_sort_the_key_database()
        OnDbTab(Sub(m)
                    AddKey("00000000000000A1", "Tanaka", "4", "3")
                    ' Yamada is the only key with sex "2", which the woman filter below relies on.
                    AddKey("00000000000000B1", "Yamada", "2", "1", "2")
                    AddKey("00000000000000C1", "", "4", "0")
                    ' The default sort orders the three rows A1, B1, C1.
                    m.btnDefSortDb.PerformClick()
                    Assert.Equal({"A1", "B1", "C1"}, Keys(m.spdDb, 2))
                    ' "ana" matches as a part of "Tanaka", so the name filter matches substrings.
                    Search(m, Sub(f) f.txtName.Text = "ana")
                    Assert.Equal({"A1"}, Keys(m.spdDb, 2))
                    ' Search-dialog rank index 2 selects the rank-"2" key, B1.
                    Search(m, Sub(f) f.cmbRank.SelectedIndex = 2)
                    Assert.Equal({"B1"}, Keys(m.spdDb, 2))
                    Search(m, Sub(f)
                                  ' Both conditions must hold: B1 is the woman and has number 1.
                                  f.chkWoMan.Checked = True
                                  f.txtCtrlNo.Text = "1"
                              End Sub)
                    Assert.Equal({"B1"}, Keys(m.spdDb, 2))
                    Search(m, Sub(f)
                                  f.txtName.Text = "O'"
                                  f.btnPro_1.PerformClick()             ' refused; the dialog stays
                                  f.txtName.Text = "Suzuki"
                              End Sub)
                    ' A search with no match empties the grid and shows the no-data message.
                    Assert.Equal(0, m.spdDb.ActiveSheet.RowCount)
                    Assert.Equal({"名前に「'」は使用できません。", "検索条件に該当するデータがありません。"}, Ui.Shown)
                    m.btnDefSortDb.PerformClick()
                    Mouse(m.spdDb, -1, 1)                                ' names show ascending: now descending
                    Assert.Equal({"C1", "B1", "A1"}, Keys(m.spdDb, 2))
                    ' Control numbers are C1 0, B1 1, A1 3, so an ascending sort gives C1, B1, A1
                    ' and a second click reverses it.
                    Mouse(m.spdDb, -1, 4)                                ' numbers, ascending
                    Assert.Equal({"C1", "B1", "A1"}, Keys(m.spdDb, 2))
                    Mouse(m.spdDb, -1, 4)
                    Assert.Equal({"A1", "B1", "C1"}, Keys(m.spdDb, 2))
                    ' After header sorts in both directions, btnDefSortDb still restores A1, B1,
                    ' C1.
                    Mouse(m.spdDb, -1, 1)
                    m.btnDefSortDb.PerformClick()
                    Assert.Equal({"A1", "B1", "C1"}, Keys(m.spdDb, 2))
                End Sub)
    End Sub

    <Fact>
    Public Sub Delete_checked_keys()
        OnDbTab(Sub(m)
                    AddKey("00000000000000A1", "Tanaka", "4", "3")
                    AddKey("00000000000000B1", "Yamada", "2", "1")
                    AddKey("00000000000000C1", "", "4", "0")
                    m.btnDefSortDb.PerformClick()
                    m.btnDBDel.PerformClick()                            ' nothing checked
                    ' Row 0 is A1 after the default sort. Listing it up puts A1 in the edit list,
                    ' which is checked after the delete.
                    m.spdDb.ActiveSheet.Cells(0, 0).Value = True
                    m.btnListUp.PerformClick()
                    m.spdDb.ActiveSheet.Cells(0, 0).Value = True
                    m.spdDb.ActiveSheet.Cells(2, 0).Value = True
                    ' Answering No leaves all three rows in place. The second delete has no queued
                    ' answer and goes ahead, which is why the question appears twice in Ui.Shown.
                    Ui.Answer("No")
                    m.btnDBDel.PerformClick()
                    Assert.Equal(3, m.spdDb.ActiveSheet.RowCount)
                    m.btnDBDel.PerformClick()
                    Assert.Equal({"B1"}, Keys(m.spdDb, 2))
                    ' A1 and C1 are gone from the stored keys too, not only from the grid.
                    Assert.False(ChkQTREGISTERKEY("00000000000000A1") OrElse ChkQTREGISTERKEY("00000000000000C1"))
                    ' The edit list keeps A1's row, but its name column now shows 未登録 because the
                    ' key is no longer in the database.
                    Assert.Equal("未登録", m.spdEditList.ActiveSheet.Cells(0, 1).Text)
                    Assert.Equal({"チェックされた行がありません。", "チェックされた行をリストに反映します。よろしいですか？", "リストへの反映が完了しました。",
                                  "チェックされた行を削除します。よろしいですか？", "チェックされた行を削除します。よろしいですか？", "削除が完了しました。"}, Ui.Shown)
                End Sub)
    End Sub

    <Fact>
    Public Sub Take_keys_into_the_edit_list_set_kind_and_number_and_number_them()
        OnDbTab(Sub(m)
                    AddKey("00000000000000A1", "Tanaka", "4", "5")
                    AddKey("00000000000000B1", "Yamada", "4", "0")
                    AddKey("00000000000000C1", "", "2", "0")
                    m.btnDefSortDb.PerformClick()
                    m.chkSpdDbAll.Checked = True
                    m.btnListUp.PerformClick()
                    Dim el = m.spdEditList.ActiveSheet
                    ' Listing up orders the rows C1 (rank 2), then B1 and A1 (rank 4). Stored
                    ' numbers of 0 come out as 1, which is why the number column reads 1, 1, 5.
                    Assert.Equal({"C1", "B1", "A1"}, Keys(m.spdEditList, 4))
                    Assert.Equal({"1", "1", "5"}, Col(el, 3))
                    Assert.Equal({"Ｍカード", "ユーザーカード", "ユーザーカード"}, Col(el, 2))
                    ' The spread hosts a DataGridView. Its indexer takes (column, row), so g(3, 2)
                    ' is row 2, A1's number cell.
                    Dim g = m.spdEditList.Controls.OfType(Of DataGridView)().First()
                    Ui.Pump(50)
                    g(3, 2).Value = "2"                                 ' A's number
                    ' Changing B1's kind to Ｍカード sets its rank to 2 (hidden column 5). Both grid
                    ' edits are stored at once, as Edits shows.
                    g(2, 1).Value = "Ｍカード"                           ' B becomes an M card
                    Assert.Equal("2", el.Cells(1, 5).Text)
                    Assert.Equal({"00000000000000A1|2|4", "00000000000000B1|1|2", "00000000000000C1|1|2"}, Edits())
                    ' Numbering restarts for each kind. The two M cards B1 and C1 get 1 and 2, and
                    ' the only user card A1 gets 1. The rows are then ordered B1, C1, A1.
                    m.btnAutoCtrlNo.PerformClick()
                    Assert.Equal({"B1", "C1", "A1"}, Keys(m.spdEditList, 4))
                    Assert.Equal({"00000000000000A1|1|4", "00000000000000B1|1|2", "00000000000000C1|2|2"}, Edits())
                    Assert.Equal({"チェックされた行をリストに反映します。よろしいですか？", "リストへの反映が完了しました。",
                                  "管理番号の自動採番を実行します。よろしいですか？", "管理番号の自動採番が完了しました。"}, Ui.Shown)
                End Sub)
    End Sub

    <Fact>
    Public Sub Edit_list_rows_are_removed_written_back_sorted_and_checked_all()
        OnDbTab(Sub(m)
                    AddKey("00000000000000A1", "Tanaka", "4", "2")
                    ' InsertQTDATAEDIT takes key, rank and number, so D1 is a rank-2 M card with
                    ' number 7.
                    InsertQTDATAEDIT("00000000000000D1", "2", "7")      ' a key the database lacks
                    InsertQTDATAEDIT("00000000000000E1", "4", "1")
                    m.btnDefSortDb.PerformClick()
                    m.spdDb.ActiveSheet.Cells(0, 0).Value = True
                    ' Besides adding A1, listing up reloads the edit list, so D1 and E1 written
                    ' straight to the store appear too.
                    m.btnListUp.PerformClick()                          ' reloads the edit list
                    Mouse(m.spdEditList, -1, 4)
                    Assert.Equal({"E1", "D1", "A1"}, Keys(m.spdEditList, 4))
                    m.btnDefSortEditList.PerformClick()
                    Dim el = m.spdEditList.ActiveSheet
                    ' This order fits kind first (D1 is the M card), then number (E1 has 1, A1 has
                    ' 2).
                    Assert.Equal({"D1", "E1", "A1"}, Keys(m.spdEditList, 4))
                    m.chkSpdEditListAll.Checked = True
                    Assert.Equal({True, True, True}, Enumerable.Range(0, 3).Select(Function(r) el.Cells(r, 0).Value))
                    m.chkSpdEditListAll.Checked = False
                    el.Cells(1, 0).Value = True
                    ' Only checked rows are removed, and the removal reaches the stored edit list
                    ' without a confirmation being asserted.
                    m.btnEditListDel.PerformClick()
                    Assert.Equal({"D1", "A1"}, Keys(m.spdEditList, 4))
                    Assert.Equal({"00000000000000A1|2|4", "00000000000000D1|7|2"}, Edits())
                    el.Cells(0, 0).Value = True
                    el.Cells(1, 0).Value = True
                    ' Writing the checked rows back registers D1 in the database, taking number
                    ' and rank from the edit list and KEY_IDKBN 99.
                    m.btnLsitDL.PerformClick()
                    Assert.Equal({"A1", "D1"}, Keys(m.spdDb, 2))
                    Dim d = GetQTREGISTERKEY("00000000000000D1").Rows(0)
                    Assert.Equal("7|2|99", d("CTRL_NO") & "|" & d("RANK") & "|" & d("KEY_IDKBN"))
                End Sub)
    End Sub

    <Fact>
    Public Sub Closed_key_dialogs_are_disposed_before_the_collector_finds_them()
        ' A dialog left to its finalizer is disposed on the finalizer's thread, where laying out its owner (the main
        ' window) ends the program.
        Dim closed As New List(Of Form)
        OnDbTab(Sub(m)
                    AddKey("00000000000000A1", "Tanaka", "4", "3")
                    ' The search dialog is recorded too, so three forms must end up disposed: one
                    ' search and two key dialogs.
                    Search(m, Sub(f) closed.Add(f))
                    ' One pass opens the key dialog for a new key and one for an existing row.
                    ' Each time the handler is registered before the open action runs.
                    For Each open As Action In {Sub() m.btnDBUpd.PerformClick(), Sub() Mouse(m.spdDb, 0, 1, True)}
                        Dialog(Of frmUserEdit)(Sub(f)
                                                   closed.Add(f)
                                                   f.Close()
                                               End Sub)
                        open()
                    Next
                    Assert.Equal({True, True, True}, closed.Select(Function(f) f.IsDisposed))
                End Sub)
    End Sub

    ''' <summary>Logs in and runs act on the main window showing the key database tab.</summary>
    Private Sub OnDbTab(act As Action(Of frmMain))
        ' Cleared so a failure kept by an earlier test is not rethrown here.
        failure = Nothing
        Try
            Ui.LoggedIn(Sub(m)
                            m.tlsMenuFunc04.PerformClick()
                            act(m)
                        End Sub)
        Finally
            ' The rethrow carries every message shown so far, so a failed assert inside a dialog
            ' also reports what the program had said.
            If failure IsNot Nothing Then Throw New Exception(String.Join(" / ", Ui.Shown), failure)
        End Try
    End Sub

    ''' <summary>Ui.OnForm, keeping a failed assert to rethrow and closing the dialog on it.</summary>
    Private Sub Dialog(Of T As Form)(act As Action(Of T))
        Ui.OnForm(Of T)(Sub(f)
                            Try
                                ' An assert that fails inside a dialog is caught rather than left
                                ' to escape the callback. The form is closed so the code that
                                ' opened it can go on, and the first failure is rethrown by
                                ' OnDbTab.
                                act(f)
                            Catch ex As Exception
                                If failure Is Nothing Then failure = ex
                                f.Close()
                            End Try
                        End Sub)
    End Sub

    Private Sub AddKey(id As String, name As String, rank As String, no As String, Optional sex As String = "1")
        ' Inserts straight into the key table with KEY_IDKBN "1" and no photo. The assert requires
        ' the insert to report success.
        Assert.True(InsertQTREGISTERKEY(New gt_RegistKey With {.KEY_ID = id, .KEY_IDKBN = "1", .CTRL_NO = no, .RANK = rank, .EMP_CD = "",
                                        .USERNM = name, .USERSEX = sex, .REMARKS = "", .CRE_USERID = "1", .IMG_FILEPATH = ""}))
    End Sub

    ''' <summary>Opens the search dialog from the tab, fills it with fill and presses 検索.</summary>
    Private Sub Search(m As frmMain, fill As Action(Of frmSearch))
        Dialog(Of frmSearch)(Sub(f)
                                 fill(f)
                                 f.btnPro_1.PerformClick()
                             End Sub)
        ' The results asserted after a search come from this reload of the grid, after the dialog
        ' has closed.
        m.btnDBRefresh.PerformClick()
    End Sub

    ''' <summary>The last two characters of the key IDs in a grid's column, top to bottom.</summary>
    Private Function Keys(spd As FarPoint.Win.Spread.FpSpread, c As Integer) As String()
        ' Keys are 16 characters, so Substring(14) keeps the last two. For example,
        ' "00000000000000A1" gives "A1".
        Return Col(spd.ActiveSheet, c).Select(Function(k) k.Substring(14)).ToArray()
    End Function

    Private Function Col(sh As FarPoint.Win.Spread.SheetView, c As Integer) As String()
        Return Enumerable.Range(0, sh.RowCount).Select(Function(r) sh.Cells(r, c).Text).ToArray()
    End Function

    ''' <summary>The edit list as stored: "key|number|rank" by key.</summary>
    Private Function Edits() As String()
        ' Each row becomes "key|number|rank" and the list is sorted, so comparisons do not depend
        ' on the stored row order.
        Return GetQTDATAEDITList("", 1).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("KEY_ID") & "|" & r("CTRL_NO") & "|" & r("RANK"))).OrderBy(Function(x) x).ToArray()
    End Function

    ''' <summary>Clicks (or double-clicks) a cell of a grid with the mouse; row -1 is the column header.</summary>
    Private Sub Mouse(spd As FarPoint.Win.Spread.FpSpread, row As Integer, col As Integer, Optional twice As Boolean = False)
        ' Pumping first lets the grid lay out, so the cell rectangles are current.
        Ui.Pump(50)
        Dim g = spd.Controls.OfType(Of DataGridView)().First()
        ' Row -1 yields the column header's rectangle, which is how header sorts are clicked.
        Dim r = g.GetCellDisplayRectangle(col, row, False)
        Dim e As New MouseEventArgs(MouseButtons.Left, If(twice, 2, 1), r.X + r.Width \ 2, r.Y + r.Height \ 2, 0)
        ' Calls the grid's protected OnMouseClick or OnMouseDoubleClick with a left-button event
        ' at the cell's centre. The handlers then run as for a real click without moving the
        ' pointer.
        GetType(Control).GetMethod(If(twice, "OnMouseDoubleClick", "OnMouseClick"), BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g, {e})
    End Sub
End Class
