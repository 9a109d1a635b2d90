' Handles the main form's history list (spdRefer) and key database list (spdDb). For the history
' list it exports to Excel or CSV, prints, and keeps a green highlight on the selected row. For
' the database list it runs the search dialog to refill the list, toggles all check boxes, and
' opens the user edit form. It also moves checked key records out to an encrypted .data file and
' back in again. Exports copy cells into the staging sheets spdReferCsv and spdDb_Taihi and save
' from those, so columns are removed or hidden on the copy and not on the visible grid. Import
' goes the other way: the decrypted file is loaded into spdDb_Taihi, each row replaces its
' QTREGISTERKEY record inside one transaction, and spdDb is then reloaded.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Excel
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Exports the history grid to the file the user picks. The extension alone decides the format,
    ''' and it is compared in lower case, so ".XLS" and ".xls" behave the same. Any extension other
    ''' than .xls or .csv is refused with a business-error message before anything is written.
    ''' </summary>
    Private Sub btnRefExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefExcel.Click

        Dim SaveDialog As New SaveFileDialog
        Dim SaveFileName As String
        Dim ExtensionName As String = ""
        Dim I As Integer
        ExtensionName = ""

        Try
            Dim mMsgInfo(0) As String

            mMsgInfo(0) = "出力"

            ' An empty list is reported through message 23 with "出力" as its argument, and no save
            ' dialog is shown.
            If spdRefer.ActiveSheet.RowCount = 0 Then
                OutputMESSAGE(INT_MESSAGE_SEQ_23, mMsgInfo)    '対象データがない場合、メッセージ出力
                Exit Sub
            End If

            With SaveDialog
                .Filter = "Excelファイル (*.xls)|*.xls;|csvファイル (*.csv)|*.csv;"
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    SaveFileName = SaveDialog.FileName
                    ExtensionName = Path.GetExtension(SaveFileName)     '選択した出力ファイルの拡張子を取得
                    ExtensionName = StrConv(ExtensionName, VbStrConv.Lowercase)      '拡張子に大文字が入っていた場合に小文字に変換

                    Select Case ExtensionName
                        Case Is = ".xls"
                            'Excelを保存する場合

                            'セルの背景色をクリア
                            spdRefer.ActiveSheet.Cells(0, 0, spdRefer.ActiveSheet.RowCount - 1, spdRefer.ActiveSheet.ColumnCount - 1).BackColor = SystemColors.Window

                            ' The backgrounds were reset just above so the green selection
                            ' highlight is not written into the workbook. The highlight is not
                            ' repainted here and stays cleared until the next click or cell move.
                            spdRefer.SaveExcel(SaveFileName, ExcelSaveFlags.SaveAsFiltered)

                        Case Is = ".csv"
                            'csvを保存する場合

                            'Sheet一行ずつ書き込み
                            I = 0
                            ' spdReferCsv is rebuilt from scratch on every export: its rows are
                            ' cleared, its column count is matched to the history grid, then the
                            ' nine header captions and the nine cells of each row are copied as
                            ' text.
                            spdReferCsv.ActiveSheet.RowCount = 0
                            spdReferCsv.ActiveSheet.ColumnCount = spdRefer.ActiveSheet.ColumnCount      'csv読込時の列Count数指定(行数）
                            'タイトル
                            spdReferCsv.ActiveSheet.ColumnHeader.Cells(0, 0).Text = spdRefer.ActiveSheet.ColumnHeader.Cells(0, 0).Text
                            spdReferCsv.ActiveSheet.ColumnHeader.Cells(0, 1).Text = spdRefer.ActiveSheet.ColumnHeader.Cells(0, 1).Text
                            spdReferCsv.ActiveSheet.ColumnHeader.Cells(0, 2).Text = spdRefer.ActiveSheet.ColumnHeader.Cells(0, 2).Text
                            spdReferCsv.ActiveSheet.ColumnHeader.Cells(0, 3).Text = spdRefer.ActiveSheet.ColumnHeader.Cells(0, 3).Text
                            spdReferCsv.ActiveSheet.ColumnHeader.Cells(0, 4).Text = spdRefer.ActiveSheet.ColumnHeader.Cells(0, 4).Text
                            spdReferCsv.ActiveSheet.ColumnHeader.Cells(0, 5).Text = spdRefer.ActiveSheet.ColumnHeader.Cells(0, 5).Text
                            spdReferCsv.ActiveSheet.ColumnHeader.Cells(0, 6).Text = spdRefer.ActiveSheet.ColumnHeader.Cells(0, 6).Text
                            spdReferCsv.ActiveSheet.ColumnHeader.Cells(0, 7).Text = spdRefer.ActiveSheet.ColumnHeader.Cells(0, 7).Text
                            spdReferCsv.ActiveSheet.ColumnHeader.Cells(0, 8).Text = spdRefer.ActiveSheet.ColumnHeader.Cells(0, 8).Text

                            For I = 0 To spdRefer.ActiveSheet.RowCount - 1
                                spdReferCsv.ActiveSheet.RowCount = spdReferCsv.ActiveSheet.RowCount + 1

                                spdReferCsv.ActiveSheet.Cells(I, 0).Text = spdRefer.ActiveSheet.Cells(I, 0).Text
                                spdReferCsv.ActiveSheet.Cells(I, 1).Text = spdRefer.ActiveSheet.Cells(I, 1).Text
                                spdReferCsv.ActiveSheet.Cells(I, 2).Text = spdRefer.ActiveSheet.Cells(I, 2).Text
                                spdReferCsv.ActiveSheet.Cells(I, 3).Text = spdRefer.ActiveSheet.Cells(I, 3).Text
                                spdReferCsv.ActiveSheet.Cells(I, 4).Text = spdRefer.ActiveSheet.Cells(I, 4).Text
                                spdReferCsv.ActiveSheet.Cells(I, 5).Text = spdRefer.ActiveSheet.Cells(I, 5).Text
                                spdReferCsv.ActiveSheet.Cells(I, 6).Text = spdRefer.ActiveSheet.Cells(I, 6).Text
                                spdReferCsv.ActiveSheet.Cells(I, 7).Text = spdRefer.ActiveSheet.Cells(I, 7).Text
                                spdReferCsv.ActiveSheet.Cells(I, 8).Text = spdRefer.ActiveSheet.Cells(I, 8).Text
                            Next I
                            '人数　列を削除
                            spdReferCsv.ActiveSheet.Columns(2).Remove()

                            ' Column 2 was removed just before this, so the range is taken from
                            ' the shortened sheet. Headers come from the custom column header text
                            ' copied above, rows end with vbCr, and fields are separated by
                            ' commas.
                            spdReferCsv.ActiveSheet.SaveTextFileRange(0, 0, spdReferCsv.ActiveSheet.RowCount, spdReferCsv.ActiveSheet.ColumnCount - 1, SaveFileName, False, IncludeHeaders.ColumnHeadersCustomOnly, vbCr, ",", "")
                        Case Else
                            '保存するファイルの拡張子が指定のものじゃない場合
                            Dim mMsgInfo2(1) As String

                            mMsgInfo2(0) = "出力するファイルの拡張子"
                            mMsgInfo2(1) = "「.xls」または「.csv」を"

                            ' Message 36 gets two parts, the subject and the allowed extensions,
                            ' and the method exits without showing the success message.
                            OutputMESSAGE(INT_MESSAGE_SEQ_36, mMsgInfo2)    '業務エラー
                            Exit Sub
                    End Select

                    Dim mMsgInfo_Save(0) As String

                    mMsgInfo_Save(0) = "ファイル出力"

                    ' Reached only after one of the two save branches has finished; message 3
                    ' reports the completed output.
                    OutputMESSAGE(INT_MESSAGE_SEQ_3, mMsgInfo_Save)    '一般メッセージ

                End If
            End With


        Catch ex As Exception
            ' When an exception is caught, VB fills the Err object, so its number chooses the
            ' message. Error 57 shows message 43, error 5 shows message 44, and any other error is
            ' rethrown to the caller.
            If Err.Number = 57 Then
                Call OutputMESSAGE(INT_MESSAGE_SEQ_43, Nothing)  'システムエラー

                Exit Sub

            ElseIf Err.Number = 5 Then
                ' ファイル操作に失敗した場合
                Call OutputMESSAGE(INT_MESSAGE_SEQ_44, Nothing)  'システムエラー
                Exit Sub
            Else
                ' "プログラムエラーが発生した"以外のエラーはシステムエラー
                Throw ex
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Prints the history grid with a preview after a yes/no confirmation. An empty grid gets
    ''' message 23 and nothing is printed.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Dim SpdRefer_PrintInfo As New PrintInfo
        Try

            With spdRefer.ActiveSheet
                If .RowCount = 0 Then
                    '見付からない場合、メッセージ出力
                    Dim mMsgInfo(0) As String
                    mMsgInfo(0) = "印刷"

                    OutputMESSAGE(INT_MESSAGE_SEQ_23, mMsgInfo)
                    Exit Sub
                End If

                Dim mMsgInfo_Print(0) As String

                mMsgInfo_Print(0) = "印刷"
                ' Message 32 acts as a confirmation prompt here; only a No answer cancels, and any
                ' other result goes on to printing.
                If OutputMESSAGE(INT_MESSAGE_SEQ_32, mMsgInfo_Print) = MsgBoxResult.No Then
                    Exit Sub
                End If

                'セルの背景色をクリア
                .Cells(.ActiveRowIndex, 0, .ActiveRowIndex, .ColumnCount - 1).BackColor = SystemColors.Window

                ' Print settings are no row headers, 77% zoom and fixed header and left margins,
                ' and both the print dialog and a preview are shown before output.
                With SpdRefer_PrintInfo
                    .ShowRowHeaders = False '行・列見出し印刷設定（行・列見出しを印刷するかしないか）
                    .ZoomFactor = 0.77      '拡大・縮小設定
                    .Margin.Header = 15     'ヘッダー開始位置
                    .Margin.Left = 35       '左マージン
                    ' In the Spread header codes, /c centres the title and /r right-aligns the
                    ' timestamp taken at click time. /p and /pc insert the page number and page
                    ' count.
                    .Header = "/c/fb1履歴一覧/r/fb0" & Now.ToString("yyyy/MM/dd HH:mm:ss") & "  /p／/pc"
                    .ShowPrintDialog = True         '印刷ダイアログ表示設定
                    .Preview = True         'プレビュー設定
                End With

                ' The settings must be attached to the sheet before PrintSheet, which prints using
                ' the sheet's PrintInfo.
                spdRefer.ActiveSheet.PrintInfo = SpdRefer_PrintInfo

                ' The active row's highlight was cleared above so it does not appear on paper.
                ' After printing it is repainted with the same green used by the click and
                ' leave-cell handlers.
                spdRefer.PrintSheet(spdRefer.ActiveSheet)
                'セルの背景色に戻す
                .Cells(.ActiveRowIndex, 0, .ActiveRowIndex, .ColumnCount - 1).BackColor = Color.FromArgb(128, 255, 128)
            End With

        Catch ex As Exception
            '例外の場合は例外をスロー
            Throw ex

        End Try

    End Sub

