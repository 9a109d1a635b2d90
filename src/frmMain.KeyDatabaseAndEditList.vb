' Handles the buttons of the database tab (spdDb) and the edit-list tab (spdEditList). It prints,
' deletes and sorts registered keys, and moves key rows between the key master, the edit-list
' table, a door-lock download and encrypted list files. Most handlers that write data follow one
' pattern: scan the column 0 checkboxes, confirm through OutputMESSAGE, then write between
' BeginTransaction and CommitTransaction, rolling back and leaving on the first failed call. Print
' and export first copy the checked rows onto the separate sheets spdDb_Taihi and
' spdEditList_taihi, which leaves the visible grids as they are. Opening a file uses
' spdEditList_taihi as its load buffer. After a write, SearchSpdDb or SearchSpdEditList reloads
' the affected grid.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "データベース編集タブ"

    '----------------------------------------------------------------------------
    '　機能：データベースタブ イベント
    '----------------------------------------------------------------------------

    '-----------------------------------------------------
    'データベースタブ:印刷ボタン
    '-----------------------------------------------------
    Private Sub btnPrintDb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintDb.Click

        Dim intCnt As Integer = 0
        ' The print settings are built here but attached to the print sheet only after the user
        ' confirms below.
        Dim tpInfo As New FarPoint.Win.Spread.PrintInfo

        Try

            Dim objSheet As SheetView
            objSheet = spdDb.ActiveSheet

            '印刷シート初期化
            spdDb_Taihi.ActiveSheet.RowCount = 0

            ' Clearing the print sheet first means each print holds only this click's checked
            ' rows. Each checked row is appended as a new last row, and columns 1 to 10 are copied
            ' as text.
            For intCnt = 0 To objSheet.RowCount - 1

                ' Column 0 is the checkbox column, and only a cell whose value equals True counts
                ' as checked.
                If objSheet.Cells.Item(intCnt, 0).Value = True Then
                    spdDb_Taihi.ActiveSheet.RowCount = spdDb_Taihi.ActiveSheet.RowCount + 1
                    spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 1).Text = objSheet.Cells(intCnt, 1).Text
                    spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 2).Text = objSheet.Cells(intCnt, 2).Text
                    spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 3).Text = objSheet.Cells(intCnt, 3).Text
                    spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 4).Text = objSheet.Cells(intCnt, 4).Text
                    spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 5).Text = objSheet.Cells(intCnt, 5).Text
                    spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 6).Text = objSheet.Cells(intCnt, 6).Text
                    ' Column 7 alone has its CRLF pairs turned into bare line feeds before it
                    ' lands on the print sheet.
                    spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 7).Text = objSheet.Cells(intCnt, 7).Text.Replace(vbCrLf, vbLf)
                    spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 8).Text = objSheet.Cells(intCnt, 8).Text
                    spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 9).Text = objSheet.Cells(intCnt, 9).Text
                    spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 10).Text = objSheet.Cells(intCnt, 10).Text

                End If

            Next intCnt

            '印刷シートの行数が0の場合
            If spdDb_Taihi.ActiveSheet.RowCount = 0 Then
                ' With no checked rows, the nothing-selected message is shown and nothing is
                ' printed.
                Call OutputMESSAGE(INT_MESSAGE_SEQ_24)
                Exit Sub
            End If

            objSheet = Nothing

            ' SheetView here is a local variable naming the print sheet, not the type; its active
            ' row is re-colored around the print.
            Dim SheetView As FarPoint.Win.Spread.SheetView = spdDb_Taihi.ActiveSheet

            ' Answering No cancels. The copied rows stay on the print sheet.
            If OutputMESSAGE(INT_MESSAGE_SEQ_32, "チェックされた行の印刷") = DialogResult.No Then
                Exit Sub
            End If

            '選択行を反転
            spdDb_Taihi.ActiveSheet.Columns(1).Width = spdDb.ActiveSheet.Columns(1).Width
            ' Columns 1 and 2 are the only ones left visible when printing, so their widths are
            ' taken from the on-screen grid.
            spdDb_Taihi.ActiveSheet.Columns(2).Width = spdDb.ActiveSheet.Columns(2).Width
            ' The print sheet's active row is reset to the window color so it prints without a
            ' highlight. After printing, the same row is painted light green (128,255,128).
            SheetView.Cells(SheetView.ActiveRowIndex, 0, SheetView.ActiveRowIndex, SheetView.ColumnCount - 1).BackColor = SystemColors.Window

            With tpInfo
                .ShowRowHeaders = False
                .Margin.Header = 15
                .Margin.Left = 35
                ' The header uses Spread's print-header codes: a centered bold title, then a
                ' right-aligned timestamp and the page number over the page count.
                .Header = "/c/fb1データベース/r/fb0" & Now.ToString("yyyy/MM/dd HH:mm:ss") & "  /p／/pc"
                ' With both flags set, the user gets the print dialog and a preview before
                ' anything reaches the printer.
                .ShowPrintDialog = True
                .Preview = True
            End With

            ' Hiding column 0 and every column from 3 on leaves only columns 1 and 2 on the page.
            ' Both hides are undone right after PrintSheet, so later copies to this sheet still
            ' see all columns.
            spdDb_Taihi.ActiveSheet.Columns(0).Visible = False
            spdDb_Taihi.ActiveSheet.Columns(3, spdDb_Taihi.ActiveSheet.ColumnCount - 1).Visible = False

            spdDb_Taihi.ActiveSheet.PrintInfo = tpInfo
            spdDb_Taihi.PrintSheet(spdDb_Taihi.ActiveSheet)

            spdDb_Taihi.ActiveSheet.Columns(0).Visible = True
            spdDb_Taihi.ActiveSheet.Columns(3, spdDb_Taihi.ActiveSheet.ColumnCount - 1).Visible = True

            '反転してた行を解除
            SheetView.Cells(SheetView.ActiveRowIndex, 0, SheetView.ActiveRowIndex, SheetView.ColumnCount - 1).BackColor = Color.FromArgb(128, 255, 128)
            SheetView = Nothing

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    '-----------------------------------------------------
    'データベースタブ:チェックした行を削除
    '-----------------------------------------------------
    Private Sub btnDBDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDBDel.Click

        Dim intCnt As Integer = 0
        Dim intCnt2 As Integer = 0
        Dim blnFlg As Boolean = False

        Try

            ' The first pass only checks whether any row is checked; the deletes happen in the
            ' second pass.
            Dim objSheet As SheetView = spdDb.ActiveSheet
            'チェックの入っている行を確認
            For intCnt = 0 To objSheet.RowCount - 1
                If objSheet.Cells(intCnt, 0).Value = True Then
                    blnFlg = True
                    Exit For
                End If
            Next intCnt

            'チェックの入った行がなかったら抜ける
            If blnFlg = False Then
                Call OutputMESSAGE(INT_MESSAGE_SEQ_24)
                Exit Sub
            End If

            ' INT_MESSAGE_SEQ_46 is the confirmation; answering No leaves before any transaction
            ' starts.
            If OutputMESSAGE(INT_MESSAGE_SEQ_46) = DialogResult.No Then
                Exit Sub
            End If

            ' One transaction covers every deleted row, so a failed delete rolls back all
            ' key-master deletes made in this click.
            BeginTransaction()

            For intCnt = 0 To objSheet.RowCount - 1

                ' The For bound was fixed at the original RowCount, but rows are removed inside
                ' the loop. This check stops the index from running past the shrunken sheet.
                If intCnt > objSheet.RowCount - 1 Then
                    Exit For
                End If
                If objSheet.Cells(intCnt, 0).Value = True Then

                    '鍵マスタ削除
                    If DeleteQTREGISTERKEY(objSheet.Cells(intCnt, 2).Text) = False Then
                        RollbackTransaction()
                        Exit Sub
                    End If

                    ' Every edit-list row whose key ID (column 4) equals the deleted row's key ID
                    ' (column 2) gets the unregistered label in column 1. If the key appears more
                    ' than once, all of those rows are marked.
                    For intCnt2 = 0 To spdEditList.ActiveSheet.RowCount - 1

                        '編集中リストに反映
                        If objSheet.Cells(intCnt, 2).Text = spdEditList.ActiveSheet.Cells(intCnt2, 4).Text Then
                            spdEditList.ActiveSheet.Cells(intCnt2, 1).Text = "未登録"
                        End If

                    Next intCnt2

                    ' After Remove, the next row slides into index intCnt, so the index steps back
                    ' to re-read that slot. Example: three rows with rows 0 and 1 checked. Row 0
                    ' is removed and intCnt goes to -1, then 0, where the old row 1 is found and
                    ' removed. intCnt returns to 0 for the old row 2, which is unchecked, and at 1
                    ' the guard above exits because only one row remains.
                    objSheet.Rows(intCnt).Remove()
                    intCnt = intCnt - 1

                End If

            Next intCnt

            ' The commit is reached only after every checked row was deleted without a failure.
            CommitTransaction()

            '削除後のデータベース一覧にて0件なら、デフォルトソートボタンを選択状態にする
            Dim objSheet2 = spdDb.ActiveSheet
            If objSheet2.RowCount = 0 Then
                ' All column sort indicators are cleared first, so only column 1 is left showing
                ' ascending.
                objSheet2.ColumnHeader.Cells(0, 0, 0, objSheet2.ColumnCount - 1).Column.SortIndicator = SortIndicator.None
                objSheet2.ColumnHeader.Columns(1).SortIndicator = SortIndicator.Ascending

            End If
            objSheet2 = Nothing

            'チェックボックスチェック外し
            chkSpdDbAll.Checked = False

            'メッセージ
            Call OutputMESSAGE(INT_MESSAGE_SEQ_26)
            objSheet = Nothing


        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    '-------------------------------------------------------------------------------------
    'データベースタブ：デフォルトソートボタン クリック
    '-------------------------------------------------------------------------------------
    Private Sub btnDefSortDb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefSortDb.Click

        '条件なしでDBから検索
        Try
            ' An empty condition reloads spdDb from the key master with no search filter.
            SearchSpdDb("")

        Catch ex As Exception
            Throw ex
        End Try

    End Sub


