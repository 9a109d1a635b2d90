Imports InterLock.mdlMain
Imports InterLock.mdlDataBase
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Runtime.InteropServices
Imports JRO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " ユーザー情報登録 "

    '**************************************************************************************************
    '*
    '*  処 理 名 ： 更新ボタンクリック処理
    '*  関 数 名 ： btnDBSend_Click
    '*  処理説明 ： 更新を行う
    '*  引    数 ： sender : Object  : イベント発生元
    '*             ： e : EventArgs  : イベント引数
    '*  戻 り 値 ： なし
    '*
    '**************************************************************************************************
    Private Sub btnDBSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDBSend.Click

        ' Starts as Nothing and grows by one slot for each checked row in the final loop, so it
        ' stays Nothing when no row is checked. ljCnt is always the next free index.
        Dim arrUpload As gt_Upload() = Nothing
        Dim ljCnt As Integer = 0
        Dim ljRow As Integer = 0
        Dim ljRow2 As Integer = 0
        Dim blnChk As Boolean = False
        Dim blnUpdate As Boolean = False
        ' Receives the key name of the first duplicate row found. That becomes the only argument
        ' to the duplicate-error message, however many duplicate rows are painted red.
        Dim strMess(0) As String
        ' Counted during the duplicate scan, once per checked row, and compared against g_MaxUser
        ' before anything is sent over the serial port.
        Dim lngUserCnt As Integer = 0

        Try

            '選択された行があるかチェック
            With spdEditList.ActiveSheet
                ' Column 0 is the row's selection checkbox. The scan stops at the first checked
                ' row. If none is checked, the handler exits before the confirmation prompt and
                ' before the cursor changes.
                For ljRow = 0 To .RowCount - 1
                    If .Cells(ljRow, 0).Value = True Then
                        blnChk = True
                        Exit For
                    End If
                Next
                If blnChk = False Then
                    Call OutputMESSAGE(INT_MESSAGE_SEQ_24, Nothing)
                    Exit Sub
                End If
            End With

            Dim strMessage(0) As String
            '更新するかどうか
            strMessage(0) = "ドアロックに登録"
            ' Answering No ends the handler before the wait cursor is set. No validation colouring
            ' has been applied at this point.
            If OutputMESSAGE(INT_MESSAGE_SEQ_25, strMessage) = MsgBoxResult.No Then
                Exit Sub
            End If


            ' From here on, every Exit Sub passes through Finally. Finally restores the default
            ' cursor and hides the progress bar and status label.
            Me.Cursor = Cursors.WaitCursor

            With spdEditList.ActiveSheet
                'カギ名称入力チェック
                For ljRow = 0 To .RowCount - 1
                    ' Every checked row with a blank column 3 is painted red before the single
                    ' message is shown, so the user sees all offending rows at once. blnUpdate is
                    ' the flag that stops the handler.
                    If .Cells(ljRow, 0).Value = True AndAlso .Cells(ljRow, 3).Text.Trim = "" Then

                        .Cells(ljRow, 0, ljRow, .ColumnCount - 1).BackColor = Color.Red

                        blnUpdate = True

                    End If
                Next
            End With

            '管理者IDの未入力があるならメッセージを表示する
            If blnUpdate = True Then
                Dim strMsg2(0) As String
                strMsg2(0) = "管理番号"
                OutputMESSAGE(INT_MESSAGE_SEQ_1, strMsg2)
                Exit Sub
            End If

            With spdEditList.ActiveSheet

                For ljRow = 0 To .RowCount - 1

                    ' The previous loop guarantees column 3 is non-blank for checked rows. Text
                    ' that is not numeric makes CInt throw, which goes to the Catch. Only the
                    ' first row over the limit is reported. For example, with g_MaxUser = 50, a
                    ' value of 51 resets the whole sheet to the window colour and highlights that
                    ' row green.
                    If .Cells(ljRow, 0).Value = True AndAlso CInt(.Cells(ljRow, 3).Text) > g_MaxUser Then
                        Dim strMesage(1) As String
                        strMesage(0) = "管理番号に"
                        strMesage(1) = g_MaxUser & "以下の値を"
                        OutputMESSAGE(INT_MESSAGE_SEQ_36, strMesage)
                        .Cells(0, 0, .RowCount - 1, .ColumnCount - 1).BackColor = SystemColors.Window
                        .Cells(ljRow, 0, ljRow, .ColumnCount - 1).BackColor = Color.FromArgb(128, 255, 128)
                        Exit Sub
                    End If

                Next

            End With

            With spdEditList.ActiveSheet
                '重複チェック
                For ljRow = 0 To .RowCount - 1
                    ' Two checked rows clash when column 3 text and column 2 value are both equal.
                    ' Each clashing pair is visited from both sides (row A against B, and B
                    ' against A), so both rows are painted red and get their column 3 text as Tag.
                    If .Cells(ljRow, 0).Value = True Then
                        For ljRow2 = 0 To .RowCount - 1
                            If .Cells(ljRow2, 0).Value = True AndAlso _
                                .Cells(ljRow, 3).Text = .Cells(ljRow2, 3).Text AndAlso _
                                .Cells(ljRow, 2).Value = .Cells(ljRow2, 2).Value AndAlso _
                                ljRow <> ljRow2 Then
                                'エラーメッセージ（重複エラー）を出して終了
                                If strMess(0) = "" Then
                                    strMess(0) = "カギ情報「" & .Cells(ljRow, 4).Text & "」"
                                End If
                                .Cells(ljRow, 0, ljRow, .ColumnCount - 1).BackColor = Color.Red
                                .Rows(ljRow).Tag = .Cells(ljRow, 3).Text
                                blnUpdate = True
                            End If

                        Next

                        ' Counts every checked row, whether or not it took part in a duplicate.
                        lngUserCnt += 1

                    End If
                Next

            End With

            'メッセージ出力処理
            'メッセージが発生した場合は処理終了
            If blnUpdate = True Then
                Call OutputMESSAGE(INT_MESSAGE_SEQ_30, strMess)

                '更新処理中断
                Exit Sub
            End If

            ' In the message, + binds tighter than &, so the number is added first. For example,
            ' g_MaxUser = 50 gives the argument "51件以上".
            If lngUserCnt > g_MaxUser Then

                Dim strMsg(0) As String
                strMsg(0) = g_MaxUser + 1 & "件以上"

                Call OutputMESSAGE(INT_MESSAGE_SEQ_2, strMsg)
                Exit Sub

            End If

            '管理者パスワーを変更する

            '通信処理

            If UpdMastPass(SerialPort, txtMPwd.Text) = False Then

                Dim strMsg(0) As String
                strMsg(0) = "管理者パスワード"
                Call OutputMESSAGE(INT_MESSAGE_SEQ_10, strMsg)
                Exit Sub

            End If

            ' The master password has already been sent by this point. If the user password then
            ' fails, the handler stops without sending key information, and the master password
            ' change stays in place.
            If UpdUserPass(SerialPort, txtUPwd.Text) = False Then

                Dim strMsg(0) As String
                strMsg(0) = "使用者パスワード"
                Call OutputMESSAGE(INT_MESSAGE_SEQ_10, strMsg)
                Exit Sub

            End If

            With spdEditList.ActiveSheet

                For ljRow = 0 To .RowCount - 1

                    If .Cells(ljRow, 0).Value = True Then
                        ' Builds one upload record per checked row, in sheet order. Column 2 value
                        ' 0 maps to rank "4" and any other value maps to "2", the same mapping
                        ' SaveDBEditList stores. Column 4 supplies KEY_ID and column 3 supplies
                        ' CTRL_NO.
                        ReDim Preserve arrUpload(ljCnt)
                        If .Cells(ljRow, 2).Value = 0 Then
                            arrUpload(ljCnt).RANK = "4"
                        Else
                            arrUpload(ljCnt).RANK = "2"
                        End If

                        arrUpload(ljCnt).KEY_ID = .Cells(ljRow, 4).Text
                        arrUpload(ljCnt).CTRL_NO = .Cells(ljRow, 3).Text
                        ljCnt += 1
                    End If

                Next

            End With

            ' Skips the key upload and the progress update when no record was built.
            If arrUpload Is Nothing = False Then


                ' All checked rows go in one call. A False return shows the failure message and
                ' skips the completion message.
                If UpdIdmInfo(SerialPort, arrUpload) = False Then

                    Dim strMsg(0) As String
                    strMsg(0) = "カギ情報"
                    Call OutputMESSAGE(INT_MESSAGE_SEQ_28, strMsg)
                    Exit Sub

                End If

                ' Forces the bar to full after a successful upload. Finally hides both controls
                ' right after the completion message.
                prgBar.Value = 100
                lblStatus.Text = "100%"

            End If



            Dim strMessage2(0) As String
            '登録完了メッセージを表示する
            strMessage2(0) = "ドアロックへの登録"
            Call OutputMESSAGE(INT_MESSAGE_SEQ_3, strMessage2)


        Catch ex As System.Exception
            ' Rethrows to the caller. Finally still restores the cursor and hides the progress
            ' controls first.
            Throw ex
        Finally
            Me.Cursor = Cursors.Default
            prgBar.Visible = False
            lblStatus.Visible = False
            lblStatus.Text = ""
        End Try

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' 編集中のカギ情報処理
    ''' </summary>
    ''' <param name="intRow">処理対象行番号</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' </history>
    ''' -----------------------------------------------------------------------------
    Private Function SaveDBEditList(ByVal intRow As Integer) As Boolean


        '入力情報がない場合は処理終了
        If spdEditList.ActiveSheet.RowCount = 0 Then
            ' An empty sheet counts as success, and the database is not touched.
            Return True
        End If

        ' intRow must be a valid row index of the active sheet. Column 4 is the key ID used as the
        ' record identifier.
        Dim oSheet As FarPoint.Win.Spread.SheetView = spdEditList.ActiveSheet

        '編集一覧の内容を削除する
        If (DeleteQTDATAEDIT(oSheet.Cells(intRow, 4).Text) = False) Then

            ' Storing is delete-then-insert keyed by column 4, so an existing record for the same
            ' key is replaced rather than duplicated. A failure in either step returns False. The
            ' delete is not undone here if the insert fails.
            Return False

        End If

        Dim strRank As String = ""

        ' Same rank mapping as the upload in btnDBSend_Click: 0 becomes "4" and any other value
        ' becomes "2".
        If oSheet.Cells(intRow, 2).Value = 0 Then
            strRank = "4"
        Else
            strRank = "2"
        End If

        '編集一覧の内容を登録する
        If (InsertQTDATAEDIT(oSheet.Cells(intRow, 4).Text, strRank, oSheet.Cells(intRow, 3).Text) = False) Then

            Return False

        End If

        '解放
        oSheet = Nothing

        ' True only after both the delete and the insert report success.
        Return True

    End Function

    '**************************************************************************************************
    '*
    '*  処 理 名 ： 登録ボタンクリック処理
    '*  関 数 名 ： btnUserSave_Click
    '*  処理説明 ： システムユーザー情報を登録する
    '*  引    数 ： sender : Object  : イベント発生元
    '*             ： e : EventArgs  : イベント引数
    '*  戻 り 値 ： なし
    '*
    '**************************************************************************************************
    Private Sub btnUserSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUserSave.Click

        ' A fresh combo cell type is built for column 2 of the saved row. Its items are the names
        ' of the checked authorities.
        Dim cbtAuth As New FarPoint.Win.Spread.CellType.ComboBoxCellType
        ' Argument for the overwrite confirmation, used only when an existing user is being
        ' edited.
        Dim strMsg(0) As String

        Try

            'ユーザーID未入力の場合
            If txtUserId.Text.Trim().Length = 0 Then
                Dim strMessage(0) As String
                strMessage(0) = "ユーザーID"
                Call OutputMESSAGE(INT_MESSAGE_SEQ_1, strMessage)
                txtUserId.Focus()
                Exit Sub
            ElseIf Regex.IsMatch(txtUserId.Text, "^[a-zA-Z0-9]+$") = False Then
                Dim strMessage(1) As String
                strMessage(0) = "ユーザーID"
                strMessage(1) = "半角英数字"
                Call OutputMESSAGE(INT_MESSAGE_SEQ_14, strMessage)
                txtUserId.Focus()
                Exit Sub
            ElseIf txtUserId.Text = "1" Then
                Dim strMessage(0) As String
                strMessage(0) = "初期ユーザーID"
                Call OutputMESSAGE(INT_MESSAGE_SEQ_2, strMessage)
                txtUserId.Focus()
                Exit Sub
            End If

            'ユーザー名称未入力の場合
            If txtUserNm.Text.Trim().Length = 0 Then
                Dim strMessage(0) As String
                strMessage(0) = "ユーザー名称"
                Call OutputMESSAGE(INT_MESSAGE_SEQ_1, strMessage)
                txtUserNm.Focus()
                Exit Sub
            ElseIf txtUserNm.Text.IndexOf("'") >= 0 Then
                Dim strMessage(1) As String
                strMessage(0) = "ユーザー名称"
                strMessage(1) = "「'」"
                Call OutputMESSAGE(INT_MESSAGE_SEQ_47, strMessage)
                txtUserNm.Focus()
                Exit Sub
            End If

            'パスワード未入力の場合
            If txtPwd.Text.Trim().Length = 0 Then
                Dim strMessage(0) As String
                strMessage(0) = "パスワード"
                Call OutputMESSAGE(INT_MESSAGE_SEQ_1, strMessage)
                txtPwd.Focus()
                Exit Sub
            ElseIf Regex.IsMatch(txtPwd.Text, "^[a-zA-Z0-9]+$") = False Then
                Dim strMessage(1) As String
                strMessage(0) = "パスワード"
                strMessage(1) = "半角英数字"
                Call OutputMESSAGE(INT_MESSAGE_SEQ_14, strMessage)
                txtPwd.Focus()
                Exit Sub
            End If

            'パスワード、パスワード（確認用）上記異なっているの場合
            If txtPwd.Text <> txtPwdConfirm.Text Then
                Dim strMessage(0) As String
                strMessage(0) = "パスワード"
                Call OutputMESSAGE(INT_MESSAGE_SEQ_29, strMessage)
                txtPwdConfirm.Focus()
                Exit Sub
            End If

            '登録するかどうか
            If txtUserId.ReadOnly = True Then
                strMsg(0) = "入力されたユーザーID"

                If OutputMESSAGE(INT_MESSAGE_SEQ_4, strMsg) = MsgBoxResult.No Then
                    txtUserId.Focus()
                    Exit Sub
                End If

            Else
                If OutputMESSAGE(INT_MESSAGE_SEQ_37, Nothing) = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If

            ' The delete and insert below run inside this transaction. Commit happens only when
            ' both succeed, and each failure branch rolls back and leaves the sheet untouched.
            Call BeginTransaction()

            ' The five authority flags are stored from their checkboxes. EditDataRowAuthList reads
            ' the same five fields back from a DataRow. CRE_USERID is taken from the logged-in
            ' user and CRE_DATE is left blank.
            Dim udtUserAuth As gt_UserAuth

            udtUserAuth.USERID = txtUserId.Text
            udtUserAuth.USERNM = txtUserNm.Text
            udtUserAuth.USERPASSWORD = txtPwd.Text
            udtUserAuth.AUTH_USER = CheckValNum(chkAuth1.Checked)
            udtUserAuth.AUTH_REFER = CheckValNum(chkAuth2.Checked)
            udtUserAuth.AUTH_KEY = CheckValNum(chkAuth3.Checked)
            udtUserAuth.AUTH_DATA = CheckValNum(chkAuth4.Checked)
            udtUserAuth.AUTH_SETCHG = CheckValNum(chkUpdate1.Checked)
            udtUserAuth.CRE_USERID = g_LoginUserAuth(0).USERID
            udtUserAuth.CRE_DATE = ""

            '登録処理は削除処理→更新処理となります
            '削除処理
            If DeleteQTUSER(txtUserId.Text) = True Then
                '更新処理
                If InsertQTUSER(udtUserAuth) = True Then
                    'コミット
                    Call CommitTransaction()

                    With spdUser.ActiveSheet

                        ' In edit mode the active row is rewritten in place. Otherwise one row is
                        ' appended at the bottom.
                        If txtUserId.ReadOnly = True Then

                            ' Column 0 holds the ID, column 1 the name, column 2 the authority
                            ' combo and column 3 the password. SetSpdUser reads them back in the
                            ' same layout.
                            .Cells(.ActiveRowIndex, 0).Text = txtUserId.Text
                            .Cells(.ActiveRowIndex, 1).Text = txtUserNm.Text
                            cbtAuth.Items = EditChkAuthList()
                            ' With EditorValue set to Index, a cell value of 0 selects the first
                            ' authority name. Because Split always returns at least one element,
                            ' Items is never empty. When no box is checked it holds a single empty
                            ' string.
                            cbtAuth.EditorValue = FarPoint.Win.Spread.CellType.EditorValue.Index
                            .Cells(.ActiveRowIndex, 2).CellType = cbtAuth
                            If cbtAuth.Items.Length > 0 Then
                                .Cells(.ActiveRowIndex, 2).Value = 0
                            End If
                            .Cells(.ActiveRowIndex, 3).Text = txtPwd.Text

                        Else

                            ' Grows the sheet by one row and fills that last row with the same
                            ' column layout as the edit branch.
                            .RowCount = .RowCount + 1
                            .Cells(.RowCount - 1, 0).Text = txtUserId.Text
                            .Cells(.RowCount - 1, 1).Text = txtUserNm.Text
                            cbtAuth.Items = EditChkAuthList()
                            cbtAuth.EditorValue = FarPoint.Win.Spread.CellType.EditorValue.Index
                            .Cells(.RowCount - 1, 2).CellType = cbtAuth
                            If cbtAuth.Items.Length > 0 Then
                                .Cells(.RowCount - 1, 2).Value = 0
                            End If
                            .Cells(.RowCount - 1, 3).Text = txtPwd.Text

                        End If

                    End With

                Else
                    ' Insert failed: the preceding delete is rolled back, so the old record
                    ' remains. The sheet and input boxes are left as they are.
                    Call RollbackTransaction()
                    Exit Sub
                End If
            Else
                ' Delete failed: roll back and leave the form unchanged.
                Call RollbackTransaction()
                Exit Sub
            End If

            ' Clears the inputs and returns the ID box to new-user mode after a successful save.
            InitKanriUser()

            '登録完了メッセージを表示する
            Dim strMessage2(0) As String
            strMessage2(0) = "登録"
            Call OutputMESSAGE(INT_MESSAGE_SEQ_3, strMessage2)

        Catch ex As System.Exception
            ' Rethrows to the caller. A transaction already begun is not rolled back on this path.
            Throw ex
        End Try

    End Sub

    '**************************************************************************************************
    '*
    '*  処 理 名 ： Newボタンクリック処理
    '*  関 数 名 ： btnUserNew_Click
    '*  処理説明 ： システムユーザーリストを初期化する
    '*  引    数 ： sender : Object  : イベント発生元
    '*             ： e : EventArgs  : イベント引数
    '*  戻 り 値 ： なし
    '*
    '**************************************************************************************************
    Private Sub btnUserNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUserNew.Click
        Try

            ' Clears the input boxes and unlocks the ID box. The loop below removes the row
            ' highlight without changing the selected sheet row.
            Call InitKanriUser()

            With spdUser.ActiveSheet
                'スプレッドの背景色をすべて白に
                .Cells(0, 0, .RowCount - 1, .ColumnCount - 1).BackColor = SystemColors.Window
            End With

        Catch ex As System.Exception
            Throw ex
        End Try
    End Sub

    '**************************************************************************************************
    '*
    '*  処 理 名 ： 削除ボタンクリック処理
    '*  関 数 名 ： btnUserDel_Click
    '*  処理説明 ： 選択されているシステムユーザーを削除する
    '*  引    数 ： sender : Object  : イベント発生元
    '*             ： e : EventArgs  : イベント引数
    '*  戻 り 値 ： なし
    '*
    '**************************************************************************************************
    Private Sub btnUserDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUserDel.Click
        Try

            'シート内に行がなければ処理を抜ける
            If spdUser.ActiveSheet.RowCount = 0 Then
                ' Nothing to delete on an empty sheet.
                Exit Sub
            End If

            'ログインしているユーザーIDは削除できない
            If spdUser.ActiveSheet.Cells(spdUser.ActiveSheet.ActiveRowIndex, 0).Text = g_LoginUserAuth(0).USERID Then

                ' The row under the active index is compared with the logged-in user's ID, so a
                ' user can never delete their own account here.
                Dim strMessage(0) As String
                strMessage(0) = "ログイン中のユーザーID"
                Call OutputMESSAGE(INT_MESSAGE_SEQ_6, strMessage)
                txtUserId.Focus()
                Exit Sub

            End If

            With spdUser.ActiveSheet

                '削除するかどうか
                Dim strMsg(0) As String
                ' The prompt names the ID from the active row. That row is deleted from the
                ' database and removed from the sheet only if the user answers Yes.
                strMsg(0) = "ユーザーＩＤ「" & .Cells(.ActiveRowIndex, 0).Text & "」"

                If OutputMESSAGE(INT_MESSAGE_SEQ_8, strMsg) = MsgBoxResult.No Then
                    Exit Sub
                End If

                'ユーザー情報を削除する
                If DeleteQTUSER(.Cells(.ActiveRowIndex, 0).Text) = True Then

                    'コミット
                    Call CommitTransaction()

                    ' The sheet row is removed only after the commit, so a failed delete keeps the
                    ' row visible.
                    .Rows(.ActiveRowIndex).Remove()

                    '削除完了メッセージを出力する
                    Dim strMessage(0) As String
                    strMessage(0) = "削除"
                    Call OutputMESSAGE(INT_MESSAGE_SEQ_3, strMessage)

                Else

                    '削除失敗した場合ロールバック
                    Call RollbackTransaction()

                End If

                ' Runs on success and on failure, clearing the inputs and disabling the delete
                ' button again.
                Call InitKanriUser()

            End With

        Catch ex As System.Exception
            Throw ex
        End Try
    End Sub

    '**************************************************************************************************
    '*
    '*  処 理 名 ： スプレッドリーブセル処理
    '*  関 数 名 ： spdUser_LeaveCell
    '*  処理説明 ： スプレッドのリーブセルの挙動を設定する
    '*  引    数 ： sender : Object     : イベント発生元
    '*             ： e : LeaveCellEventArgs : 発生イベント
    '*  戻 り 値 ： なし
    '*
    '**************************************************************************************************
    Private Sub spdUser_LeaveCell(ByVal sender As System.Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles spdUser.LeaveCell

        Dim lngRow As Integer = 0

        Try

            With spdUser.ActiveSheet

                ' A sheet without rows has nothing to colour or load.
                If .RowCount = 0 Then
                    Exit Sub
                End If

                '白塗り
                .Cells(0, 0, .RowCount - 1, .ColumnCount - 1).BackColor = SystemColors.Window

                'ログインしている管理者は文字色を変える
                For lngRow = 0 To .RowCount - 1

                    ' Rows whose ID is "1" get blue text. The code only sets blue and never resets
                    ' foreground colours.
                    If .Cells(lngRow, 0).Text = "1" Then
                        .Cells(lngRow, 0, lngRow, .ColumnCount - 1).ForeColor = Color.Blue
                    End If

                Next

                '背景色を薄緑色にする
                .Cells(e.NewRow, 0, e.NewRow, .ColumnCount - 1).BackColor = Color.FromArgb(128, 255, 128)

            End With

            ' Loads the row being entered into the edit fields, which switches the form to edit
            ' mode.
            Call SetSpdUser(e.NewRow)


        Catch ex As System.Exception
            Throw ex
        End Try
    End Sub

    '**************************************************************************************************
    '*
    '*  処 理 名 ： システムユーザーリスト値取得処理
    '*  関 数 名 ： SetSpdUser
    '*  処理説明 ： 指定された行のシステムユーザー情報を表示する
    '*  引    数 ： intRow : Integer  : 行番号
    '*  戻 り 値 ： なし
    '*
    '**************************************************************************************************
    Private Sub SetSpdUser(ByVal intRow As Integer)

        ' Replaced below by the cell type already on column 2 of the row. The cast fails if that
        ' cell does not hold a combo type.
        Dim cbtAuth As New FarPoint.Win.Spread.CellType.ComboBoxCellType
        Dim lngCnt As Integer = 0

        ' Clearing first matters because SetAuthChk only ever checks boxes. Without this, boxes
        ' from the previously shown user would stay checked.
        Call InitKanriUser()

        With spdUser.ActiveSheet

            'ユーザーＩＤセット
            txtUserId.Text = .Cells(intRow, 0).Text
            ' A read-only ID box is the edit-mode flag that btnUserSave_Click and
            ' txtUserId_LostFocus test.
            txtUserId.ReadOnly = True
            txtUserId.BackColor = SystemColors.Info
            txtUserId.TabStop = False

            'ユーザー名セット
            txtUserNm.Text = .Cells(intRow, 1).Text

            ' The authority names live in the combo's item list, not in the cell value. Each name
            ' is mapped back to its checkbox.
            cbtAuth = CType(.GetCellType(intRow, 2), FarPoint.Win.Spread.CellType.ComboBoxCellType)

            For lngCnt = 0 To cbtAuth.Items.Length - 1
                Call SetAuthChk(cbtAuth.Items(lngCnt))
            Next

            'パスワードセット
            txtPwd.Text = .Cells(intRow, 3).Text

            'ログイン中のユーザーIDであればログイン設定のチェックを外せない
            If (g_LoginUserAuth(0).USERID = txtUserId.Text) Then
                ' Stops the logged-in user from unchecking their own login authority. For any
                ' other user the box is re-enabled.
                chkAuth1.Enabled = False
            Else
                chkAuth1.Enabled = True
            End If

            ' The delete button is enabled only once a row has been loaded. InitKanriUser disables
            ' it again.
            btnUserDel.Enabled = True

        End With

    End Sub

    '**************************************************************************************************
    '*
    '*  処 理 名 ： システムユーザー情報初期化処理
    '*  関 数 名 ： InitKanriUser
    '*  処理説明 ： システムユーザー情報を初期化する
    '*  引    数 ： なし
    '*  戻 り 値 ： なし
    '*
    '**************************************************************************************************
    Private Sub InitKanriUser()

        'ユーザーIDの入力制御を解除する
        txtUserId.Text = ""
        ' Unlocking the ID box puts the form back into new-user mode for btnUserSave_Click and
        ' txtUserId_LostFocus.
        txtUserId.ReadOnly = False
        txtUserId.BackColor = SystemColors.Window
        txtUserId.TabStop = True

        'ユーザー名初期化
        txtUserNm.Text = ""
        txtPwd.Text = ""
        txtPwdConfirm.Text = ""

        chkAuth1.Checked = False
        ' chkAuth1 may have been disabled by SetSpdUser for the logged-in user, so it is
        ' re-enabled here.
        chkAuth1.Enabled = True
        chkAuth2.Checked = False
        chkAuth3.Checked = False
        chkAuth4.Checked = False
        chkUpdate1.Checked = False

        ' Stays disabled until SetSpdUser loads an existing row.
        btnUserDel.Enabled = False

    End Sub

    '**************************************************************************************************
    '*
    '*  処 理 名 ： システムユーザー入力のフォーカスを失った時
    '*  関 数 名 ： txtUserId_LostFocus
    '*  処理説明 ： 入力されたユーザーIDがスプレッドに含まれている場合、その行を
    '*            セットする
    '*  引    数 ： sender : Object  : イベント発生元
    '*             ： e : EventArgs  : イベント引数
    '*  戻 り 値 ： なし
    '*
    '**************************************************************************************************
    Private Sub txtUserId_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUserId.LostFocus

        Dim lngRow As Integer = 0
        Dim intRow As Integer = 0

        Try

            ' Only runs in new-user mode. An already loaded ID is not looked up again.
            If txtUserId.ReadOnly = True Then
                Exit Sub
            End If

            '未入力の場合は処理を抜け、すでに存在するユーザーの場合はその行をセットする
            If txtUserId.Text.Trim().Length <> 0 Then
                ' ChkUserId returns False when the ID is already in the sheet and sets intRow to
                ' the first matching row. Typing an existing ID therefore switches the form to
                ' editing that user.
                If ChkUserId(txtUserId.Text, intRow) = False Then
                    txtUserId.ReadOnly = True
                    txtUserId.BackColor = SystemColors.Info
                    txtUserId.TabStop = False

                    With spdUser.ActiveSheet

                        '白塗り
                        .Cells(0, 0, .RowCount - 1, .ColumnCount - 1).BackColor = SystemColors.Window

                        'ログインしている管理者は文字色を変える
                        For lngRow = 0 To .RowCount - 1

                            If .Cells(lngRow, 0).Text = "1" Then
                                .Cells(lngRow, 0, lngRow, .ColumnCount - 1).ForeColor = Color.Blue
                            End If

                        Next

                        '背景色を薄緑色にする
                        .Cells(intRow, 0, intRow, .ColumnCount - 1).BackColor = Color.FromArgb(128, 255, 128)

                        'スプレッドのセルをアクティブに
                        .SetActiveCell(intRow, 0)

                    End With

                    ' Fills the edit fields from the matched row. SetSpdUser clears the password
                    ' confirmation and re-locks the ID box itself.
                    Call SetSpdUser(intRow)

                End If
            End If

        Catch ex As System.Exception
            Throw ex
        End Try
    End Sub

    '**************************************************************************************************
    '*
    '*  処 理 名 ： システムユーザーIDチェック処理
    '*  関 数 名 ： ChkUserId
    '*  処理説明 ： 引数で指定されたユーザーIDがすでにユーザーリストのスプレッドに存在するかどうか
    '*  引    数 ： strUserId : String  : ユーザーID
    '*             ： intRow : Integer  : 存在する場合の行番号
    '*  戻 り 値 ： Boolean : 存在しない場合True
    '*
    '**************************************************************************************************
    Private Function ChkUserId(ByVal strUserId As String, ByRef intRow As Integer) As Boolean
        Dim lngCnt As Integer = 0

        ' Defaults to True, meaning the ID was not found. intRow is changed only on a match.
        ChkUserId = True

        With spdUser.ActiveSheet
            For lngCnt = 0 To .RowCount - 1
                ' Compares the whole ID against column 0 and stops at the first matching row.
                If strUserId = .Cells(lngCnt, 0).Text Then
                    ChkUserId = False
                    intRow = lngCnt
                    Exit For
                End If
            Next
        End With

    End Function

    '**************************************************************************************************
    '*
    '*  処 理 名 ： チェックされている権限関数
    '*  関 数 名 ： EditChkAuthList
    '*  処理説明 ： チェックされている権限を編集する
    '*  引    数 ： なし
    '*  戻 り 値 ： String()
    '*
    '**************************************************************************************************
    Private Function EditChkAuthList() As String()

        ' Names are appended in a fixed order: login, settings change, history, key registration,
        ' backup. Every name except the last carries a trailing comma.
        Dim strText As String = ""

        If chkAuth1.Checked Then
            strText = strText & "ログイン設定,"
        End If
        If chkUpdate1.Checked Then
            strText = strText & "各種設定変更,"
        End If

        If chkAuth2.Checked Then
            strText = strText & "使用履歴照会,"
        End If

        If chkAuth3.Checked Then
            strText = strText & "カギ情報登録,"
        End If

        If chkAuth4.Checked Then
            strText = strText & "バックアップ"
        End If

        ' Drops a trailing comma. For example, login and key registration checked gives
        ' "ログイン設定,カギ情報登録," which becomes two items. The empty check guards Substring against a
        ' zero-length string.
        If strText <> "" Then
            If strText.Substring(strText.Length - 1, 1) = "," Then
                strText = strText.Substring(0, strText.Length - 1)
            End If
        End If

        ' When nothing is checked this returns a one-element array holding an empty string, not an
        ' empty array.
        Return strText.Split(","c)

    End Function

    '**************************************************************************************************
    '*
    '*  処 理 名 ： チェックされている権限関数
    '*  関 数 名 ： EditDataRowAuthList
    '*  処理説明 ： チェックされている権限を編集する
    '*  引    数 ： pDataRow : DataRow
    '*  戻 り 値 ： String()
    '*
    '**************************************************************************************************
    Private Function EditDataRowAuthList(ByVal pDataRow As DataRow) As String()

        ' Same order and trimming as EditChkAuthList, but driven by the stored flags. A flag
        ' counts only when it equals 1.
        Dim strText As String = ""

        ' CInt on a DBNull column value throws, so every flag column must hold a number.
        If CInt(pDataRow.Item("AUTH_USER")) = 1 Then
            strText = strText & "ログイン設定,"
        End If

        If CInt(pDataRow.Item("AUTH_SETCHG")) = 1 Then
            strText = strText & "各種設定変更,"
        End If

        If CInt(pDataRow.Item("AUTH_REFER")) = 1 Then
            strText = strText & "使用履歴照会,"
        End If

        If CInt(pDataRow.Item("AUTH_KEY")) = 1 Then
            strText = strText & "カギ情報登録,"
        End If

        If CInt(pDataRow.Item("AUTH_DATA")) = 1 Then
            strText = strText & "バックアップ"
        End If

        ' Removes the trailing comma left when the backup flag is not set. With no flags set, the
        ' result is a single empty string.
        If strText <> "" Then
            If strText.Substring(strText.Length - 1, 1) = "," Then
                strText = strText.Substring(0, strText.Length - 1)
            End If
        End If

        Return strText.Split(","c)

    End Function

    '**************************************************************************************************
    '*
    '*  処 理 名 ： 権限チェック処理
    '*  関 数 名 ： SetAuthChk
    '*  処理説明 ：　権限をセットする
    '*  引    数 ： strAuth : String  : 権限名称
    '*  戻 り 値 ： なし
    '*
    '**************************************************************************************************
    Private Sub SetAuthChk(ByVal strAuth As String)

        ' Only the five exact names are recognised. Anything else, including the empty item from
        ' an authority-less user, is ignored. Boxes are only ever checked here, never cleared.
        Select Case strAuth
            Case "ログイン設定"
                chkAuth1.Checked = True
            Case "使用履歴照会"
                chkAuth2.Checked = True
            Case "カギ情報登録"
                chkAuth3.Checked = True
            Case "バックアップ"
                chkAuth4.Checked = True
            Case "各種設定変更"
                chkUpdate1.Checked = True
        End Select

    End Sub

#End Region

#Region " データバックアップ処理 "

    '**************************************************************************************************
    '*
    '*  処 理 名 ： フォルダボタンクリック処理
    '*  関 数 名 ： btnFolderOpen1_Click
    '*  処理説明 ： フォルダの参照ボタンが押された場合、フォルダ選択ダイアログを表示し
    '*            選択されたフォルダをテキストボックスに表示する。
    '*  引    数 ： sender : Object  : イベント発生元
    '*             ： e : EventArgs  : イベント引数
    '*  戻 り 値 ： なし
    '*
    '**************************************************************************************************
    Private Sub btnFolderOpen1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFolderOpen1.Click

        ' The chosen folder becomes the backup destination. A cancelled dialog leaves the text box
        ' unchanged.
        Dim fbd As New FolderBrowserDialog()

        Try

            fbd.Description = "バックアップ先を指定してください。"

            ' Owned by the form, so the dialog stays in front of it.
            If fbd.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                txtDataBackup.Text = fbd.SelectedPath

            End If

        Catch ex As System.Exception
            Throw ex
        End Try

    End Sub

    '**************************************************************************************************
    '*
    '*  処 理 名 ： ファイルボタンクリック処理
    '*  関 数 名 ： btnFolderOpen2_Click
    '*  処理説明 ： ファイルの参照ボタンが押された場合、ファイル選択ダイアログを表示し
    '*            選択されたファイルをテキストボックスに表示する。
    '*  引    数 ： sender : Object  : イベント発生元
    '*             ： e : EventArgs  : イベント引数
    '*  戻 り 値 ： なし
    '*
    '**************************************************************************************************
    Private Sub btnFolderOpen2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFolderOpen2.Click

        ' The selected file is used as the restore source by btnDataRestore_Click.
        Dim ofd As New OpenFileDialog()

        Try
            ofd.Title = "バックアップデータを開く"
            ' Only files with the .back extension are listed, which matches the names
            ' btnDataBackup_Click creates.
            ofd.Filter = "バックアップファイル(*.back)|*.back"

            If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then

                txtDataRestore.Text = ofd.FileName

            End If

        Catch ex As System.Exception
            Throw ex
        End Try

    End Sub

    '**************************************************************************************************
    '*
    '*  処 理 名 ： バックアップボタンクリック処理
    '*  関 数 名 ： btnDataBackup_Click
    '*  処理説明 ： Accessのデータのバックアップをとる
    '*  引    数 ： sender : Object  : イベント発生元
    '*             ： e : EventArgs  : イベント引数
    '*  戻 り 値 ： なし
    '*
    '**************************************************************************************************
    Private Sub btnDataBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDataBackup.Click

        Dim strBKFileName As String = ""
        ' The JRO engine performs both backup and restore through CompactDatabase, which writes a
        ' compacted copy of the source database to a new destination file.
        Dim objJet As New JRO.JetEngine()
        Dim DBEngine As JRO.IJetEngine

        DBEngine = objJet


        Try

            ' A blank destination stops before any prompt or disconnection.
            If txtDataBackup.Text.Trim().Length = 0 Then
                Dim msg(1) As String
                msg(0) = "バップアップ先"
                msg(1) = "バックアップ先"
                OutputMESSAGE(INT_MESSAGE_SEQ_31, msg)
                Exit Sub
            End If

            Dim strMessage1(0) As String
            strMessage1(0) = "データベースのバックアップ"

            If OutputMESSAGE(INT_MESSAGE_SEQ_32, strMessage1) = MsgBoxResult.No Then
                Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor

            ' The application's connection is closed before compaction because Jet needs the
            ' source database free. If disconnecting fails, the handler stops without backing up.
            If MDB_Disconnect() = False Then
                Exit Sub
            End If

            ' A year-to-second timestamp keeps successive backups apart. Two backups in the same
            ' second would target the same name.
            strBKFileName = "iNAHOIL_" & Now.ToString("yyyyMMddHHmmss") & ".back"

            ' The destination is the chosen folder plus a backslash plus the generated name. The
            ' source is the live database at g_MdbPath.
            DBEngine.CompactDatabase( _
                "Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source=" & g_MdbPath, _
                "Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source=" & txtDataBackup.Text & "\" & strBKFileName)

            ' Reconnects to the live database so the rest of the application can keep working. If
            ' this fails, no completion message is shown.
            If MDB_Connect(g_MdbPath) = False Then
                Exit Sub
            End If

            Dim strMessag(0) As String
            strMessag(0) = "データベースのバックアップ"
            Call OutputMESSAGE(INT_MESSAGE_SEQ_3, strMessag)

        Catch ex As System.Exception
            ' A failed backup leaves the database connected again.
            If Db_cn.State = ConnectionState.Closed Then MDB_Connect(g_MdbPath)
            ' Rethrows after the reconnect attempt above, and Finally restores the cursor.
            Throw ex
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    '**************************************************************************************************
    '*
    '*  処 理 名 ： リストアボタンクリック処理
    '*  関 数 名 ： btnDataRestore_Click
    '*  処理説明 ： Accessのデータのリストアを行う
    '*  引    数 ： sender : Object  : イベント発生元
    '*             ： e : EventArgs  : イベント引数
    '*  戻 り 値 ： なし
    '*
    '**************************************************************************************************
    Private Sub btnDataRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDataRestore.Click

        ' Holds the safety-copy name. It is set before the live file is deleted, so the Catch
        ' below can copy it back.
        Dim strBKFileName As String = ""
        Dim objJet As New JRO.JetEngine()
        Dim DBEngine As JRO.IJetEngine

        DBEngine = objJet

        Try

            ' A blank source path stops before any prompt or disconnection.
            If txtDataRestore.Text.Trim().Length = 0 Then
                Dim msg(1) As String
                msg(0) = "バップアップデータ"
                msg(1) = "バップアップデータ"
                OutputMESSAGE(INT_MESSAGE_SEQ_31, msg)
                Exit Sub
            End If

            Dim strMessage(0) As String

            strMessage(0) = "データベースのリストア"

            If OutputMESSAGE(INT_MESSAGE_SEQ_33, strMessage) = MsgBoxResult.No Then
                Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor

            ' The live connection must be closed before the chosen file is test-opened and the
            ' live file is replaced.
            If MDB_Disconnect() = False Then
                Exit Sub
            End If

            ' The chosen file is validated by trying to open it as the database. Failure or an
            ' exception shows the invalid-file message and reconnects to the live database.
            ' Success disconnects again so the file is free for compaction.
            Try

                If MDB_Connect(txtDataRestore.Text) = False Then
                    MessageBox.Show("不正なファイルが指定されました。正しいファイルを指定してください。", "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    If MDB_Connect(g_MdbPath) = False Then
                        Exit Sub
                    End If
                    Exit Sub
                Else
                    If (MDB_Disconnect() = False) Then
                        Exit Sub
                    End If
                End If

            Catch ex As System.Exception
                MessageBox.Show("不正なファイルが指定されました。正しいファイルを指定してください。", "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If MDB_Connect(g_MdbPath) = False Then
                    Exit Sub
                End If
                Exit Sub
            End Try

            ' The safety copy goes in a DB_BK folder under the application directory, which is
            ' created on first use.
            If Directory.Exists(My.Application.Info.DirectoryPath & "\DB_BK\") = False Then
                Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\DB_BK\")
            End If

            strBKFileName = "iNAHOIL_BK_" & Now.ToString("yyyyMMddHHmmss")

            ' The live database is copied before it is deleted, overwriting any file of the same
            ' name, so the Catch can put it back if the restore fails.
            File.Copy(g_MdbPath, My.Application.Info.DirectoryPath & "\DB_BK\" & strBKFileName, True)

            Dim fi As New System.IO.FileInfo(g_MdbPath)

            ' The live file is deleted because CompactDatabase writes to a new destination and
            ' fails if that file already exists. The chosen backup is then compacted into the live
            ' path.
            fi.Delete()

            ' MicrosoftAccessDatabaseファイルパスを指定する
            DBEngine.CompactDatabase( _
                "Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source=" & txtDataRestore.Text, _
                "Provider=Microsoft.Jet.OLEDB.4.0;" & "Data Source=" & g_MdbPath)

            'Access DBのコネクトを作成

            If MDB_Connect(g_MdbPath) = False Then
                'コネクト作成NG時の処理
                Exit Sub
            End If


            ' Shown only after the restored database connects successfully.
            Dim strMessage2(0) As String

            strMessage2(0) = "データベースのリストア"
            Call OutputMESSAGE(INT_MESSAGE_SEQ_3, strMessage2)

            ' Redraws the form from the newly restored database.
            Call initDisp()

        Catch ex As System.Exception

            ' If the failure came after the live file was deleted, the safety copy is copied back
            ' to the live path. The connection is then reopened before rethrowing.
            If Not File.Exists(g_MdbPath) Then
                File.Copy(My.Application.Info.DirectoryPath & "\DB_BK\" & strBKFileName, g_MdbPath, True)
            End If
            If Db_cn.State = ConnectionState.Closed Then MDB_Connect(g_MdbPath)

            Throw ex
        Finally
            ' Runs on every exit path after the prompt, including the early Exit Sub calls.
            Me.Cursor = Cursors.Default
        End Try

    End Sub

#End Region


End Class
