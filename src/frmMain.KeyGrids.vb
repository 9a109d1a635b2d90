' Two FarPoint Spread grids on the main form are handled here: spdDb lists registered keys from
' GetQTREGISTERKEY_LIST, and spdEditList lists edit-list rows from GetQTDATAEDITList with an
' editable 区分 combo (column 2) and a number column (column 3). SearchSpdDb and SearchSpdEditList
' rebuild the grids, and both are called again after a modal frmUserEdit session reports a change
' through g_UserEditFlg. The header-click sort handlers and the LeaveCell row-highlight handlers
' share l_SpdDbLeaveFlg and l_SpdEditListLeaveFlg, so that one LeaveCell pass after a sort is
' skipped. Export and print first copy the checked spdEditList rows into the spdEditList_taihi
' sheet and then output that sheet. Edits to columns 2 and 3 are written row by row through
' SaveDBEditList(row) inside BeginTransaction/CommitTransaction.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '分離画面起動(DB_共通コードkey選択)　更新モード
    '分離画面起動(ユーザーカード・Ｍカード編集リスト選択)　更新モード

    ''' <summary>
    ''' エクスポート処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnExpEditList_Click(sender As Object, e As EventArgs) Handles btnExpEditList.Click

        Dim intRetRow As Integer = 0
        Dim sfdWork As New SaveFileDialog

        Dim l_FileName As String = ""
        Dim l_out_extension As String = ""
        Dim aryMsg() As String
        Dim aryW() As String
        Try
            Dim l_SheetView = Me.spdEditList.ActiveSheet
            'チェックされている行のみ出力する
            Me.spdEditList_taihi.ActiveSheet.RowCount = 0
            ' Rows are appended to spdEditList_taihi one at a time, so RowCount - 1 is always the
            ' row just added. Columns 1, 3 and 4 are copied as text. Column 0 of the copy is left
            ' unset and is hidden during output.
            For intRetRow = 0 To l_SheetView.RowCount - 1
                If l_SheetView.Cells(intRetRow, 0).Value = True Then
                    Me.spdEditList_taihi.ActiveSheet.RowCount = Me.spdEditList_taihi.ActiveSheet.RowCount + 1
                    Me.spdEditList_taihi.ActiveSheet.Cells(Me.spdEditList_taihi.ActiveSheet.RowCount - 1, 1).Text = l_SheetView.Cells(intRetRow, 1).Text

                    ' The combo value is turned into display text. A value of 0 (set by
                    ' SearchSpdEditList when RANK is "4") becomes STR_RANKNAME_USER, and any other
                    ' value becomes STR_RANKNAME_MST, so the file shows names rather than 0/1.
                    If l_SheetView.Cells(intRetRow, 2).Value = 0 Then
                        Me.spdEditList_taihi.ActiveSheet.Cells(Me.spdEditList_taihi.ActiveSheet.RowCount - 1, 2).Text = STR_RANKNAME_USER
                    Else
                        Me.spdEditList_taihi.ActiveSheet.Cells(Me.spdEditList_taihi.ActiveSheet.RowCount - 1, 2).Text = STR_RANKNAME_MST
                    End If
                    Me.spdEditList_taihi.ActiveSheet.Cells(Me.spdEditList_taihi.ActiveSheet.RowCount - 1, 3).Text = l_SheetView.Cells(intRetRow, 3).Text
                    Me.spdEditList_taihi.ActiveSheet.Cells(Me.spdEditList_taihi.ActiveSheet.RowCount - 1, 4).Text = l_SheetView.Cells(intRetRow, 4).Text
                End If
            Next intRetRow

            ' With nothing checked, message 24 is shown and no save dialog opens.
            If Me.spdEditList_taihi.ActiveSheet.RowCount = 0 Then
                Call OutputMESSAGE(INT_MESSAGE_SEQ_24, Nothing)
                Exit Sub
            End If

            l_SheetView = Nothing


            'ExcelBookの作成 
            With sfdWork
                ' The chosen extension, not the filter index, decides the format. A name typed
                ' with another extension reaches the Case Else branch below.
                .Filter = "Excelファイル (*.xls)|*.xls;|csvファイル (*.csv)|*.csv;"

                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    'エクスポートOK

                    l_FileName = .FileName
                    l_out_extension = System.IO.Path.GetExtension(l_FileName)  'ファイル名の拡張子
                    ' The extension is lowercased before the Select Case, so "LIST.XLS" matches
                    ' ".xls" just as "list.xls" does.
                    l_out_extension = StrConv(l_out_extension, VbStrConv.Lowercase)   '小文字
                    'エクスポート拡張子チェック
                    Select Case l_out_extension
                        Case ".xls"
                            ' The on-screen column widths are copied so that the Excel sheet
                            ' matches spdEditList's layout.
                            Me.spdEditList_taihi.ActiveSheet.Columns(1).Width = Me.spdEditList.ActiveSheet.Columns(1).Width
                            Me.spdEditList_taihi.ActiveSheet.Columns(2).Width = Me.spdEditList.ActiveSheet.Columns(2).Width
                            Me.spdEditList_taihi.ActiveSheet.Columns(3).Width = Me.spdEditList.ActiveSheet.Columns(3).Width
                            Me.spdEditList_taihi.ActiveSheet.Columns(4).Width = Me.spdEditList.ActiveSheet.Columns(4).Width
                            ' The unused column 0 is hidden only for the duration of SaveExcel and
                            ' is made visible again right afterwards.
                            Me.spdEditList_taihi.ActiveSheet.Columns(0).Visible = False
                            Me.spdEditList_taihi.SaveExcel(l_FileName, FarPoint.Excel.ExcelSaveFlags.SaveAsFiltered)
                            Me.spdEditList_taihi.ActiveSheet.Columns(0).Visible = True

                        Case ".csv"
                            ' This writes the range that starts at row 0, column 1 and spans
                            ' RowCount rows by 4 columns, i.e. columns 1–4. Custom column headers
                            ' are included, rows end with vbCr, cells are split by ",", and no
                            ' quote character is added. For example, 3 checked rows give one
                            ' header line plus 3 data lines.
                            Me.spdEditList_taihi.ActiveSheet.SaveTextFileRange(0, 1, Me.spdEditList_taihi.ActiveSheet.RowCount, 4, l_FileName, False, _
                                                                               FarPoint.Win.Spread.Model.IncludeHeaders.ColumnHeadersCustomOnly, vbCr, ",", "")

                        ' Any other extension shows message 36 with the two text fragments and
                        ' exits, so neither a file nor the completion message is produced.
                        Case Else

                            ReDim aryW(1)
                            aryW(0) = "出力するファイルの拡張子"
                            aryW(1) = "「.xls」または「.csv」を"

                            OutputMESSAGE(INT_MESSAGE_SEQ_36, aryW)
                            Exit Sub
                    End Select

                    '完了メッセージ
                    ReDim aryMsg(0)
                    aryMsg(0) = "ファイル出力"
                    OutputMESSAGE(INT_MESSAGE_SEQ_3, aryMsg)
                End If
            End With

        Catch ex As Exception
            'ファイルストリーム生成エラー
            If Err.Number = 57 Then
                ' Err.Number is taken from the caught exception. The two codes checked here get
                ' their own messages, and any other error is rethrown to the caller.
                OutputMESSAGE(INT_MESSAGE_SEQ_43, Nothing)
                Exit Sub
                'ファイルが開けない場合
            ElseIf Err.Number = 5 Then
                OutputMESSAGE(INT_MESSAGE_SEQ_44, Nothing)
                Exit Sub
            Else
                Throw ex
            End If
        End Try


    End Sub

    ''' <summary>
    ''' 印刷処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnPrintEditList_Click(sender As Object, e As EventArgs) Handles btnPrintEditList.Click

        Dim intRetRow As Integer = 0
        Dim l_PrintInfo As New FarPoint.Win.Spread.PrintInfo

        Dim aryWork As String()

        Try
            Dim l_SheetView = Me.spdEditList.ActiveSheet
            'チェックされている行のみ出力する
            Me.spdEditList_taihi.ActiveSheet.RowCount = 0
            ' The same copy of checked rows as in the export runs here, so the printout holds
            ' exactly the rows that an export would write.
            For intRetRow = 0 To l_SheetView.RowCount - 1
                If l_SheetView.Cells(intRetRow, 0).Value = True Then
                    Me.spdEditList_taihi.ActiveSheet.RowCount = Me.spdEditList_taihi.ActiveSheet.RowCount + 1
                    Me.spdEditList_taihi.ActiveSheet.Cells(Me.spdEditList_taihi.ActiveSheet.RowCount - 1, 1).Text = l_SheetView.Cells(intRetRow, 1).Text

                    If l_SheetView.Cells(intRetRow, 2).Value = 0 Then
                        Me.spdEditList_taihi.ActiveSheet.Cells(Me.spdEditList_taihi.ActiveSheet.RowCount - 1, 2).Text = STR_RANKNAME_USER
                    Else
                        Me.spdEditList_taihi.ActiveSheet.Cells(Me.spdEditList_taihi.ActiveSheet.RowCount - 1, 2).Text = STR_RANKNAME_MST
                    End If
                    Me.spdEditList_taihi.ActiveSheet.Cells(Me.spdEditList_taihi.ActiveSheet.RowCount - 1, 3).Text = l_SheetView.Cells(intRetRow, 3).Text
                    Me.spdEditList_taihi.ActiveSheet.Cells(Me.spdEditList_taihi.ActiveSheet.RowCount - 1, 4).Text = l_SheetView.Cells(intRetRow, 4).Text
                End If
            Next

            If Me.spdEditList_taihi.ActiveSheet.RowCount = 0 Then
                Call OutputMESSAGE(INT_MESSAGE_SEQ_24, Nothing)
                Exit Sub
            End If

            l_SheetView = Nothing

            With Me.spdEditList_taihi.ActiveSheet
                ReDim aryWork(0)
                aryWork(0) = "チェックされた行の印刷"
                ' Printing goes ahead only after the user confirms message 32. Answering No leaves
                ' the copied rows in spdEditList_taihi unprinted.
                If OutputMESSAGE(INT_MESSAGE_SEQ_32, aryWork) = MsgBoxResult.No Then
                    Exit Sub
                End If
                .Cells(.ActiveRowIndex, 0, .ActiveRowIndex, .ColumnCount - 1).BackColor = SystemColors.Window
                Me.spdEditList_taihi.ActiveSheet.Columns(1).Width = Me.spdEditList.ActiveSheet.Columns(1).Width
                Me.spdEditList_taihi.ActiveSheet.Columns(2).Width = Me.spdEditList.ActiveSheet.Columns(2).Width
                Me.spdEditList_taihi.ActiveSheet.Columns(3).Width = Me.spdEditList.ActiveSheet.Columns(3).Width
                Me.spdEditList_taihi.ActiveSheet.Columns(4).Width = Me.spdEditList.ActiveSheet.Columns(4).Width

                l_PrintInfo.ShowRowHeaders = False
                l_PrintInfo.Margin.Header = 15
                l_PrintInfo.Margin.Left = 35
                ' The header is built on each call, so the timestamp is the moment printing
                ' starts. The rest of the string is title text and Spread header codes.
                l_PrintInfo.Header = "/c/fb1編集リスト/r/fb0" & Now.ToString("yyyy/MM/dd HH:mm:ss") & "  /p／/pc"
                l_PrintInfo.ShowPrintDialog = True
                l_PrintInfo.Preview = True
                ' As in the Excel export, column 0 is hidden only while PrintSheet runs.
                Me.spdEditList_taihi.ActiveSheet.Columns(0).Visible = False
                Me.spdEditList_taihi.ActiveSheet.PrintInfo = l_PrintInfo
                Me.spdEditList_taihi.PrintSheet(Me.spdEditList_taihi.ActiveSheet)
                Me.spdEditList_taihi.ActiveSheet.Columns(0).Visible = True
                .Cells(.ActiveRowIndex, 0, .ActiveRowIndex, .ColumnCount - 1).BackColor = Color.FromArgb(128, 255, 128)
            End With
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' frmUserEdit 起動(初期ロード時は取消ボタンは非表示)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowFrmUserEdit_Upd(ByVal strKey As String)

        Try

            ' The flag is reset before the dialog opens, so only a change made during this session
            ' triggers the reload below.
            g_UserEditFlg = False
            frmUserEditWork = New frmUserEdit

            With frmUserEditWork
                'Form_Loadでは使用不可項目は設定しないため、ここでコールする。
                .Form_Load()

                'コントロールの内容をユーザー設定
                .txtIDm.Text = strKey
                .ProcUserCheck(strKey)

                '読込ボタンは使用不可にする
                .btnRead.Enabled = False

                ' The call is modal, so the refresh check after it runs only once the edit form
                ' has closed.
                Call .ShowDialog()

                'ユーザー編集でデータ更新していた場合は、再表示する
                If g_UserEditFlg = True Then
                    '編集リスト再表示
                    Call SearchSpdDb("")
                    ' Both grids are rebuilt with an empty filter, which also clears their
                    ' checkboxes and sort state.
                    Call SearchSpdEditList("")
                End If
                .Dispose()
            End With

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' フォーム項目の一覧　タイトル選択
    ''' </summary>
    ''' <remarks></remarks>
    Private Function SearchSpdDb(ByVal strWhere As String) As Integer


        Dim intRetRow As Integer = 0

        Dim dtWork As DataTable = New DataTable
        Dim strName As String = ""

        ' strWhere is passed straight to GetQTREGISTERKEY_LIST and is also kept in
        ' g_SearchSpdDbWhere on return.
        dtWork = GetQTREGISTERKEY_LIST(strWhere)

        With Me.spdDb.ActiveSheet
            ' Clearing RowCount removes all old rows and colours, and resetting every header's
            ' SortIndicator keeps a stale arrow from driving the next sort direction.
            .RowCount = 0
            .ColumnHeader.Cells(0, 0, 0, .ColumnCount - 1).Column.SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.None
        End With


        For intRetRow = 0 To dtWork.Rows.Count - 1
            With Me.spdDb.ActiveSheet
                .RowCount = .RowCount + 1
                .Cells(intRetRow, 0).Value = False

                ' An empty or null USERNM shows as 未登録. Otherwise the cell shows "name [KBNNM]",
                ' e.g. USERNM "Sato" and KBNNM "A" give "Sato [A]".
                If CStr(nvl(dtWork.Rows(intRetRow)("USERNM"), "")) = "" Then
                    .Cells(intRetRow, 1).Text = "未登録"
                Else
                    strName = CStr(nvl(dtWork.Rows(intRetRow)("USERNM"), "")) & " [" & CStr(nvl(dtWork.Rows(intRetRow)("KBNNM"), "")) & "]"
                    .Cells(intRetRow, 1).Text = strName
                End If
                ' Column 2 holds KEY_ID. The header-click sort and the double-click use this
                ' column to find and open the row.
                .Cells(intRetRow, 2).Text = dtWork.Rows(intRetRow)("KEY_ID")
                .Cells(intRetRow, 3).Text = dtWork.Rows(intRetRow)("RANK")
                .Cells(intRetRow, 4).Text = dtWork.Rows(intRetRow)("CTRL_NO")
                .Cells(intRetRow, 5).Text = nvl(dtWork.Rows(intRetRow)("EMP_CD"), "")
                .Cells(intRetRow, 6).Text = dtWork.Rows(intRetRow)("USERSEX")
                .Cells(intRetRow, 7).Text = nvl(dtWork.Rows(intRetRow)("REMARKS"), "")
                .Cells(intRetRow, 8).Text = nvl(dtWork.Rows(intRetRow)("IMG_FILEPATH"), "")

                'Hidden項目
                .Cells(intRetRow, 9).Text = dtWork.Rows(intRetRow)("KEY_IDKBN")
                ' The raw USERNM is kept in hidden column 10 because column 1 carries the
                ' formatted or placeholder text.
                .Cells(intRetRow, 10).Text = nvl(dtWork.Rows(intRetRow)("USERNM"), "")

            End With
        Next intRetRow

        With Me.spdDb.ActiveSheet
            ' Headers 0–2 are marked Ascending, so the first click on one of them in
            ' spdDb_CellClick sorts descending.
            If .RowCount > 0 Then
                .ColumnHeader.Columns(0).SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.Ascending
                .ColumnHeader.Columns(1).SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.Ascending
                .ColumnHeader.Columns(2).SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.Ascending
            End If
        End With

        ' The select-all box is unchecked because every row was just loaded with column 0 = False.
        Me.chkSpdDbAll.Checked = False

        g_SearchSpdDbWhere = strWhere

        ' The return value is the number of rows the query gave, which is also the grid's row
        ' count.
        Return dtWork.Rows.Count

    End Function


    Private Function SearchSpdEditList(ByVal strWhere As String, Optional ByVal intSort As Integer = 0) As Integer


        Dim intRetRow As Integer = 0

        Dim dtWork As DataTable = New DataTable
        Dim strName As String = ""

        ' The list is always fetched with an empty filter. Only intSort changes the query.
        dtWork = GetQTDATAEDITList("", intSort)

        With Me.spdEditList.ActiveSheet
            .RowCount = 0
            .ColumnHeader.Cells(0, 0, 0, .ColumnCount - 1).Column.SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.None
        End With


        For intRetRow = 0 To dtWork.Rows.Count - 1
            With Me.spdEditList.ActiveSheet
                .RowCount = .RowCount + 1
                .Cells(intRetRow, 0).Value = False

                If CStr(nvl(dtWork.Rows(intRetRow)("USERNM"), "")) = "" Then
                    .Cells(intRetRow, 1).Text = "未登録"
                Else
                    strName = CStr(nvl(dtWork.Rows(intRetRow)("USERNM"), "")) & " [" & CStr(nvl(dtWork.Rows(intRetRow)("KBNNM"), "")) & "]"
                    .Cells(intRetRow, 1).Text = strName
                End If


                ' RANK "4" becomes combo value 0, and any other RANK becomes 1.
                ' spdEditList_ComboSelChange maps these back to RANK "4" and "2" in hidden column
                ' 5.
                If CStr(dtWork.Rows(intRetRow)("RANK")) = "4" Then
                    .Cells(intRetRow, 2).Value = 0
                Else
                    .Cells(intRetRow, 2).Value = 1
                End If
                ' A CTRL_NO of "0" or null is shown as a blank cell. spdEditList_Change treats a
                ' blank column 3 as "nothing to save".
                If CStr(nvl(dtWork.Rows(intRetRow)("CTRL_NO"), "")) = "0" Then
                    .Cells(intRetRow, 3).Text = ""
                Else
                    .Cells(intRetRow, 3).Text = nvl(dtWork.Rows(intRetRow)("CTRL_NO"), "")
                End If
                .Cells(intRetRow, 4).Text = dtWork.Rows(intRetRow)("KEY_ID")

                'Hidden項目
                .Cells(intRetRow, 5).Text = dtWork.Rows(intRetRow)("RANK")

            End With
        Next intRetRow

        With Me.spdEditList.ActiveSheet
            ' Headers 0–4 start as Ascending, so the first header click on any of them sorts
            ' descending.
            If .RowCount > 0 Then
                .ColumnHeader.Columns(0).SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.Ascending
                .ColumnHeader.Columns(1).SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.Ascending
                .ColumnHeader.Columns(2).SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.Ascending
                .ColumnHeader.Columns(3).SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.Ascending
                .ColumnHeader.Columns(4).SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.Ascending
            End If
        End With

        Me.chkSpdEditListAll.Checked = False


        Return dtWork.Rows.Count

    End Function

    Private Sub spdDb_CellClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs) Handles spdDb.CellClick
        Dim bASC As Boolean = True 'ソート昇順 
        Dim intRetRow As Integer = 0
        ' The active column is captured before sorting so that the same column can be re-selected
        ' on the moved row.
        Dim intRetCol As Integer = Me.spdDb.ActiveSheet.ActiveColumnIndex
        Dim strKey As String = ""

        Try
            'カラムヘッダー以外クリックは処理しない
            If e.ColumnHeader = False Then Exit Sub

            'データが無い場合
            If Me.spdDb.ActiveSheet.RowCount = 0 Then Exit Sub

            '項目行クリックは処理しない
            If e.RowHeader = True AndAlso e.Row = 0 AndAlso e.Column = 0 Then Exit Sub

            ' Only a column-header click on a grid with data gets this far. The sort direction
            ' flips on the indicator: Ascending leads to a descending sort, and None or Descending
            ' leads to an ascending one.
            With Me.spdDb.ActiveSheet
                'クリックしていた行キー退避
                strKey = .Cells(.ActiveRowIndex, 2).Text

                '並び順　逆順・正順設定
                If .Columns(e.Column).SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.Ascending Then
                    ' SortRows is given True as its third argument so that the indicator is shown,
                    ' which lets the next click on the same header read it and reverse.
                    bASC = False
                Else
                    bASC = True
                End If
                'ソート
                Call .SortRows(e.Column, bASC, True)

                'ソート中の行色初期化
                .Cells(0, 0, .RowCount - 1, .ColumnCount - 1).BackColor = System.Drawing.SystemColors.Window

                'ソート後の行再選択（色付け）
                For intRetRow = 0 To .RowCount - 1
                    ' The row is found again by its KEY_ID text in column 2. If several rows share
                    ' that key, each is highlighted and the last one becomes active.
                    If strKey = .Cells(intRetRow, 2).Text Then
                        Call .SetActiveCell(intRetRow, intRetCol)
                        'クリックした行に色付け
                        .Cells(intRetRow, 0, intRetRow, .ColumnCount - 1).BackColor = Color.FromArgb(128, 255, 128)
                    End If
                Next intRetRow

                'cell値変更時のLeaveイベントで処理している為
                'イベントを処理しない
                l_SpdDbLeaveFlg = True
            End With
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub spdDb_LeaveCell(sender As Object, e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles spdDb.LeaveCell
        Try

            'データが無い場合
            If Me.spdDb.ActiveSheet.RowCount = 0 Then Exit Sub

            'SpreadClick時処理済なら処理しない
            If l_SpdDbLeaveFlg = True Then
                ' The flag is used once: it skips a single LeaveCell and is cleared, so the
                ' following cell moves repaint as normal.
                l_SpdDbLeaveFlg = False
                Exit Sub
            End If

            With Me.spdDb.ActiveSheet
                '色を全部初期化
                .Cells(0, 0, .RowCount - 1, .ColumnCount - 1).BackColor = System.Drawing.SystemColors.Window
                'クリックした行に色
                .Cells(e.NewRow, 0, e.NewRow, .ColumnCount - 1).BackColor = Color.FromArgb(128, 255, 128)

            End With

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub spdDb_CellDoubleClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs) Handles spdDb.CellDoubleClick
        Try
            With Me.spdDb.ActiveSheet
                'カラムヘッダーの場合は処理しない
                If e.ColumnHeader = True Then
                    ' Setting the flag stops the LeaveCell that follows a header double-click from
                    ' repainting over the sort highlight.
                    l_SpdDbLeaveFlg = True
                    Exit Sub

                End If

                'データが無い場合は処理しない
                If .RowCount = 0 Then Exit Sub

                ' Column 2 holds KEY_ID, which is the key passed to the user edit form.
                Call ShowFrmUserEdit_Upd(.Cells(e.Row, 2).Text)

            End With
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    Private Sub spdEditList_CellClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs) Handles spdEditList.CellClick
        Dim bASC As Boolean = True 'ソート昇順 
        Dim intRetRow As Integer = 0
        Dim intRetCol As Integer = Me.spdEditList.ActiveSheet.ActiveColumnIndex
        Dim strKey As String = ""

        Try
            'カラムヘッダー以外クリックは処理しない
            If e.ColumnHeader = False Then Exit Sub

            'データが無い場合
            If Me.spdEditList.ActiveSheet.RowCount = 0 Then Exit Sub

            '項目行クリックは処理しない
            If e.RowHeader = True AndAlso e.Row = 0 AndAlso e.Column = 0 Then Exit Sub

            With Me.spdEditList.ActiveSheet
                'クリックしていた行キー退避
                strKey = .Cells(.ActiveRowIndex, 4).Text

                '並び順　逆順・正順設定
                If .Columns(e.Column).SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.Ascending Then
                    bASC = False
                Else
                    bASC = True
                End If
                'ソート
                Call .SortRows(e.Column, bASC, True)

                'ソート中の行色初期化
                .Cells(0, 0, .RowCount - 1, .ColumnCount - 1).BackColor = System.Drawing.SystemColors.Window

                'ソート後の行再選択（色付け）
                For intRetRow = 0 To .RowCount - 1
                    ' If KEY_ID values repeat, each matching row is highlighted and the last match
                    ' is left as the active cell.
                    If strKey = .Cells(intRetRow, 4).Text Then
                        Call .SetActiveCell(intRetRow, intRetCol)
                        'クリックした行に色付け
                        .Cells(intRetRow, 0, intRetRow, .ColumnCount - 1).BackColor = Color.FromArgb(128, 255, 128)
                    End If
                Next intRetRow

                'cell値変更時のLeaveイベントで処理している為
                'イベントを処理しない
                l_SpdEditListLeaveFlg = True
            End With
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub spdEditList_LeaveCell(sender As Object, e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles spdEditList.LeaveCell
        Dim intRet As Integer = 0
        Try

            'データが無い場合
            If Me.spdEditList.ActiveSheet.RowCount = 0 Then Exit Sub

            'SpreadClick時処理済なら処理しない
            If l_SpdEditListLeaveFlg = True Then
                l_SpdEditListLeaveFlg = False
                Exit Sub
            End If

            With Me.spdEditList.ActiveSheet
                '使用不可の行は色を変更しない
                For intRet = 0 To .RowCount - 1

                    ' A red column 0 marks a row that keeps its colour. Such rows are skipped both
                    ' when clearing and when highlighting the entered row.
                    If .Cells(intRet, 0).BackColor <> Color.Red Then
                        .Cells(intRet, 0, intRet, .ColumnCount - 1).BackColor = System.Drawing.SystemColors.Window

                    End If
                Next

                'クリックした行に色（使用不可の行は色かえない）
                If .Cells(e.NewRow, 0).BackColor <> Color.Red Then
                    ' If the entered row is red, no green is applied, and the grid is left with no
                    ' highlighted row.
                    .Cells(e.NewRow, 0, e.NewRow, .ColumnCount - 1).BackColor = Color.FromArgb(128, 255, 128)
                End If

            End With

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub spdEditList_CellDoubleClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs) Handles spdEditList.CellDoubleClick
        Try
            With Me.spdEditList.ActiveSheet
                'カラムヘッダーの場合は処理しない
                If e.ColumnHeader = True Then
                    ' As in spdDb, this keeps the next LeaveCell from undoing the colour set by
                    ' the header click.
                    l_SpdEditListLeaveFlg = True
                    Exit Sub
                End If

                'セル幅調整セル(列)の場合は処理しない
                If e.Column = 3 Then Exit Sub

                'データが無い場合は処理しない
                If .RowCount = 0 Then Exit Sub

                ' Column 4 carries KEY_ID in this grid, so that is the key handed to the edit
                ' form.
                Call ShowFrmUserEdit_Upd(.Cells(e.Row, 4).Text)

            End With
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub spdEditList_Change(sender As Object, e As FarPoint.Win.Spread.ChangeEventArgs) Handles spdEditList.Change

        Dim intRet As Integer = 0
        'まとめて更新した時の行数
        Dim intGeCnt As Integer = 0
        Try

            With Me.spdEditList.ActiveSheet
                'データがない場合
                If .RowCount = 0 Then Exit Sub

                '区分・セル幅調整以外変更された場合は何もしない
                If e.Column <> 2 AndAlso e.Column <> 3 Then Exit Sub

                ' Only columns 2 and 3 write to the database. Each write goes through
                ' SaveDBEditList(e.Row) between BeginTransaction and CommitTransaction.
                If e.Column = 2 Then
                    '区分の場合

                    '使用不可の行の場合は処理しない
                    If .Cells(e.Row, e.Column).Value = -1 Then
                        Exit Sub
                    End If

                    Call BeginTransaction()

                    '更新
                    If SaveDBEditList(e.Row) = False Then
                        Call RollbackTransaction()
                    End If
                    Call CommitTransaction()

                ElseIf e.Column = 3 Then
                    ' A non-red column 3 with text is saved as it is. The grouping logic below
                    ' runs only when the edited cell was red.
                    If .Cells(e.Row, e.Column).BackColor <> Color.Red Then

                        If .Cells(e.Row, 3).Text = "" Then
                            '0か未入力の場合
                            Exit Sub
                        End If

                        Call BeginTransaction()

                        '更新
                        If SaveDBEditList(e.Row) = False Then
                            Call RollbackTransaction()
                        End If
                        Call CommitTransaction()

                        Exit Sub
                    End If

                    ' Even for a red cell, a blank value exits before any transaction is started.
                    If .Cells(e.Row, 3).Text = "" Then
                        '0か未入力の場合
                        Exit Sub
                    End If

                    Call BeginTransaction()

                    '更新
                    If SaveDBEditList(e.Row) = False Then
                        Call RollbackTransaction()
                    End If
                    Call CommitTransaction()
                    For intRet = 0 To .RowCount - 1


                        ' These counted rows are red in column 3 and share the edited row's 区分
                        ' value and row Tag. The edited row meets all three tests itself, so the
                        ' count is at least 1.
                        If .Cells(intRet, e.Column).BackColor = Color.Red Then
                            'まとめて更新いた行数をカウントする
                            If .Cells(e.Row, 2).Value = .Cells(intRet, 2).Value Then
                                If .Rows(e.Row).Tag = .Rows(intRet).Tag Then
                                    intGeCnt = intGeCnt + 1
                                End If
                            End If
                        End If
                    Next intRet
                    ' For example, three red rows with the same 区分 and Tag give intGeCnt = 3, and
                    ' only the edited row is returned to the window colour and loses its Tag. Two
                    ' such rows give 2, and the loop below clears the colour of every matching row
                    ' whose column 3 is not blank.
                    If intGeCnt >= 3 Then
                        '色をもとに戻す
                        .Cells(e.Row, 0, e.Row, .ColumnCount - 1).BackColor = System.Drawing.SystemColors.Window
                        'Rows(e.Row)にタグとして保存している使用不可をNothingで戻す
                        .Rows(e.Row).Tag = Nothing
                    Else
                        ' The rows matched here are the same ones as in the counting loop. Red
                        ' rows whose column 3 is still blank stay red.
                        For intRet = 0 To .RowCount - 1
                            If .Cells(intRet, e.Column).BackColor = Color.Red Then
                                If .Cells(e.Row, 2).Value = .Cells(intRet, 2).Value Then
                                    If .Rows(e.Row).Tag = .Rows(intRet).Tag Then
                                        If .Cells(intRet, 3).Text <> "" Then
                                            .Cells(intRet, 0, intRet, .ColumnCount - 1).BackColor = System.Drawing.SystemColors.Window
                                        End If
                                    End If
                                End If
                            End If
                        Next

                    End If
                End If

            End With

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    Private Sub spdEditList_ComboSelChange(sender As Object, e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles spdEditList.ComboSelChange
        Try

            With Me.spdEditList.ActiveSheet
                'データがない場合
                If .RowCount = 0 Then Exit Sub

                '区分以外変更された場合は何もしない
                If e.Column <> 2 Then Exit Sub
                'ランク:マスター=ユーザーカード
                '       メンバー
                '区分けからランクを設定する
                If .Cells(e.Row, e.Column).Value = 0 Then
                    .Cells(e.Row, 5).Text = "4"
                Else
                    .Cells(e.Row, 5).Text = "2"
                End If


            End With
        Catch ex As Exception
            Throw ex

        End Try
    End Sub

    Private Sub spdEditList_SubEditorOpening(sender As Object, e As FarPoint.Win.Spread.SubEditorOpeningEventArgs) Handles spdEditList.SubEditorOpening
        ' Every sub-editor opening on spdEditList is cancelled, so none is shown for any of its
        ' cells.
        e.Cancel = True
    End Sub

    'すべてチェックON
    Private Sub chkSpdDbAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSpdDbAll.CheckedChanged

        Dim blnAllCheck As Boolean = False
        Dim intRet As Integer = 0
        Try
            ' The checkbox state is copied into column 0 of every spdDb row. With no rows, the
            ' checkbox changes but the grid does not.
            If Me.chkSpdDbAll.Checked = True Then
                blnAllCheck = True
            Else
                blnAllCheck = False
            End If

            With Me.spdDb.ActiveSheet
                'データがない場合
                If .RowCount = 0 Then Exit Sub

                For intRet = 0 To .RowCount - 1
                    .Cells(intRet, 0).Value = blnAllCheck
                Next
            End With

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    'すべてチェックON
    Private Sub chkSpdEditListAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSpdEditListAll.CheckedChanged
        Dim blnAllCheck As Boolean = False
        Dim intRet As Integer = 0
        Try
            ' This handler works the same way as chkSpdDbAll_CheckedChanged, but for spdEditList.
            ' The checked column 0 rows are what export and print pick up.
            If Me.chkSpdEditListAll.Checked = True Then
                blnAllCheck = True
            Else
                blnAllCheck = False
            End If

            With Me.spdEditList.ActiveSheet
                'データがない場合
                If .RowCount = 0 Then Exit Sub

                For intRet = 0 To .RowCount - 1
                    .Cells(intRet, 0).Value = blnAllCheck
                Next
            End With

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' This overload saves every row of spdEditList in one transaction through SaveDBEditList(row).
    ''' An empty grid starts no transaction.
    ''' </summary>
    Private Sub SaveDBEditList()

        Dim intRet As Integer = 0
        'データが無い場合
        If Me.spdEditList.ActiveSheet.RowCount = 0 Then Exit Sub

        With Me.spdEditList.ActiveSheet

            Call BeginTransaction()

            For intRet = 0 To .RowCount - 1

                ' The first row that returns False rolls back the whole batch and ends the loop,
                ' so CommitTransaction runs only when every row saved.
                If SaveDBEditList(intRet) = False Then
                    Call RollbackTransaction()
                    Exit Sub
                End If
            Next

            Call CommitTransaction()

        End With
    End Sub
End Class
