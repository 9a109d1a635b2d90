' Lets an operator register or update a key holder: the key ID, name, sex, rank, key type, control
' number, employee code, remarks and an optional picture. The key ID can be typed in, returned by
' getidm, or polled from the main form's serial port by a 10 ms timer that turns an 11-byte reply
' into 16 hex characters. Leaving the ID box loads any existing registration into the fields
' through ProcUserCheck. Saving validates the fields and stores the picture encrypted under Img.
' It then replaces the registration row and any history row in one transaction and sets
' g_UserEditFlg for the caller.
Imports GrapeCity.Win.Input
Imports FarPoint.Win.Spread

Public Class frmUserEdit
    ''' <summary>
    ''' Picture shown in PicPreview; Image.FromFile keeps its source file locked, so every handler
    ''' disposes it before loading another or clearing the preview.
    ''' </summary>
    Public l_Image As Image
    ''' <summary>
    ''' Full path of the picture to save, either a user-chosen file or a decrypted copy in Temp;
    ''' empty means no picture, and its file name alone is stored as IMG_FILEPATH.
    ''' </summary>
    Public l_FilePath As String = ""

    '****************************************************************************
    '*　処理内容　：フォームのClosedイベント
    '*
    '*　引数　    ：全てシステム固定
    '*
    '*　備考　    ：無
    '*
    '****************************************************************************
    Private Sub frmUserEdit_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' The timer is stopped first so no serial poll runs against a form being torn down.
            Timer.Enabled = False
            If l_Image IsNot Nothing Then
                PicPreview.Dispose()
                PicPreview.Image = Nothing
                l_Image.Dispose()
                l_Image = Nothing
            End If
            ' Runs after the picture is disposed, so its Temp copy is no longer locked by the
            ' image.
            Call DeleteTempFile()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    '****************************************************************************
    '*　処理内容　：フォーム初期表示処理。
    '*
    '*　引数　    ：全てシステム固定
    '*
    '*　備考　    ：無
    '*
    '****************************************************************************
    Public Sub Form_Load()
        Try
            ';----------------------------
            '; 初期設定
            ';----------------------------
            InitDisp()

            '// フォーカス制御
            If g_frmMain.SerialPort.IsOpen = True Then
                ' Any bytes already waiting on the port are read and dropped, so the first tick
                ' only sees replies that arrive after the form opens.
                Dim ReciveData(g_frmMain.SerialPort.BytesToRead - 1) As Byte
                g_frmMain.SerialPort.Read(ReciveData, 0, ReciveData.GetLength(0))
                Timer.Enabled = True
                Timer.Interval = 10
            Else
                Timer.Enabled = False
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Resets every field to the new-registration state and reloads both combo boxes, so the form
    ''' can be reused without stale data.
    ''' </summary>
    Private Sub InitDisp()

        txtName.Text = ""
        txtIDm.Text = ""
        txtEmpCd.Text = ""
        PicPreview.Image = Nothing
        l_FilePath = ""

        '// コンボボックス初期化
        Call EditCmbKeyKbn()

        cmbRank.Items.Clear()
        ' Rank items carry keys "4" and "2"; index 0 ("4") is the default, and ProcUserCheck
        ' relies on this order when mapping a stored rank back to an index.
        cmbRank.Items.Add(New gs_Item("4", STR_RANKNAME_USER))
        cmbRank.Items.Add(New gs_Item("2", STR_RANKNAME_MST))
        cmbRank.SelectedIndex = 0

        rdoMan.Checked = True
        rdoWoman.Checked = False

        lblSub.Text = mdlMain.GetMESSAGE(INT_MESSAGE_SEQ_45, Nothing)

    End Sub

    Private Sub btnRead_Click(sender As Object, e As EventArgs) Handles btnRead.Click
        Try
            '// ユーザーID取得
            txtIDm.Text = getidm()

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    '****************************************************************************
    '*　処理内容　：閉じるボタン押下時処理
    '*
    '*　引数　    ：全てシステム固定
    '*
    '*　備考　    ：無
    '*
    '****************************************************************************
    Private Sub btnPro_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPro_0.Click
        Try
            If l_Image IsNot Nothing Then
                PicPreview.Dispose()
                PicPreview = Nothing
                l_Image.Dispose()
                l_Image = Nothing
            End If

            '// 編集フラグ初期化
            g_UserEditFlg = False

            Timer.Enabled = False
            Me.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    '****************************************************************************
    '*　処理内容　：登録ボタン押下処理
    '*
    '*　引数　    ：全てシステム固定
    '*
    '*　備考　    ：無
    '*
    '****************************************************************************
    Private Sub btnPro_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPro_1.Click

        Dim dt As New DataTable
        Dim strCtrlNo As String = ""
        Dim RegistKey As gt_RegistKey

        Try
            '// 入力チェック
            If txtName.Text.Trim.Length = 0 Then
                OutputMESSAGE(INT_MESSAGE_SEQ_1, {"名前"})
                txtName.Focus()
                Exit Sub
            End If

            If txtName.Text.IndexOf("'") >= 0 Then
                Call OutputMESSAGE(INT_MESSAGE_SEQ_47, {"名前", "「'」"})
                txtName.Focus()
                Exit Sub
            End If

            If txtIDm.Text.Trim.Length = 0 Then
                OutputMESSAGE(INT_MESSAGE_SEQ_1, {"カギ情報"})
                txtIDm.Focus()
                Exit Sub
            Else
                If txtIDm.Text.Trim.Length <> txtIDm.MaxLength Then
                    OutputMESSAGE(INT_MESSAGE_SEQ_36, {"カギ情報", txtIDm.MaxLength.ToString() & "桁"})
                    txtIDm.Focus()
                    Exit Sub
                End If
            End If
            ' Together with the length check above, this accepts only IDs exactly MaxLength hex
            ' digits long, for example "0123ABCD0123ABCD" when MaxLength is 16.
            If System.Text.RegularExpressions.Regex.IsMatch(txtIDm.Text, "^[a-fA-F0-9]+$") = False Then
                OutputMESSAGE(INT_MESSAGE_SEQ_14, {"カギ情報", "半角英数字(0～9,A～F)"})
                txtIDm.Focus()
                Exit Sub
            End If
            If CheckKeyId(txtIDm.Text) = False Then
                OutputMESSAGE(INT_MESSAGE_SEQ_34, {"カギ情報"})
                txtIDm.Focus()
                Exit Sub
            End If

            ' Apostrophes are rejected in every free-text field before anything reaches the
            ' data-access calls.
            If txtEmpCd.Text.IndexOf("'") >= 0 Then
                OutputMESSAGE(INT_MESSAGE_SEQ_47, {"従業員コード", "「'」"})
                txtEmpCd.Focus()
                Exit Sub
            End If

            If txtRemarks.Text.IndexOf("'") >= 0 Then
                Call OutputMESSAGE(INT_MESSAGE_SEQ_47, {"備考", "「'」"})
                txtRemarks.Focus()
                Exit Sub
            End If


            '// 登録キーにカギ情報があるかどうかを確認する
            If ChkQTREGISTERKEY(txtIDm.Text) = False Then
                If OutputMESSAGE(INT_MESSAGE_SEQ_37, Nothing) = DialogResult.No Then Exit Sub
            Else
                If OutputMESSAGE(INT_MESSAGE_SEQ_4, {"入力されたカギ情報"}) = DialogResult.No Then
                    txtIDm.Focus()
                    Exit Sub
                End If
            End If

            RegistKey = New gt_RegistKey
            ' Stored in upper case, so "0a1b" typed by hand and "0A1B" read from the port name the
            ' same key.
            RegistKey.KEY_ID = StrConv(txtIDm.Text, vbUpperCase)

            If cmbKeyKbn.Text = "" Then
                ' A blank key-type selection is stored as "99".
                RegistKey.KEY_IDKBN = "99"
            Else
                RegistKey.KEY_IDKBN = CType(cmbKeyKbn.SelectedItem, gs_Item).Key
            End If
            If txtCtrlNo.Text = "" Then
                ' A blank control number is stored as "0"; ProcUserCheck shows "0" as blank again,
                ' and the history step below treats "0" as "assign a new number".
                RegistKey.CTRL_NO = "0"
            Else
                RegistKey.CTRL_NO = txtCtrlNo.Text
            End If
            RegistKey.RANK = CType(cmbRank.SelectedItem, gs_Item).Key
            RegistKey.EMP_CD = txtEmpCd.Text

            RegistKey.USERNM = txtName.Text
            If rdoMan.Checked = True Then
                RegistKey.USERSEX = "1"
            Else
                RegistKey.USERSEX = "2"
            End If
            RegistKey.REMARKS = txtRemarks.Text
            RegistKey.CRE_USERID = g_LoginUserAuth(0).USERID
            RegistKey.CRE_DATE = ""

            RegistKey.IMG_FILEPATH = System.IO.Path.GetFileName(l_FilePath)

            '// 画像ファイル
            If RegistKey.IMG_FILEPATH <> "" Then
                If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\Img\") Then
                    System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\Img\")
                End If
                ' Skips the copy when l_FilePath already points at the Img file of the same name.
                ' A picture loaded by ProcUserCheck lives in Temp, so it is encrypted back into
                ' Img under its stored name.
                If l_FilePath <> My.Application.Info.DirectoryPath & "\Img\" & RegistKey.IMG_FILEPATH Then
                    ' The preview image is released before the source file is copied and
                    ' encrypted, because Image.FromFile holds that file open.
                    If l_Image IsNot Nothing Then
                        l_Image.Dispose()
                        l_Image = Nothing
                    End If

                    ' The plain copy gets a 14-digit timestamp prefix, so repeated saves of the
                    ' same file name do not overwrite an earlier copy still in use.
                    Dim tempImageFilePath As String = My.Application.Info.DirectoryPath & "\Temp\" & DateAndTime.Now.ToString("yyyyMMddHHmmss") & RegistKey.IMG_FILEPATH
                    System.IO.File.Copy(l_FilePath, tempImageFilePath, True)
                    EncryptFile(l_FilePath, My.Application.Info.DirectoryPath & "\Img\" & RegistKey.IMG_FILEPATH)

                    ' The preview is reloaded from the unencrypted Temp copy, because the file in
                    ' Img is encrypted.
                    l_Image = Image.FromFile(tempImageFilePath.Replace("\", IO.Path.DirectorySeparatorChar))
                    PicPreview.Image = l_Image
                End If
            End If
            ' The image files are written before the transaction begins, so a rollback below
            ' leaves them in Img and Temp.
            BeginTransaction()

            ' Saving is delete-then-insert on KEY_ID, so a new key and an edited key take the same
            ' path; either failure rolls back both.
            If DeleteQTREGISTERKEY(RegistKey.KEY_ID) = False Then
                RollbackTransaction()
                Exit Sub
            End If

            If InsertQTREGISTERKEY(RegistKey) = False Then
                RollbackTransaction()
                Exit Sub
            End If

            '// 履歴がある場合、ラスト履歴の入室状態を削除に更新する。
            dt = GetQTDATAEDITList("WHERE QTREGISTERKEY.KEY_ID = '" & RegistKey.KEY_ID & "'", 0)
            If dt.Rows.Count > 0 Then
                If DeleteQTDATAEDIT(RegistKey.KEY_ID) = False Then
                    RollbackTransaction()
                    Exit Sub
                End If
                ' With no control number entered, GetNextCtrlNo picks one for the rank; for
                ' example, CTRL_NO "0" and RANK "4" call GetNextCtrlNo("4").
                If RegistKey.CTRL_NO = "0" Then
                    strCtrlNo = GetNextCtrlNo(RegistKey.RANK)
                Else
                    strCtrlNo = RegistKey.CTRL_NO
                End If
                If InsertQTDATAEDIT(RegistKey.KEY_ID, RegistKey.RANK, strCtrlNo) = False Then
                    RollbackTransaction()
                    Exit Sub
                End If
            End If

            CommitTransaction()
            ' Set only after commit, so the caller sees True only when both tables were written.
            g_UserEditFlg = True
            Call OutputMESSAGE(INT_MESSAGE_SEQ_3, {"登録"})

            Me.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    '****************************************************************************
    '*　処理内容　：ファイル選択押下時
    '*
    '*　引数　    ：全てシステム固定
    '*
    '*　備考　    ：無
    '*
    '****************************************************************************
    Private Sub btnImgSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImgSel.Click
        Dim dlg As New OpenFileDialog
        Dim strFilePath As String
        Dim fileName As String = ""

        Try

            With dlg
                '[タイトル]
                .Title = "ファイルの参照"
                '[既定のフィルタを指定]
                .Filter = "イメージファイル (*.bmp;*.jpg;*.gif;*.png)|*.bmp;*.jpg;*.gif;*.png"
                '[ファイル名]
                .DefaultExt = "bmp"
                ' Filter index 1 is the only filter defined above, which limits the list to bmp,
                ' jpg, gif and png files.
                .FilterIndex = 1
                .FileName = ""

                ' Err may still hold an error that an earlier handler threw on; only this dialog's counts.
                Err.Clear()
                If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                    If Err.Number = 0 Then
                        strFilePath = .FileName
                    ElseIf Err.Number = 32755 Then
                        Exit Sub
                    End If

                    ' The old picture is disposed before the new one loads, so its file is
                    ' unlocked and its memory released.
                    If l_Image IsNot Nothing Then
                        l_Image.Dispose()
                        l_Image = Nothing
                    End If

                    ' The decrypted copy always gets a fresh timestamp name ending in ".jpg",
                    ' whatever the source format, and the save step keeps that name.
                    fileName = DateAndTime.Now.ToString("yyyyMMddHHmmss") & ".jpg"
                    ' A file that decrypts is shown from its decrypted temp copy, which saving then
                    ' encrypts into Img. If DecryptFile returns False, the file is loaded as a plain
                    ' image, so both encrypted and plain files can be chosen.
                    If DecryptFile(strFilePath, My.Application.Info.DirectoryPath & "\Temp\" & fileName) = True Then
                        strFilePath = My.Application.Info.DirectoryPath & "\Temp\" & fileName
                        l_Image = Image.FromFile(strFilePath.Replace("\", IO.Path.DirectorySeparatorChar))
                    Else
                        l_Image = Image.FromFile(strFilePath)
                    End If

                    PicPreview.Image = l_Image

                    ' Stored only after the image loads, so a file that fails to open leaves the
                    ' previous path in place.
                    l_FilePath = strFilePath
                End If
            End With
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    '****************************************************************************
    '*　処理内容　：ファイルクリア押下時
    '*
    '*　引数　    ：全てシステム固定
    '*
    '*　備考　    ：無
    '*
    '****************************************************************************
    Private Sub btnImgClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImgClear.Click

        Try
            If l_Image IsNot Nothing Then
                l_Image.Dispose()
                l_Image = Nothing
            End If
            PicPreview.Image = Nothing
            l_FilePath = ""
            ' The preview is released first so the Temp files are not held open when
            ' DeleteTempFile runs.
            Call DeleteTempFile()

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub txtIDm_GotFocus(sender As Object, e As EventArgs)
        Try
            ' Polling is turned on only when the reader connection flag is set and the ID box is
            ' editable; otherwise the timer is stopped.
            If g_blnConnectFlg = True AndAlso txtIDm.ReadOnly = False Then
                Timer.Enabled = True
            Else
                Timer.Enabled = False
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub txtIDm_LostFocus(sender As Object, e As EventArgs) Handles txtIDm.LostFocus
        Try
            ' Blank IDs and IDs with an apostrophe are skipped, so only a usable key ID reaches
            ' the registration lookup.
            If txtIDm.Text.Trim.Length = 0 Then Exit Sub
            If txtIDm.Text.IndexOf("'") >= 0 Then Exit Sub

            ProcUserCheck(txtIDm.Text)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Fills the form from the stored registration for strKeyId; with no matching row it returns at
    ''' once and leaves every field as typed.
    ''' </summary>
    Public Sub ProcUserCheck(ByVal strKeyId As String)
        Dim dt As New DataTable
        Dim strImg As String = ""
        Dim strImgTemp As String = ""

        dt = GetQTREGISTERKEY(strKeyId)
        If dt.Rows.Count = 0 Then
            Exit Sub
        End If

        If dt.Rows.Count > 0 Then
            txtName.Text = nvl(dt.Rows(0)("USERNM"), "")
            Call SetCmbKeyKbnSelIndex(CStr(dt.Rows(0)("KEY_IDKBN")))
            ' Only rank "4" selects index 0; every other stored rank shows as index 1, the "2"
            ' item added by InitDisp.
            If CStr(dt.Rows(0)("RANK")) = "4" Then
                cmbRank.SelectedIndex = 0
            Else
                cmbRank.SelectedIndex = 1
            End If

            If CStr(dt.Rows(0)("CTRL_NO")) = "0" Then
                txtCtrlNo.Text = ""
            Else
                txtCtrlNo.Text = CStr(dt.Rows(0)("CTRL_NO"))
            End If

            ' Sex "1" checks the first radio button; every other value checks the second, matching
            ' the "1"/"2" written when saving.
            If CStr(dt.Rows(0)("USERSEX")) = "1" Then
                rdoMan.Checked = True
                rdoWoman.Checked = False
            Else
                rdoMan.Checked = False
                rdoWoman.Checked = True
            End If

            txtEmpCd.Text = nvl(dt.Rows(0)("EMP_CD"), "")
            txtRemarks.Text = nvl(dt.Rows(0)("REMARKS"), "")

            strImg = nvl(dt.Rows(0)("IMG_FILEPATH"), "")
            ' A stored name whose file is missing from Img leaves the previous picture disposed
            ' and the preview and l_FilePath unchanged.
            If strImg <> "" Then
                If l_Image IsNot Nothing Then
                    l_Image.Dispose()
                    l_Image = Nothing
                End If
                If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Img\" & strImg) Then
                    strImgTemp = My.Application.Info.DirectoryPath & "\Temp\" & strImg
                    ' The encrypted Img file is decrypted into Temp under the same name, and that
                    ' copy is both shown and kept as l_FilePath for a later save.
                    DecryptFile(My.Application.Info.DirectoryPath & "\Img\" & strImg, strImgTemp)
                    l_Image = Image.FromFile(strImgTemp.Replace("\", IO.Path.DirectorySeparatorChar))
                    PicPreview.Image = l_Image
                    l_FilePath = strImgTemp
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the key-type list from GetQTKEYIDKBNList, using KEY_IDKBN as each item's key and
    ''' KBNNM as its text.
    ''' </summary>
    Public Sub EditCmbKeyKbn()
        Dim i As Integer = 0
        Dim dt As New DataTable
        cmbKeyKbn.Items.Clear()

        dt = GetQTKEYIDKBNList()
        For i = 0 To dt.Rows.Count - 1
            cmbKeyKbn.Items.Add(New gs_Item(CStr(dt.Rows(i)("KEY_IDKBN")), CStr(dt.Rows(i)("KBNNM"))))
        Next
    End Sub

    ''' <summary>
    ''' Selects each item in turn and stops at the first whose key matches. With no match the last
    ''' item stays selected, and with an empty list the selection is unchanged.
    ''' </summary>
    Public Sub SetCmbKeyKbnSelIndex(ByVal strKeyKbn As String)
        Dim i As Integer = 0
        For i = 0 To cmbKeyKbn.Items.Count - 1
            cmbKeyKbn.SelectedIndex = i
            If CType(cmbKeyKbn.SelectedItem, gs_Item).Key = strKeyKbn Then
                Exit For
            End If
        Next
    End Sub

    Private Sub Timer_Tick(sender As Object, e As EventArgs) Handles Timer.Tick
        Dim strKeyId As String = ""
        Dim SendData(4) As Byte
        Dim TempData() As Byte
        Dim status As Integer

        SendData(0) = &H2
        SendData(1) = &H1
        SendData(2) = &H64
        SendData(3) = SendData(2) Xor &H0
        SendData(4) = &H3

        status = 0

        Try
            '// ポートが開いていない場合は処理をしない
            If g_frmMain.SerialPort.IsOpen = False Then
                Exit Sub
            End If

            ' A reply is read once its 11 bytes up to the last ID byte have come; a reply split
            ' across ticks stays buffered until then, and with nothing waiting nothing changes.
            If g_frmMain.SerialPort.BytesToRead < 11 Then Exit Sub
            Dim ReciveData2(g_frmMain.SerialPort.BytesToRead - 1) As Byte
            g_frmMain.SerialPort.Read(ReciveData2, 0, ReciveData2.GetLength(0))

            ' The first three bytes are not taken into the ID; byte 2 is the status, and the ID is
            ' read only when it decodes to "F".
            If ReciveData2.GetLength(0) > 0 Then
                '// ステータスチェック
                ReDim TempData(0)
                TempData(0) = ReciveData2(2)
                If System.Text.Encoding.GetEncoding("SHIFT-JIS").GetString(TempData) = "F" Then
                    ' Bytes 3 through 10 give eight ID bytes, each padded to two hex digits: byte
                    ' 10 gives "0A" rather than "A", so the ID is always 16 characters.
                    For i As Integer = 3 To 10
                        TempData(0) = ReciveData2(i)
                        If Hex(TempData(0)).Length = 1 Then
                            strKeyId = strKeyId & "0" & Hex(TempData(0))
                        Else
                            strKeyId = strKeyId & Hex(TempData(0))
                        End If
                    Next
                End If
            End If

            If strKeyId <> "" Then
                ' The timer is paused while focus and text change, and restarted afterwards so the
                ' next key presented is read too.
                Timer.Enabled = False

                txtIDm.Focus()
                txtIDm.Text = strKeyId

                Timer.Enabled = True
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub


End Class