#Region "履歴一覧のセルクリック"
    '選択した行の背景色（128, 255, 128）
    Private Sub spdRefer_CellClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs)

        ' Highlight rule shared with spdRefer_LeaveCell and btnPrint_Click: one row is green and
        ' every other cell uses the window background.
        Dim ClickColor As Color = Color.FromArgb(128, 255, 128)

        Try

            With spdRefer.ActiveSheet
                ' Guards the range below, whose end row RowCount - 1 would be -1 on an empty
                ' sheet.
                If .RowCount = 0 Then
                    Exit Sub
                End If
                '全体の背景色を白に指定
                .Cells(0, 0, .RowCount - 1, .ColumnCount - 1).BackColor = SystemColors.Window
                ' Painting after the full reset means the previous selection never stays green;
                ' clicking row 4 after row 1 leaves only row 4 coloured.
                .Cells(e.Row, 0, e.Row, .ColumnCount - 1).BackColor = ClickColor
            End With

        Catch ex As Exception
            '例外の場合は例外をスロー
            Throw ex

        End Try
    End Sub
#End Region

#Region "履歴一覧のLeaveセル処理"
    '履歴一覧のLeaveセル処理
    Private Sub spdRefer_LeaveCell(sender As Object, e As LeaveCellEventArgs) Handles spdRefer.LeaveCell

        ' Same colour as the click handler, so mouse and keyboard selection look alike.
        Dim SelectColor As Color = Color.FromArgb(128, 255, 128)


        Try
            '履歴一覧 行選択処理
            'セル背景色
            '選択行：RGB(128, 255, 128)
            '未選択：RGB(255, 255, 255)

            With spdRefer.ActiveSheet
                If .RowCount = 0 Then
                    Exit Sub
                End If

                '全体の背景色を白に指定
                .Cells(0, 0, .RowCount - 1, .ColumnCount - 1).BackColor = SystemColors.Window
                ' e.NewRow is the row being entered, so arrow-key moves also carry the highlight,
                ' and the reset above clears the row being left.
                .Cells(e.NewRow, 0, e.NewRow, .ColumnCount - 1).BackColor = SelectColor

            End With

        Catch ex As Exception
            '例外の場合は例外をスロー
            Throw ex

        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Runs the search flow in ProcSearch; exceptions are passed on to the caller.
    ''' </summary>
    Private Sub btnDBRefresh_Click(sender As Object, e As EventArgs) Handles btnDBRefresh.Click

        Try
            '検索画面を表示し、条件に該当するデータを画面に出力する
            Call ProcSearch()

        Catch ex As Exception
            '例外の場合は例外をスロー
            Throw ex

        End Try

    End Sub

    ''' <summary>
    ''' Shows the search form modally, then reads the global flag and WHERE text left after it
    ''' closes. When g_SearchFlg is set, the database list is reloaded through SearchSpdDb with
    ''' g_SearchSpdDbWhere, and a result count of zero shows the no-match message 18.
    ''' </summary>
    Private Sub ProcSearch()
        Try
            'カーソルをビジー状態にする
            Me.Cursor = Cursors.WaitCursor

            Dim frm As New frmSearch
            frm.ShowDialog()
            ' The form is disposed as soon as ShowDialog returns; its results are read only from
            ' the globals afterwards.
            frm.Dispose()

            '検索処理
            If g_SearchFlg Then
                If SearchSpdDb(g_SearchSpdDbWhere) = 0 Then
                    Dim mMsgInfo_SearchMsg(0) As String

                    mMsgInfo_SearchMsg(0) = "検索条件に該当するデータ"
                    OutputMESSAGE(INT_MESSAGE_SEQ_18, mMsgInfo_SearchMsg)   '画面表示
                End If
            End If

        Catch ex As Exception
            ' Error 5 during the search is reported with the same no-match message as an empty
            ' result, and other errors are rethrown. Finally restores the cursor on every path.
            If Err.Number = 5 Then
                Dim mMsgInfo_SearchMsg(0) As String

                mMsgInfo_SearchMsg(0) = "検索条件に該当するデータ"
                OutputMESSAGE(INT_MESSAGE_SEQ_18, mMsgInfo_SearchMsg)   '画面表示
            Else
                '例外の場合は例外をスロー
                Throw ex
            End If
        Finally
            'カーソルをビジー状態を解除
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Toggles the check column (column 0) of every row in the edit list. The Static flag keeps its
    ''' value between clicks, so the first click checks all rows, the second clears them, and so on.
    ''' </summary>
    Private Sub btnDBSel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Static blnNextCheck As Boolean = True

        Try
            With spdEditList.ActiveSheet
                Dim i As Integer = 0
                For i = 0 To .RowCount - 1
                    .Cells(i, 0).Value = blnNextCheck
                Next i

            End With

            ' Flipped after the loop, so if setting a cell throws, the flag is left as it was and
            ' the next click tries the same state again.
            blnNextCheck = Not blnNextCheck
        Catch ex As Exception
            '例外の場合は例外をスロー
            Throw ex

        End Try
    End Sub

    ''' <summary>
    ''' Same toggle for the database list's check column, with its own Static flag, so the two lists
    ''' alternate independently of each other.
    ''' </summary>
    Private Sub btnDBSel2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Static blnNextCheck As Boolean = True

        Try
            With spdDb.ActiveSheet
                Dim i As Integer = 0
                For i = 0 To .RowCount - 1
                    .Cells(i, 0).Value = blnNextCheck
                Next i

                ' Flipped inside the With block, but still after every row has been set.
                blnNextCheck = Not blnNextCheck
            End With
        Catch ex As Exception
            '例外の場合は例外をスロー
            Throw ex

        End Try
    End Sub

    ''' <summary>
    ''' Opens the user edit form. The first checked row of the database list, searched top down, is
    ''' edited by its column 2 text through ShowFrmUserEdit_Upd, and later checked rows are ignored.
    ''' With no row checked, a new frmUserEdit is shown with its read button enabled.
    ''' </summary>
    Private Sub btnDBUpd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDBUpd.Click

        Dim i As Integer = 0

        Try
            ' Reset before the dialog so the refresh below runs only when the edit form sets the
            ' flag during this call.
            g_UserEditFlg = False
            With spdDb.ActiveSheet
                For i = 0 To .RowCount - 1
                    If .Cells(i, 0).Value = True Then
                        ShowFrmUserEdit_Upd(.Cells(i, 2).Text)
                        Exit Sub
                    End If
                Next i
                frmUserEditWork = New frmUserEdit()
                With frmUserEditWork
                    .Form_Load()
                    .btnRead.Enabled = True
                    .ShowDialog()
                    If g_UserEditFlg Then
                        ' Both lists are reloaded with empty filters after a change, so the
                        ' database list shows every row rather than the last search result.
                        SearchSpdDb("")
                        SearchSpdEditList("", 0)
                    End If
                    .Dispose()
                End With


            End With


        Catch ex As Exception
            '例外の場合は例外をスロー
            Throw ex

        End Try
    End Sub

    ''' <summary>
    ''' Exports the checked database rows to an encrypted .data file. Checked rows are copied into
    ''' spdDb_Taihi and saved from there as an Excel workbook, then SaveEncryptFile processes that
    ''' saved file; btnOpenData_Click reads the same column layout back.
    ''' </summary>
    Private Sub btnExpData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpData.Click

        Dim i As Integer = 0

        Dim SaveDialog As New SaveFileDialog
        Dim SaveFileName As String

        Try

            With spdDb.ActiveSheet
                ' The staging sheet is emptied first and rows are appended only for checked
                ' entries, so its row count equals the number of checked rows; two checked rows
                ' out of ten give a two-row file.
                spdDb_Taihi.ActiveSheet.RowCount = 0

                For i = 0 To .RowCount - 1
                    If .Cells(i, 0).Value = True Then
                        spdDb_Taihi.ActiveSheet.RowCount = spdDb_Taihi.ActiveSheet.RowCount + 1
                        spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 1).Text = .Cells(i, 1).Text
                        spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 2).Text = .Cells(i, 2).Text
                        spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 3).Text = .Cells(i, 3).Text
                        spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 4).Text = .Cells(i, 4).Text
                        spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 5).Text = .Cells(i, 5).Text
                        spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 6).Text = .Cells(i, 6).Text
                        ' Line breaks in column 7 are stored as LF only; the import turns LF back
                        ' into CRLF, so multi-line text round-trips.
                        spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 7).Text = .Cells(i, 7).Text.Replace(vbCrLf, vbLf)
                        spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 8).Text = .Cells(i, 8).Text
                        spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 9).Text = .Cells(i, 9).Text
                        spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 10).Text = .Cells(i, 10).Text
                    End If

                Next i

                ' With nothing checked, message 24 is shown and no save dialog opens.
                If spdDb_Taihi.ActiveSheet.RowCount = 0 Then
                    'データが無い場合、メッセージを表示
                    OutputMESSAGE(INT_MESSAGE_SEQ_24, Nothing)
                    Exit Sub
                End If
            End With

            With SaveDialog
                .Filter = "ﾃﾞｰﾀﾌｧｲﾙ(*.data)|*.data"
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    SaveFileName = SaveDialog.FileName
                    spdDb_Taihi.SaveExcel(SaveFileName)
                    ' Encryption works on the file that SaveExcel has just written, so these two
                    ' calls must stay in this order.
                    SaveEncryptFile(SaveFileName)

                    Dim mMsgInfo_Save(0) As String

                    mMsgInfo_Save(0) = "ファイルの保存"

                    OutputMESSAGE(INT_MESSAGE_SEQ_3, mMsgInfo_Save)    '一般メッセージ

                End If
            End With


        Catch ex As Exception
            ' Same error mapping as the history export: 57 gives message 43, 5 gives message 44,
            ' and other errors are rethrown.
            If Err.Number = 57 Then
                Call OutputMESSAGE(INT_MESSAGE_SEQ_43, Nothing)  'システムエラー

                Exit Sub

            ElseIf Err.Number = 5 Then
                ' ファイル操作に失敗した場合
                Call OutputMESSAGE(INT_MESSAGE_SEQ_44, Nothing)  'システムエラー
                Exit Sub
            Else
                ' "プログラムエラーが発生した"以外のエラーはシステムエラー
                Throw ex
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Imports a .data file made by btnExpData_Click. It decrypts the file to a temporary workbook,
    ''' loads it into spdDb_Taihi and trims and relabels the rows. It then replaces each key's
    ''' QTREGISTERKEY record inside one transaction and reloads the database list.
    ''' </summary>
    Private Sub btnOpenData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenData.Click
        Dim mOpenDialog As New OpenFileDialog()

        Dim mIntLoopNo As Integer = 0
        Dim mIntLoopNo3 As Integer = 0
        Dim intBeforeColumnCount As Integer
        Dim mSkin As SheetSkin
        Dim mFileName As String = ""
        Dim mDecryptFilePath As String = ""

        ' Captured before anything is loaded, so the staging sheet can be set back to the database
        ' list's column count after OpenExcel has loaded the workbook.
        intBeforeColumnCount = spdDb.ActiveSheet.ColumnCount

        Try
            'カーソルをビジー状態にする
            Me.Cursor = Cursors.WaitCursor

            With mOpenDialog
                .Filter = "ﾃﾞｰﾀﾌｧｲﾙ(*.data)|*.data"
                .DefaultExt = "data"
                .FilterIndex = 1

                ' Err may still hold an error that an earlier handler threw on; only this dialog's counts.
                Err.Clear()
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    If Err.Number = 0 Then
                        mFileName = .FileName
                    ElseIf Err.Number = 32755 Then
                        'キャンセルされた場合
                        Exit Sub
                    End If


                    ' The staging sheet's skin is saved before the load and reapplied afterwards,
                    ' so the sheet's appearance is the same after the load as before it.
                    mSkin = spdDb_Taihi_Sheet1.ActiveSkin
                    spdDb_Taihi.ActiveSheet.RowCount = 0

                    'データ復号
                    mDecryptFilePath = MakeDecryptFile(mFileName)
                    ' MakeDecryptFile returns no path when the file cannot be decrypted. The user
                    ' is then told the file is invalid, and nothing is loaded or written.
                    If mDecryptFilePath = "" Then
                        MessageBox.Show("不正なファイルが指定されました。正しいファイルを指定してください。", "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    spdDb_Taihi.ActiveSheet.OpenExcel(mDecryptFilePath, "Sheet1")
                    ' The temporary decrypted workbook is deleted as soon as it has been loaded
                    ' into the sheet.
                    DeleteTempFile()
                    spdDb_Taihi.ActiveSheet.ColumnCount = intBeforeColumnCount

                    ' The sheet is cut at the first row whose column 2 is blank. If rows 0 to 4
                    ' hold values and row 5 is blank, RowCount becomes 5 and every later row is
                    ' dropped.
                    For mIntLoopNo = 0 To spdDb_Taihi.ActiveSheet.RowCount - 1

                        If spdDb_Taihi.ActiveSheet.Cells(mIntLoopNo, 2).Text.Trim.Length = 0 Then
                            spdDb_Taihi.ActiveSheet.RowCount = mIntLoopNo
                            Exit For
                        End If

                    Next mIntLoopNo

                    With spdDb_Taihi.ActiveSheet
                        ' Header captions are copied from the database list so the staging sheet
                        ' is labelled the same way.
                        .ColumnHeader.Cells(0, 0).Text = spdDb.ActiveSheet.ColumnHeader.Cells(0, 0).Text
                        .ColumnHeader.Cells(0, 1).Text = spdDb.ActiveSheet.ColumnHeader.Cells(0, 1).Text
                        .ColumnHeader.Cells(0, 2).Text = spdDb.ActiveSheet.ColumnHeader.Cells(0, 2).Text
                        .ColumnHeader.Cells(0, 3).Text = spdDb.ActiveSheet.ColumnHeader.Cells(0, 3).Text
                        .ColumnHeader.Cells(0, 4).Text = spdDb.ActiveSheet.ColumnHeader.Cells(0, 4).Text
                        .ColumnHeader.Cells(0, 5).Text = spdDb.ActiveSheet.ColumnHeader.Cells(0, 5).Text
                        .ColumnHeader.Cells(0, 6).Text = spdDb.ActiveSheet.ColumnHeader.Cells(0, 6).Text
                        .ColumnHeader.Cells(0, 7).Text = spdDb.ActiveSheet.ColumnHeader.Cells(0, 7).Text
                        .ColumnHeader.Cells(0, 8).Text = spdDb.ActiveSheet.ColumnHeader.Cells(0, 8).Text
                        .ColumnHeader.Cells(0, 9).Text = spdDb.ActiveSheet.ColumnHeader.Cells(0, 9).Text
                        .ColumnHeader.Cells(0, 10).Text = spdDb.ActiveSheet.ColumnHeader.Cells(0, 10).Text
                    End With

                    spdDb_Taihi.ActiveSheet.ActiveSkin = mSkin

                    'トランザクション開始
                    Call BeginTransaction()

                    ' Each row deletes and then re-inserts its key record. A failure in either
                    ' step rolls back the whole import, so no partial set of rows is committed.
                    With spdDb_Taihi.ActiveSheet

                        '各データベースを更新します
                        For mIntLoopNo = 0 To spdDb_Taihi.ActiveSheet.RowCount - 1

                            ' Rows with a blank column 2 are skipped. Columns used for the insert
                            ' are 2 KEY_ID, 9 KEY_IDKBN, 4 CTRL_NO, 3 RANK, 5 EMP_CD, 10 USERNM, 6
                            ' USERSEX, 7 REMARKS and 8 IMG_FILEPATH. CRE_USERID is taken from
                            ' g_LoginUserAuth(0).
                            If .Cells(mIntLoopNo, 2).Text.Trim.Length <> 0 Then

                                'QTREGISTERKEY を一度削除する。その後挿入
                                If DeleteQTREGISTERKEY(.Cells(mIntLoopNo, 2).Text) = False Then

                                    'QTREGISTERKEY更新失敗
                                    RollbackTransaction()
                                    ' The rollback runs before leaving, so rows already processed
                                    ' in this import are undone as well.
                                    Exit Sub

                                Else    'QTREGISTERKEY更新成功の場合
                                    '対象IDがある場合
                                    If InsertQTREGISTERKEY(New gt_RegistKey With {.KEY_ID = spdDb_Taihi.ActiveSheet.Cells(mIntLoopNo, 2).Text,
                                                                                  .KEY_IDKBN = spdDb_Taihi.ActiveSheet.Cells(mIntLoopNo, 9).Text,
                                                                                  .CTRL_NO = spdDb_Taihi.ActiveSheet.Cells(mIntLoopNo, 4).Text,
                                                                                  .RANK = spdDb_Taihi.ActiveSheet.Cells(mIntLoopNo, 3).Text,
                                                                                  .EMP_CD = spdDb_Taihi.ActiveSheet.Cells(mIntLoopNo, 5).Text,
                                                                                  .USERNM = spdDb_Taihi.ActiveSheet.Cells(mIntLoopNo, 10).Text,
                                                                                  .USERSEX = spdDb_Taihi.ActiveSheet.Cells(mIntLoopNo, 6).Text,
                                                                                  .REMARKS = spdDb_Taihi.ActiveSheet.Cells(mIntLoopNo, 7).Text.Replace(vbLf, vbCrLf),
                                                                                  .CRE_USERID = g_LoginUserAuth(0).USERID,
                                                                                  .CRE_DATE = "",
                                                                                  .IMG_FILEPATH = spdDb_Taihi.ActiveSheet.Cells(mIntLoopNo, 8).Text}) = False Then

                                        'QTREGISTERKEY挿入失敗
                                        RollbackTransaction()
                                        Exit Sub

                                    End If

                                    '編集一覧の名前変更（使い回し名称と同一の場合のみ）
                                    For mIntLoopNo3 = 0 To spdEditList.ActiveSheet.RowCount - 1
                                        ' After a successful insert, every edit-list row whose
                                        ' column 4 equals the imported column 2 value gets its
                                        ' column 1 text from the imported row's column 1. Rows
                                        ' that do not match are left alone.
                                        If .Cells(mIntLoopNo, 2).Text = spdEditList.ActiveSheet.Cells(mIntLoopNo3, 4).Text Then
                                            spdEditList.ActiveSheet.Cells(mIntLoopNo3, 1).Text = .Cells(mIntLoopNo, 1).Text
                                        End If
                                    Next mIntLoopNo3
                                End If

                            End If

                        Next

                    End With

                    'コミット
                    Call CommitTransaction()

                    ' The list is reloaded only after the commit, so it shows the stored data
                    ' including the imported rows; the select-all box is then cleared.
                    Call SearchSpdDb("")    'データベース一覧を検索し、表示

                    chkSpdDbAll.Checked = False

                    Dim mMsgInfoImport(0) As String

                    mMsgInfoImport(0) = "ファイルからの表示"
                    OutputMESSAGE(INT_MESSAGE_SEQ_3, mMsgInfoImport)

                End If
            End With

        Catch ex As Exception
            '例外の場合は例外をスロー
            Throw ex

        Finally
            'カーソルをビジー状態を解除
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Exports only columns 1 and 2 of the checked database rows, to .xls or .csv according to the
    ''' chosen extension.
    ''' </summary>
    Private Sub btnExpDb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpDb.Click

        Dim mIntLoopNo As Integer = 0

        Dim SaveDialog As New SaveFileDialog
        Dim SaveFileName As String
        Dim mExtensionName As String = ""

        Try

            With spdDb.ActiveSheet
                ' Same staging as btnExpData_Click: the sheet is cleared first, one row is
                ' appended per checked row, and column 7 line breaks are reduced to LF.
                spdDb_Taihi.ActiveSheet.RowCount = 0

                For mIntLoopNo = 0 To .RowCount - 1
                    If .Cells(mIntLoopNo, 0).Value = True Then
                        spdDb_Taihi.ActiveSheet.RowCount = spdDb_Taihi.ActiveSheet.RowCount + 1
                        spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 1).Text = .Cells(mIntLoopNo, 1).Text
                        spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 2).Text = .Cells(mIntLoopNo, 2).Text
                        spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 3).Text = .Cells(mIntLoopNo, 3).Text
                        spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 4).Text = .Cells(mIntLoopNo, 4).Text
                        spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 5).Text = .Cells(mIntLoopNo, 5).Text
                        spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 6).Text = .Cells(mIntLoopNo, 6).Text
                        spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 7).Text = .Cells(mIntLoopNo, 7).Text.Replace(vbCrLf, vbLf)
                        spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 8).Text = .Cells(mIntLoopNo, 8).Text
                        spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 9).Text = .Cells(mIntLoopNo, 9).Text
                        spdDb_Taihi.ActiveSheet.Cells(spdDb_Taihi.ActiveSheet.RowCount - 1, 10).Text = .Cells(mIntLoopNo, 10).Text
                    End If
                Next mIntLoopNo

                ' No checked rows gives message 24, and no dialog opens.
                If spdDb_Taihi.ActiveSheet.RowCount = 0 Then
                    'データが無い場合、メッセージを表示
                    OutputMESSAGE(INT_MESSAGE_SEQ_24, Nothing)
                    Exit Sub
                End If
            End With

            With SaveDialog
                .Filter = "Excelファイル (*.xls)|*.xls;|csvファイル (*.csv)|*.csv;"

                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    SaveFileName = SaveDialog.FileName
                    mExtensionName = Path.GetExtension(SaveFileName)        '保存先に選択した拡張子を取得
                    mExtensionName = StrConv(mExtensionName, VbStrConv.Lowercase)     '拡張子に大文字が入っていた場合に小文字に変換

                    Select Case mExtensionName
                        Case Is = ".xls"
                            '大量行数を読込する場合、読込に時間が掛かってしまうため読込時間の短縮の対応を行う
                            'csv保存に必須である列のみ表示にする
                            spdDb_Taihi.ActiveSheet.Columns(1).Width = spdDb.ActiveSheet.Columns(1).Width
                            ' The widths follow the database list so the two kept columns keep
                            ' their size in the workbook.
                            spdDb_Taihi.ActiveSheet.Columns(2).Width = spdDb.ActiveSheet.Columns(2).Width

                            spdDb_Taihi.ActiveSheet.Columns(0).Visible = False
                            ' Column 0 and columns 3 to the last are hidden, leaving only 1 and 2
                            ' for the save with SaveAsFiltered. Visibility is restored right
                            ' after, so later uses of the staging sheet see every column again.
                            spdDb_Taihi.ActiveSheet.Columns(3, spdDb_Taihi.ActiveSheet.ColumnCount - 1).Visible = False

                            spdDb_Taihi.SaveExcel(SaveFileName, ExcelSaveFlags.SaveAsFiltered)

                            spdDb_Taihi.ActiveSheet.Columns(0).Visible = True
                            spdDb_Taihi.ActiveSheet.Columns(3, spdDb_Taihi.ActiveSheet.ColumnCount - 1).Visible = True

                        ' Writes all staged rows from column 1 for two columns, that is columns 1
                        ' and 2, matching the columns left visible for .xls. Headers come from the
                        ' custom column header text, and rows end with vbCr.
                        Case Is = ".csv"
                            '一列目の行番号は、読込に影響が無い（読込時は無視するため）のでcsv書込時に初めから除外
                            spdDb_Taihi.ActiveSheet.SaveTextFileRange(0, 1, spdDb_Taihi.ActiveSheet.RowCount, 2, SaveFileName, False, IncludeHeaders.ColumnHeadersCustomOnly, vbCr, ",", "")
                        Case Else
                            '保存するファイルの拡張子が指定のものじゃない場合
                            Dim mMsgInfo2(1) As String

                            mMsgInfo2(0) = "出力するファイルの拡張子"
                            mMsgInfo2(1) = "「.xls」または「.csv」を"

                            ' An unknown extension gives message 36, and the method exits without
                            ' writing anything or showing the success message.
                            OutputMESSAGE(INT_MESSAGE_SEQ_36, mMsgInfo2)    '業務エラー
                            Exit Sub
                    End Select


                    Dim mMsgInfo_Save(0) As String

                    mMsgInfo_Save(0) = "ファイル出力"

                    ' Shown only after one of the save branches has completed.
                    OutputMESSAGE(INT_MESSAGE_SEQ_3, mMsgInfo_Save)    '一般メッセージ

                End If
            End With

        Catch ex As Exception
            ' Same mapping as the other exports: 57 gives message 43, 5 gives message 44, and
            ' other errors are rethrown.
            If Err.Number = 57 Then
                Call OutputMESSAGE(INT_MESSAGE_SEQ_43, Nothing)  'システムエラー

                Exit Sub

            ElseIf Err.Number = 5 Then
                ' ファイル操作に失敗した場合
                Call OutputMESSAGE(INT_MESSAGE_SEQ_44, Nothing)  'システムエラー
                Exit Sub
            Else
                ' "プログラムエラーが発生した"以外のエラーはシステムエラー
                Throw ex
            End If
        End Try

    End Sub


    '問題が出た場合の対応
    'http://www.grapecity.com/forums/spreadforwin/ja/thread/15867
End Class
