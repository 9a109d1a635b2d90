' Drives a door-lock management window: it resets each tab's inputs, connects to a door lock over
' the serial port, fills the tabs from the device and the database, disconnects, and maintains the
' door-lock list grid. btnConn_Click calls ConnectInterLock and then ConnectInitTabs0, 1, 2, 3 and
' 5 in that order. ConnectInitTabs1 copies txtInfo01, txtInfo04 and txtInfo06, which
' ConnectInitTabs0 fills, so ConnectInitTabs0 must run first. spdDLList is the shared lookup:
' ConnectInitTabs0, EditDlCmb and btnDLListUpd_Click search its column 1 for the door-lock ID.
' g_blnConnectFlg decides whether closing the form or pressing the end button must disconnect,
' through ProcCloseInterLock.
Imports System.Drawing

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' タブ毎の入力項目を初期化します。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub initTabs1()

        ' Clears the settings tab so that nothing from a previous connection stays visible;
        ' ConnectInitTabs1 refills these fields from the device.
        Me.txtDLId.Text = ""
        Me.txtDLName.Text = ""
        Me.numNewDLId.Text = ""
        Me.txtNewDLName.Text = ""
        Me.txtCurDate.Text = ""
        Me.datNewDate.Text = ""
        Me.txtMPwd.Text = ""
        Me.txtNewMPwd.Text = ""
        Me.txtUPwd.Text = ""
        Me.txtNewUPwd.Text = ""
        Me.txtMode.Text = ""
        ' The list is cleared before the three entries are added, so repeated calls never
        ' duplicate them; the codes "1", "2" and "3" are the item keys.
        Me.cmbNewMode.Items.Clear()
        Me.cmbNewMode.Items.Add(New gs_Item("1", STR_MODNAME_USER))
        Me.cmbNewMode.Items.Add(New gs_Item("2", STR_MODNAME_MST))
        Me.cmbNewMode.Items.Add(New gs_Item("3", STR_MODNAME_MNG))
        Me.txtMPwd2.Text = ""
        Me.txtNewMPwd2.Text = ""

        ' Makes all six update tabs visible again, because ConnectInitTabs1 hides tab 2 while the
        ' lock is in user mode.
        Me.utbUpdate.Tabs(0).Visible = True
        Me.utbUpdate.Tabs(1).Visible = True
        Me.utbUpdate.Tabs(2).Visible = True
        Me.utbUpdate.Tabs(3).Visible = True
        Me.utbUpdate.Tabs(4).Visible = True
        Me.utbUpdate.Tabs(5).Visible = True


    End Sub

    ''' <summary>
    ''' タブ毎の入力項目を初期化します。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub initTabs2()
        Dim dtEvent As New DataTable
        Dim rowidx As Integer = 0
        '入退室履歴一覧
        Me.btnRefDL.Enabled = False
        ' The refer button stays disabled and the label stays shown until ConnectInitTabs2
        ' reverses both on connect.
        Me.lblDL.Visible = True
        Me.datCondDate1.Value = Now
        Me.datCondDate2.Value = Now
        ' Together with both dates set to today, the default condition covers the whole current
        ' day, from 00:00:00 to 23:59:59.
        Me.datCondTime1.Text = "00:00:00"
        Me.datCondTime2.Text = "23:59:59"
        Me.txtNameRirekiJkn.Text = ""
        Me.txtIdmRirekiJkn.Text = ""
        ' EditDlCmb reads spdDLList, so the condition combo only lists door locks already loaded
        ' into that grid.
        EditDlCmb(Me.cmbCondDLId)
        dtEvent = GetQTEVENT()

        Me.cmbCondEvent.Items.Clear()
        ' "ALL" is always item 0 and becomes the default selection; each event row then adds one
        ' item. For example, three event rows give four items.
        Me.cmbCondEvent.Items.Add(New gs_Item("ALL", "全て"))
        For rowidx = 0 To dtEvent.Rows.Count - 1
            ' The item key is EVENT_NO and the shown text is EVENT_NM.
            Me.cmbCondEvent.Items.Add(New gs_Item(dtEvent.Rows(rowidx).Item("EVENT_NO"), dtEvent.Rows(rowidx).Item("EVENT_NM")))
        Next
        If Me.cmbCondEvent.Items.Count > 0 Then
            Me.cmbCondEvent.SelectedIndex = 0
        End If
        ' Empties the result grid so that no history from a previous search remains.
        Me.spdRefer.ActiveSheet.RowCount = 0

    End Sub

    ''' <summary>
    ''' タブ毎の入力項目を初期化します。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub initTabs3()
        'バックアップデータダウンロード
        Me.btnDBSend.Enabled = False
        ' Both backup buttons stay disabled until ConnectInitTabs3 enables them after a
        ' connection.
        Me.btnDlDL.Enabled = False

        'DB一覧
        SearchSpdDb("")
        With spdDb.ActiveSheet()
            ' Freezing column 0 keeps the first column visible while the user scrolls sideways;
            ' the edit-history grid below gets the same setting.
            .FrozenColumnCount = 1
        End With

        '編集履歴
        SearchSpdEditList("", 0)
        With spdEditList.ActiveSheet()
            .FrozenColumnCount = 1
        End With

    End Sub

    ''' <summary>
    ''' タブ毎の入力項目を初期化します。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub initTabs4()
        Dim dt As New DataTable
        Dim rowidx As Integer = 0

        ' InitKanriUser runs before the grid is rebuilt from GetQTUSERList.
        InitKanriUser()

        ' The grid starts at zero rows and grows by one for each data row, so grid row index and
        ' data row index stay equal.
        Me.spdUser.ActiveSheet.RowCount = 0

        dt = GetQTUSERList()
        Dim cbc As FarPoint.Win.Spread.CellType.ComboBoxCellType
        With Me.spdUser.ActiveSheet
            For rowidx = 0 To dt.Rows.Count - 1
                ' A new combo cell type is made for each row because every user gets its own
                ' authority list from EditDataRowAuthList.
                cbc = New FarPoint.Win.Spread.CellType.ComboBoxCellType
                .RowCount += 1
                .Cells(rowidx, 0).Text = dt.Rows(rowidx).Item("USERID")
                .Cells(rowidx, 1).Text = dt.Rows(rowidx).Item("USERNM")
                'add 2016/03/24 Start
                cbc.Items = EditDataRowAuthList(dt.Rows(rowidx))
                cbc.EditorValue = FarPoint.Win.Spread.CellType.EditorValue.String
                .Cells(rowidx, 2).CellType = cbc
                ' A value is set only when the list has items, so a user with an empty authority
                ' list leaves the cell blank.
                If cbc.Items.Length > 0 Then
                    .Cells(rowidx, 2).Value = 0
                End If
                'add 2016/03/24 End
                .Cells(rowidx, 3).Text = dt.Rows(rowidx).Item("USERPASSWORD")
            Next
        End With

        'USERID=1は常に青色
        For rowidx = 0 To Me.spdUser.ActiveSheet.RowCount - 1
            ' The comparison is on cell text, so only a USERID that reads exactly "1" colours the
            ' whole row blue.
            If Me.spdUser.ActiveSheet.Cells(rowidx, 0).Text = "1" Then
                Me.spdUser.ActiveSheet.Cells(rowidx, 0, rowidx, Me.spdUser.ActiveSheet.ColumnCount - 1).ForeColor = Color.Blue
            End If
        Next
    End Sub

    ''' <summary>
    ''' タブ毎の入力項目を初期化します。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub initTabs5()


        'データバックアップ
        Me.txtDataBackup.Text = ""
        ' Both buttons are enabled here; ConnectInitTabs5 disables the restore button again when a
        ' lock is connected.
        Me.btnDataBackup.Enabled = True

        'データコンバート
        Me.txtDataRestore.Text = ""
        Me.btnDataRestore.Enabled = True


    End Sub


    ''' <summary>
    ''' Every tab is first reset to black and then the selected tab turns blue. The loop runs from 1
    ''' to Count and uses i - 1 as the zero-based tab index.
    ''' </summary>
    Private Sub utbUpdate_SelectedTabChanged(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventArgs) Handles utbUpdate.SelectedTabChanged
        Dim i As Integer

        Try

            'タブの文字を黒に設定
            For i = 1 To Me.utbUpdate.Tabs.Count
                Me.utbUpdate.Tabs(i - 1).Appearance.ForeColor = Color.Black
            Next
            '選択されたタブの文字を青に設定
            If Me.utbUpdate.SelectedTab.Visible = True Then
                Me.utbUpdate.SelectedTab.Appearance.ForeColor = Color.Blue
            End If


        Catch ex As Exception
            Throw (ex)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' タブが選択されるとタブの文字を青に設定します。
    ''' </summary>
    ''' <param name="sender">イベント発生オブジェクト</param>
    ''' <param name="e">装飾子イベントデータ</param>
    ''' <remarks></remarks>
    Private Sub utbMain_SelectedTabChanged(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventArgs) Handles utbMain.SelectedTabChanged
        ' Besides colouring the tabs, this enables all six menu items and then disables only the
        ' one that matches the selected tab, so the menu cannot reselect the current tab. For
        ' example, selecting tab 3 disables tlsMenuFunc04. An index above 5 leaves all six
        ' enabled.
        Dim i As Integer

        Try

            '全てのタブの文字を黒色に設定
            For i = 1 To Me.utbMain.Tabs.Count
                Me.utbMain.Tabs(i - 1).Appearance.ForeColor = Color.Black
            Next
            '選択されたタブの文字を青色に設定
            Me.utbMain.SelectedTab.Appearance.ForeColor = Color.Blue
            'メニューバー使用可に設定
            Me.tlsMenuFunc01.Enabled = True
            Me.tlsMenuFunc02.Enabled = True
            Me.tlsMenuFunc03.Enabled = True
            Me.tlsMenuFunc04.Enabled = True
            Me.tlsMenuFunc05.Enabled = True
            Me.tlsMenuFunc06.Enabled = True
            Select Case Me.utbMain.SelectedTab.Index
                Case 0
                    'ドアロック選択タブ選択時
                    Me.tlsMenuFunc01.Enabled = False
                Case 1
                    'ドアロック設定タブ選択時
                    Me.tlsMenuFunc02.Enabled = False
                Case 2
                    '入退室履歴一覧タブ選択時
                    Me.tlsMenuFunc03.Enabled = False
                Case 3
                    'DBバックアップデータDL/UPタブ選択時
                    Me.tlsMenuFunc04.Enabled = False
                Case 4
                    '管理ユーザー設定タブ選択時
                    Me.tlsMenuFunc05.Enabled = False
                Case 5
                    'データ変換タブ選択時
                    Me.tlsMenuFunc06.Enabled = False
                Case Else
                    '何もしない
            End Select


        Catch ex As Exception
            Throw (ex)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Asking the user comes first: a No answer cancels the close before anything is disconnected
    ''' or saved. btnEnd_Click removes this handler before it calls Close, so that path asks only
    ''' once.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try
            'INTERLOCK終了時の処理
            If OutputMESSAGE(INT_MESSAGE_SEQ_5, Nothing) = vbNo Then
                e.Cancel = True
                Exit Sub
            End If

            '接続中の場合は接続を切断する
            If g_blnConnectFlg Then
                ProcCloseInterLock()
            End If

            '画面・レジストリデータ保存
            SaveInitFrm()

        Catch ex As Exception
            Throw (ex)
        Finally

        End Try

    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            ' The form is stored in g_frmMain before initDisp and SetInitFrm run.
            g_frmMain = Me

            'ドアロック接続解除時の初期化
            initDisp()

            'レジストリ情報読込・画面設定
            SetInitFrm()

        Catch ex As Exception
            Throw (ex)
        End Try

    End Sub

    ''' <summary>
    ''' Handles both the connect button and its menu item. Every early Exit Sub still passes through
    ''' the Finally block, which restores the cursor.
    ''' </summary>
    Private Sub btnConn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConn.Click, tlsMenuConn.Click


        Try

            Me.Cursor = Cursors.WaitCursor

            'ドアロックへ接続
            If Not ConnectInterLock(Me.SerialPort, IO.Ports.SerialPort.GetPortNames()) Then
                Exit Sub
            End If
            '開通ボタンをDisableに
            Me.btnConn.Enabled = False
            Me.tlsMenuConn.Enabled = False
            '切断ボタンをEnableに
            Me.btnDisconn.Enabled = True
            Me.tlsMenuDisconn.Enabled = True
            'ドアロック選択タブの初期化
            '切断表示を消す
            ConnectInitTabs0()
            ' ConnectInitTabs0 closes the window when the lock cannot be listed; once that close has
            ' disconnected, the rest is not set up on the closed port.
            If Not g_blnConnectFlg Then Exit Sub

            'ドアロック設定タブの初期化
            ConnectInitTabs1()

            '入退室履歴一覧タブの初期化
            ConnectInitTabs2()

            'DBバックアップデータDL/UPタブの初期化
            ConnectInitTabs3()

            'データ変換タブの初期化
            ConnectInitTabs5()

            'ユーザー最大登録数の設定
            g_MaxUser = INT_DLMAXUSER_VER10

            Me.lblDoorlock_1.Text = "接続先 "
            ' txtDLId was copied from txtInfo01 in ConnectInitTabs1, so the label reads as
            ' "［ID：name］" for the connected lock.
            Me.lblDoorlock_2.Text = "［" & Me.txtDLId.Text & "：" & Me.txtInfo06.Text & "］"
            Me.lblDoorlock_2.Font = New Font("MS UI Gothic", 12, FontStyle.Bold)
            Me.lblDoorlock_2.ForeColor = Color.Blue

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Throw (ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' ドアロック選択タブを初期化します。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ConnectInitTabs0()
        ' Reads the ID, version, voltage and clock from the device and shows them. It then finds
        ' or registers the lock in spdDLList.
        Dim strVer As String = ""
        Dim rowidx As Integer = 0
        Dim bl_UpFlg As Boolean = False
        Me.lblDisconn.Visible = False
        '初期状態にする
        Me.txtInfo01.Text = GetDlId(Me.SerialPort)
        Me.txtInfo01.ReadOnly = True
        Me.txtInfo01.BackColor = SystemColors.Info
        Me.txtInfo01.TabStop = False
        Me.txtInfo06.ReadOnly = True
        Me.txtInfo06.BackColor = SystemColors.Info
        Me.txtInfo06.TabStop = False
        strVer = GetVer(Me.SerialPort)
        ' The first two characters of the device string are joined with a dot; for example "12"
        ' shows as "1.2". The string needs at least two characters. Voltage below is formatted the
        ' same way.
        Me.txtInfo02.Text = strVer.Substring(0, 1) & "." & strVer.Substring(1, 1)
        strVer = GetVolt(Me.SerialPort)
        Me.txtInfo03.Text = strVer.Substring(0, 1) & "." & strVer.Substring(1, 1)
        ' The device date is parsed with CDate and shown in the Japanese year-month-day format
        ' also used by SetDlList.
        Me.txtInfo04.Text = CDate(GetDate(Me.SerialPort)).ToString("yyyy年MM月dd日 HH:mm:ss")
        TimerDlDate.Enabled = True
        Me.btnDLListUpd.Enabled = False
        Me.btnDLListDelete.Enabled = False

        ' Searches column 1 for the connected ID. On a match the name comes from column 2 and the
        ' row is marked "○"; other rows keep whatever mark they already had.
        With Me.spdDLList.ActiveSheet
            For rowidx = 0 To .RowCount - 1
                If Me.txtInfo01.Text = .Cells(rowidx, 1).Text Then
                    Me.txtInfo06.Text = .Cells(rowidx, 2).Text
                    .Cells(rowidx, 0).Text = "○"
                    bl_UpFlg = True
                    Exit For
                End If
            Next
            ' An unknown ID is inserted into QTDL with empty name fields and appended as a marked
            ' row only after the commit succeeds.
            If Not bl_UpFlg Then
                'ドアロックリストに登録
                BeginTransaction()
                If InsertQTDL(Me.txtInfo01.Text, "", "") Then
                    CommitTransaction()
                    .RowCount += 1
                    .Cells(.RowCount - 1, 0).Text = "○"
                    .Cells(.RowCount - 1, 1).Text = Me.txtInfo01.Text
                    .Cells(.RowCount - 1, 2).Text = ""
                    .Cells(.RowCount - 1, 3).Text = ""
                Else
                    RollbackTransaction()
                    ' On a failed insert the transaction is rolled back and the form is closed,
                    ' which runs frmMain_FormClosing and its confirmation prompt.
                    Me.Close()
                    Exit Sub
                End If
            End If
        End With

    End Sub


    ''' <summary>
    ''' ドアロック設定タブを初期化します。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ConnectInitTabs1()
        ' Only the first entry of g_LoginUserAuth is checked.
        Dim userIndex As Integer = 0

        ' An AUTH_SETCHG of 0 hides the settings menu item, its separator and main tab 1. Any
        ' other value shows all three.
        If g_LoginUserAuth(userIndex).AUTH_SETCHG = 0 Then
            Me.tlsMenuFunc02.Visible = False
            Me.tlsSepFunc01.Visible = False
            utbMain.Tabs(1).Visible = False
        Else
            Me.tlsMenuFunc02.Visible = True
            Me.tlsSepFunc01.Visible = True
            utbMain.Tabs(1).Visible = True
        End If

        ' txtInfo05 holds the mode name, which the mode comparison below also uses through
        ' txtMode.
        Me.txtInfo05.Text = GetModeName(GetMode(Me.SerialPort))
        '現在ドアロック情報のID表示・表示順も同期させているため挿入順を考慮している
        Me.txtDLId.Text = Me.txtInfo01.Text
        Me.txtDLName.Text = Me.txtInfo06.Text
        Me.numNewDLId.Text = ""
        Me.txtNewDLName.Text = ""

        Me.txtCurDate.Text = Me.txtInfo04.Text
        Me.datNewDate.Text = ""

        Me.txtMPwd.Text = GetMastPass(Me.SerialPort)
        Me.txtNewMPwd.Text = ""

        Me.txtUPwd.Text = GetUserPass(Me.SerialPort)
        Me.txtNewUPwd.Text = ""

        Me.txtMode.Text = Me.txtInfo05.Text
        ' An index of -1 leaves no new mode selected, so the user must choose one.
        Me.cmbNewMode.SelectedIndex = -1
        '現在のモード表示に応じたタブの表示
        If Me.txtMode.Text = STR_MODNAME_USER Then
            Me.utbUpdate.Tabs(2).Visible = False
            Me.txtMPwd2.Text = ""
        Else
            Me.utbUpdate.Tabs(2).Visible = True
            Me.txtMPwd2.Text = Me.txtMPwd.Text
        End If
        Me.txtNewMPwd2.Text = ""

        ' The warning label texts come from the message table, not from literal strings.
        Me.lblModWarning.Text = GetMESSAGE(INT_MESSAGE_SEQ_40, Nothing)
        Me.lblIniWarning.Text = GetMESSAGE(INT_MESSAGE_SEQ_41, Nothing)


    End Sub

    ''' <summary>
    ''' 入退室履歴一覧タブを初期化します。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ConnectInitTabs2()


        '入退室履歴一覧
        Me.btnRefDL.Enabled = True
        ' Reverses initTabs2: history can be referred to only while connected.
        Me.lblDL.Visible = False


    End Sub

    ''' <summary>
    ''' DBバックアップデータDL/UPタブを初期化します。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ConnectInitTabs3()

        'バックアップデータダウンロード
        Me.btnDBSend.Enabled = True
        ' Reverses initTabs3 so that both backup transfers are available once connected.
        Me.btnDlDL.Enabled = True


    End Sub


    ''' <summary>
    ''' データ変換タブを初期化します。
    ''' </summary>
    ''' <remarks>ドアロックとは無関係に操作可能なため使用可否関連の初期化のみ行う</remarks>
    Private Sub ConnectInitTabs5()


        'データ変換タブの初期化
        '取消ボタンの使用不可
        Me.btnDataRestore.Enabled = False


    End Sub


    ''' <summary>
    ''' 切断ボタンクリック時の処理をします。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnDisconn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisconn.Click, tlsMenuDisconn.Click
        ' The selected tab index is saved before initDisp resets the screen. Tab 1 leads back to
        ' tab 0; any other tab is reselected.
        Dim intTab As Integer = 0

        Try
            Me.Cursor = Cursors.WaitCursor

            'ドアロック切断
            ProcCloseInterLock()

            intTab = Me.utbMain.SelectedTab.Index

            '初期化
            initDisp()
            If intTab = 1 Then
                Me.utbMain.SelectedTab = Me.utbMain.Tabs(0)
            Else
                Me.utbMain.SelectedTab = Me.utbMain.Tabs(intTab)
            End If

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Throw (ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Only a Yes answer proceeds. The FormClosing handler is removed before Close, so the
    ''' question, disconnect and save are not repeated.
    ''' </summary>
    Private Sub btnEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnd.Click, tlsMenuEnd.Click

        Try

            If OutputMESSAGE(INT_MESSAGE_SEQ_5, Nothing) = vbYes Then
                RemoveHandler FormClosing, AddressOf frmMain_FormClosing
                '接続中の場合は接続を切断する
                If g_blnConnectFlg Then
                    ProcCloseInterLock()
                End If

                '画面・レジストリデータ保存
                SaveInitFrm()

                Me.Close()

            End If
        Catch ex As Exception
            Throw (ex)
        End Try

    End Sub

    ''' <summary>
    ''' A False result from CloseInterLock is the only case in which this code closes the port and
    ''' clears g_blnConnectFlg.
    ''' </summary>
    Private Sub ProcCloseInterLock()

        ''ドアロック切断処理

        '切断処理
        If CloseInterLock(Me.SerialPort) = False Then
            Me.SerialPort.Close()
            '切断フラグをFalseに
            g_blnConnectFlg = False
        End If

        ' The last connection time for the ID in txtInfo01 is stored in its own transaction
        ' whatever the close result was; commit or rollback follows the update's result.
        BeginTransaction()
        If UpdateQTDLLastConnDate(Me.txtInfo01.Text, Now) = True Then
            CommitTransaction()
        Else
            RollbackTransaction()
        End If

    End Sub


    'メニューバー用実行プロシージャ
    Private Sub tlsMenuFunc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlsMenuFunc01.Click, tlsMenuFunc02.Click, tlsMenuFunc03.Click, tlsMenuFunc04.Click, tlsMenuFunc05.Click, tlsMenuFunc06.Click
        ' Dispatches on the sender's control name through late binding, so a name that matches no
        ' case does nothing. Setting SelectedTab also raises utbMain_SelectedTabChanged, which
        ' applies the same menu rule.
        Try
            Select Case sender.name
                Case "tlsMenuFunc01"
                    Me.utbMain.SelectedTab = Me.utbMain.Tabs(0)
                    Me.tlsMenuFunc01.Enabled = False
                Case "tlsMenuFunc02"
                    Me.utbMain.SelectedTab = Me.utbMain.Tabs(1)
                    Me.tlsMenuFunc02.Enabled = False
                Case "tlsMenuFunc03"
                    Me.utbMain.SelectedTab = Me.utbMain.Tabs(2)
                    Me.tlsMenuFunc03.Enabled = False
                Case "tlsMenuFunc04"
                    Me.utbMain.SelectedTab = Me.utbMain.Tabs(3)
                    Me.tlsMenuFunc04.Enabled = False
                Case "tlsMenuFunc05"
                    Me.utbMain.SelectedTab = Me.utbMain.Tabs(4)
                    Me.tlsMenuFunc05.Enabled = False
                Case "tlsMenuFunc06"
                    Me.utbMain.SelectedTab = Me.utbMain.Tabs(5)
                    Me.tlsMenuFunc06.Enabled = False
            End Select
        Catch ex As Exception
            Throw (ex)
        End Try

    End Sub

    'メニューバー用実行プロシージャ
    Private Sub tlsMenuManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tlsMenuManual.Click

        ' The manual is looked up in the doc folder under the application's directory.
        Dim FilePath = My.Application.Info.DirectoryPath & "\doc\管理用ソフト操作マニュアル.pdf"

        Try
            ' Any exception here, including a missing file or no opener, shows the same Acrobat Reader message.
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                ' Mono runs files only: the desktop's opener shows the document.
                FilePath = FilePath.Replace("\", System.IO.Path.DirectorySeparatorChar)
                ' Process.Start succeeds whenever xdg-open itself starts, even for a file that
                ' does not exist, so the existence check makes a missing manual raise the same
                ' message as on Windows.
                If Not System.IO.File.Exists(FilePath) Then Throw New System.IO.FileNotFoundException(FilePath)
                ' The path is wrapped in quotes so that a path containing spaces reaches xdg-open
                ' as one argument.
                System.Diagnostics.Process.Start("xdg-open", """" & FilePath & """")
            Else
                ' On Windows the file path is handed to the shell, which opens it with the program
                ' associated with PDF files.
                System.Diagnostics.Process.Start(FilePath)
            End If
        Catch ex As Exception
            MessageBox.Show( _
               "インストールガイドの表示にはAcrobatReaderが必要です。", _
               "quameNia　Access Control System", _
               MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds any combo from spdDLList: "ALL" first, then one item per grid row keyed by the ID,
    ''' shown as ID plus name in brackets, such as "0012[Front]". "ALL" is left selected.
    ''' </summary>
    Private Sub EditDlCmb(ByVal pCmb As ComboBox)
        Dim rowidx As Integer = 0

        With Me.spdDLList.ActiveSheet

            pCmb.Items.Clear()
            pCmb.Items.Add(New gs_Item("ALL", "全て"))
            For rowidx = 0 To .RowCount - 1
                pCmb.Items.Add(New gs_Item(.Cells(rowidx, 1).Text, .Cells(rowidx, 1).Text & "[" & .Cells(rowidx, 2).Text & "]"))
            Next
            pCmb.SelectedIndex = 0
        End With

    End Sub

    ''' <summary>
    ''' Reloads the grid from QTDL, marking every row "×". ConnectInitTabs0 later marks the
    ''' connected lock's row.
    ''' </summary>
    Private Sub SetDlList()
        Dim rowidx As Integer = 0
        Dim dt As New DataTable

        Me.spdDLList.ActiveSheet.RowCount = 0

        dt = GetQTDL()
        With Me.spdDLList.ActiveSheet
            For rowidx = 0 To dt.Rows.Count - 1
                .RowCount += 1
                .Cells(rowidx, 0).Text = "×"
                ' IDs are padded to four digits, so a stored 12 shows as "0012". The text
                ' comparisons elsewhere, such as against "0000", depend on this padding.
                .Cells(rowidx, 1).Text = CStr(dt.Rows(rowidx).Item("DL_ID")).PadLeft(4, "0"c)
                .Cells(rowidx, 2).Text = dt.Rows(rowidx).Item("DL_NM")
                ' A null or empty last connection date shows as blank; any other value is parsed
                ' with CDate and formatted.
                If CStr(nvl(dt.Rows(rowidx).Item("LAST_CONN_DATE"), "")) = "" Then
                    .Cells(rowidx, 3).Text = ""
                Else
                    .Cells(rowidx, 3).Text = CDate(nvl(dt.Rows(rowidx).Item("LAST_CONN_DATE"), "")).ToString("yyyy年MM月dd日 HH:mm:ss")
                End If
            Next
            '初期化対象の先頭は色をかえる
            With Me.spdDLList.ActiveSheet
                ' Only row 0 with the ID "0000" is coloured, the initial lock that
                ' btnDLListUpd_Click refuses to update.
                If .Cells(0, 1).Text = "0000" Then
                    .Rows(0).ForeColor = Color.Blue
                End If
            End With
        End With
    End Sub

    Private Sub btnDLListUpd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDLListUpd.Click
        Dim used As Boolean = False
        Dim rowidx As Integer = 0
        Dim updDLId As String = ""
        ' The active column is remembered so that the cursor can be put back in the same column
        ' after the grid is rebuilt.
        Dim actColIdx As Integer = Me.spdDLList.ActiveSheet.ActiveColumnIndex()
        Try
            'ドアロックID チェック
            If Me.txtInfo01.Text.Trim.Length = 0 Then
                OutputMESSAGE(INT_MESSAGE_SEQ_1, New String() {"ドアロックID"})
                Me.txtInfo01.Focus()
                Exit Sub
            End If

            'ドアロック名称 チェック
            If Me.txtInfo06.Text.Trim.Length = 0 Then
                OutputMESSAGE(INT_MESSAGE_SEQ_1, New String() {"ドアロック名称"})
                Me.txtInfo06.Focus()
                Exit Sub
            End If

            'ドアロック名称 'のチェック
            If Me.txtInfo06.Text.IndexOf("'") >= 0 Then
                OutputMESSAGE(INT_MESSAGE_SEQ_47, New String() {"ドアロック名称", "「'」"})
                Me.txtInfo06.Focus()
                Exit Sub
            End If

            'ドアロック名称 チェック
            If Me.txtInfo06.Text.Trim.Length = 0 Then
                OutputMESSAGE(INT_MESSAGE_SEQ_1, New String() {"ドアロック名称"})
                Me.txtInfo06.Focus()
                Exit Sub
            End If

            '当初ドアロックIDが0000の場合更新不可
            If Me.txtInfo01.Text = "0000" Then
                OutputMESSAGE(INT_MESSAGE_SEQ_2, New String() {"初期ドアロック"})
                Me.txtInfo01.Focus()
                Exit Sub
            End If

            'ドアロック一覧に入力されたドアロックIDが登録済か否かをチェック
            With Me.spdDLList.ActiveSheet
                ' Each row whose ID matches asks for confirmation. No aborts; Yes marks the ID as
                ' used and keeps it as the update key.
                For rowidx = 0 To .RowCount - 1
                    If Me.txtInfo01.Text = .Cells(rowidx, 1).Text Then
                        If OutputMESSAGE(INT_MESSAGE_SEQ_4, New String() {"入力されたドアロックID"}) = vbNo Then
                            Me.txtInfo01.Focus()
                            Exit Sub
                        Else
                            used = True
                            updDLId = .Cells(rowidx, 1).Text
                        End If
                    End If
                Next
            End With

            '現在のID情報を更新
            If Not used Then
                If OutputMESSAGE(INT_MESSAGE_SEQ_37, Nothing) = vbNo Then
                    Exit Sub
                End If
                BeginTransaction()
                If Not InsertQTDL(Me.txtInfo01.Text, Me.txtInfo06.Text, "") Then
                    RollbackTransaction()
                    Exit Sub
                End If
            Else
                BeginTransaction()
                If Not UpdateQTDL(updDLId, Me.txtInfo01.Text, Me.txtInfo06.Text, Nothing) Then
                    RollbackTransaction()
                    Exit Sub
                End If
            End If

            CommitTransaction()

            'ドアロックリストを再表示
            SetDlList()
            'コンボボックスを再生成
            EditDlCmb(Me.cmbCondDLId)
            'ドアロックリスト中の選択ドアロック色を変更
            With Me.spdDLList.ActiveSheet
                For rowidx = 0 To .RowCount - 1
                    If Me.txtInfo01.Text = .Cells(rowidx, 1).Text Then
                        ' All rows are reset to the window colour and row 0's text is set blue
                        ' again. Then only the first matching row is coloured green and made
                        ' active in the remembered column.
                        .Cells(0, 0, .RowCount - 1, .ColumnCount - 1).BackColor = SystemColors.Window
                        .Cells(0, 0, 0, .ColumnCount - 1).ForeColor = Color.Blue
                        .Cells(rowidx, 0, rowidx, .ColumnCount - 1).BackColor = Color.FromArgb(128, 255, 128)
                        .SetActiveCell(rowidx, actColIdx)
                        Exit For
                    End If
                Next
            End With

            'メッセージ出力
            OutputMESSAGE(INT_MESSAGE_SEQ_3, New String() {"登録"})

        Catch ex As Exception
            Throw (ex)
        End Try


    End Sub
End Class
