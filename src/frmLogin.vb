Imports System
Imports System.Data
Imports System.Data.OleDb
#If DEF_PHOENIX = 1 Then
#Else
Imports JRO
#End If

''' <summary>
''' Login form: it checks the typed ID and password against a user record and fills the first entry
''' of the shared g_LoginUserAuth array. On success it hides itself while frmMain runs modally, then
''' closes once frmMain returns.
''' </summary>
Public Class frmLogin

    '-------------START　ユーザー【変数】定義欄--------------
    Private pr_UserNm As String                                 '従業員名
    Private pr_SyainSeq As String                               '従業員Seq
    Private pr_SyainNm As String                                '従業員名
    '-------------END　ユーザー【変数】定義欄--------------

    Private Sub InitDisp()
        ' Resets g_LoginUserAuth to one blank entry. CheckUser writes index 0, so this must run
        ' before any attempt, which Load guarantees.
        txtUserId.Text = ""
        txtPassword.Text = ""
        ReDim g_LoginUserAuth(0)
        With g_LoginUserAuth(0)
            .USERID = ""
            .USERNM = ""
            .USERPASSWORD = ""
            .AUTH_USER = 0
            .AUTH_REFER = 0
            .AUTH_KEY = 0
            .AUTH_DATA = 0
            .AUTH_SETCHG = 0
            .CRE_USERID = ""
            .CRE_DATE = ""
        End With
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            '切断処理（InterLocKサーバー）
            Disconnect_InterLock()
            ' Closing raises FormClosed, which also calls Disconnect_InterLock.
            Me.Close()
        Catch ex As Exception
            ' Any error shows both the message and the full exception text, and then the form
            ' closes whatever the cause.
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            ' Takes the same path as pressing Enter in either text box.
            procLogin()
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End Try
    End Sub

    Private Sub procLogin()
        Dim fMain As frmMain

        ' Checks run in order: ID, then password, then the lookup. The first failure shows one
        ' message, focuses its box and stops. Because of Trim, an entry of only spaces counts as
        ' empty, but the untrimmed text is what gets passed on.
        If Me.txtUserId.Text.Trim.Length = 0 Then
            '未入力メッセージ
            OutputMESSAGE(INT_MESSAGE_SEQ_1, {"ユーザーID"})
            Me.txtUserId.Focus()
            Exit Sub
        End If

        If Me.txtPassword.Text.Trim.Length = 0 Then
            '未入力メッセージ
            OutputMESSAGE(INT_MESSAGE_SEQ_1, {"パスワード"})
            Me.txtPassword.Focus()
            Exit Sub
        End If

        'ユーザーチェック
        If CheckUser() = False Then
            Exit Sub
        End If

        ' The form is hidden rather than closed. ShowDialog blocks until frmMain closes, and then
        ' this form closes too.
        Me.Visible = False

        fMain = New frmMain
        fMain.ShowDialog()
        fMain.Dispose()
        fMain = Nothing
        Me.Close()
    End Sub

    'ログインユーザーチェック
    Private Function CheckUser() As Boolean
        Dim wBln As Boolean
        Dim wIdx As Integer
        Dim wTbl As DataTable

        wBln = False
        wTbl = New DataTable

        ' The lookup is given the raw ID text. If several rows come back, only the first is read.
        wTbl = GetQTUSER(Me.txtUserId.Text)

        'レコードがあるかチェックする
        If wTbl.Rows.Count > 0 Then
            'レコードがある場合
            wIdx = 0
            ' The row is copied into g_LoginUserAuth(0) before the password is compared. A wrong
            ' password therefore still leaves that user's record in the shared entry.
            With g_LoginUserAuth(wIdx)
                .USERID = wTbl.Rows(wIdx).Item("USERID")
                .USERNM = wTbl.Rows(wIdx).Item("USERNM")
                .USERPASSWORD = wTbl.Rows(wIdx).Item("USERPASSWORD")
                .AUTH_USER = wTbl.Rows(wIdx).Item("AUTH_USER")
                .AUTH_REFER = wTbl.Rows(wIdx).Item("AUTH_REFER")
                .AUTH_KEY = wTbl.Rows(wIdx).Item("AUTH_KEY")
                .AUTH_DATA = wTbl.Rows(wIdx).Item("AUTH_DATA")
                .AUTH_SETCHG = wTbl.Rows(wIdx).Item("AUTH_SETCHG")
                .CRE_USERID = wTbl.Rows(wIdx).Item("CRE_USERID")
                .CRE_DATE = wTbl.Rows(wIdx).Item("CRE_DATE")

                ' Compares against the untrimmed typed password, so "abc " does not match a stored
                ' "abc".
                If g_LoginUserAuth(0).USERPASSWORD = Me.txtPassword.Text Then
                    wBln = True
                Else
                    'パスワードがマスタの内容と一致しない
                    OutputMESSAGE(INT_MESSAGE_SEQ_34, {"パスワード"})
                    wBln = False
                    Me.txtPassword.Focus()
                End If
            End With
        Else
            'レコードがない場合
            OutputMESSAGE(INT_MESSAGE_SEQ_35, {"ユーザー"})
            Me.txtUserId.Focus()
        End If

        ' Returns False both when no row is found and on a mismatch. In either case the matching
        ' message has already been shown.
        Return wBln
    End Function

    Private Sub frmLogin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitDisp()
    End Sub

    Private Sub frmLogin_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Runs on every close path: Cancel, an error, or the return from frmMain.
        Disconnect_InterLock()
    End Sub

    Private Sub txtUserId_KeyDown(sender As Object, e As KeyEventArgs) Handles txtUserId.KeyDown
        Try
            ' Enter in the ID box also submits. An empty password then gets its own empty-field
            ' message.
            If e.KeyCode = Keys.Enter Then
                procLogin()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End Try
    End Sub

    Private Sub txtPassword_KeyDown(sender As Object, e As KeyEventArgs) Handles txtPassword.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                procLogin()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
        End Try
    End Sub
End Class
