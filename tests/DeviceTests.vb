' The door lock (stubs/DoorLock on /dev/ttyUSB0) and the USB card reader, driven through frmMain's and
' frmUserEdit's own buttons. Run with tests/run.sh, which starts both. The lock keeps its state for the whole
' run, so each test starts from what it sets itself.
Public Class DeviceTests

    ''' <summary>devices.sh touch ID (a card held to the lock) or card ID|off (the USB reader).</summary>
    Private Shared Sub Dev(ParamArray args As String())
        Process.Start(New ProcessStartInfo("bash", Ui.Dir & "../../../stubs/devices.sh " & String.Join(" ", args)) With {.UseShellExecute = False}).WaitForExit()
    End Sub

    Private Shared Sub Click(b As Button, ParamArray answers As String())
        Ui.Answer(answers)
        b.PerformClick()
    End Sub

    ''' <summary>Waits up to 5 s for a card to reach the key editor's key box, then checks that it did.</summary>
    Private Shared Sub KeyBoxShows(f As frmUserEdit, id As String)
        Dim until = Now.AddSeconds(5)
        Do While f.txtIDm.Text <> id AndAlso Now < until
            Ui.Pump(50)
        Loop
        Assert.Equal(id, f.txtIDm.Text)
    End Sub

    Private Shared Function Rows(s As FarPoint.Win.Spread.SheetView, ParamArray cols As Integer()) As List(Of String)
        Return Enumerable.Range(0, s.RowCount).Select(Function(r) String.Join("|", cols.Select(Function(c) s.Cells(r, c).Text))).ToList()
    End Function

    <Fact>
    Public Sub Connect_shows_the_lock_a_new_ID_is_added_to_the_list_and_disconnect_records_the_time()
        ' A new ID (high and low byte both used) is written to the lock under a new name.
        Ui.LoggedIn(Sub(m)
                        m.btnConn.PerformClick()
                        m.utbMain.SelectedTab = m.utbMain.Tabs(1)
                        m.utbUpdate.SelectedTab = m.utbUpdate.Tabs(5)
                        Click(m.btnInitial, "Yes")                      ' user mode, passwords 5678 / 1234
                        m.utbUpdate.SelectedTab = m.utbUpdate.Tabs(0)
                        m.numNewDLId.Text = "0"                         ' typing an ID in the list shows its name
                        Assert.Equal("初期ドアロック", m.txtNewDLName.Text)
                        m.numNewDLId.Text = "300"
                        Assert.Equal("", m.txtNewDLName.Text)
                        m.txtNewDLName.Text = "Door300"
                        Click(m.btnIdUpdate, "Yes")
                        Assert.Equal("0300", m.txtInfo01.Text)
                        Assert.Equal("［0300：Door300］", m.lblDoorlock_2.Text)
                        m.numNewDLId.Text = "301"                       ' spinning down to it shows its name too
                        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(m.numNewDLId, {New KeyEventArgs(Keys.Down)})
                        Assert.Equal("0300", m.numNewDLId.Text)
                        Assert.Equal("Door300", m.txtNewDLName.Text)
                    End Sub)
        ' Connecting on a fresh database, which knows only lock 0000, then disconnecting.
        Ui.LoggedIn(Sub(m)
                        m.btnConn.PerformClick()
                        Assert.Equal("接続完了。（/dev/ttyUSB0）", Ui.Shown.Last())
                        Assert.Equal({"0300", "1.0", "3.0", "1:ユーザーモード"}, {m.txtInfo01.Text, m.txtInfo02.Text, m.txtInfo03.Text, m.txtInfo05.Text})
                        Assert.Equal({"5678", "1234", "1:ユーザーモード"}, {m.txtMPwd.Text, m.txtUPwd.Text, m.txtMode.Text})
                        Assert.InRange(CDate(m.txtInfo04.Text), Now.AddSeconds(-30), Now.AddSeconds(30))
                        Assert.Equal({"×|0000|初期ドアロック", "○|0300|"}, Rows(m.spdDLList.ActiveSheet, 0, 1, 2))
                        Assert.Contains(GetQTDL().Rows.Cast(Of DataRow), Function(r) CInt(r("DL_ID")) = 300)
                        Dim shown = CDate(m.txtInfo04.Text)
                        Ui.Pump(1300)                                   ' the lock's clock ticks on screen
                        Assert.True(CDate(m.txtInfo04.Text) > shown)
                        Assert.Equal(m.txtInfo04.Text, m.txtCurDate.Text)
                        m.btnDisconn.PerformClick()
                        Assert.Equal("切断完了。", Ui.Shown.Last())
                        Assert.True(m.btnConn.Enabled)
                        Assert.Equal("0300", m.spdDLList.ActiveSheet.Cells(1, 1).Text)
                        Assert.InRange(CDate(m.spdDLList.ActiveSheet.Cells(1, 3).Text), Now.AddSeconds(-30), Now)
                    End Sub)
    End Sub

    <Fact>
    Public Sub Each_setting_reaches_the_lock_reads_back_and_shows_in_the_history()
        Ui.LoggedIn(Sub(m)
                        m.btnConn.PerformClick()
                        m.utbMain.SelectedTab = m.utbMain.Tabs(1)
                        ' Master mode with its master password (digit 0 is coded 10 on the line).
                        m.utbUpdate.SelectedTab = m.utbUpdate.Tabs(4)
                        m.cmbNewMode.SelectedIndex = 1
                        m.txtNewMPwd2.Text = "1020"
                        Click(m.btnModeUpdate, "Yes")
                        Assert.Equal({"2:マスターモード", "1020", "1020"}, {m.txtMode.Text, m.txtMPwd.Text, m.txtMPwd2.Text})
                        Assert.Equal("2", GetMode(m.SerialPort))
                        Assert.True(m.utbUpdate.Tabs(2).Visible)
                        ' The master and the user password.
                        m.utbUpdate.SelectedTab = m.utbUpdate.Tabs(2)
                        m.txtNewMPwd.Text = "908070"
                        Click(m.btnMpwdUpdate, "Yes")
                        m.utbUpdate.SelectedTab = m.utbUpdate.Tabs(3)
                        m.txtNewUPwd.Text = "4050"
                        Click(m.btnUpwdUpdate, "Yes")
                        Assert.Equal({"908070", "4050"}, {GetMastPass(m.SerialPort), GetUserPass(m.SerialPort)})
                        Assert.Equal({"908070", "4050"}, {m.txtMPwd.Text, m.txtUPwd.Text})
                        ' The clock: by hand, then from the PC clock, which the box follows while ticked.
                        m.utbUpdate.SelectedTab = m.utbUpdate.Tabs(1)
                        m.datNewDate.Text = "2030/01/02 03:04:05"
                        Click(m.btnDateUpdate, "Yes")
                        Assert.InRange(CDate(GetDate(m.SerialPort)), #1/2/2030 3:04:05 AM#, #1/2/2030 3:04:09 AM#)
                        m.chkPCTime.Checked = True
                        Dim first = CDate(m.datNewDate.Text)
                        Ui.Pump(1300)
                        Assert.True(CDate(m.datNewDate.Text) > first)
                        Click(m.btnDateUpdate, "Yes")
                        m.chkPCTime.Checked = False
                        Assert.InRange(CDate(GetDate(m.SerialPort)), Now.AddSeconds(-5), Now.AddSeconds(5))
                        ' Back to a new lock's settings.
                        m.utbUpdate.SelectedTab = m.utbUpdate.Tabs(5)
                        Click(m.btnInitial, "Yes")
                        Assert.Equal({"1:ユーザーモード", "5678", "1234"}, {m.txtMode.Text, m.txtMPwd.Text, m.txtUPwd.Text})
                        Assert.False(m.utbUpdate.Tabs(2).Visible)
                        Assert.Equal({"1", "5678", "1234"}, {GetMode(m.SerialPort), GetMastPass(m.SerialPort), GetUserPass(m.SerialPort)})
                        ' A5 + mode and A6 + table become their own event numbers.
                        m.utbMain.SelectedTab = m.utbMain.Tabs(2)
                        m.btnRefDL.PerformClick()
                        Assert.Equal({"ドアロック初期化|163", "マスターモードに変更|169", "管理者パスワード変更|171", "管理者パスワード変更|171",
                                      "使用者パスワード変更|166", "時刻設定|161", "時刻設定|161", "ドアロック初期化|163"},
                                     Rows(m.spdRefer.ActiveSheet, 7, 8).Skip(m.spdRefer.ActiveSheet.RowCount - 8))
                        Assert.Contains("2030年01月02日", Rows(m.spdRefer.ActiveSheet, 0))
                        Assert.Equal(m.spdRefer.ActiveSheet.RowCount, GetRirekiInfo("").Rows.Count)
                    End Sub)
    End Sub

    <Fact>
    Public Sub Cards_fill_the_key_box_keys_go_to_the_lock_come_back_and_open_it_in_the_history()
        Const A = "0000000000000001", B = "00000000000000A2", C = "0123456789ABCDEF", D = "0000000000000999"
        ' the event names are fixed by Main at start
        Ui.LoggedIn(Sub(m)
                        UpdateQTEVENT()
                        For Each k In {New gt_RegistKey With {.KEY_ID = A, .CTRL_NO = "5", .RANK = "4", .USERNM = "U0"},
                                       New gt_RegistKey With {.KEY_ID = B, .CTRL_NO = "6", .RANK = "2", .USERNM = "U1"}}
                            k.KEY_IDKBN = "1" : k.USERSEX = "1" : k.CRE_USERID = "1" : k.EMP_CD = "" : k.REMARKS = "" : k.IMG_FILEPATH = ""
                            InsertQTREGISTERKEY(k)
                        Next
                        m.btnConn.PerformClick()
                        m.utbMain.SelectedTab = m.utbMain.Tabs(3)
                        ' The USB reader, then a card touched on the connected lock, fill the key box.
                        Dim err As Exception = Nothing
                        Ui.OnForm(Of frmUserEdit)(Sub(f)
                                                      Try
                                                          Dev("card", "00112233445566FF")
                                                          f.btnRead.PerformClick()
                                                          Dev("card", "off")
                                                          Assert.Equal("00112233445566FF", f.txtIDm.Text)
                                                          ' a card frame that comes in two pieces is read once it is whole
                                                          Dim frame = Packet(CByte(Asc("F")), 0, 0, 0, 0, 0, 0, &H12, &H34)
                                                          Using line As New FileStream(If(Environment.GetEnvironmentVariable("DOORLOCK_DIR"), "/tmp/doorlock") & "/pty", FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
                                                              line.Write(frame, 0, 5)
                                                              line.Flush()
                                                              Ui.Pump(200)
                                                              line.Write(frame, 5, 8)
                                                          End Using
                                                          KeyBoxShows(f, "0000000000001234")
                                                          Dev("touch", C)
                                                          KeyBoxShows(f, C)
                                                          f.txtName.Text = "Hanako"
                                                          f.cmbRank.SelectedIndex = 1
                                                          f.txtCtrlNo.Text = "7"
                                                          Click(f.btnPro_1, "Yes")
                                                      Catch ex As Exception
                                                          err = ex
                                                          f.Close()
                                                      End Try
                                                  End Sub)
                        m.btnDBUpd.PerformClick()
                        If err IsNot Nothing Then Throw err
                        For r = 0 To m.spdDb.ActiveSheet.RowCount - 1
                            m.spdDb.ActiveSheet.Cells(r, 0).Value = True
                        Next
                        Click(m.btnListUp, "Yes")
                        ' The checked keys of the edit list go to the lock.
                        For r = 0 To m.spdEditList.ActiveSheet.RowCount - 1
                            m.spdEditList.ActiveSheet.Cells(r, 0).Value = True
                        Next
                        Click(m.btnDBSend, "Yes")
                        Assert.Equal("ドアロックへの登録が完了しました。", Ui.Shown.Last())
                        ' The lock's table replaces the edit list: kind (0 user, 1 M card), number, key.
                        m.spdEditList.ActiveSheet.RowCount = 0          ' so that only what the download loads shows
                        Click(m.btnDlDL, "Yes")
                        Dim s = m.spdEditList.ActiveSheet
                        Assert.Equal({"0|5|" & A, "1|6|" & B, "1|7|" & C},
                                     Enumerable.Range(0, s.RowCount).Select(Function(r) s.Cells(r, 2).Value & "|" & s.Cells(r, 3).Text & "|" & s.Cells(r, 4).Text).OrderBy(Function(x) x))
                        ' Cards used on the lock while the PC is away show in the history read later.
                        m.btnDisconn.PerformClick()
                        Dev("touch", C)
                        Dev("touch", A)
                        Dev("touch", D)
                        Threading.Thread.Sleep(500)
                        m.btnConn.PerformClick()
                        m.utbMain.SelectedTab = m.utbMain.Tabs(2)
                        m.btnRefDL.PerformClick()
                        Dim hist = Rows(m.spdRefer.ActiveSheet, 3, 2, 4, 7, 8)
                        Assert.Equal({A & "|5|U0 [カードキー]|ユーザーカード開錠|146", B & "|6|U1 [カードキー]|マネージャーカード登録|154",
                                      C & "|7|Hanako [その他]|マネージャーカード開錠|145"},
                                     hist.Where(Function(h) h.EndsWith("|146") OrElse h.EndsWith("|145") OrElse h.StartsWith(B)).OrderBy(Function(h) h))
                        Assert.DoesNotContain("", Rows(m.spdRefer.ActiveSheet, 7))     ' every event has its name
                        Assert.Contains("カード認証エラー|150", Rows(m.spdRefer.ActiveSheet, 7, 8))   ' the unknown card D
                        Assert.Equal("マネージャーカード開錠", GetRirekiInfo("WHERE QTEVENTRECORD.KEY_ID = '" & C & "'").Rows.Cast(Of DataRow).Last()("EVENT_NM"))
                    End Sub)
    End Sub

    ''' <summary>A frame as the lock sends it: 02, length, body, xor of the body, 03.</summary>
    Private Shared Function Packet(ParamArray body As Byte()) As Byte()
        Return {CByte(2), CByte(body.Length)}.Concat(body).Concat({body.Aggregate(CByte(0), Function(x, y) x Xor y), CByte(3)}).ToArray()
    End Function

    ''' <summary>The lock's answer to a command: "A", the command's code, its data.</summary>
    Private Shared Function Reply(code As Char, ParamArray data As Byte()) As Byte()
        Return Packet({CByte(Asc("A")), CByte(Asc(code))}.Concat(data).ToArray())
    End Function

    ''' <summary>Plays a lock on a line of its own (a second socat pair): each command the program sends is
    ''' answered with the next of replies, as given (cut short or Nothing for none); past them it is silent.</summary>
    Private Shared Sub OnFakeLock(replies As Byte()(), act As Action(Of IO.Ports.SerialPort))
        Dim dir = Path.Combine(Path.GetTempPath(), "il-fakelock")
        Directory.CreateDirectory(dir)
        File.Delete(dir & "/a") : File.Delete(dir & "/b")
        Dim socat = Process.Start(New ProcessStartInfo("socat", "-d -d pty,raw,echo=0,link=" & dir & "/a pty,raw,echo=0,link=" & dir & "/b") With {.UseShellExecute = False, .RedirectStandardError = True})
        Try
            Do Until socat.StandardError.ReadLine().Contains("starting data transfer loop")  ' both ends are set up
            Loop
            ' Mono's FileStream sends read bytes back when one stream reads and writes, so there are two.
            Using port As New IO.Ports.SerialPort(dir & "/a", 115200), far As New FileStream(dir & "/b", FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1),
                  back As New FileStream(dir & "/b", FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
                Dim lock As New Threading.Thread(Sub()
                                                     Dim cmd(4) As Byte
                                                     Try
                                                         For Each r In replies
                                                             Dim n = 0
                                                             Do While n < 5
                                                                 n += far.Read(cmd, n, 5 - n)
                                                             Loop
                                                             If r Is Nothing Then Continue For
                                                             back.Write(r, 0, r.Length)
                                                             back.Flush()
                                                         Next
                                                     Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException
                                                     End Try
                                                 End Sub) With {.IsBackground = True}
                lock.Start()
                port.Open()
                act(port)
            End Using
        Finally
            socat.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub Replies_cut_short_or_missing_are_reported_without_ending_or_hanging_the_program()
        Dim clock = Reply("E"c, &H26, &H12, &H16, &H10, &H20, &H15, &HA1)
        Ui.LoggedIn(Sub(m)
                        ' A port that cannot be opened is passed over for the next one.
                        Assert.True(ConnectInterLock(m.SerialPort, {"/dev/ttyNOPE", "/dev/ttyUSB0"}))
                        Assert.Equal("接続完了。（/dev/ttyUSB0）", Ui.Shown.Last())
                        CloseInterLock(m.SerialPort)
                        OnFakeLock({Reply("v"c).Take(4).ToArray(), Nothing, Reply("t"c, &H26, &H12).Take(8).ToArray(), Nothing,
                                    Reply("e"c, 0, 2), clock, clock.Take(6).ToArray(),
                                    Reply("e"c, 0, 2), clock},
                                   Sub(port)
                                       ' Version and clock answers too short to read are asked again, then given up.
                                       Assert.Equal({"", ""}, {GetVer(port), GetDate(port)})
                                       ' A history record cut short, and a lock that falls silent part way, keep the
                                       ' records that came whole and say the read failed.
                                       For Each cut In {1, 2}
                                           Ui.Shown.Clear()
                                           GetRireki(port)
                                           Assert.Equal({"2026/12/16 10:20:15"}, g_Rireki.Select(Function(r) r.REC_DATE))
                                           Assert.StartsWith(If(cut = 1, "Index", "ドアロックとの通信に失敗しました。"), Ui.Shown.Single())
                                       Next
                                   End Sub)
                    End Sub)
    End Sub

    <Fact>
    Public Sub Lock_ID_and_password_digits_are_coded_as_the_lock_keeps_them()
        ' The ID travels as high and low byte; a password digit 0 travels as 10 and an unused place as 0.
        For Each t In {New String() {"0", "0", "0000"}, New String() {"0", "255", "0255"}, New String() {"1", "0", "0256"}, New String() {"39", "15", "9999"}}
            Assert.Equal(t(2), GetEditDlId({t(0), t(1)}))
            Assert.Equal({t(0), t(1)}, UpdEditDlId(t(2)))
        Next
        Assert.Equal({"10", "7", "0", "", "7"}, {EditPass("0", "1"), EditPass("7", "1"), EditPass("A", "0"), EditPass("0", "0"), EditPass("7", "0")})
    End Sub
End Class
