Imports FarPoint.Win.Spread

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the event history from the device through SerialPort into g_Rireki, stores every
    ''' record in QTEVENTRECORD inside one transaction, and then rebuilds spdRefer from the same
    ''' array, so sheet row i always shows g_Rireki(i). The sheet is only rewritten after a
    ''' successful commit; a failed insert rolls back every record and leaves the earlier list on
    ''' screen.
    ''' </summary>
    Private Sub btnRefDL_Click(sender As Object, e As EventArgs) Handles btnRefDL.Click
        Dim blnRslt As Boolean
        Dim lngLoopCnt As Integer = 0
        Dim iAfterProgressValue As Integer = 0

        blnRslt = True

        Try
            Me.Cursor = Cursors.WaitCursor
            ' GetRireki fills the shared g_Rireki array that everything below reads, and a Nothing
            ' result is treated as no new history.
            Call GetRireki(SerialPort)

            If g_Rireki Is Nothing Then
                OutputMESSAGE(INT_MESSAGE_SEQ_18, {"最新の履歴"})
                ' Leaving here happens before BeginTransaction, so there is nothing to roll back;
                ' Finally still restores the cursor and hides the progress controls.
                Exit Sub
            End If

            'デバイスから受信したデータをデータベースへ登録
            BeginTransaction()

            For lngLoopCnt = 0 To g_Rireki.Length - 1
                ' Records without a key ID skip both lookups and keep the CTRL_NO and USERNM that
                ' GetRireki gave them; the display loop below then shows empty control-number and
                ' name cells for them.
                If nvl(g_Rireki(lngLoopCnt).KEY_ID, "") <> "" Then
                    g_Rireki(lngLoopCnt).CTRL_NO = GetCtrlNo(g_Rireki(lngLoopCnt).KEY_ID)
                    g_Rireki(lngLoopCnt).USERNM = GetUserNmKeyKbnNm(g_Rireki(lngLoopCnt).KEY_ID)
                End If
                ' Every record gets the same DL_NM: the text of txtInfo06, or "未登録" when that box
                ' is empty. This value is stored with the record and shown in column 6.
                If txtInfo06.Text = "" Then
                    g_Rireki(lngLoopCnt).DL_NM = "未登録"
                Else
                    g_Rireki(lngLoopCnt).DL_NM = txtInfo06.Text
                End If

                ' All inserts share the transaction opened above and use the DL ID from txtDLId
                ' and the first logged-in user's ID. The first False stops the loop, and the
                ' rollback below then discards every record already inserted in this run.
                blnRslt = InsertQTEVENTRECORD(txtDLId.Text, g_LoginUserAuth(0).USERID, g_Rireki(lngLoopCnt))

                If blnRslt = False Then
                    Exit For
                End If

                'プログレスバーを更新
                If prgBar.Value < 100 Then
                    '変化後の値を取得
                    iAfterProgressValue = CInt(prgBar.Value + Fix(((lngLoopCnt + 1) / g_Rireki.Length * 30)))
                    '取得した変更値が１００を超えない場合に操作
                    If iAfterProgressValue < 100 Then
                        ' Each step adds Fix((i + 1) / n * 30) to the current value, so the
                        ' increments grow along the loop. With 4 records the additions are 7, 15,
                        ' 22 and 30, ending 74 above the start. A step that would reach 100 or
                        ' more is skipped rather than capped, and the bar is set to 100 once the
                        ' sheet is filled.
                        prgBar.Value = CInt(prgBar.Value + Fix(((lngLoopCnt + 1) / g_Rireki.Length * 30)))
                    End If
                End If
                lblStatus.Text = prgBar.Value & "%"
                Me.StatusStrip1.Refresh()
                Me.Cursor = Cursors.WaitCursor

            Next

            ' blnRslt stays True only if every insert succeeded. With an empty array the loop body
            ' never runs, so nothing is inserted, the commit still runs and the sheet is emptied
            ' below.
            If blnRslt Then
                '全件登録成功時
                CommitTransaction()
            Else
                '登録に失敗した時
                RollbackTransaction()
                ' Exiting here skips the sheet rebuild, so spdRefer keeps whatever it showed
                ' before the download.
                Exit Sub
            End If

            ' The sheet is emptied and then grown one row at a time, which keeps each sheet row
            ' index equal to the array index used in the Cells calls.
            spdRefer.ActiveSheet.RowCount = 0

            'シートに表示
            For lngLoopCnt = 0 To g_Rireki.Length - 1

                With spdRefer.ActiveSheet

                    .RowCount = .RowCount + 1

                    ' REC_DATE is split into a date column and a time column; the history file
                    ' import later joins columns 0 and 1 with a space to rebuild the timestamp for
                    ' its duplicate check and insert.
                    .Cells(lngLoopCnt, 0).Text = CDate(g_Rireki(lngLoopCnt).REC_DATE).ToString("yyyy年MM月dd日")
                    .Cells(lngLoopCnt, 1).Text = CDate(g_Rireki(lngLoopCnt).REC_DATE).ToString("HH:mm:ss")

                    ' Column 2 rule: a blank key ID gives an empty cell, CTRL_NO "0" gives a
                    ' left-aligned "未登録", and anything else shows the control number.
                    If nvl(g_Rireki(lngLoopCnt).KEY_ID, "") = "" Then
                        .Cells(lngLoopCnt, 2).Text = ""
                    ElseIf g_Rireki(lngLoopCnt).CTRL_NO = "0" Then
                        .Cells(lngLoopCnt, 2).Text = "未登録"
                        .Cells(lngLoopCnt, 2).HorizontalAlignment = CellHorizontalAlignment.Left
                    Else
                        .Cells(lngLoopCnt, 2).Text = g_Rireki(lngLoopCnt).CTRL_NO
                    End If
                    .Cells(lngLoopCnt, 3).Text = CStr(nvl(g_Rireki(lngLoopCnt).KEY_ID, ""))
                    ' Column 4 is written only when a key ID is shown; the row is new, so for
                    ' keyless records it stays empty.
                    If .Cells(lngLoopCnt, 3).Text = "" Then
                    Else
                        .Cells(lngLoopCnt, 4).Text = g_Rireki(lngLoopCnt).USERNM
                    End If
                    ' The DL ID is left-padded with zeros to four characters, so "7" becomes
                    ' "0007", the same padding used by the search display and the file import.
                    .Cells(lngLoopCnt, 5).Text = txtDLId.Text.PadLeft(4, "0"c)
                    .Cells(lngLoopCnt, 6).Text = g_Rireki(lngLoopCnt).DL_NM
                    ' Column 7 gets the event name looked up from the number, while column 8 keeps
                    ' the raw number, which the history export writes out and the import requires.
                    .Cells(lngLoopCnt, 7).Text = GetQTEventNm(CInt(g_Rireki(lngLoopCnt).EVENT_NO))
                    .Cells(lngLoopCnt, 8).Text = g_Rireki(lngLoopCnt).EVENT_NO
                End With

            Next

            ' Set to 100 whatever the increments reached, since they stop before the top.
            prgBar.Value = 100

            lblStatus.Text = "100%"

            OutputMESSAGE(INT_MESSAGE_SEQ_19)

        Catch ex As Exception
            Throw ex
        Finally
            ' Runs on every exit, the early ones included, so the cursor and progress controls are
            ' always reset.
            Me.Cursor = Cursors.Default
            prgBar.Visible = False
            lblStatus.Visible = False
            lblStatus.Text = ""
        End Try

    End Sub

    ''' <summary>
    ''' Builds a WHERE clause for QTEVENTRECORD from the date, time, DL, name, key ID and event
    ''' controls, passes it to GetRirekiInfo and lists the returned rows in spdRefer. Each condition
    ''' opens with WHERE if it is the first and with AND otherwise, tracked by blnWhereFlg; with no
    ''' conditions the clause is an empty string.
    ''' </summary>
    Private Sub btnRefExec_Click(sender As Object, e As EventArgs) Handles btnRefExec.Click

        Dim blnWhereFlg As Boolean
        Dim lngLoopCnt As Integer
        Dim dtbRireki As DataTable
        Dim strWhere As String = ""
        Dim strDate1 As String = ""
        Dim strDate2 As String = ""
        Dim strTime1 As String = ""
        Dim strTime2 As String = ""

        dtbRireki = New DataTable
        lngLoopCnt = 0
        blnWhereFlg = False

        Try

            ' A single quote in the name or key ID text ends the search with a message, because
            ' both texts are placed inside single-quoted LIKE patterns below.
            If txtNameRirekiJkn.Text.IndexOf("'") >= 0 Then
                OutputMESSAGE(INT_MESSAGE_SEQ_47, {"氏名", "「'」"})
                txtNameRirekiJkn.Focus()
                Exit Sub
            End If
            If txtIdmRirekiJkn.Text.IndexOf("'") >= 0 Then
                OutputMESSAGE(INT_MESSAGE_SEQ_47, {"カギ情報", "「'」"})
                txtIdmRirekiJkn.Focus()
                Exit Sub
            End If

            '日付
            If (Not datCondDate1.Value Is Nothing) OrElse (Not datCondDate2.Value Is Nothing) Then

                ' The order of the two dates is checked only when both are set; a start later than
                ' the end moves focus to the end date and stops the search.
                If (Not datCondDate1.Value Is Nothing) AndAlso (Not datCondDate2.Value Is Nothing) Then
                    If datCondDate1.Value > datCondDate2.Value Then
                        OutputMESSAGE(INT_MESSAGE_SEQ_20, {"検索終了日付", "検索開始日付", "未来"})
                        datCondDate2.Focus()
                        Exit Sub
                    End If
                End If

                '開始日付
                If Not datCondDate1.Value Is Nothing Then
                    ' The start date is taken from midnight and the end date up to 23:59:59, so
                    ' the whole end day is included. A missing bound is replaced by a far-past or
                    ' far-future literal, which leaves that side of the range open.
                    strDate1 = "#" & datCondDate1.Value.ToString("yyyy/MM/dd 00:00:00") & "#"
                Else
                    strDate1 = "#0100/01/01 00:00:00#"
                End If

                '終了日付
                If Not datCondDate2.Value Is Nothing Then
                    strDate2 = "#" & datCondDate2.Value.ToString("yyyy/MM/dd 23:59:59") & "#"
                Else
                    strDate2 = "#9999/12/31 23:59:59#"
                End If

                ' The bounds go into the SQL text as #-delimited date literals.
                strWhere = "WHERE QTEVENTRECORD.REC_DATE BETWEEN " & strDate1 & " AND " & strDate2
                blnWhereFlg = True

            End If

            '時刻
            If (Not datCondTime1.Value Is Nothing) OrElse (Not datCondTime2.Value Is Nothing) Then

                ' Same order check as for the dates, applied to the two times.
                If (Not datCondTime1.Value Is Nothing) AndAlso (Not datCondTime2.Value Is Nothing) Then
                    If datCondTime1.Value > datCondTime2.Value Then
                        OutputMESSAGE(INT_MESSAGE_SEQ_20, {"検索終了時刻", "検索開始時刻", "未来"})
                        datCondTime2.Focus()
                        Exit Sub
                    End If
                End If

                '開始時刻
                If Not datCondTime1.Value Is Nothing Then
                    strTime1 = "#" & datCondTime1.Value.ToString("HH:mm:ss") & "#"
                Else
                    strTime1 = "#00:00:00#"
                End If

                '終了時刻
                If Not datCondTime2.Value Is Nothing Then
                    strTime2 = "#" & datCondTime2.Value.ToString("HH:mm:ss") & "#"
                Else
                    strTime2 = "#23:59:59#"
                End If

                If blnWhereFlg Then
                    ' Only the time of day of REC_DATE is compared, as zero-padded HH:mm:ss text,
                    ' so text order matches clock order. Combined with a date range this selects
                    ' that window on each day, not one continuous span: dates from day A to day C
                    ' with times 09:00 to 10:00 match only rows between 09:00 and 10:00 on each of
                    ' those days.
                    strWhere = strWhere & " AND Format(QTEVENTRECORD.REC_DATE,'HH:mm:ss') BETWEEN " & _
                                "Format(" & strTime1 & ",'HH:mm:ss') AND " & _
                                "Format(" & strTime2 & ",'HH:mm:ss')"
                Else
                    strWhere = "WHERE Format(QTEVENTRECORD.REC_DATE,'HH:mm:ss') BETWEEN " & _
                                "Format(" & strTime1 & ",'HH:mm:ss') AND " & _
                                "Format(" & strTime2 & ",'HH:mm:ss')"
                    blnWhereFlg = True
                End If

            End If

            'DL名
            If CType(cmbCondDLId.SelectedItem, gs_Item).Key <> "ALL" Then
                ' The key "ALL" adds no DL condition; any other key is appended without quotes, as
                ' a numeric comparison.
                If blnWhereFlg Then
                    strWhere = strWhere & " AND QTEVENTRECORD.DL_ID = " & CType(cmbCondDLId.SelectedItem, gs_Item).Key
                Else
                    strWhere = "WHERE QTEVENTRECORD.DL_ID = " & CType(cmbCondDLId.SelectedItem, gs_Item).Key
                    blnWhereFlg = True
                End If
            End If

            '氏名(ひらがな)
            If txtNameRirekiJkn.Text.Trim.Length <> 0 Then
                ' Text that is empty after trimming adds no condition; otherwise the text as typed
                ' is wrapped in % for a contains match.
                If blnWhereFlg Then
                    strWhere = strWhere & " AND QTEVENTRECORD.USERNM LIKE '%" & txtNameRirekiJkn.Text & "%'"
                Else
                    strWhere = "WHERE QTEVENTRECORD.USERNM LIKE '%" & txtNameRirekiJkn.Text & "%'"
                    blnWhereFlg = True
                End If
            End If

            'カギ情報
            If txtIdmRirekiJkn.Text.Trim.Length <> 0 Then
                If blnWhereFlg Then
                    strWhere = strWhere & " AND QTEVENTRECORD.KEY_ID LIKE '%" & txtIdmRirekiJkn.Text & "%'"
                Else
                    strWhere = "WHERE QTEVENTRECORD.KEY_ID LIKE '%" & txtIdmRirekiJkn.Text & "%'"
                    blnWhereFlg = True
                End If
            End If

            'イベント
            If CType(cmbCondEvent.SelectedItem, gs_Item).Key <> "ALL" Then

                Dim strEvent As String = ""

                ' The event filter swaps keys 144 and 145: choosing 144 filters on EVENT_NO 145
                ' and choosing 145 filters on 144. Every other key is used as it is.
                Select Case CType(cmbCondEvent.SelectedItem, gs_Item).Key
                    Case "144"
                        strEvent = "145"
                    Case "145"
                        strEvent = "144"
                    Case Else
                        strEvent = CType(cmbCondEvent.SelectedItem, gs_Item).Key
                End Select

                If blnWhereFlg Then
                    strWhere = strWhere & " AND QTEVENTRECORD.EVENT_NO = " & strEvent
                Else
                    strWhere = "WHERE QTEVENTRECORD.EVENT_NO = " & strEvent
                    blnWhereFlg = True
                End If

            End If

            Me.Cursor = Cursors.WaitCursor

            dtbRireki = GetRirekiInfo(strWhere)

            With spdRefer.ActiveSheet

                ' The list is cleared before the empty check, so a search with no results leaves
                ' an empty sheet.
                .RowCount = 0

                If dtbRireki.Rows.Count = 0 Then
                    'データがありませんでした。
                    OutputMESSAGE(INT_MESSAGE_SEQ_18, {"検索条件に該当するデータ"})
                    Exit Sub
                End If

                For lngLoopCnt = 0 To dtbRireki.Rows.Count - 1

                    .RowCount = .RowCount + 1
                    .Cells(lngLoopCnt, 0).Text = CDate(dtbRireki.Rows(lngLoopCnt)("REC_DATE")).ToString("yyyy年MM月dd日")
                    .Cells(lngLoopCnt, 1).Text = CDate(dtbRireki.Rows(lngLoopCnt)("REC_DATE")).ToString("HH:mm:ss")
                    .Cells(lngLoopCnt, 3).Text = CStr(nvl(dtbRireki.Rows(lngLoopCnt)("KEY_ID"), ""))
                    ' Column 3 is filled first because this test reads it. A CTRL_NO other than
                    ' "0" is shown as is; "0" gives an empty cell when there is no key ID and a
                    ' left-aligned "未登録" otherwise, the same outcome as the device download.
                    If CStr(dtbRireki.Rows(lngLoopCnt)("CTRL_NO")) <> "0" Then
                        .Cells(lngLoopCnt, 2).Text = CStr(dtbRireki.Rows(lngLoopCnt)("CTRL_NO"))
                    ElseIf .Cells(lngLoopCnt, 3).Text = "" Then
                        .Cells(lngLoopCnt, 2).Text = ""
                    Else
                        .Cells(lngLoopCnt, 2).Text = "未登録"
                        .Cells(lngLoopCnt, 2).HorizontalAlignment = CellHorizontalAlignment.Left
                    End If
                    .Cells(lngLoopCnt, 4).Text = CStr(nvl(dtbRireki.Rows(lngLoopCnt)("USERNM"), ""))
                    ' Padded to four digits like the download display, so imported, downloaded and
                    ' searched rows look alike.
                    .Cells(lngLoopCnt, 5).Text = CStr(dtbRireki.Rows(lngLoopCnt)("DL_ID")).PadLeft(4, "0"c)
                    .Cells(lngLoopCnt, 6).Text = CStr(nvl(dtbRireki.Rows(lngLoopCnt)("DL_NM"), ""))
                    .Cells(lngLoopCnt, 7).Text = CStr(nvl(dtbRireki.Rows(lngLoopCnt)("EVENT_NM"), ""))
                    .Cells(lngLoopCnt, 8).Text = CStr(dtbRireki.Rows(lngLoopCnt)("EVENT_NO"))

                Next

                'データがありました。　表示されているデータを確認してください。
                OutputMESSAGE(INT_MESSAGE_SEQ_21, {dtbRireki.Rows.Count.ToString})

            End With

        Catch ex As Exception
            ' Inside Catch, Err reflects the caught exception: error number 5 is reported as no
            ' matching data, and any other error is thrown on. Finally restores the cursor in both
            ' cases.
            If Err.Number = 5 Then
                OutputMESSAGE(INT_MESSAGE_SEQ_18, {"検索条件に該当するデータ"})
            Else
                Throw ex
            End If
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Clears the history list only after message 22 is answered Yes; an empty list gives message
    ''' 23 instead, and any other answer leaves the rows.
    ''' </summary>
    Private Sub btnRefClear_Click(sender As Object, e As EventArgs) Handles btnRefClear.Click

        Try

            If Me.spdRefer.ActiveSheet.RowCount = 0 Then
                'クリアするデータがありません。
                OutputMESSAGE(INT_MESSAGE_SEQ_23, {"クリア"})
                Exit Sub
            End If

            If OutputMESSAGE(INT_MESSAGE_SEQ_22) = Windows.Forms.DialogResult.Yes Then
                Me.spdRefer.ActiveSheet.RowCount = 0
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Imports a history file written by btnRefRireki_Click. The file is decrypted and loaded into
    ''' the scratch sheet spdRefer_Taihi, valid rows are copied into spdRefer, and each listed row
    ''' for which GetRirekiChk returns False is inserted into QTEVENTRECORD in its own transaction.
    ''' The progress bar runs from 0 to 100 over the listed rows.
    ''' </summary>
    Private Sub btnInpFile_Click(sender As Object, e As EventArgs) Handles btnInpFile.Click

        Dim ofdRireki As New OpenFileDialog
        Dim strPath As String = ""
        Dim strExcelPath As String = ""
        Dim blnCommit As Boolean
        Dim lngReg As Integer = 0
        Dim lngColCnt As Integer = 0
        Dim lngLoopCnt As Integer = 0
        Dim lngCnt As Integer = 0
        Dim lngBlankCnt As Integer = 0

        blnCommit = False

        Try
            ' lngColCnt keeps the history list's column count so that the scratch sheet can be set
            ' back to it after the workbook is loaded.
            lngReg = spdRefer.ActiveSheet.RowCount
            '列数
            lngColCnt = spdRefer.ActiveSheet.ColumnCount

            Me.Cursor = Cursors.WaitCursor

            'ファイルを選択
            With ofdRireki

                ' Same filter as the history export, so files written there can be picked here.
                .Filter = "履歴ﾌｧｲﾙ(*.rireki)|*.rireki"
                .DefaultExt = "rireki"
                .FilterIndex = 1

                ' Err may still hold an error that an earlier handler threw on; only this dialog's counts.
                Err.Clear()
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    'キャンセル以外の場合
                    If Err.Number = 0 Then
                        strPath = .FileName
                    ElseIf Err.Number = 32755 Then
                        '取消ボタンクリック時(メッセージ表示せず処理を抜ける)
                        Exit Sub
                    End If

                    ' Both sheets are emptied only after a file is chosen; cancelling the dialog
                    ' leaves the current list untouched.
                    spdRefer.ActiveSheet.RowCount = 0
                    spdRefer_Taihi.ActiveSheet.RowCount = 0

                    '復号処理
                    strExcelPath = MakeDecryptFile(strPath)

                    ' An empty path from MakeDecryptFile ends the import with a warning; by this
                    ' point spdRefer has already been cleared.
                    If strExcelPath = "" Then
                        MessageBox.Show("不正なファイルが指定されました。正しいファイルを指定してください。", _
                                        "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    ' The decrypted workbook must contain a sheet named "Sheet1"; the temporary
                    ' decrypted file is removed right after loading.
                    spdRefer_Taihi.ActiveSheet.OpenExcel(strExcelPath, "Sheet1")
                    'テンポラリファイル削除
                    DeleteTempFile()

                    '列数数(前の処理でRefer_Taihiの列数が変わる可能性があり。
                    spdRefer_Taihi.ActiveSheet.ColumnCount = lngColCnt

                    'DL　ID正規化処理
                    '6列目(ID　表示列)の値が存在しない際に行数を求める。
                    lngBlankCnt = spdRefer_Taihi.ActiveSheet.RowCount
                    ' Column 5 holds the DL ID. The scan stops at the first blank cell and pads
                    ' the IDs before it to four digits; with a blank at row 3, lngBlankCnt becomes
                    ' 3 and only rows 0 to 2 are considered. With no blank, every row is kept.
                    For lngLoopCnt = 0 To (spdRefer_Taihi.ActiveSheet.RowCount - 1)
                        If spdRefer_Taihi.ActiveSheet.Cells(lngLoopCnt, 5).Text.Trim.Length = 0 Then
                            lngBlankCnt = lngLoopCnt
                            Exit For
                        Else
                            spdRefer_Taihi.ActiveSheet.Cells(lngLoopCnt, 5).Text = spdRefer_Taihi.ActiveSheet.Cells(lngLoopCnt, 5).Text.PadLeft(4, "0"c)
                        End If
                    Next

                    With spdRefer_Taihi.ActiveSheet

                        'データを設定する。
                        For lngLoopCnt = 0 To (lngBlankCnt - 1)

                            ' A row is copied only when columns 0 and 1 parse as dates and the DL
                            ' ID and event number are not blank; other rows are dropped without a
                            ' message.
                            If IsDate(.Cells(lngLoopCnt, 0).Text) = True AndAlso _
                                IsDate(.Cells(lngLoopCnt, 1).Text) = True AndAlso _
                                .Cells(lngLoopCnt, 5).Text.Trim.Length <> 0 AndAlso _
                                .Cells(lngLoopCnt, 8).Text.Trim.Length <> 0 Then
                                '追加行番号
                                lngReg = spdRefer.ActiveSheet.RowCount
                                '行追加
                                spdRefer.ActiveSheet.RowCount = spdRefer.ActiveSheet.RowCount + 1

                                spdRefer.ActiveSheet.Cells(lngReg, 0).Text = .Cells(lngLoopCnt, 0).Text
                                spdRefer.ActiveSheet.Cells(lngReg, 1).Text = .Cells(lngLoopCnt, 1).Text
                                spdRefer.ActiveSheet.Cells(lngReg, 2).Text = .Cells(lngLoopCnt, 2).Text
                                ' Restores the left alignment that the display code gives "未登録",
                                ' so imported rows look like downloaded or searched ones.
                                If spdRefer.ActiveSheet.Cells(lngReg, 2).Text = "未登録" Then
                                    spdRefer.ActiveSheet.Cells(lngReg, 2).HorizontalAlignment = CellHorizontalAlignment.Left
                                End If
                                spdRefer.ActiveSheet.Cells(lngReg, 3).Text = .Cells(lngLoopCnt, 3).Text
                                spdRefer.ActiveSheet.Cells(lngReg, 4).Text = .Cells(lngLoopCnt, 4).Text
                                spdRefer.ActiveSheet.Cells(lngReg, 5).Text = .Cells(lngLoopCnt, 5).Text
                                spdRefer.ActiveSheet.Cells(lngReg, 6).Text = .Cells(lngLoopCnt, 6).Text
                                spdRefer.ActiveSheet.Cells(lngReg, 7).Text = .Cells(lngLoopCnt, 7).Text
                                spdRefer.ActiveSheet.Cells(lngReg, 8).Text = .Cells(lngLoopCnt, 8).Text

                            End If

                        Next
                    End With

                    '再描画
                    Me.Refresh()

                    With spdRefer.ActiveSheet

                        ' When no row passed the checks above, message 18 is shown and nothing is
                        ' written to the database.
                        If .RowCount = 0 Then
                            OutputMESSAGE(INT_MESSAGE_SEQ_18, {"取り込める履歴データ"})
                            Exit Sub
                        End If

                        prgBar.Visible = True
                        prgBar.Value = 0
                        lblStatus.Visible = True
                        lblStatus.Text = "0%"
                        StatusStrip1.Refresh()

                        Me.Cursor = Cursors.WaitCursor
                        '再描画
                        Me.Refresh()

                        ' Rows are matched against the database by GetRirekiChk using the DL ID,
                        ' the date and time joined with a space, the event number and the key ID;
                        ' only rows for which it returns False are inserted.
                        For lngCnt = 0 To .RowCount - 1

                            'データが履歴テーブル名にないか確認
                            If GetRirekiChk(.Cells(lngCnt, 5).Text, _
                                                       (.Cells(lngCnt, 0).Text & " " & .Cells(lngCnt, 1).Text),
                                                       .Cells(lngCnt, 8).Text,
                                                       .Cells(lngCnt, 3).Text) = False Then

                                Dim gtRireki As New gt_Rireki

                                '履歴テーブルから検索にヒットしない場合
                                gtRireki.REC_DATE = (.Cells(lngCnt, 0).Text & " " & .Cells(lngCnt, 1).Text)
                                ' A blank or "未登録" control number is stored as Nothing, and so is
                                ' a blank key ID, reversing what the display code writes for those
                                ' cases.
                                If .Cells(lngCnt, 2).Text = "" OrElse _
                                    .Cells(lngCnt, 2).Text = "未登録" Then
                                    gtRireki.CTRL_NO = Nothing
                                Else
                                    gtRireki.CTRL_NO = .Cells(lngCnt, 2).Text
                                End If
                                gtRireki.EVENT_NO = .Cells(lngCnt, 8).Text
                                If .Cells(lngCnt, 3).Text = "" Then
                                    gtRireki.KEY_ID = Nothing
                                Else
                                    gtRireki.KEY_ID = .Cells(lngCnt, 3).Text
                                End If
                                gtRireki.USERNM = .Cells(lngCnt, 4).Text
                                gtRireki.DL_NM = .Cells(lngCnt, 6).Text

                                ' Each row commits on its own, unlike the device download. A
                                ' failed insert rolls back only that row and leaves the method;
                                ' rows committed earlier in the loop stay in the database.
                                BeginTransaction()

                                blnCommit = InsertQTEVENTRECORD(.Cells(lngCnt, 5).Text, g_LoginUserAuth(0).USERID, gtRireki)

                                'データを登録した数を確認、指定と異なる場合、エラーとする。
                                If blnCommit Then
                                    CommitTransaction()
                                Else
                                    RollbackTransaction()
                                    Exit Sub
                                End If

                            End If

                            ' The bar shows the share of rows processed, skipped rows included:
                            ' with 3 rows it reads 33, 66 and 100.
                            prgBar.Value = CInt(Fix(((lngCnt + 1) / .RowCount) * 100))

                            lblStatus.Text = prgBar.Value & "%"
                            Me.StatusStrip1.Refresh()

                        Next

                        lblStatus.Text = "100%"

                        'OKメッセージを表示
                        OutputMESSAGE(INT_MESSAGE_SEQ_3, {"履歴ファイルの取込み"})

                    End With
                End If

            End With

        Catch ex As Exception
            Throw ex
        Finally
            ' Runs on every exit, the early ones included, hiding the progress controls and
            ' restoring the cursor.
            Me.Cursor = Cursors.Default
            prgBar.Visible = False
            lblStatus.Visible = False
            lblStatus.Text = ""
        End Try

    End Sub

    ''' <summary>
    ''' Saves spdRefer as a workbook at the chosen path and encrypts it with SaveEncryptFile,
    ''' producing the .rireki file that btnInpFile_Click reads back through MakeDecryptFile.
    ''' </summary>
    Private Sub btnRefRireki_Click(sender As Object, e As EventArgs) Handles btnRefRireki.Click

        Dim sfdRireki As New SaveFileDialog
        Dim strExcelPath As String = ""

        Try
            ' With an empty list, message 23 is shown and no dialog opens.
            If Me.spdRefer.ActiveSheet.RowCount = 0 Then
                '出力するデータがありません。
                OutputMESSAGE(INT_MESSAGE_SEQ_23, {"出力"})
                Exit Sub
            End If

            With sfdRireki
                .Filter = "履歴ﾌｧｲﾙ(*.rireki)|*.rireki"
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    'Key情報COL(8列目)を表示して出力する。
                    strExcelPath = .FileName
                    'スプレッドのシートを変更する。
                    spdRefer.ActiveSheet.Columns(8).Visible = True
                    ' The import drops any row whose column 8 is blank, so that column has to be
                    ' in the saved workbook.
                    spdRefer.SaveExcel(strExcelPath)
                    'エンコード
                    SaveEncryptFile(strExcelPath)
                    'Key情報COL(8列目)非表示に戻す。
                    spdRefer.ActiveSheet.Columns(8).Visible = False

                    'OKメッセージを表示
                    OutputMESSAGE(INT_MESSAGE_SEQ_3, {"履歴ファイルの出力"})

                End If
            End With

        Catch ex As Exception
            ' The event-number column is hidden again here because an error during the save skips
            ' the normal hide step. Error 57 then becomes message 43, error 5 becomes message 44,
            ' and any other error is thrown on.
            spdRefer.ActiveSheet.Columns(8).Visible = False

            If Err.Number = 57 Then
                OutputMESSAGE(INT_MESSAGE_SEQ_43)
            ElseIf Err.Number = 5 Then
                OutputMESSAGE(INT_MESSAGE_SEQ_44)
            Else
                Throw ex
            End If

        End Try

    End Sub

End Class
