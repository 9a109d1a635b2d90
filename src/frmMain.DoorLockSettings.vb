' Event handlers on the main form for managing door locks, backed by a spreadsheet list in which
' column 0 holds the "○" connected marker, column 1 the door lock ID, column 2 the name and column
' 3 the machine ID. List actions (delete, select, look up by ID) keep that sheet, the detail text
' boxes and the ID combo in step, and database writes run between BeginTransaction and
' CommitTransaction or RollbackTransaction. The settings buttons (ID, clock, passwords, mode,
' initialise) follow one order: validate the input, ask for confirmation through OutputMESSAGE,
' send the change to the lock over SerialPort, then copy the new value into the display controls.
' Two timers share the form: TimerDlDate advances the displayed lock clock, and Timer refreshes
' the new-time input while the PC-time box is checked.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "イベント処理"
    '--------------------------------------------------
    'イベント：[ドアロックリスト]ツールバー：[削除]
    '説明　　：選択行のドアロックを削除する
    '
    'パラメタ：(I)sender - イベント発生元のオブジェクト
    '          (I)e - イベントデータを格納したオブジェクト
    '戻り値　：なし
    '--------------------------------------------------
    Private Sub btnDLListDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDLListDelete.Click

        ' The row index is read once, before any dialog, and is then used for every cell read and
        ' for the final Rows.Remove, so all of them act on the same row.
        Dim intRow As Integer = spdDLList.ActiveSheet.ActiveRowIndex
        'アクティブになっているRowのインデックスを取得する（0から始まります）


        Try
            Dim strMessageInfo() As String
            'エラーメッセージの内容
            With spdDLList.ActiveSheet

                ' Column 1 holds the ID. The reserved ID "0000" cannot be deleted, so message 6 is
                ' shown with its label and the handler returns before any dialog or database work.
                If .Cells(intRow, 1).Text = "0000" Then
                    ReDim strMessageInfo(0)
                    strMessageInfo(0) = "初期ドアロック"
                    OutputMESSAGE(INT_MESSAGE_SEQ_6, strMessageInfo)
                    Exit Sub
                End If

                'カレントドアロック削除チェック
                If .Cells(intRow, 0).Text = "○" Then
                    ' A row marked "○" in column 0 is the lock currently connected. It is refused
                    ' with the same message 6, only the label differs.
                    ReDim strMessageInfo(0)
                    strMessageInfo(0) = "接続中のドアロック"
                    OutputMESSAGE(INT_MESSAGE_SEQ_6, strMessageInfo)
                    Exit Sub
                End If

                '削除確認ダイアログを表示する
                ReDim strMessageInfo(0)
                ' The confirmation text quotes the ID in brackets. Answering No returns before a
                ' transaction is opened, so nothing has to be rolled back.
                strMessageInfo(0) = "ドアロックＩＤ「" & .Cells(intRow, 1).Text & "」"
                If OutputMESSAGE(INT_MESSAGE_SEQ_8, strMessageInfo) = DialogResult.No Then
                    Exit Sub
                End If

                'クエリ（削除SQL）を実行します
                BeginTransaction()
                ' The delete runs inside its own transaction. On failure it is rolled back and the
                ' row, the combo and the detail boxes are all left as they were.
                If DeleteQTDL(.Cells(intRow, 1).Text) = False Then
                    RollbackTransaction()
                    Exit Sub
                End If
                ' The commit comes before any control is touched, so the list only loses the row
                ' once the database has accepted the delete.
                CommitTransaction()

                '削除したデータをリストから罫線を含め消す
                .Rows(intRow).Remove()

                '削除したドアロックをコンボから消す
                EditDlCmb(cmbCondDLId)

                ' The detail boxes may still show the removed row's values, so both are blanked
                ' after the row is gone.
                txtInfo01.Text = ""
                txtInfo06.Text = ""

                ' Message 3 reports success with the word for "delete".
                ReDim strMessageInfo(0)
                strMessageInfo(0) = "削除"
                OutputMESSAGE(INT_MESSAGE_SEQ_3, strMessageInfo)
            End With

        Catch ex As Exception
            ' Any exception is passed on to the caller; the handler does no recovery of its own.
            Throw ex
        End Try

    End Sub

    '--------------------------------------------------
    'イベント：[ドアロックリスト]スプレッドシート：[LeaveCell]
    '説明　　：スプレッドのセル移動時に発生するイベント（行選択にも使用します）
    '　　　　：変わった項目をコントロールのテキストボックスに設定する
    '
    'パラメタ：(I)sender - イベント発生元のオブジェクト
    '          (I)e - イベントデータを格納したオブジェクト
    '戻り値　：なし
    '--------------------------------------------------
    Private Sub spdDLList_LeaveCell(ByVal sender As System.Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles spdDLList.LeaveCell

        ' LeaveCell also fires when the user moves to another row, so this handler is what makes a
        ' row look selected.
        Try
            With spdDLList.ActiveSheet
                'レコードが何もない場合は処理を行わない
                If .RowCount = 0 Then
                    ' An empty sheet has nothing to highlight, and the cell ranges below would
                    ' have no valid last row.
                    Exit Sub
                End If

                '選択されているセルをリセットする
                .Cells(0, 0, .RowCount - 1, .ColumnCount - 1).BackColor = SystemColors.Window
                ' Every cell is first reset to the window colour and row 0 is given blue text.
                ' Only then is the target row painted green. For example, with 5 rows and 4
                ' columns, cells (0,0)–(4,3) are reset and then (NewRow,0)–(NewRow,3) are painted.
                .Cells(0, 0, 0, .ColumnCount - 1).ForeColor = Color.Blue
                '新しく選択したセルを緑にする
                .Cells(e.NewRow, 0, e.NewRow, .ColumnCount - 1).BackColor = Color.FromArgb(128, 255, 128)

                'ドアロック接続中じゃなければ、変わった項目をコントロールのテキストボックスに設定する
                If g_blnConnectFlg = False Then
                    ' The ID and name boxes follow the selection only while g_blnConnectFlg is
                    ' False. While a lock is connected they keep showing the connected lock's
                    ' values.
                    Me.txtInfo01.Text = .Cells(e.NewRow, 1).Text
                    Me.txtInfo06.Text = .Cells(e.NewRow, 2).Text
                End If
            End With

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    '--------------------------------------------------
    'イベント：[接続・ドアロック]テキストボックス：[ドアロックID]
    '説明　　：テキストボックスのデータが変わった場合に発生するイベント
    '　　　　：変わった項目と同じ項目名のコントロールのテキストボックスに設定する
    '
    'パラメタ：(I)sender - イベント発生元のオブジェクト
    '          (I)e - イベントデータを格納したオブジェクト
    '戻り値　：なし
    '--------------------------------------------------
    Private Sub txtInfo01_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtInfo01.LostFocus

        ' The loop index is the row searched in the list; the first row whose ID matches becomes
        ' the selected one.
        Dim intRow_Cnt As Integer = 0

        Try
            'テキストボックスが読み取り専用の場合は処理を行わない
            If txtInfo01.ReadOnly = True Then
                ' A read-only ID box cannot have been edited by the user, so no lookup is needed.
                Exit Sub
            End If

            With spdDLList.ActiveSheet

                ' The search is an exact string compare against column 1, so "12" does not match a
                ' row showing "0012". If no row matches, the name box and the highlight stay as
                ' they were.
                For intRow_Cnt = 0 To .RowCount - 1
                    If txtInfo01.Text = .Cells(intRow_Cnt, 1).Text Then
                        Me.txtInfo06.Text = .Cells(intRow_Cnt, 2).Text

                        '選択されているセルをリセットする
                        .Cells(0, 0, .RowCount - 1, .ColumnCount - 1).BackColor = SystemColors.Window
                        .Cells(0, 0, 0, .ColumnCount - 1).ForeColor = Color.Blue
                        '新しく選択したセルを緑にする
                        .Cells(intRow_Cnt, 0, intRow_Cnt, .ColumnCount - 1).BackColor = Color.FromArgb(128, 255, 128)
                        ' Moving the active cell to the found row makes later actions that read
                        ' ActiveRowIndex, such as delete, act on the row the user typed.
                        .SetActiveCell(intRow_Cnt, 0)

                        ' Only the first matching row is used; any later duplicates are ignored.
                        Exit Sub
                    End If
                Next intRow_Cnt
            End With

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    '--------------------------------------------------
    'イベント：[Timer]設定時刻用タイマー
    '説明　　：テキストボックスをタイマーで現在時刻にする
    '
    'パラメタ：(I)sender - イベント発生元のオブジェクト
    '          (I)e - イベントデータを格納したオブジェクト
    '戻り値　：なし
    '--------------------------------------------------
    Private Sub TimerDlDate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDlDate.Tick

        Try
            ' CDate has to parse back the text this same handler wrote in the "yyyy年MM月dd日
            ' HH:mm:ss" form. If the box holds text CDate cannot parse, the exception is rethrown
            ' from the tick.
            Dim dtDlDate As Date = CDate(Me.txtInfo04.Text)
            'テキストボックスに入っている時刻を書式付きでDate型に変換する

            dtDlDate = dtDlDate.AddSeconds(1)
            '1秒進める

            '文字列に変換し、ドアロック情報と使用者情報の現在時刻に入れる
            Me.txtInfo04.Text = dtDlDate.ToString("yyyy年MM月dd日 HH:mm:ss")

            ' Both boxes get the same string so the lock clock and the user-info clock never drift
            ' apart. AddSeconds carries over into the date, so 23:59:59 is shown as 00:00:00 of
            ' the next day.
            Me.txtCurDate.Text = dtDlDate.ToString("yyyy年MM月dd日 HH:mm:ss")

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    '--------------------------------------------------
    'イベント：[ドアロックID変更]ボタン
    '説明　　：ドアロックIDの変更処理
    '
    'パラメタ：(I)sender - イベント発生元のオブジェクト
    '          (I)e - イベントデータを格納したオブジェクト
    '戻り値　：なし
    '--------------------------------------------------
    Private Sub btnIdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIdUpdate.Click

        Dim intRow_Cnt As Integer = 0
        Dim blnData_Flg As Boolean = False
        Dim strMachineID As String = ""
        ' The previously connected ID is captured before anything changes, because its
        ' last-connect date is cleared after the new record is written.
        Dim strOld_DLID As String = Me.txtDLId.Text
        ' The index of the connected row found by the first scan is stored here.
        Dim intRow As Integer = 0   '更新対象のRowID保持用

        Try
            'ドアロックID変更入力必須チェック
            If Me.numNewDLId.Text.Trim.Length = 0 Then
                Dim strMessage(0) As String
                '「ドアロックID変更」の文字列
                strMessage(0) = "ドアロックID"
                OutputMESSAGE(INT_MESSAGE_SEQ_1, strMessage)
                Me.numNewDLId.Focus()
                Exit Sub
            End If

            'ドアロック名称入力必須チェック
            If Me.txtNewDLName.Text.Trim.Length = 0 Then
                Dim strMessage(0) As String
                strMessage(0) = "ドアロック名称"

                OutputMESSAGE(INT_MESSAGE_SEQ_1, strMessage)
                Me.txtNewDLName.Focus()
                Exit Sub
            End If

            ' A name containing an apostrophe is rejected with message 47, which names the field
            ' and the character.
            If Me.txtNewDLName.Text.IndexOf("'") >= 0 Then
                Dim strMessage(1) As String
                strMessage(0) = "ドアロック名称"
                strMessage(1) = "「'」"
                OutputMESSAGE(INT_MESSAGE_SEQ_47, strMessage)
                Me.txtNewDLName.Focus()
                Exit Sub
            End If

            ' The connected row supplies the machine ID for the new record. If no row carries "○",
            ' strMachineID stays "" and that empty value is what gets written.
            With spdDLList.ActiveSheet
                'コネクト時（リストで丸が入っているドアロック）のマシンIDを調べる
                For intRow_Cnt = 0 To .RowCount - 1
                    If .Cells(intRow_Cnt, 0).Text = "○" Then
                        strMachineID = .Cells(intRow_Cnt, 3).Text
                        intRow = intRow_Cnt
                        Exit For
                    End If
                Next
            End With

            'データベースに追加するのか更新かを調べる--------------------------------------------
            With spdDLList.ActiveSheet

                ' If the new ID is already in the list, the handler takes the update path instead
                ' of the insert path.
                For intRow_Cnt = 0 To .RowCount - 1

                    '入力されたドアロックIDがリストの中にあるか調べる
                    If Me.numNewDLId.Text = .Cells(intRow_Cnt, 1).Text Then
                        Dim strMessage(0) As String
                        strMessage(0) = "入力されたドアロックID"    'ドアロックID,既にリストに存在します。
                        ' Message 4 asks whether to go on with an ID that already exists. No moves
                        ' focus back to the current-ID box and returns before any transaction is
                        ' opened.
                        If OutputMESSAGE(INT_MESSAGE_SEQ_4, strMessage) = DialogResult.No Then
                            txtDLId.Focus()
                            Exit Sub
                        End If
                        blnData_Flg = True
                        'リスト内にデータがある場合の処理はupdateになる
                        Exit For
                    End If
                Next

            End With
            '-------------------------------------------------------------------------------------


            'カーソルを砂時計にする
            Me.Cursor = Cursors.WaitCursor

            'トランザクション開始
            BeginTransaction()

            '変更OKがきている場合には更新
            If blnData_Flg = True Then
                ' Update path, in a fixed order: first rewrite the record under the new ID, then
                ' clear the old ID's last-connect date, and finally send the ID to the lock. Any
                ' failure rolls back and closes the form.
                If UpdateQTDL(Me.numNewDLId.Text, Me.numNewDLId.Text, Me.txtNewDLName.Text, strMachineID) = False Then
                    RollbackTransaction()
                    Me.Close()
                    Exit Sub
                End If

                ' The old ID's last-connect date is cleared with an empty value, so it no longer
                ' shows as the last connected lock.
                If UpdateQTDLLastConnDate(strOld_DLID, "") = False Then
                    RollbackTransaction()
                    Me.Close()
                    Exit Sub
                End If

                ' The lock is written last and the commit depends on it. If UpdDlID fails, both
                ' database changes are rolled back, so the database never names an ID the lock
                ' rejected.
                If UpdDlID(Me.SerialPort, Me.numNewDLId.Text) = False Then
                    Dim strMessage(0) As String
                    strMessage(0) = "ドアロックID"  '変更できませんでした。
                    OutputMESSAGE(INT_MESSAGE_SEQ_10, strMessage)
                    RollbackTransaction()
                    Me.Close()
                    Exit Sub
                Else
                    ' The commit is reached only after the database update, the date clear and the
                    ' lock write have all succeeded.
                    CommitTransaction()
                End If

            Else
                ' Insert path: the transaction is already open, so answering No at message 11 must
                ' roll it back before returning.
                Dim strMessage(0) As String
                strMessage(0) = "ドアロックID"    'ドアロックID,の新規レコードを追加しますか？
                If OutputMESSAGE(INT_MESSAGE_SEQ_11, strMessage) = DialogResult.No Then
                    RollbackTransaction()
                    Exit Sub
                End If


                ' A new record is created with the entered ID, the name and the connected row's
                ' machine ID, followed by the same date-clear and lock-write steps as the update
                ' path.
                If InsertQTDL(Me.numNewDLId.Text, Me.txtNewDLName.Text, strMachineID) = False Then
                    RollbackTransaction()
                    Me.Close()
                    Exit Sub
                End If

                If UpdateQTDLLastConnDate(strOld_DLID, "") = False Then
                    RollbackTransaction()
                    Me.Close()
                    Exit Sub
                End If

                ' As on the update path, a lock-write failure shows message 10 and rolls back both
                ' database writes.
                If UpdDlID(Me.SerialPort, Me.numNewDLId.Text) = False Then
                    Dim strMessage2(0) As String
                    strMessage2(0) = "ドアロックID"  '変更できませんでした。
                    OutputMESSAGE(INT_MESSAGE_SEQ_10, strMessage2)
                    RollbackTransaction()
                    Me.Close()
                    Exit Sub
                Else
                    CommitTransaction()
                End If

            End If

            'コントロール内の更新------------------------------------------------------------------

            'リストのアップデート
            SetDlList()

            ' SetDlList reloads the sheet, which drops the old "○" marker. The new ID's row is
            ' found again by its text and re-marked as connected.
            With spdDLList.ActiveSheet

                For intRow_Cnt = 0 To .RowCount - 1

                    '入力されたドアロックIDがリストの中にあるか調べる
                    If Me.numNewDLId.Text = .Cells(intRow_Cnt, 1).Text Then
                        '入力されたドアロックIDがあったらリストに丸を付ける
                        .Cells(intRow_Cnt, 0).Text = "○"

                        'ラベルを「接続先」に設定する
                        Me.lblDoorlock_1.Text = "接続先 "
                        '文字列内の改行が読み込まれないので１ラインにする
                        Me.lblDoorlock_2.Text = "［" + Me.numNewDLId.Text + "：" + Me.txtNewDLName.Text + "］"
                        ' The connected-lock label is given a fixed bold font and blue colour so
                        ' it stands out after the change.
                        Me.lblDoorlock_2.Font = New Font("MS UI Gothic", 12, FontStyle.Bold)
                        Me.lblDoorlock_2.ForeColor = Color.Blue

                        'テキストボックスに入力されたドアロックIDを入れる
                        Me.txtDLId.Text = Me.numNewDLId.Text

                        '入力されたドアロック名称をコントロールのテキストボックスに設定
                        Me.txtDLName.Text = Me.txtNewDLName.Text

                        'ドアロック情報 情報_01にも現在と同じドアロックIDを入れる
                        Me.txtInfo01.Text = Me.numNewDLId.Text

                        'ドアロック情報 情報_06にも現在と同じドアロック名称を入れる
                        Me.txtInfo06.Text = Me.txtNewDLName.Text

                        ' Only the first row matching the new ID is marked. If the reload produced
                        ' no such row, no row is marked and the labels keep their old text.
                        Exit For
                    End If
                Next
            End With
            '-------------------------------------------------------------------------------------

            'ドアロックのコンボを更新する
            EditDlCmb(Me.cmbCondDLId)


            'カーソルを標準に戻す
            Me.Cursor = Cursors.Default

            ' Message 3 reports success only after the combo has been refreshed.
            Dim strResult(0) As String
            strResult(0) = "ドアロックIDの変更"
            OutputMESSAGE(INT_MESSAGE_SEQ_3, strResult)
        Catch ex As Exception
            Throw ex
        Finally
            ' The cursor is reset here as well, because several early returns leave the method
            ' after WaitCursor has been set.
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    '--------------------------------------------------
    'イベント：[設定時刻変更]ボタン
    '説明　　：設定時刻の変更処理
    '
    'パラメタ：(I)sender - イベント発生元のオブジェクト
    '          (I)e - イベントデータを格納したオブジェクト
    '戻り値　：なし
    '--------------------------------------------------
    Private Sub btnDateUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDateUpdate.Click

        ' Checks run in order: the box is not empty, the text is a valid date, the date is inside
        ' the supported range. Then the confirmation dialog is shown.
        Try
            '設定時刻入力必須チェック
            If Me.datNewDate.Text.Trim.Length = 0 Then
                Dim strMessage(0) As String
                strMessage(0) = "設定時刻"
                OutputMESSAGE(INT_MESSAGE_SEQ_1, strMessage)
                Me.datNewDate.Focus()
                Exit Sub
            End If

            '設定時刻が時刻かチェック
            If IsDate(Me.datNewDate.Text) = False Then
                ' IsDate rejects unparseable text before CDate is used below, so CDate in the
                ' range check cannot throw.
                Dim strMessage(0) As String
                strMessage(0) = "設定時刻"
                OutputMESSAGE(INT_MESSAGE_SEQ_12, strMessage)
                Me.datNewDate.Focus()
                Exit Sub
            End If

            '設定時刻が決まった範囲にあるかチェック
            If CDate(Me.datNewDate.Text) < CDate("2000/01/01 00:00:00") OrElse CDate(Me.datNewDate.Text) > CDate("2099/12/31 23:59:59") Then
                ' The two-part message names the field and the allowed range shown to the user.
                Dim strMessage(1) As String
                strMessage(0) = "設定時刻に"
                strMessage(1) = "「2000年01月01日 00:00:00」～「2099年12月31日 23:59:59」までの値を"
                OutputMESSAGE(INT_MESSAGE_SEQ_36, strMessage)
                Me.datNewDate.Focus()
                Exit Sub
            End If

            '確認ダイアログを表示
            Dim obj(0) As String
            obj(0) = "設定時刻"
            ' Answering No returns before the timer or the lock is touched.
            If OutputMESSAGE(INT_MESSAGE_SEQ_11, obj) = DialogResult.No Then
                Exit Sub
            End If

            'カーソルを砂時計にする
            Me.Cursor = Cursors.WaitCursor

            ' The clock display is stopped while the new time is sent, so a tick cannot overwrite
            ' the boxes. It is restarted after both boxes hold the new value, so counting resumes
            ' from the time that was written, or as it was when the lock does not take the time.
            Me.TimerDlDate.Enabled = False


            '設定時刻変更処理
            If UpdTime(Me.SerialPort, Me.datNewDate.Text) = False Then
                ' If the lock rejects the time, message 10 is shown and the clock display restarts
                ' from its unchanged value.
                Dim strMessage(0) As String
                strMessage(0) = "設定時刻"  '設定時刻,変更できませんでした。
                OutputMESSAGE(INT_MESSAGE_SEQ_10, strMessage)
                Me.TimerDlDate.Enabled = True
                Exit Sub
            End If

            '------------------------------------------------------------------
            'コントロール内の更新
            '------------------------------------------------------------------
            'ドアロック情報と使用者情報の現在時刻に変更後の値を入れる
            Me.txtCurDate.Text = Me.datNewDate.Text
            ' The new time is written as typed. The next TimerDlDate tick parses it with CDate and
            ' rewrites it in the handler's own format.
            Me.txtInfo04.Text = Me.datNewDate.Text

            ' The clock is restarted only after both boxes have been written.
            Me.TimerDlDate.Enabled = True


            'カーソルを標準に戻す
            Me.Cursor = Cursors.Default

            ReDim obj(0)
            obj(0) = "設定時刻の変更"
            OutputMESSAGE(INT_MESSAGE_SEQ_3, obj)
        Catch ex As Exception
            Throw ex
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    '--------------------------------------------------
    'イベント：[設定時刻変更]チェックボックス
    '説明　　：PC時刻チェックボックスをチェックされたら時刻をPC上の時刻に合わせる
    '
    'パラメタ：(I)sender - イベント発生元のオブジェクト
    '          (I)e - イベントデータを格納したオブジェクト
    '戻り値　：なし
    '--------------------------------------------------
    Private Sub chkPCTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPCTime.CheckedChanged
        Try
            ' While checked, the input box is seeded with the PC time and the Timer keeps it
            ' current. Unchecking stops the Timer and leaves the last value in place for editing.
            If chkPCTime.Checked = True Then
                '設定時刻用のテキストに現在の時刻を入れる
                Me.datNewDate.Value = Now

                'タイマーをスタートさせる
                Me.Timer.Enabled = True
            Else
                'チェックが外れたらタイマーをストップする
                Me.Timer.Enabled = False
            End If

        Catch ex As Exception
            Throw ex
        End Try


    End Sub

    '--------------------------------------------------
    'イベント：[設定時刻変更]タイマー
    '説明　　：指定時間が経過する事にイベントを発生します。
    '
    'パラメタ：(I)sender - イベント発生元のオブジェクト
    '          (I)e - イベントデータを格納したオブジェクト
    '戻り値　：なし
    '--------------------------------------------------
    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer.Tick
        ' Each tick overwrites whatever the user typed, so manual entry is only possible while the
        ' PC-time box is unchecked.
        Try
            '時刻用テキストに現在時刻の入れる
            Me.datNewDate.Value = Now
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    '--------------------------------------------------
    'イベント：[管理者パスワード変更]ボタン
    '説明　　：管理者パスワードの変更処理
    '
    'パラメタ：(I)sender - イベント発生元のオブジェクト
    '          (I)e - イベントデータを格納したオブジェクト
    '戻り値　：なし
    '--------------------------------------------------
    Private Sub btnMpwdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMpwdUpdate.Click

        ' Checks run in order: not empty, different from the current password, digits only, 4 to
        ' 12 characters, and not the reserved value "5678". The first failure focuses the box and
        ' returns.
        Try
            '管理者パスワード入力必須チェック
            If Me.txtNewMPwd.Text.Trim.Length = 0 Then
                Dim strMessage(0) As String
                strMessage(0) = "管理者パスワード"
                OutputMESSAGE(INT_MESSAGE_SEQ_1, strMessage)
                Me.txtNewMPwd.Focus()
                Exit Sub
            End If

            '管理者パスワードが同じかチェック
            If Me.txtNewMPwd.Text = Me.txtMPwd.Text Then
                ' Re-entering the current password is refused with message 13 so that no write is
                ' sent to the lock for nothing.
                Dim strMessage(0) As String
                strMessage(0) = "管理者パスワード"
                OutputMESSAGE(INT_MESSAGE_SEQ_13, strMessage)
                Me.txtNewMPwd.Focus()
                Exit Sub
            End If

            '管理者パスワードが数字入力かチェック
            If System.Text.RegularExpressions.Regex.IsMatch(Me.txtNewMPwd.Text, "^[0-9]+$") = False Then
                ' "^[0-9]+$" allows only ASCII digits, so spaces or full-width digits fail here.
                ' Because of that, the Trim in the next check never changes the length.
                Dim strMessage(1) As String
                strMessage(0) = "管理者パスワード"
                strMessage(1) = "半角数字"
                OutputMESSAGE(INT_MESSAGE_SEQ_14, strMessage)
                Me.txtNewMPwd.Focus()
                Exit Sub
            End If

            '管理者パスワードが決まった範囲にあるかチェック
            If Me.txtNewMPwd.Text.Trim.Length < 4 OrElse Me.txtNewMPwd.Text.Trim.Length > 12 Then
                ' Example: "012" passes the digit check but is 3 characters long, so message 39 is
                ' shown with the 4 and 12 bounds.
                Dim strMessage(2) As String
                strMessage(0) = "管理者パスワード"
                strMessage(1) = "4桁"
                strMessage(2) = "12桁"
                OutputMESSAGE(INT_MESSAGE_SEQ_39, strMessage)
                Me.txtNewMPwd.Focus()
                Exit Sub
            End If

            '管理者パスワードが初期パスワードでないかチェック
            If Me.txtNewMPwd.Text = "5678" Then
                ' The value "5678" is refused with message 2.
                Dim strMessage(0) As String
                strMessage(0) = "入力されたパスワード"
                OutputMESSAGE(INT_MESSAGE_SEQ_2, strMessage)
                Me.txtNewMPwd.Focus()
                Exit Sub
            End If

            '確認ダイアログを表示
            Dim obj(0) As String
            obj(0) = "管理者パスワード"
            If OutputMESSAGE(INT_MESSAGE_SEQ_11, obj) = DialogResult.No Then
                Exit Sub
            End If

            'カーソルを砂時計にする
            Me.Cursor = Cursors.WaitCursor

            '管理者パスワード変更処理
            If UpdMastPass(Me.SerialPort, Me.txtNewMPwd.Text) = False Then
                ' If the lock rejects the password, both display boxes keep the old value.
                Dim strMessage(0) As String
                strMessage(0) = "管理者パスワード"  '管理者パスワード,変更できませんでした。
                OutputMESSAGE(INT_MESSAGE_SEQ_10, strMessage)
                Exit Sub
            End If

            '------------------------------------------------------------------
            'コントロール内の更新
            '------------------------------------------------------------------
            '正常に更新されたら、コントロールのテキストに変更後の値を入れる
            Me.txtMPwd.Text = Me.txtNewMPwd.Text
            ' The admin password is shown in two places, and both are updated together.
            Me.txtMPwd2.Text = Me.txtNewMPwd.Text

            'カーソルを標準に戻す
            Me.Cursor = Cursors.Default

            ' The message array is re-dimensioned and reused for the success message 3.
            ReDim obj(0)
            obj(0) = "管理者パスワードの変更"
            OutputMESSAGE(INT_MESSAGE_SEQ_3, obj)
        Catch ex As Exception
            Throw ex
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    '--------------------------------------------------
    'イベント：[使用者パスワード変更]ボタン
    '説明　　：使用者パスワードの変更処理
    '
    'パラメタ：(I)sender - イベント発生元のオブジェクト
    '          (I)e - イベントデータを格納したオブジェクト
    '戻り値　：なし
    '--------------------------------------------------
    Private Sub btnUpwdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpwdUpdate.Click

        ' Same checks in the same order as the admin password, but the refused value here is
        ' "1234".
        Try
            '使用者パスワード入力必須チェック
            If Me.txtNewUPwd.Text.Trim.Length = 0 Then
                Dim strMessage(0) As String
                strMessage(0) = "使用者パスワード"
                OutputMESSAGE(INT_MESSAGE_SEQ_1, strMessage)
                Me.txtNewUPwd.Focus()
                Exit Sub
            End If

            '使用者パスワードが同じかチェック
            If Me.txtNewUPwd.Text = Me.txtUPwd.Text Then
                ' Matching the current user password is refused with message 13.
                Dim strMessage(0) As String
                strMessage(0) = "使用者パスワード"
                OutputMESSAGE(INT_MESSAGE_SEQ_13, strMessage)
                Me.txtNewUPwd.Focus()
                Exit Sub
            End If

            '使用者パスワードが数字入力かチェック
            If System.Text.RegularExpressions.Regex.IsMatch(Me.txtNewUPwd.Text, "^[0-9]+$") = False Then
                ' The regex allows ASCII digits only, with no spaces.
                Dim strMessage(1) As String
                strMessage(0) = "使用者パスワード"
                strMessage(1) = "半角数字"
                OutputMESSAGE(INT_MESSAGE_SEQ_14, strMessage)
                Me.txtNewUPwd.Focus()
                Exit Sub
            End If

            '使用者パスワードが決まった範囲にあるかチェック
            If Me.txtNewUPwd.Text.Trim.Length < 4 OrElse Me.txtNewUPwd.Text.Trim.Length > 12 Then
                ' Length must be between 4 and 12 characters.
                Dim strMessage(2) As String
                strMessage(0) = "使用者パスワード"
                strMessage(1) = "4桁"
                strMessage(2) = "12桁"
                OutputMESSAGE(INT_MESSAGE_SEQ_39, strMessage)
                Me.txtNewUPwd.Focus()
                Exit Sub
            End If

            '使用者パスワードが初期パスワードでないかチェック
            If Me.txtNewUPwd.Text = "1234" Then
                ' The value "1234" is refused with message 2.
                Dim strMessage(0) As String
                strMessage(0) = "入力されたパスワード"
                OutputMESSAGE(INT_MESSAGE_SEQ_2, strMessage)
                Me.txtNewUPwd.Focus()
                Exit Sub
            End If


            '確認ダイアログを表示
            Dim obj(0) As String
            obj(0) = "使用者パスワード"
            If OutputMESSAGE(INT_MESSAGE_SEQ_11, obj) = DialogResult.No Then
                Exit Sub
            End If

            'カーソルを砂時計にする
            Me.Cursor = Cursors.WaitCursor

            '使用者パスワード変更処理
            If UpdUserPass(Me.SerialPort, Me.txtNewUPwd.Text) = False Then
                ' If the lock rejects the password, the display is left unchanged.
                Dim strMessage(0) As String
                strMessage(0) = "使用者パスワード"  '使用者パスワード,変更できませんでした。
                OutputMESSAGE(INT_MESSAGE_SEQ_10, strMessage)
                Exit Sub
            End If

            '------------------------------------------------------------------
            'コントロール内の更新
            '------------------------------------------------------------------
            '正常に更新されたら、コントロールのテキストに変更後の値を入れる
            Me.txtUPwd.Text = Me.txtNewUPwd.Text

            ' Only txtUPwd holds the user password, so that is the only box updated.
            ReDim obj(0)
            obj(0) = "使用者パスワードの変更"
            OutputMESSAGE(INT_MESSAGE_SEQ_3, obj)
        Catch ex As Exception
            Throw ex
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    '--------------------------------------------------
    'イベント：[モード変更]ボタン
    '説明　　：モードの変更処理
    '
    'パラメタ：(I)sender - イベント発生元のオブジェクト
    '          (I)e - イベントデータを格納したオブジェクト
    '戻り値　：なし
    '--------------------------------------------------
    Private Sub btnModeUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModeUpdate.Click

        ' An admin password is required only when SelectedIndex is 1 or 2. For any other mode, the
        ' password checks and the password write are all skipped.
        Try
            'モードコンボが未選択かチェック
            If Me.cmbNewMode.Text = "" Then
                ' An empty combo text means no mode was chosen; message 38 is shown.
                Dim strMessage(0) As String
                strMessage(0) = "新しいモード"
                OutputMESSAGE(INT_MESSAGE_SEQ_38, strMessage)
                Me.cmbNewMode.Focus()
                Exit Sub
            End If

            'モードが管理者のとき
            If Me.cmbNewMode.SelectedIndex = 1 OrElse Me.cmbNewMode.SelectedIndex = 2 Then
                '管理者パスワード入力必須チェック
                If Me.txtNewMPwd2.Text.Trim.Length = 0 Then
                    ' Admin mode needs a password; an empty box is refused with message 1.
                    Dim strMessage(0) As String
                    strMessage(0) = "管理者パスワード"
                    OutputMESSAGE(INT_MESSAGE_SEQ_1, strMessage)
                    Me.txtNewMPwd2.Focus()
                    Exit Sub
                End If
            End If

            'モードが管理者のとき
            If Me.cmbNewMode.SelectedIndex = 1 OrElse Me.cmbNewMode.SelectedIndex = 2 Then
                '管理者パスワードが数字入力かチェック
                If System.Text.RegularExpressions.Regex.IsMatch(Me.txtNewMPwd2.Text, "^[0-9]+$") = False Then
                    ' The admin password must be ASCII digits only.
                    Dim strMessage(1) As String
                    strMessage(0) = "管理者パスワード"
                    strMessage(1) = "半角数字"
                    OutputMESSAGE(INT_MESSAGE_SEQ_14, strMessage)
                    Me.txtNewMPwd2.Focus()
                    Exit Sub
                End If
            End If

            'モードが管理者のとき
            If Me.cmbNewMode.SelectedIndex = 1 OrElse Me.cmbNewMode.SelectedIndex = 2 Then
                '管理者パスワードが決まった範囲にあるかチェック
                If Me.txtNewMPwd2.Text.Trim.Length < 4 OrElse Me.txtNewMPwd2.Text.Trim.Length > 12 Then
                    ' The admin password must be 4 to 12 characters long.
                    Dim strMessage(2) As String
                    strMessage(0) = "管理者パスワード"
                    strMessage(1) = "4桁"
                    strMessage(2) = "12桁"
                    OutputMESSAGE(INT_MESSAGE_SEQ_39, strMessage)
                    Me.txtNewMPwd2.Focus()
                    Exit Sub
                End If
            End If

            'モードが管理者のとき
            If Me.cmbNewMode.SelectedIndex = 1 OrElse Me.cmbNewMode.SelectedIndex = 2 Then
                '管理者パスワードが初期パスワードでないかチェック
                If Me.txtNewMPwd2.Text = "5678" Then
                    ' The value "5678" is refused as the admin password for the new mode.
                    Dim strMessage(0) As String
                    strMessage(0) = "入力されたパスワード"
                    OutputMESSAGE(INT_MESSAGE_SEQ_2, strMessage)
                    Me.txtNewMPwd2.Focus()
                    Exit Sub
                End If
            End If

            '確認ダイアログを表示
            If OutputMESSAGE(INT_MESSAGE_SEQ_15, Nothing) = DialogResult.No Then
                ' Confirmation message 15 takes no arguments.
                Exit Sub
            End If

            'カーソルを砂時計にする
            Me.Cursor = Cursors.WaitCursor

            'ドアロック情報の初期化
            If InitDl(Me.SerialPort) = False Then
                ' The lock is initialised first, before the mode is sent. If that fails, message
                ' 17 is shown and neither the mode nor the password is written.
                Dim strMessage(0) As String
                strMessage(0) = "モード"
                OutputMESSAGE(INT_MESSAGE_SEQ_17, strMessage)
                Exit Sub
            End If

            ' The combo's SelectedIndex itself is sent to the lock as the mode value, so the order
            ' of the combo items must match the mode numbers the lock expects.
            If UpdMode(Me.SerialPort, Me.cmbNewMode.SelectedIndex) = False Then
                Dim strMessage(0) As String
                strMessage(0) = "モード"  'モード,変更できませんでした。
                OutputMESSAGE(INT_MESSAGE_SEQ_10, strMessage)
                Exit Sub
            End If

            'モードが管理者なら
            If Me.cmbNewMode.SelectedIndex = 1 OrElse Me.cmbNewMode.SelectedIndex = 2 Then
                ' In admin modes the password is written after the mode.
                If UpdMastPass(Me.SerialPort, txtNewMPwd2.Text) = False Then
                    Dim strMessage(0) As String
                    strMessage(0) = "モード"  'モード,変更できませんでした。
                    OutputMESSAGE(INT_MESSAGE_SEQ_10, strMessage)
                    Exit Sub
                End If
            End If

            '------------------------------------------------------------------
            'コントロール内の更新
            '------------------------------------------------------------------
            Me.txtMode.Text = CType(Me.cmbNewMode.SelectedItem, gs_Item).txt
            ' The mode name shown in both boxes is the txt field of the selected gs_Item.
            Me.txtInfo05.Text = CType(Me.cmbNewMode.SelectedItem, gs_Item).txt

            ' The user password is read back from the lock instead of being taken from the form.
            Me.txtUPwd.Text = GetUserPass(Me.SerialPort)

            If Me.cmbNewMode.SelectedIndex = 1 OrElse Me.cmbNewMode.SelectedIndex = 2 Then
                ' Admin modes show the new admin password in both boxes and make tab 2 visible.
                Me.txtMPwd2.Text = Me.txtNewMPwd2.Text
                Me.txtMPwd.Text = Me.txtNewMPwd2.Text

                ' Tab 2 is shown only for modes 1 and 2.
                Me.utbUpdate.Tabs(2).Visible = True
            Else
                ' For other modes txtMPwd2 is cleared and tab 2 is hidden.
                Me.txtMPwd2.Text = ""
                Me.txtMPwd.Text = Me.txtNewMPwd2.Text

                Me.utbUpdate.Tabs(2).Visible = False
            End If

            'ドアロック情報と使用者情報の変更処理
            ConnectInitTabs1()

            ' Message 3 is shown only after every control has been refreshed.
            Dim strResult(0) As String
            strResult(0) = "モードの変更"
            OutputMESSAGE(INT_MESSAGE_SEQ_3, strResult)
        Catch ex As Exception
            Throw ex
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    '--------------------------------------------------
    'イベント：[初期化]ボタン
    '説明　　：ドアロックの初期化処理
    '
    'パラメタ：(I)sender - イベント発生元のオブジェクト
    '          (I)e - イベントデータを格納したオブジェクト
    '戻り値　：なし
    '--------------------------------------------------
    Private Sub btnInitial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInitial.Click

        ' Initialising asks for confirmation with message 16, which takes no arguments.
        Try
            '確認ダイアログを表示
            If OutputMESSAGE(INT_MESSAGE_SEQ_16, Nothing) = DialogResult.No Then
                Exit Sub
            End If

            'カーソルを砂時計にする
            Me.Cursor = Cursors.WaitCursor

            'ドアロック情報の初期化
            If InitDl(Me.SerialPort) = False Then
                ' If initialisation fails, message 17 names the door lock info and no tab is
                ' refreshed.
                Dim strMessage(0) As String
                strMessage(0) = "ドアロック情報"
                OutputMESSAGE(INT_MESSAGE_SEQ_17, strMessage)
                RollbackTransaction()
                Exit Sub
            End If

            'ドアロック情報と使用者情報の変更処理
            ConnectInitTabs1()


            ' After a successful initialisation ConnectInitTabs1 has reloaded the tabs, and
            ' message 3 confirms.
            Dim strResult(0) As String
            strResult(0) = "ドアロック情報の初期化"
            OutputMESSAGE(INT_MESSAGE_SEQ_3, strResult)
        Catch ex As Exception
            Throw ex
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Typing, SpinDown and SpinUp share the same steps: first fill the name from the list, then
    ''' lock the name for the reserved ID.
    ''' </summary>
    Private Sub numNewDLId_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numNewDLId.TextChanged

        Try
            chkDlId(Me.numNewDLId.Text)
            ' The order matters. chkDlId sets the name from the list or blanks it, and this branch
            ' then overwrites the name for "0000" and makes it read-only.
            If Me.numNewDLId.Text = "0000" Then
                Me.txtNewDLName.ReadOnly = True
                Me.txtNewDLName.BackColor = SystemColors.Info
                Me.txtNewDLName.Text = "初期ドアロック"
            Else
                ' For any other ID the name becomes editable again, keeping whatever chkDlId put
                ' there.
                Me.txtNewDLName.ReadOnly = False
                Me.txtNewDLName.BackColor = SystemColors.Window
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Spinning down runs the same lookup and reserved-ID handling as typing.
    ''' </summary>
    Private Sub numNewDLId_SpinDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numNewDLId.SpinDown

        Try
            chkDlId(Me.numNewDLId.Text)

            If Me.numNewDLId.Text = "0000" Then
                Me.txtNewDLName.ReadOnly = True
                Me.txtNewDLName.BackColor = SystemColors.Info
                Me.txtNewDLName.Text = "初期ドアロック"
            Else
                Me.txtNewDLName.ReadOnly = False
                Me.txtNewDLName.BackColor = SystemColors.Window
            End If

        Catch ex As Exception
            Throw ex
        End Try


    End Sub

    ''' <summary>
    ''' Spinning up runs the same lookup and reserved-ID handling as typing.
    ''' </summary>
    Private Sub numNewDLId_SpinUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numNewDLId.SpinUp

        Try
            chkDlId(Me.numNewDLId.Text)

            If Me.numNewDLId.Text = "0000" Then
                Me.txtNewDLName.ReadOnly = True
                Me.txtNewDLName.BackColor = SystemColors.Info
                Me.txtNewDLName.Text = "初期ドアロック"
            Else
                Me.txtNewDLName.ReadOnly = False
                Me.txtNewDLName.BackColor = SystemColors.Window
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' The name box is filled from the first row whose column 1 equals the given ID text.
    ''' </summary>
    Private Sub chkDlId(ByVal strNewDlID As String)

        Dim intRow_Cnt As Integer = 0

        For intRow_Cnt = 0 To Me.spdDLList.ActiveSheet.RowCount - 1
            'リストに一致するデータがある場合
            With Me.spdDLList.ActiveSheet
                ' This is an exact text compare, so the ID must match the list's formatting, for
                ' example with leading zeros.
                If strNewDlID = .Cells(intRow_Cnt, 1).Text Then
                    'ドアロック名称にリストから該当のものを持ってくる
                    Me.txtNewDLName.Text = .Cells(intRow_Cnt, 2).Text
                    Exit Sub
                End If
            End With
        Next
        ' If no row matches, the name is blanked so that a name from a previous ID is not carried
        ' over to a new one.
        Me.txtNewDLName.Text = ""

    End Sub
#End Region

End Class
