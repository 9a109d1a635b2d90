' The history tab (search and clear, .rireki save and load, .xls/.csv export, print).
Public Class HistoryTests

    ''' <summary>
    ''' The lock name is fixed at 正面. Every insert must succeed or the test fails at once.
    ''' </summary>
    Private Shared Sub AddRecord(dlId As String, recDate As String, eventNo As String, keyId As String, userNm As String)
        Assert.True(InsertQTEVENTRECORD(dlId, "1", New gt_Rireki With {.REC_DATE = recDate, .EVENT_NO = eventNo, .KEY_ID = keyId, .USERNM = userNm, .DL_NM = "正面"}))
    End Sub

    ''' <summary>Two records today and one yesterday on the initial lock 0000, one today on lock 7; the tab
    ''' shows today's with the search button.</summary>
    Private Shared Sub ShowToday(m As frmMain)
        ' The trailing space lets a time be appended directly.
        Dim today = Now.ToString("yyyy/MM/dd ")
        AddRecord("0", today & "08:00:00", "146", "0123456789ABCDEF", "山田 [カードキー]")
        ' A record with no key leaves both the key and name columns blank in the list.
        AddRecord("0", today & "18:30:00", "147", Nothing, "")
        ' Yesterday's record falls outside the default search, so the first search shows 3 of the
        ' 4 records.
        AddRecord("0", Now.AddDays(-1).ToString("yyyy/MM/dd ") & "09:00:00", "145", "FEDCBA9876543210", "鈴木 [タグキー]")
        AddRecord("7", today & "12:00:00", "146", "0123456789ABCDEF", "山田 [カードキー]")
        ' Opens the history tab, then runs the search with the default conditions.
        m.tlsMenuFunc03.PerformClick()
        m.btnRefExec.PerformClick()
    End Sub

    ''' <summary>
    ''' Joins the nine list columns 0 to 8 with commas; column 8 is the event number.
    ''' </summary>
    Private Shared Function Row(m As frmMain, r As Integer) As String
        Return String.Join(",", Enumerable.Range(0, 9).Select(Function(c) m.spdRefer.ActiveSheet.Cells(r, c).Text))
    End Function

    ''' <summary>
    ''' Clears the shown messages first, so callers can use Single() on what this one search
    ''' reports.
    ''' </summary>
    Private Shared Function Search(m As frmMain) As Integer
        Ui.Shown.Clear()
        m.btnRefExec.PerformClick()
        Return m.spdRefer.ActiveSheet.RowCount
    End Function

    <Fact>
    Public Sub Search_by_date_time_lock_name_key_and_event()
        Ui.LoggedIn(Sub(m)
                        ShowToday(m)
                        ' The three hits are both of today's lock-0000 records and lock 7's
                        ' record; yesterday's is left out.
                        Assert.Equal("3件のデータがありました。表示されているデータを確認してください。", Ui.Shown.Last())
                        Dim d = Now.ToString("yyyy年MM月dd日")
                        ' The date is shown as 年月日 and the lock ID is padded to four digits.
                        Assert.Equal(d & ",08:00:00,未登録,0123456789ABCDEF,山田 [カードキー],0000,正面,ユーザーカード開錠,146", Row(m, 0))
                        Assert.Equal(d & ",18:30:00,,,,0000,正面,施錠,147", Row(m, 2))
                        ' A start time of 10:00 drops the 08:00 record, leaving 12:00 and 18:30.
                        m.datCondTime1.Text = "10:00:00"
                        Assert.Equal(2, Search(m))
                        ' With no date or time bounds, yesterday's record is found as well.
                        m.datCondTime1.Text = "" : m.datCondTime2.Text = "" : m.datCondDate1.Text = ""
                        Assert.Equal(4, Search(m))
                        ' List entry 1 is lock 0000, which drops lock 7's record.
                        m.cmbCondDLId.SelectedIndex = 1     ' 0000[初期ドアロック]
                        Assert.Equal(3, Search(m))
                        m.txtNameRirekiJkn.Text = "鈴木"
                        ' 鈴木 is matched as part of a name, giving yesterday's record only.
                        Assert.Equal(1, Search(m))
                        Assert.Equal("FEDCBA9876543210", m.spdRefer.ActiveSheet.Cells(0, 3).Text)
                        m.txtNameRirekiJkn.Text = ""
                        ' 89ABC is found inside 0123456789ABCDEF. That key is used on lock 0000
                        ' and on lock 7, but the lock 0000 condition still holds, so one record is
                        ' found.
                        m.txtIdmRirekiJkn.Text = "89ABC"
                        Assert.Equal(1, Search(m))
                        m.txtIdmRirekiJkn.Text = ""
                        ' the lock records PIN opening as 145 and manager-card opening as 144: the list swaps them
                        m.cmbCondEvent.SelectedItem = m.cmbCondEvent.Items.Cast(Of gs_Item).First(Function(i) i.Key = "144")
                        ' The lock 0000 condition is still set, and the one hit is yesterday's
                        ' record stored as 145.
                        Assert.Equal(1, Search(m))
                        ' The record keeps its stored number 145, while its name column shows the
                        ' text of the selected 144 entry.
                        Assert.Equal("145", m.spdRefer.ActiveSheet.Cells(0, 8).Text)
                        Assert.Equal(m.cmbCondEvent.SelectedItem.ToString(), m.spdRefer.ActiveSheet.Cells(0, 7).Text)
                    End Sub)
    End Sub

    <Fact>
    Public Sub Search_refuses_reversed_ranges_and_quotes_and_clear_asks_first()
        Ui.LoggedIn(Sub(m)
                        ShowToday(m)
                        ' The start date is after today's end date. The message is shown and the
                        ' list keeps its 3 earlier rows.
                        m.datCondDate1.Value = Now.AddDays(1)
                        Assert.Equal(3, Search(m))
                        Assert.Equal("検索終了日付には検索開始日付より未来の値を入力してください。", Ui.Shown.Single())
                        m.datCondDate1.Value = Now
                        m.datCondTime1.Text = "12:00:00" : m.datCondTime2.Text = "11:00:00"
                        Search(m)
                        Assert.Equal("検索終了時刻には検索開始時刻より未来の値を入力してください。", Ui.Shown.Single())
                        m.datCondTime1.Text = "00:00:00" : m.datCondTime2.Text = "23:59:59"
                        ' An apostrophe in the name is refused before any search runs.
                        m.txtNameRirekiJkn.Text = "O'Neil"
                        Search(m)
                        Assert.Equal("氏名に「'」は使用できません。", Ui.Shown.Single())
                        m.txtNameRirekiJkn.Text = ""
                        m.txtIdmRirekiJkn.Text = "'"
                        Search(m)
                        Assert.Equal("カギ情報に「'」は使用できません。", Ui.Shown.Single())
                        ' No stored key contains 0000, so the search finds nothing and says so.
                        m.txtIdmRirekiJkn.Text = "0000"
                        Assert.Equal(0, Search(m))
                        Assert.Equal("検索条件に該当するデータがありません。", Ui.Shown.Single())
                        m.txtIdmRirekiJkn.Text = ""
                        ' Restores the three rows so the clear button has something to clear.
                        Search(m)
                        Ui.Answer("No")
                        ' Answering No leaves every row in place.
                        m.btnRefClear.PerformClick()
                        Assert.Equal(3, m.spdRefer.ActiveSheet.RowCount)
                        Ui.Answer("Yes")
                        m.btnRefClear.PerformClick()
                        Assert.Equal(0, m.spdRefer.ActiveSheet.RowCount)
                        Ui.Shown.Clear()
                        ' An empty list is not cleared; a message is shown instead of a question.
                        m.btnRefClear.PerformClick()
                        Assert.Equal("クリアするデータがありません。", Ui.Shown.Single())
                    End Sub)
    End Sub

    <Fact>
    Public Sub Rireki_file_is_saved_encrypted_and_loaded_back_into_the_database()
        ' A new folder for each run, so files from earlier runs cannot be read back by mistake.
        Dim dir = TestFiles.Scratch()
        Ui.LoggedIn(Sub(m)
                        ShowToday(m)
                        ' The three rows as shown before saving, to compare after loading.
                        Dim shown = Enumerable.Range(0, 3).Select(Function(r) Row(m, r)).ToList()
                        ' The queued path answers the next file dialog.
                        Ui.FileAnswer(dir & "h.rireki")
                        m.btnRefRireki.PerformClick()
                        Assert.Equal("履歴ファイルの出力が完了しました。", Ui.Shown.Last())
                        ' After saving, the event-number column is hidden.
                        Assert.False(m.spdRefer.ActiveSheet.Columns(8).Visible)
                        ' An uncompressed xls starts with the compound-file signature byte D0, so
                        ' a differing first byte shows the file is stored in another form.
                        Assert.NotEqual(&HD0, File.ReadAllBytes(dir & "h.rireki")(0))     ' not a plain workbook
                        ' Empties the history table, so anything shown afterwards must come from
                        ' the file.
                        ExecuteSql("DELETE FROM QTEVENTRECORD")
                        Ui.FileAnswer(dir & "h.rireki")
                        m.btnInpFile.PerformClick()
                        Assert.Equal("履歴ファイルの取込みが完了しました。", Ui.Shown.Last())
                        Assert.Equal(shown, Enumerable.Range(0, m.spdRefer.ActiveSheet.RowCount).Select(Function(r) Row(m, r)).ToList())
                        ' A fresh search finds the same three rows, so loading wrote them to the
                        ' database and not only to the list.
                        Assert.Equal(3, Search(m))
                        Assert.Equal(shown, Enumerable.Range(0, 3).Select(Function(r) Row(m, r)).ToList())
                        ' a second load adds nothing already stored
                        Ui.FileAnswer(dir & "h.rireki")
                        m.btnInpFile.PerformClick()
                        ' The count stays 3, so records already stored are skipped.
                        Assert.Equal(3, CInt(ExecuteSql("SELECT COUNT(*) FROM QTEVENTRECORD").Rows(0)(0)))
                        ' A file that is not a saved history file is refused with one message.
                        File.WriteAllText(dir & "bad.rireki", "plain text")
                        Ui.Shown.Clear()
                        Ui.FileAnswer(dir & "bad.rireki")
                        m.btnInpFile.PerformClick()
                        Assert.Equal("不正なファイルが指定されました。正しいファイルを指定してください。", Ui.Shown.Single())
                    End Sub)
    End Sub

    <Fact>
    Public Sub History_exports_as_xls_and_csv_only()
        Dim dir = TestFiles.Scratch()
        Ui.LoggedIn(Sub(m)
                        m.tlsMenuFunc03.PerformClick()
                        ' With an empty list nothing is written and a message is shown.
                        m.btnRefExcel.PerformClick()
                        Assert.Equal("出力するデータがありません。", Ui.Shown.Last())
                        ShowToday(m)
                        ' The upper-case .CSV is accepted, so the extension check ignores case.
                        Ui.FileAnswer(dir & "h.CSV")
                        m.btnRefExcel.PerformClick()
                        Assert.Equal("ファイル出力が完了しました。", Ui.Shown.Last())
                        Dim d = Now.ToString("yyyy年MM月dd日")
                        ' The CSV is Shift_JIS with CR line ends and seven columns. Splitting into
                        ' at most three pieces keeps the header and the first record whole.
                        Assert.Equal("日付,時刻,カギ情報,氏名,ドアロックID,ドアロック名称,イベント" & vbCr &
                                     d & ",08:00:00,0123456789ABCDEF,山田 [カードキー],0000,正面,ユーザーカード開錠" & vbCr,
                                     File.ReadAllText(dir & "h.CSV", Text.Encoding.GetEncoding("Shift_JIS")).Split({vbCr}, 3, StringSplitOptions.None).Take(2).Aggregate("", Function(a, l) a & l & vbCr))
                        Ui.FileAnswer(dir & "h.xls")
                        m.btnRefExcel.PerformClick()
                        Assert.Equal("ファイル出力が完了しました。", Ui.Shown.Last())
                        ' Reads the xls back with Spread to check its cells.
                        Dim x As New FarPoint.Win.Spread.SheetView()
                        x.OpenExcel(dir & "h.xls", "Sheet1")
                        Assert.Equal(3, x.RowCount)
                        ' Unlike the CSV, the xls keeps the first eight list columns, so each row
                        ' equals the shown row minus its last field.
                        Assert.Equal(8, x.ColumnCount)       ' the hidden event number is left out
                        Assert.Equal(Row(m, 0).Substring(0, Row(m, 0).LastIndexOf(","c)), String.Join(",", Enumerable.Range(0, 8).Select(Function(c) x.Cells(0, c).Text)))
                        ' Any other extension is refused, and no file is written.
                        Ui.FileAnswer(dir & "h.txt")
                        m.btnRefExcel.PerformClick()
                        Assert.Equal("出力するファイルの拡張子は「.xls」または「.csv」を入力してください。", Ui.Shown.Last())
                        Assert.False(File.Exists(dir & "h.txt"))
                    End Sub)
    End Sub

    <Fact>
    Public Sub History_list_prints()
        Ui.LoggedIn(Sub(m)
                        ShowToday(m)
                        ' Drives the dialogs and returns the printed text. The checks cover the
                        ' title, the page count, a key, and the 施錠 event from the 18:30 record.
                        Dim text = TestFiles.Print(m.btnPrint)
                        Assert.Contains("履歴一覧", text)
                        Assert.Contains("1／1", text)
                        Assert.Contains("0123456789ABCDEF", text)
                        Assert.Contains("施錠", text)
                    End Sub)
    End Sub