#End Region

#Region "鍵管理番号一覧編集タブ"

    '----------------------------------------------------------------------------
    '　機能：鍵管理番号一覧編集タブ(spdEditList) イベント
    '----------------------------------------------------------------------------

    '-----------------------------------------------------
    '編集中リストタブ：リストへ反映ボタン
    '-----------------------------------------------------
    Private Sub btnListUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnListUp.Click

        Dim intCnt As Integer = 0
        Dim blnFlg As Boolean = False
        Dim strCtrlNo As String = ""

        Try

            Dim objSheet As SheetView
            objSheet = spdDb.ActiveSheet

            'チェックの入っている行を確認
            For intCnt = 0 To objSheet.RowCount - 1
                If objSheet.Cells(intCnt, 0).Value = True Then
                    blnFlg = True
                    Exit For
                End If
            Next intCnt

            'チェックの入った行がなかったら抜ける
            If blnFlg = False Then
                Call OutputMESSAGE(INT_MESSAGE_SEQ_24)
                Exit Sub
            End If

            If OutputMESSAGE(INT_MESSAGE_SEQ_25, "リストに反映") = DialogResult.No Then
                Exit Sub
            End If

            ' Rows are written in two passes. This pass handles checked rows whose column 4
            ' already holds a control number other than "0" and copies it as it is; the next pass
            ' handles the rows with "0".
            For intCnt = 0 To objSheet.RowCount - 1

                If objSheet.Cells(intCnt, 0).Value = True AndAlso _
                    objSheet.Cells(intCnt, 4).Text <> "0" Then

                    ' Each row gets its own transaction, so rows committed before a later failure
                    ' stay in the edit-list table. Deleting by key ID (column 2) before inserting
                    ' replaces any existing edit-list entry for that key instead of adding a
                    ' second one.
                    BeginTransaction()

                    '編集リスト削除
                    If DeleteQTDATAEDIT(objSheet.Cells(intCnt, 2).Text) = False Then
                        RollbackTransaction()
                        Exit Sub
                    End If

                    strCtrlNo = objSheet.Cells(intCnt, 4).Text

                    '編集リスト登録　キーID、鍵種別、管理番号
                    If InsertQTDATAEDIT(objSheet.Cells(intCnt, 2).Text, objSheet.Cells(intCnt, 3).Text, strCtrlNo) = False Then
                        RollbackTransaction()
                        Exit Sub
                    End If

                    CommitTransaction()

                End If

            Next intCnt

            ' In the second pass, rows whose column 4 is "0" take their control number from
            ' GetNextCtrlNo, called with the key type in column 3. By this point every manually
            ' numbered row from the first pass has already been committed.
            For intCnt = 0 To objSheet.RowCount - 1

                If objSheet.Cells(intCnt, 0).Value = True AndAlso _
                    objSheet.Cells(intCnt, 4).Text = "0" Then

                    '選択した行が管理No手動でない場合は、DBより自動採番
                    BeginTransaction()

                    '編集リスト削除
                    If DeleteQTDATAEDIT(objSheet.Cells(intCnt, 2).Text) = False Then
                        RollbackTransaction()
                        Exit Sub
                    End If

                    '自動採番番号取得
                    strCtrlNo = GetNextCtrlNo(objSheet.Cells(intCnt, 3).Text)

                    '編集リスト登録　キーID、鍵種別、管理番号
                    If InsertQTDATAEDIT(objSheet.Cells(intCnt, 2).Text, objSheet.Cells(intCnt, 3).Text, strCtrlNo) = False Then
                        RollbackTransaction()
                        Exit Sub
                    End If

                    CommitTransaction()

                End If

            Next intCnt

            '編集中データ再表示
            Call SearchSpdEditList("", 0)

            'メッセージ
            Call OutputMESSAGE(INT_MESSAGE_SEQ_3, "リストへの反映")


            objSheet = Nothing
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    '-----------------------------------------------------
    '編集中リストタブ：データベースに反映
    '-----------------------------------------------------
    Private Sub btnLsitDL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLsitDL.Click

        Dim intCnt As Integer = 0
        Dim blnFlg As Boolean = False
        ' ktRegist is refilled for each edit-list row that goes to the key master.
        Dim ktRegist As gt_RegistKey

        Try
            ' Here the source is the edit list: key ID in column 4, control number in column 3 and
            ' key type value in column 2, a different layout from spdDb.
            Dim objSheet = Me.spdEditList.ActiveSheet

            '選択行があるか確認
            For intCnt = 0 To objSheet.RowCount - 1
                If objSheet.Cells.Item(intCnt, 0).Value = True Then
                    blnFlg = True
                    Exit For
                End If
            Next intCnt

            If blnFlg = False Then
                Call OutputMESSAGE(INT_MESSAGE_SEQ_24)
                Exit Sub
            End If

            If OutputMESSAGE(INT_MESSAGE_SEQ_25, "データベースに反映") = DialogResult.No Then
                Exit Sub
            End If

            ' One transaction spans all the inserts, so any failed insert rolls back the whole
            ' batch.
            BeginTransaction()

            '選択行全てに対し、鍵マスタに登録
            For intCnt = 0 To objSheet.RowCount - 1

                If objSheet.Cells.Item(intCnt, 0).Value = True Then

                    'データベース鍵マスタ内に同一キーID存在確認
                    If ChkQTREGISTERKEY(objSheet.Cells(intCnt, 4).Text) = False Then

                        'レコード格納 
                        ktRegist = Nothing
                        ' Rows whose key ID is already in the key master are skipped without a
                        ' message, so running this twice adds nothing new. Setting ktRegist to
                        ' Nothing just above clears every field, so nothing carries over from the
                        ' previous row.
                        ktRegist.KEY_ID = objSheet.Cells(intCnt, 4).Text
                        ktRegist.KEY_IDKBN = "99"
                        ktRegist.CTRL_NO = objSheet.Cells(intCnt, 3).Text

                        '種別に応じてrank設定
                        If objSheet.Cells(intCnt, 2).Value = 0 Then
                            ' A type value of 0 becomes rank "4" and any other value becomes "2";
                            ' the export button uses the same mapping.
                            ktRegist.RANK = "4"
                        Else
                            ktRegist.RANK = "2"
                        End If

                        ktRegist.EMP_CD = ""
                        ktRegist.USERNM = ""
                        ktRegist.USERSEX = "1"
                        ktRegist.REMARKS = ""
                        ' The creating user is the first entry of g_LoginUserAuth, and CRE_DATE is
                        ' left empty here.
                        ktRegist.CRE_USERID = g_LoginUserAuth(0).USERID
                        ktRegist.CRE_DATE = ""
                        ktRegist.IMG_FILEPATH = ""

                        '鍵マスタへの登録処理
                        If InsertQTREGISTERKEY(ktRegist) = False Then
                            RollbackTransaction()
                            Exit Sub
                        End If

                    End If

                End If

            Next intCnt

            ' After the commit, the database tab is reloaded with g_SearchSpdDbWhere, so it keeps
            ' its current search condition.
            CommitTransaction()

            'データベース一覧タブ表示更新
            Call SearchSpdDb(g_SearchSpdDbWhere)

            'メッセージ
            Call OutputMESSAGE(INT_MESSAGE_SEQ_3, "データベースへの反映")


            objSheet = Nothing


        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    '-----------------------------------------------------
    '編集中リストタブ：DL
    '-----------------------------------------------------
    Private Sub btnDlDL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDlDL.Click

        Dim intCnt As Integer = 0
        Dim intPercent As Integer = 0
        ' blnFlg turns False when g_Download is Nothing after the download. The edit-list table is
        ' still cleared in that case, so the result is an empty list.
        Dim blnFlg As Boolean = True

        Try

            If OutputMESSAGE(INT_MESSAGE_SEQ_32, "ドアロックよりダウンロード") = DialogResult.No Then
                Exit Sub
            End If

            ' The wait cursor stays until the Finally block, which runs on every exit path.
            Me.Cursor = Cursors.WaitCursor

            'トランザクション開始
            BeginTransaction()

            'データの取得（ダウンロード）
            Call GetDownloadInfo(Me.SerialPort)

            ' GetDownloadInfo is given Me.SerialPort, and its result is read from g_Download.
            If g_Download Is Nothing Then
                blnFlg = False
            End If

            '編集リストのデータを一旦全削除
            If DeleteQTDATAEDIT() = False Then
                RollbackTransaction()
                Exit Sub
            End If

            If blnFlg Then
                For intCnt = 0 To g_Download.Length - 1

                    '各データを編集リストに保存
                    If InsertQTDATAEDIT(g_Download(intCnt).KEY_ID, g_Download(intCnt).RANK, g_Download(intCnt).CTRL_NO) = False Then
                        RollbackTransaction()
                        Exit Sub
                    End If

                    ' The bar moves only if the new value stays under 100. Each step adds the
                    ' fraction done so far times 30, so the step grows with every row. Example: 3
                    ' rows with the bar at 50 add 10 to reach 60, then 20 to reach 80; the third
                    ' step of 30 would give 110 and is skipped. The bar is set to 100 after the
                    ' commit.
                    If Me.prgBar.Value < 100 Then
                        '進捗（残り30％弱）
                        intPercent = Me.prgBar.Value + Fix(((intCnt + 1) / g_Download.Length) * 30)

                        If intPercent < 100 Then
                            Me.prgBar.Value = Me.prgBar.Value + Fix(((intCnt + 1) / g_Download.Length) * 30)
                        End If
                    End If
                    Me.lblStatus.Text = Me.prgBar.Value & "%"
                    ' Refreshing the status strip repaints the percentage label while the loop is
                    ' still running.
                    StatusStrip1.Refresh()
                    Me.Cursor = Cursors.WaitCursor

                Next intCnt
            End If

            ' The full delete and all the inserts commit together, so a failed insert leaves the
            ' previous edit list in place.
            CommitTransaction()

            '編集リスト更新
            Call SearchSpdEditList("", 0)

            '進捗（最後）
            Me.prgBar.Value = 100
            Me.lblStatus.Text = "100%"

            'メッセージ
            Call OutputMESSAGE(INT_MESSAGE_SEQ_3, "ドアロックよりダウンロード")

        Catch ex As Exception
            ' Any exception, including one raised inside GetDownloadInfo, rolls back the open
            ' transaction before it is rethrown.
            RollbackTransaction()
            Throw ex
        Finally
            ' Finally also runs on the early Exit Sub paths and after a No answer, so the progress
            ' bar and label are always hidden at the end.
            Me.Cursor = Cursors.Default
            Me.prgBar.Visible = False
            Me.lblStatus.Visible = False
            Me.lblStatus.Text = ""
        End Try

    End Sub

    '-------------------------------------------------------------------------------------
    '編集中リストタブ：エクスポートボタン クリック
    '-------------------------------------------------------------------------------------
    Private Sub btnExpList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpList.Click

        Dim intCnt As Integer = 0
        Dim objSFD As New SaveFileDialog
        Dim strPath As String = ""

        Try
            Dim objSheet As SheetView
            objSheet = spdEditList.ActiveSheet

            '出力シート初期化
            Me.spdEditList_taihi.ActiveSheet.RowCount = 0

            ' Checked rows are copied in file layout. Column 1 is copied as it is, column 2 is
            ' turned from a type value into rank text ("4" for 0, otherwise "2"), and columns 3
            ' and 4 are copied as they are. btnOpenList reads column 4 back as the key ID, column
            ' 2 as the rank and column 3 as the control number.
            For intCnt = 0 To objSheet.RowCount - 1

                If objSheet.Cells.Item(intCnt, 0).Value = True Then
                    Me.spdEditList_taihi.ActiveSheet.RowCount = Me.spdEditList_taihi.ActiveSheet.RowCount + 1
                    Me.spdEditList_taihi.ActiveSheet.Cells(Me.spdEditList_taihi.ActiveSheet.RowCount - 1, 1).Text = objSheet.Cells(intCnt, 1).Text
                    If objSheet.Cells.Item(intCnt, 2).Value = 0 Then
                        Me.spdEditList_taihi.ActiveSheet.Cells(Me.spdEditList_taihi.ActiveSheet.RowCount - 1, 2).Text = "4"
                    Else
                        Me.spdEditList_taihi.ActiveSheet.Cells(Me.spdEditList_taihi.ActiveSheet.RowCount - 1, 2).Text = "2"
                    End If
                    Me.spdEditList_taihi.ActiveSheet.Cells(Me.spdEditList_taihi.ActiveSheet.RowCount - 1, 3).Text = objSheet.Cells(intCnt, 3).Text
                    Me.spdEditList_taihi.ActiveSheet.Cells(Me.spdEditList_taihi.ActiveSheet.RowCount - 1, 4).Text = objSheet.Cells(intCnt, 4).Text
                End If

            Next intCnt

            '出力シートの行数が0の場合
            If Me.spdEditList_taihi.ActiveSheet.RowCount = 0 Then
                Call OutputMESSAGE(INT_MESSAGE_SEQ_24)
                Exit Sub
            End If

            objSheet = Nothing


            With objSFD
                .Filter = "ﾘｽﾄﾌｧｲﾙ(*.list)|*.list"
                ' Cancelling the dialog writes nothing and shows no message.
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    strPath = .FileName
                    ' The sheet is first saved as an Excel workbook at the chosen path, and
                    ' SaveEncryptFile then works on that same path.
                    spdEditList_taihi.SaveExcel(strPath)
                    Call SaveEncryptFile(strPath)

                    Call OutputMESSAGE(INT_MESSAGE_SEQ_3, "ファイルの保存")
                End If
            End With

        Catch ex As Exception

            ' In a Catch block, Err is filled from the caught exception. Error numbers 57 and 5
            ' each show their own message and end the handler without rethrowing; any other error
            ' is rethrown.
            If Err.Number = 57 Then
                Call OutputMESSAGE(INT_MESSAGE_SEQ_43)
                Exit Sub
            ElseIf Err.Number = 5 Then
                Call OutputMESSAGE(INT_MESSAGE_SEQ_44)
                Exit Sub
            End If

            Throw ex
        End Try

    End Sub

    '-------------------------------------------------------------------------------------
    '編集中リストタブ：開くボタン クリック
    '-------------------------------------------------------------------------------------
    Private Sub btnOpenList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenList.Click

        Dim objReadFileDlg As New OpenFileDialog
        Dim intCnt As Integer = 0
        ' The edit list's column count is taken before loading, so the loaded sheet can be cut
        ' back to the same width.
        Dim intColumnCount As Integer = spdEditList.ActiveSheet.ColumnCount
        Dim skinDefault As SheetSkin
        Dim strFilePath As String = ""
        Dim strDecryptPath As String = ""

        Try

            ' The cursor is restored in Finally, including after an invalid file or a cancelled
            ' dialog.
            Me.Cursor = Cursors.WaitCursor

            With objReadFileDlg

                .Filter = "ﾘｽﾄﾌｧｲﾙ(*.list)|*.list"
                .DefaultExt = "list"
                .FilterIndex = 1

                ' Err may still hold an error that an earlier handler threw on; only this dialog's counts.
                Err.Clear()
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then

                    ' After an OK result, an Err.Number of 0 takes the chosen file name and 32755
                    ' leaves. Any other number falls through with strFilePath still empty.
                    If Err.Number = 0 Then
                        strFilePath = .FileName
                    ElseIf Err.Number = 32755 Then
                        Exit Sub
                    End If

                    '外観飾り退避
                    skinDefault = Me.spdEditList_taihi_Sheet1.ActiveSkin

                    '編集中の行を初期化
                    Me.spdEditList_taihi.ActiveSheet.RowCount = 0

                    ' The sort indicators on every edit-list column are cleared before the list is
                    ' reloaded.
                    spdEditList.ActiveSheet.ColumnHeader.Cells(0, 0, 0, spdEditList.ActiveSheet.ColumnCount - 1).Column.SortIndicator = SortIndicator.None

                    '読み込むファイルの復号処理
                    strDecryptPath = MakeDecryptFile(strFilePath)

                    ' An empty result from MakeDecryptFile means the file was rejected. The
                    ' handler then leaves before the edit-list table is touched, although the load
                    ' sheet has already been emptied.
                    If strDecryptPath = "" Then
                        MessageBox.Show("不正なファイルが指定されました。正しいファイルを指定してください。", "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    ' Only the worksheet named Sheet1 is read from the decrypted file.
                    spdEditList_taihi.ActiveSheet.OpenExcel(strDecryptPath, "Sheet1")

                    '一時ファイルの削除
                    Call DeleteTempFile()

                    '列数設定
                    spdEditList_taihi.ActiveSheet.ColumnCount = intColumnCount

                    'キーIDが空の行以降を切り捨て
                    For intCnt = 0 To spdEditList_taihi.ActiveSheet.RowCount - 1
                        ' Loading stops at the first row whose key ID (column 4) is blank or only
                        ' spaces, and every row after it is dropped. Example: key IDs A, B, blank,
                        ' C leave a RowCount of 2, so C is not loaded.
                        If spdEditList_taihi.ActiveSheet.Cells.Item(intCnt, 4).Text.Trim.Length = 0 Then
                            Me.spdEditList_taihi.ActiveSheet.RowCount = intCnt
                            Exit For
                        End If
                    Next intCnt

                    '列名をそのまま移動
                    With spdEditList_taihi.ActiveSheet
                        .ColumnHeader.Cells(0, 0).Text = spdEditList.ActiveSheet.ColumnHeader.Cells(0, 0).Text
                        .ColumnHeader.Cells(0, 1).Text = spdEditList.ActiveSheet.ColumnHeader.Cells(0, 1).Text
                        .ColumnHeader.Cells(0, 2).Text = spdEditList.ActiveSheet.ColumnHeader.Cells(0, 2).Text
                        .ColumnHeader.Cells(0, 3).Text = spdEditList.ActiveSheet.ColumnHeader.Cells(0, 3).Text
                        .ColumnHeader.Cells(0, 4).Text = spdEditList.ActiveSheet.ColumnHeader.Cells(0, 4).Text
                    End With

                    ' The skin captured before OpenExcel is put back on the load sheet after
                    ' loading.
                    spdEditList_taihi.ActiveSheet.ActiveSkin = skinDefault

                    ' Clearing the whole edit-list table and inserting the file's rows share one
                    ' transaction, so a failed insert keeps the previous edit list.
                    BeginTransaction()

                    '編集リストのデータを一旦全削除
                    If DeleteQTDATAEDIT() = False Then
                        RollbackTransaction()
                        Exit Sub
                    End If

                    With spdEditList_taihi.ActiveSheet
                        ' Each row is stored with its key ID from column 4, rank text from column
                        ' 2 and control number from column 3, which matches the export layout.
                        For intCnt = 0 To spdEditList_taihi.ActiveSheet.RowCount - 1

                            If .Cells(intCnt, 4).Text.Trim.Length <> 0 Then

                                '各データを編集リストに保存
                                If InsertQTDATAEDIT(.Cells(intCnt, 4).Text, .Cells(intCnt, 2).Text, .Cells(intCnt, 3).Text) = False Then
                                    RollbackTransaction()
                                    Exit Sub
                                End If
                            End If
                        Next intCnt
                    End With

                    CommitTransaction()

                    '編集リスト更新
                    Call SearchSpdEditList("", 0)

                    'メッセージ
                    Call OutputMESSAGE(INT_MESSAGE_SEQ_3, "ファイルからの表示")

                End If

            End With

        Catch ex As Exception
            Throw ex
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    '-----------------------------------------------------
    '編集中リストのアイテム削除ボタン
    '-----------------------------------------------------
    Private Sub btnEditListDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditListDel.Click

        Dim intCnt As Integer = 0
        Dim blnFlg As Boolean = False

        Try

            '選択行があるか確認
            Dim objSheet = Me.spdEditList.ActiveSheet
            For intCnt = 0 To objSheet.RowCount - 1
                If objSheet.Cells(intCnt, 0).Value = True Then
                    blnFlg = True
                    Exit For
                End If
            Next intCnt

            If blnFlg = False Then
                Call OutputMESSAGE(INT_MESSAGE_SEQ_24)
                Exit Sub
            End If

            If OutputMESSAGE(INT_MESSAGE_SEQ_25, "削除") = DialogResult.No Then
                Exit Sub
            End If

            ' One transaction covers all removals, and each edit-list entry is deleted by its key
            ' ID in column 4.
            BeginTransaction()

            '選択行全てに対し、編集リストより削除
            For intCnt = 0 To objSheet.RowCount - 1

                '削除時の処理の為、削除後に行が消えた分を加算
                If intCnt > objSheet.RowCount - 1 Then
                    Exit For
                End If

                If objSheet.Cells(intCnt, 0).Value = True Then
                    If DeleteQTDATAEDIT(objSheet.Cells(intCnt, 4).Text) = False Then
                        RollbackTransaction()
                        Exit Sub
                    End If

                    '削除した行をspdから物理的に削除(Shift+上に移動する形で表示する)
                    objSheet.Rows(intCnt).Remove()
                    ' Stepping back one index re-reads the row that moved up into this slot, the
                    ' same pattern as the database tab's delete.
                    intCnt = intCnt - 1
                End If
            Next intCnt

            CommitTransaction()

            'チェックボックスチェック外し
            Me.chkSpdEditListAll.Checked = False

            'メッセージ
            Call OutputMESSAGE(INT_MESSAGE_SEQ_26, "削除")


            objSheet = Nothing

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    '-----------------------------------------------------
    '編集中リストのアイテム自動採番ボタン
    '-----------------------------------------------------
    Private Sub btnAutoCtrlNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAutoCtrlNo.Click

        Dim intCnt As Integer = 0
        Dim intCnt2 As Integer = 0
        Dim arrSort(1) As SortInfo

        Try
            Dim objSheet = Me.spdEditList.ActiveSheet

            ' An empty list leaves without asking, and the color reset below relies on at least
            ' one row existing.
            If objSheet.RowCount = 0 Then
                Exit Sub
            End If

            If OutputMESSAGE(INT_MESSAGE_SEQ_32, "管理番号の自動採番") = DialogResult.No Then
                Exit Sub
            End If

            ' Rows are sorted by column 5 and then column 4, both ascending, and the numbering
            ' follows that order.
            arrSort(0) = New SortInfo(5, True)
            arrSort(1) = New SortInfo(4, True)  '表示番号順にも並び替える
            objSheet.SortRows(0, objSheet.RowCount, arrSort)

            '色戻し
            objSheet.Cells(0, 0, objSheet.RowCount - 1, objSheet.ColumnCount - 1).BackColor = SystemColors.Window

            '一旦0スタートのコントロールNoを採番
            intCnt2 = 1
            ' Two passes number the rows. Type value 1 rows get 1, 2, 3… in sorted order, then
            ' type value 0 rows get their own run starting from 1. Example: types 1, 0, 1, 0 get
            ' control numbers 1, 1, 2, 2. Rows with any other type value keep their number, and
            ' every row's Tag is cleared.
            For intCnt = 0 To objSheet.RowCount - 1
                If objSheet.Cells(intCnt, 2).Value = 1 Then
                    objSheet.Cells(intCnt, 3).Text = intCnt2
                    intCnt2 = intCnt2 + 1
                End If
                objSheet.Rows(intCnt).Tag = Nothing
            Next intCnt

            '0スタートを採番できていない物を採番
            intCnt2 = 1
            For intCnt = 0 To objSheet.RowCount - 1
                If objSheet.Cells(intCnt, 2).Value = 0 Then
                    objSheet.Cells(intCnt, 3).Text = intCnt2
                    intCnt2 = intCnt2 + 1
                End If
                objSheet.Rows(intCnt).Tag = Nothing
            Next intCnt

            objSheet = Nothing

            ' The renumbering above is done only in the grid, and SaveDBEditList is called after
            ' it.
            Call SaveDBEditList()

            'メッセージ
            Call OutputMESSAGE(INT_MESSAGE_SEQ_3, "管理番号の自動採番")

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    '-------------------------------------------------------------------------------------
    '編集中リストタブ：デフォルトソートボタン クリック
    '-------------------------------------------------------------------------------------
    Private Sub btnDefSortEditList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefSortEditList.Click

        ' There are three sort keys, and arrSort(2) declares indexes 0 to 2.
        Dim arrSort(2) As SortInfo

        Try
            With spdEditList.ActiveSheet

                'ヘッダの並び替えフラグを状態復帰
                .ColumnHeader.Columns(0).SortIndicator = SortIndicator.Ascending
                ' Columns 0 to 4 all show ascending again, whatever header sort the user clicked
                ' before.
                .ColumnHeader.Columns(1).SortIndicator = SortIndicator.Ascending
                .ColumnHeader.Columns(2).SortIndicator = SortIndicator.Ascending
                .ColumnHeader.Columns(3).SortIndicator = SortIndicator.Ascending
                .ColumnHeader.Columns(4).SortIndicator = SortIndicator.Ascending

                '管理番号順,管理番号種別名順,表示番号順に並び替え
                arrSort(0) = New SortInfo(5, True)  '管理番号
                arrSort(1) = New SortInfo(3, True)  '管理番号種別
                arrSort(2) = New SortInfo(4, True)  '番号表示順位

                ' Rows are sorted by column 5, then 3, then 4, all ascending. Only the grid order
                ' changes, and nothing is written to the database.
                .SortRows(0, .RowCount, arrSort)

            End With

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

#End Region


End Class
