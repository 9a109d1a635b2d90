' The main window after login, and the operation manual.
Public Class MainWindowTests

    ''' <summary>Logs in through frmLogin and runs act on the main window; act ends the window itself.</summary>
    Private Shared Sub Login(id As String, pw As String, act As Action(Of frmMain))
        ' Errors from act are kept in err rather than thrown inside the main window's handler, so
        ' the window still closes. They are rethrown afterward with their original stack trace.
        Dim err As Exception = Nothing
        Dim l As New frmLogin
        l.Show()
        l.txtUserId.Text = id
        l.txtPassword.Text = pw
        Ui.OnForm(Of frmMain)(Sub(m)
                                  Try
                                      act(m)
                                  Catch ex As Exception
                                      err = ex
                                  End Try
                                  ' act may already have ended the window; otherwise the exit
                                  ' question is answered Yes and the window is closed here.
                                  If Not m.IsDisposed Then
                                      Ui.Answer("Yes")
                                      m.Close()
                                  End If
                              End Sub)
        l.btnOK.PerformClick()
        ' the login window closes the database when it ends (the program ends with it)
        MDB_Disconnect()
        MDB_Connect(g_MdbPath)
        ' The rethrow comes only after the database has been reopened, so a failing test still
        ' leaves a connection for the next one.
        If err IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(err).Throw()
    End Sub

    Private Shared Sub AddUser(id As String, refer As Integer, key As Integer, user As Integer, data As Integer)
        ' The user gets the name 利用者 plus the ID, the password "pw", and the four permissions as
        ' passed. The settings permission is 0 and the creator is user 1.
        InsertQTUSER(New gt_UserAuth With {.USERID = id, .USERNM = "利用者" & id, .USERPASSWORD = "pw", .AUTH_USER = user,
                     .AUTH_REFER = refer, .AUTH_KEY = key, .AUTH_DATA = data, .AUTH_SETCHG = 0, .CRE_USERID = "1"})
    End Sub

    <Fact>
    Public Sub Tabs_follow_permissions_menu_switches_and_exit_saves_the_window()
        Ui.Run(Sub()
                   ' User 7 has the refer and data permissions but not the key or user
                   ' permissions.
                   AddUser("7", 1, 0, 0, 1)
                   Login("7", "pw", Sub(m)
                                  ' For this user only tabs 0, 2 and 5 are visible. Menu entries 1
                                  ' to 6 follow the same pattern through Available.
                                  Assert.Equal({True, False, True, False, False, True}, Enumerable.Range(0, 6).Select(Function(i) m.utbMain.Tabs(i).Visible))
                                  Assert.Equal({True, False, True, False, False, True},
                                               {m.tlsMenuFunc01, m.tlsMenuFunc02, m.tlsMenuFunc03, m.tlsMenuFunc04, m.tlsMenuFunc05, m.tlsMenuFunc06}.Select(Function(i) i.Available))
                                  ' Choosing a menu entry selects its tab and disables that entry,
                                  ' and choosing another entry enables it again.
                                  m.tlsMenuFunc06.PerformClick()
                                  Assert.Equal(5, m.utbMain.SelectedTab.Index)
                                  Assert.False(m.tlsMenuFunc06.Enabled)
                                  m.tlsMenuFunc01.PerformClick()
                                  Assert.Equal(0, m.utbMain.SelectedTab.Index)
                                  Assert.True(m.tlsMenuFunc06.Enabled)

                                  ' exit asks first: No keeps the window (button and window close alike)
                                  m.Bounds = New Rectangle(110, 70, 900, 640)
                                  ' Both the exit button and closing the window ask the same
                                  ' question, and No keeps the window each time. The third Yes is
                                  ' what ends it.
                                  Ui.Answer("No")
                                  m.btnEnd.PerformClick()
                                  Ui.Answer("No")
                                  m.Close()
                                  Assert.False(m.IsDisposed)
                                  Assert.True(m.Visible)
                                  Ui.Answer("Yes")
                                  m.btnEnd.PerformClick()
                                  Assert.Equal({"プログラムを終了しますか？", "プログラムを終了しますか？", "プログラムを終了しますか？"}, Ui.Shown)
                              End Sub)
                   ' The saved keys come from the bounds above: TOP 70, LEFT 110, WIDTH 900,
                   ' HEIGHT 640. WINDOWSTATE 0 is FormWindowState.Normal.
                   Assert.Equal({"70", "110", "900", "640", "0"}, {"TOP", "LEFT", "WIDTH", "HEIGHT", "WINDOWSTATE"}.Select(Function(k) IniFileGet(k)))

                   ' the next window opens where the last one was left; the administrator sees every tab but the settings
                   Login("1", "1", Sub(m)
                                  Assert.Equal(New Rectangle(110, 70, 900, 640), m.Bounds)
                                  ' The administrator sees every tab except index 1.
                                  Assert.Equal({True, False, True, True, True, True}, Enumerable.Range(0, 6).Select(Function(i) m.utbMain.Tabs(i).Visible))
                              End Sub)
               End Sub)
    End Sub

    <Fact>
    Public Sub Window_place_rules_first_start_off_screen_and_minimized()
        Ui.Run(Sub()
                   Dim scr = Screen.PrimaryScreen.Bounds
                   ' With the fresh INI the window takes 90% of the primary screen in each
                   ' direction; for example, 1920x1080 gives 1728x972.
                   Login("1", "1", Sub(m) Assert.Equal(New Size(CInt(scr.Width * 0.9), CInt(scr.Height * 0.9)), m.Size))
                   ' On a 1920x1080 screen, a top of 900 plus a height of 400 reaches 1300, below
                   ' the screen. The expected window therefore keeps the saved size but is centred
                   ' at ((1920-600)\2, (1080-400)\2) = (660, 340).
                   IniFileWrite("TOP", "900")
                   IniFileWrite("LEFT", "5")
                   IniFileWrite("WIDTH", "600")
                   IniFileWrite("HEIGHT", "400")
                   Login("1", "1", Sub(m) Assert.Equal(New Rectangle((scr.Width - 600) \ 2, (scr.Height - 400) \ 2, 600, 400), m.Bounds))
                   ' saved minimized: back at the first-start size
                   IniFileWrite("WINDOWSTATE", "1")
                   Login("1", "1", Sub(m) Assert.Equal(New Size(CInt(scr.Width * 0.9), CInt(scr.Height * 0.9)), m.Size))
               End Sub)
    End Sub

    <Fact>
    Public Sub Manual_menu_opens_the_manual_beside_the_program()
        ' A logging xdg-open, first on the PATH, stands in for the desktop's opener.
        Dim bin = TestFiles.Scratch()
        Dim log = bin & "opened"
        Dim manual = Ui.Dir & "doc/管理用ソフト操作マニュアル.pdf"
        ' The manual's bytes are kept so the Finally block can restore the file after the test
        ' deletes it.
        Dim keep = File.ReadAllBytes(manual)
        Dim path = Environment.GetEnvironmentVariable("PATH")
        ' The script writes its first argument to the log with echo, which adds the newline the
        ' later assertion expects.
        File.WriteAllText(bin & "xdg-open", "#!/bin/sh" & vbLf & "echo ""$1"" > '" & log & "'" & vbLf)
        Process.Start(New ProcessStartInfo("chmod", "+x """ & bin & "xdg-open""") With {.UseShellExecute = False}).WaitForExit()
        ' PATH entries are separated by ":", so the scratch folder's trailing slash is trimmed
        ' before it is put first.
        Environment.SetEnvironmentVariable("PATH", bin.TrimEnd("/"c) & ":" & path)
        Try
            Ui.LoggedIn(Sub(m)
                            m.tlsMenuManual.PerformClick()
                            ' The opener runs as a separate process, so the loop waits up to 50
                            ' rounds of 20 ms for the log to contain text.
                            For i = 1 To 50
                                If File.Exists(log) AndAlso File.ReadAllText(log) <> "" Then Exit For
                                Ui.Pump(20)
                            Next
                            Assert.Equal(manual & vbLf, File.ReadAllText(log))
                            Assert.Empty(Ui.Shown)
                            ' without it the user is told what is missing
                            File.Delete(manual)
                            m.tlsMenuManual.PerformClick()
                            Assert.Equal({"インストールガイドの表示にはAcrobatReaderが必要です。"}, Ui.Shown)
                        End Sub)
        Finally
            ' PATH and the manual are restored even when an assertion fails.
            Environment.SetEnvironmentVariable("PATH", path)
            File.WriteAllBytes(manual, keep)
        End Try
    End Sub
End Class