End Class

''' <summary>Files for the file and print tests: a scratch folder, and a print through the dialogs.</summary>
Friend Module TestFiles
    ''' <summary>A new empty folder (path ends in "/").</summary>
    Function Scratch() As String
        ' The "N" format gives 32 hex digits with no dashes. The trailing slash lets callers
        ' append file names directly.
        Dim d = Path.Combine(Path.GetTempPath(), "testfiles-" & Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>Clicks a print button, says Yes, OK in the print dialog and Print in the preview, and returns
    ''' the text of the PDF that the PDF printer writes (its header holds the print time). Only the preview's
    ''' Print sends a job.</summary>
    Function Print(button As Button) As String
        ' The PDF printer writes into ~/PDF. Files already there are set aside, so only a new
        ' print is read.
        Dim outDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim before = If(Directory.Exists(outDir), Directory.GetFiles(outDir), {})
        ' Counts print jobs, one per output line, including finished ones, so each new job adds
        ' one.
        Dim jobs = Function() Output("lpstat", "-W all -o").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length
        ' atPreview stays -1 unless the preview opens.
        Dim queued = jobs(), atPreview = -1
        ' Answers Yes to the confirmation asked before the print dialog.
        Ui.Answer("Yes")
        ' The first form must be owned by the PrintDialog; its accept button is OK.
        Ui.OnForm(Of Form)(Sub(f)
                               Assert.IsType(Of PrintDialog)(Ui.Owner(f))
                               CType(f.AcceptButton, Button).PerformClick()
                           End Sub)
        ' The job count is taken as the preview opens. Button 0 of the toolbar is clicked through
        ' reflection because OnButtonClick is not public.
        Ui.OnForm(Of PrintPreviewDialog)(Sub(f)
                                             atPreview = jobs()
                                             Dim bar = f.Controls.OfType(Of ToolBar)().First()
                                             bar.GetType().GetMethod("OnButtonClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                                                 Invoke(bar, {New ToolBarButtonClickEventArgs(bar.Buttons(0))})
                                             f.Close()
                                         End Sub)
        ' Takes the minute before and after the click, so a header printed across a minute
        ' boundary still matches.
        Dim stamps = {Now.ToString("yyyy/MM/dd HH:mm"), ""}
        button.PerformClick()
        stamps(1) = Now.ToString("yyyy/MM/dd HH:mm")
        ' Polls every half second for up to 30 seconds for a new PDF holding either time stamp.
        Dim until = Now.AddSeconds(30)
        Do While Now < until
            Threading.Thread.Sleep(500)
            For Each f In If(Directory.Exists(outDir), Directory.GetFiles(outDir), {}).Except(before)
                Dim text = Output("pdftotext", "-layout """ & f & """ -")
                ' A count unchanged at the preview and one higher at the end shows that only the
                ' preview's Print sent a job.
                If stamps.Any(Function(t) text.Contains(t)) Then Assert.Equal({queued, queued + 1}, {atPreview, jobs()}) : Return text
            Next
        Loop
        ' An empty result makes the callers' Contains checks fail.
        Return ""
    End Function

    ''' <summary>What a command writes to its standard output.</summary>
    Private Function Output(file As String, args As String) As String
        ' Standard output is read to the end before waiting, so a full pipe cannot stall the
        ' command.
        Using p = Process.Start(New ProcessStartInfo(file, args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim text = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return text
        End Using
    End Function
End Module
