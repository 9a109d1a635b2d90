' The key database and the edit list saved and loaded as files, exported and printed.
Public Class KeyFileTests

    Private Shared Sub AddKey(keyId As String, name As String, rank As String, ctrlNo As String, remarks As String)
        ' Employee code and remarks are filled in here, so the file round trip also covers those
        ' fields.
        Assert.True(InsertQTREGISTERKEY(New gt_RegistKey With {.KEY_ID = keyId, .KEY_IDKBN = "1", .CTRL_NO = ctrlNo, .RANK = rank, .EMP_CD = "E" & ctrlNo,
                    .USERNM = name, .USERSEX = "1", .REMARKS = remarks, .CRE_USERID = "1", .CRE_DATE = "", .IMG_FILEPATH = ""}))
    End Sub

    ''' <summary>Three keys, two of them in the edit list, shown on the key tab as its init shows them.</summary>
    Private Shared Sub ShowKeys(m As frmMain)
        ' The first key's remarks contain a line break, which must survive saving and loading.
        AddKey("0000000000000001", "佐藤", "4", "3", "一行目" & vbCrLf & "二行目")
        AddKey("0000000000000002", "高橋", "2", "0", "")
        AddKey("0000000000000003", "", "4", "5", "")
        Assert.True(InsertQTDATAEDIT("0000000000000001", "4", "3"))
        ' Key 2 is in the edit list as rank 2 with number 7, while the database holds number 0 for
        ' it. The reload later shows the edit list's 7.
        Assert.True(InsertQTDATAEDIT("0000000000000002", "2", "7"))
        m.tlsMenuFunc04.PerformClick()
        ' Calls frmMain's private initTabs3 by reflection, so both grids show the rows just
        ' inserted.
        GetType(frmMain).GetMethod("initTabs3", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(m, Nothing)
    End Sub

    Private Shared Function Table(sql As String) As String
        ' Rows are joined by "|" and fields by ",", giving one string to compare before and after.
        Return String.Join("|", ExecuteSql(sql).Rows.Cast(Of DataRow).Select(Function(r) String.Join(",", r.ItemArray)))
    End Function

    Private Shared Function Rows(s As FarPoint.Win.Spread.SheetView, cols As Integer()) As String
        Return String.Join("|", Enumerable.Range(0, s.RowCount).Select(Function(r) String.Join(",", cols.Select(Function(c) s.Cells(r, c).Text))))
    End Function

    <Fact>
    Public Sub Key_database_and_edit_list_are_saved_and_loaded_as_encrypted_files()
        Dim dir = TestFiles.Scratch()
        Ui.LoggedIn(Sub(m)
                        ShowKeys(m)
                        ' With nothing checked, each save shows exactly one message and nothing
                        ' else.
                        For Each b In {m.btnExpData, m.btnExpList}
                            Ui.Shown.Clear()
                            b.PerformClick()
                            Assert.Equal("チェックされた行がありません。", Ui.Shown.Single())
                        Next
                        ' Only these eight columns must survive the round trip. Creation and image
                        ' columns are left out of the comparison.
                        Const keys = "SELECT KEY_ID, KEY_IDKBN, CTRL_NO, RANK, EMP_CD, USERNM, USERSEX, REMARKS FROM QTREGISTERKEY ORDER BY KEY_ID"
                        Const edit = "SELECT * FROM QTDATAEDIT ORDER BY KEY_ID"
                        Dim savedKeys = Table(keys), savedEdit = Table(edit)
                        m.chkSpdDbAll.Checked = True
                        m.chkSpdEditListAll.Checked = True
                        Ui.FileAnswer(dir & "k.data")
                        m.btnExpData.PerformClick()
                        Assert.Equal("ファイルの保存が完了しました。", Ui.Shown.Last())
                        Ui.FileAnswer(dir & "e.list")
                        m.btnExpList.PerformClick()
                        Assert.Equal("ファイルの保存が完了しました。", Ui.Shown.Last())
                        ' Both tables are emptied, so the loads below must rebuild every row.
                        ExecuteSql("DELETE FROM QTREGISTERKEY")
                        ExecuteSql("DELETE FROM QTDATAEDIT")
                        Ui.FileAnswer(dir & "k.data")
                        m.btnOpenData.PerformClick()
                        Assert.Equal("ファイルからの表示が完了しました。", Ui.Shown.Last())
                        Ui.FileAnswer(dir & "e.list")
                        m.btnOpenList.PerformClick()
                        Assert.Equal("ファイルからの表示が完了しました。", Ui.Shown.Last())
                        Assert.Equal(savedKeys, Table(keys))
                        Assert.Equal(savedEdit, Table(edit))
                        Assert.Equal(3, m.spdDb.ActiveSheet.RowCount)
                        ' The reloaded edit list shows 高橋 first with number 7 and 佐藤 with 3, names
                        ' carrying the "[カードキー]" suffix.
                        Assert.Equal("高橋 [カードキー],7,0000000000000002|佐藤 [カードキー],3,0000000000000001", Rows(m.spdEditList.ActiveSheet, {1, 3, 4}))
                        File.WriteAllText(dir & "bad.data", "plain text")
                        File.WriteAllText(dir & "bad.list", "plain text")
                        For Each b In {m.btnOpenData, m.btnOpenList}
                            Ui.Shown.Clear()
                            Ui.FileAnswer(dir & If(b Is m.btnOpenData, "bad.data", "bad.list"))
                            b.PerformClick()
                            ' An unreadable file is refused with one message.
                            Assert.Equal("不正なファイルが指定されました。正しいファイルを指定してください。", Ui.Shown.Single())
                        Next
                        ' The refused loads must leave both tables as they were.
                        Assert.Equal(savedKeys, Table(keys))
                        Assert.Equal(savedEdit, Table(edit))
                    End Sub)
    End Sub

    <Fact>
    Public Sub Checked_keys_and_edit_list_export_as_xls_and_csv_only()
        Dim dir = TestFiles.Scratch()
        Dim sjis = Text.Encoding.GetEncoding("Shift_JIS")
        Ui.LoggedIn(Sub(m)
                        ShowKeys(m)
                        For Each b In {m.btnExpDb, m.btnExpEditList}
                            Ui.Shown.Clear()
                            b.PerformClick()
                            Assert.Equal("チェックされた行がありません。", Ui.Shown.Single())
                        Next
                        ' Rows 0 and 2 are key 1 and key 3. Key 3 has no name, so it exports as
                        ' 未登録, and 高橋 in row 1 is left out.
                        m.spdDb.ActiveSheet.Cells(0, 0).Value = True
                        m.spdDb.ActiveSheet.Cells(2, 0).Value = True
                        m.chkSpdEditListAll.Checked = True
                        ' The extension check ignores case ("el.XLS" is accepted). The two .txt
                        ' names are refused and no file is written, as the last assert shows.
                        For Each f In {"db.csv", "db.xls", "el.csv", "el.XLS", "db.txt", "el.txt"}
                            Ui.FileAnswer(dir & f)
                            If f.StartsWith("db") Then m.btnExpDb.PerformClick() Else m.btnExpEditList.PerformClick()
                        Next
                        ' CSV output is Shift_JIS with a header line and each line ended by CR
                        ' only. The database export has just name and key.
                        Assert.Equal("名前,カギ情報" & vbCr & "佐藤 [カードキー],0000000000000001" & vbCr & "未登録,0000000000000003" & vbCr,
                                     File.ReadAllText(dir & "db.csv", sjis))
                        Assert.Equal("名前,区分,管理番号,カギ情報" & vbCr & "高橋 [カードキー],Ｍカード,7,0000000000000002" & vbCr &
                                     "佐藤 [カードキー],ユーザーカード,3,0000000000000001" & vbCr, File.ReadAllText(dir & "el.csv", sjis))
                        Dim x As New FarPoint.Win.Spread.SheetView()
                        x.OpenExcel(dir & "db.xls", "Sheet1")
                        Assert.Equal("佐藤 [カードキー],0000000000000001|未登録,0000000000000003", Rows(x, {0, 1}))
                        Assert.Equal(2, x.ColumnCount)
                        x.OpenExcel(dir & "el.XLS", "Sheet1")
                        Assert.Equal("高橋 [カードキー],Ｍカード,7,0000000000000002|佐藤 [カードキー],ユーザーカード,3,0000000000000001", Rows(x, {0, 1, 2, 3}))
                        ' Skip(1) drops the leftover no-rows message from btnExpEditList, since
                        ' Ui.Shown was last cleared before that click.
                        Assert.Equal({"ファイル出力が完了しました。", "ファイル出力が完了しました。", "ファイル出力が完了しました。", "ファイル出力が完了しました。",
                                      "出力するファイルの拡張子は「.xls」または「.csv」を入力してください。", "出力するファイルの拡張子は「.xls」または「.csv」を入力してください。"},
                                     Ui.Shown.Skip(1).ToArray())
                        Assert.False(File.Exists(dir & "db.txt") OrElse File.Exists(dir & "el.txt"))
                    End Sub)
    End Sub

    <Fact>
    Public Sub Checked_keys_and_edit_list_print()
        Ui.LoggedIn(Sub(m)
                        ShowKeys(m)
                        ' Only checked rows are printed. Row 1 is key 2 in the database grid but
                        ' key 1 in the edit list, because 高橋 is listed first there.
                        m.spdDb.ActiveSheet.Cells(1, 0).Value = True
                        m.spdEditList.ActiveSheet.Cells(1, 0).Value = True
                        Dim text = TestFiles.Print(m.btnPrintDb)
                        Assert.Contains("データベース", text)
                        Assert.Contains("0000000000000002", text)
                        Assert.DoesNotContain("0000000000000001", text)
                        text = TestFiles.Print(m.btnPrintEditList)
                        Assert.Contains("編集リスト", text)
                        Assert.Contains("ユーザーカード", text)
                        Assert.Contains("0000000000000001", text)
                        Assert.DoesNotContain("0000000000000002", text)
                    End Sub)
    End Sub
End Class
