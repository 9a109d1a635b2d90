' The rules the program rests on, through mdlDataBase's and mdlMain's own functions on a fresh copy of the shipped
' database and INI file.
Public Class DatabaseRuleTests

    ''' <summary>
    ''' Every insert is asserted, so a record the database refuses fails the test at this point.
    ''' Only the lock, time, event, key and name vary; the control number and lock name stay fixed.
    ''' </summary>
    Private Shared Sub AddRecord(dl As String, at As String, ev As String, key As String, name As String)
        Assert.True(InsertQTEVENTRECORD(dl, "1", New gt_Rireki With {.REC_DATE = at, .EVENT_NO = ev, .CTRL_NO = "1", .KEY_ID = key, .USERNM = name, .DL_NM = "入口"}))
    End Sub

    ''' <summary>
    ''' Only the key ID and the name vary, so the list-order test below turns on those two alone.
    ''' </summary>
    Private Shared Sub AddKey(id As String, name As String)
        Assert.True(InsertQTREGISTERKEY(New gt_RegistKey With {.KEY_ID = id, .KEY_IDKBN = "1", .CTRL_NO = "0", .RANK = "1", .EMP_CD = "",
                                                                .USERNM = name, .USERSEX = "0", .REMARKS = "", .CRE_USERID = "1", .IMG_FILEPATH = ""}))
    End Sub

    <Fact>
    Public Sub Next_control_number_takes_the_first_gap_of_its_rank()
        ' Rank 1 holds 0, 1, 1, 2 and 4, with one duplicate. Rank 2 holds 2 and 3. Rank 3 holds 1
        ' to 3. Rank 4 holds nothing. Each rank is searched on its own.
        Ui.Run(Sub()
                   For Each n In {"0", "1", "1", "2", "4"}
                       InsertQTDATAEDIT("A" & n, "1", n)
                   Next
                   InsertQTDATAEDIT("B2", "2", "2")
                   InsertQTDATAEDIT("B3", "2", "3")
                   For Each n In {"1", "2", "3"}
                       InsertQTDATAEDIT("C" & n, "3", n)
                   Next
                   ' Traced: rank 1 has 1 and 2 but not 3, so it gets 3. Rank 2 lacks 1, so it
                   ' gets 1, which shows the search starts at 1 rather than 0. Rank 3 is full to
                   ' 3, so it gets 4. The empty rank 4 gets 1.
                   Assert.Equal({"3", "1", "4", "1"}, {GetNextCtrlNo("1"), GetNextCtrlNo("2"), GetNextCtrlNo("3"), GetNextCtrlNo("4")})
               End Sub)
    End Sub

    <Fact>
    Public Sub History_search_conditions_and_the_144_145_names()
        Ui.Run(Sub()
                   ' Fills the event names first, so the EVENT_NM column and GetQTEventNm have
                   ' names to return.
                   UpdateQTEVENT()
                   ' The records go in out of time order and on two locks, so the unfiltered list
                   ' must sort them itself.
                   AddRecord("12", "2024/05/01 09:30:00", "145", "01AB", "山田 太郎")
                   AddRecord("12", "2024/05/01 08:00:00", "144", "", "")
                   AddRecord("12", "2024/05/02 09:00:00", "145", "02CD", "佐藤 花子")
                   AddRecord("3", "2024/05/01 10:00:00", "145", "03EF", "山田 次郎")
                   ' every record, in time order, 145 named as the manager card and 144 as the code
                   Dim all = GetRirekiInfo("")
                   ' Substring(11) drops the 11-character "yyyy/MM/dd " prefix. The order runs by
                   ' full date and time across locks, so lock 3's 10:00 record on 05/01 comes
                   ' before lock 12's 09:00 record on 05/02.
                   Assert.Equal({"08:00:00 暗証番号開錠", "09:30:00 マネージャーカード開錠", "10:00:00 マネージャーカード開錠", "09:00:00 マネージャーカード開錠"},
                                all.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("REC_DATE")).Substring(11) & " " & CStr(r("EVENT_NM"))))
                   Assert.Equal({"マネージャーカード開錠", "暗証番号開錠"}, {GetQTEventNm(145), GetQTEventNm(144)})
                   ' the search screen's conditions: one day, a time range, a lock, part of a name, the event
                   Dim hits = GetRirekiInfo("WHERE QTEVENTRECORD.REC_DATE BETWEEN #2024/05/01 00:00:00# AND #2024/05/01 23:59:59#" &
                                            " AND Format(QTEVENTRECORD.REC_DATE,'HH:mm:ss') BETWEEN Format(#09:00:00#,'HH:mm:ss') AND Format(#12:00:00#,'HH:mm:ss')" &
                                            " AND QTEVENTRECORD.DL_ID = 0012 AND QTEVENTRECORD.USERNM LIKE '%山田%' AND QTEVENTRECORD.EVENT_NO = 145")
                   ' Only 01AB passes every condition. 02CD is on another day, 03EF is on lock 3
                   ' even though its time and name match, and the 144 record at 08:00 is outside
                   ' the time range. The written ID 0012 still matches lock 12.
                   Assert.Equal({"01AB"}, hits.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("KEY_ID"))))
                   ' a record read again from the lock is known: an empty key matches the stored empty key
                   Assert.True(GetRirekiChk("12", "2024/05/01 08:00:00", "144", ""))
                   ' "12" and "0012" find the same lock, so the ID is compared as a number.
                   Assert.True(GetRirekiChk("0012", "2024/05/01 09:30:00", "145", "01AB"))
                   ' A key differing in its last character is a different record.
                   Assert.False(GetRirekiChk("12", "2024/05/01 09:30:00", "145", "01AC"))
               End Sub)
    End Sub

    <Fact>
    Public Sub Key_list_puts_named_keys_first_by_name_then_the_unnamed_by_key()
        Ui.Run(Sub()
                   ' Two keys share the name 鈴木 and two have no name, so both sort rules and their
                   ' tie-breaks are exercised.
                   AddKey("0003", "")
                   AddKey("0002", "鈴木")
                   AddKey("0001", "")
                   AddKey("0004", "O'Hara")
                   AddKey("0000", "鈴木")
                   ' Named keys come first by name: O'Hara sorts before 鈴木, and the two 鈴木 keys
                   ' fall back to key order, 0000 before 0002. The unnamed keys follow by key,
                   ' 0001 before 0003.
                   Assert.Equal({"0004", "0000", "0002", "0001", "0003"}, GetQTREGISTERKEY_LIST("").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("KEY_ID"))))
                   ' The argument is appended as a WHERE clause. Skip(1) drops the named 0004, and
                   ' the unnamed 0001 and 0003 keep key order.
                   Assert.Equal({"0001", "0003"}, GetQTREGISTERKEY_LIST("WHERE QTREGISTERKEY.KEY_ID IN ('0001', '0003', '0004')").Rows.Cast(Of DataRow).Skip(1).Select(Function(r) CStr(r("KEY_ID"))))
                   ' A named key shows its name with the key-kind name in brackets, and the
                   ' apostrophe survives. An unnamed key and an unknown key both read 未登録.
                   Assert.Equal({"O'Hara [カードキー]", "未登録", "未登録"}, {GetUserNmKeyKbnNm("0004"), GetUserNmKeyKbnNm("0001"), GetUserNmKeyKbnNm("9999")})
               End Sub)
    End Sub

    <Fact>
    Public Sub Ini_file_is_read_and_written_in_place()
        Ui.Run(Sub()
                   ' The fresh INI file has no ACCSEPT value, so agreement is not yet given.
                   Assert.Equal("", IniFileGet("ACCSEPT"))
                   Assert.False(ChkAgree())
                   ' Any machine name other than this one still leaves ChkAgree false.
                   IniFileWrite("ACCSEPT", "other-pc")
                   Assert.False(ChkAgree())
                   IniFileWrite("ACCSEPT", Environment.MachineName)
                   Assert.True(ChkAgree())
                   ' WIDTH is overwritten where it stands. TOP keeps its shipped value.
                   IniFileWrite("WIDTH", "1024")
                   Assert.Equal({"1024", "0"}, {IniFileGet("WIDTH"), IniFileGet("TOP")})
                   ' The file keeps its one section and the key order, with WIDTH changed in its
                   ' own place. Blank lines are filtered out before the comparison.
                   Assert.Equal({"[SystemValue]", "TOP=0", "LEFT=0", "WIDTH=1024", "HEIGHT=0", "WINDOWSTATE=0", "ACCSEPT=" & Environment.MachineName},
                                File.ReadAllLines(Ui.Dir & g_IniFileName).Where(Function(l) l <> ""))
               End Sub)
    End Sub

    <Fact>
    Public Sub Messages_carry_their_values_and_answers()
        Ui.Run(Sub()
                   ' GetMESSAGE only returns the text. That is why this message is absent from the
                   ' list checked at the end.
                   Assert.Equal("パスワードと確認用のパスワードが一致しません。", GetMESSAGE(29, {"パスワード"}))
                   ' Three values fill message 39. No answer is queued because it only informs.
                   OutputMESSAGE(39, "管理番号", "1", "250")
                   ' The queued answer is used by the next dialog shown.
                   Ui.Answer("No")
                   Dim no = OutputMESSAGE(8, "ドアロックＩＤ「0003」")
                   Ui.Answer("Yes")
                   Dim yes = OutputMESSAGE(5)
                   ' OutputMESSAGE returns the button pressed as vbNo or vbYes.
                   Assert.Equal({CInt(vbNo), CInt(vbYes)}, {no, yes})
                   ' An unregistered number returns 0 and shows a fallback message naming that
                   ' number.
                   Assert.Equal(0, OutputMESSAGE(999))
                   Assert.Equal({"管理番号は1以上250以下で入力してください。", "ドアロックＩＤ「0003」を削除します。よろしいですか？", "プログラムを終了しますか？",
                                 "未登録のメッセージシーケンスが指定されました。メッセージシーケンス「999」"}, Ui.Shown)
               End Sub)
    End Sub
End Class
