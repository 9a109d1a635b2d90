Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

Partial Public Module mdlMain
#Region "　構造体定義　"
    ''' <summary>
    ''' 汎用リストボックス格納用構造体
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure gs_Item
        ''' <summary>
        ''' Key holds the value a caller looks up, while txt is what a list control shows, because
        ''' ToString below returns txt alone.
        ''' </summary>
        Dim Key As String
        Dim txt As String
        Public Sub New(ByVal pKey As String, ByVal pTxt As String)
            Key = pKey
            txt = pTxt
        End Sub
        ''' <summary>
        ''' List boxes and combo boxes display an item through its ToString, so overriding it lets a
        ''' gs_Item be added directly, showing only txt while Key stays available from the selected
        ''' item.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return txt
        End Function
    End Structure

#End Region

#Region "IDI読込み"
    ''' <summary>
    ''' Native entry point used only by getidm, which passes a fixed integer and a 1024-character
    ''' buffer and treats a negative result as failure.
    ''' </summary>
    Declare Function get_idm Lib "sony_idm.dll" Alias "get_idm" (ByVal pswd As Integer, ByVal s As String) As Long
#End Region

#Region "　関数宣言　"

#Region "Iniファイル操作"
    ''' <summary>
    ''' INIファイル読み込み関数
    ''' </summary>
    ''' <param name="pKbn">読込み区分（NUM:数字　STR:文字列）</param>
    ''' <param name="pSection">セクション</param>
    ''' <param name="pKey">キー</param>
    ''' <returns>読込み結果</returns>
    ''' <remarks></remarks>
    Public Function IniFileRead(ByVal pKbn As String, ByVal pSection As String, ByVal pKey As String) As String
        Dim strBuffer As String
        Dim lngLen As Integer
        Dim strRet As String = ""
        Dim strFile As String

        ' The 255-character buffer receives the value. A longer value is cut to fit, and the API
        ' still ends it with a null character.
        strBuffer = Space(255)
        strFile = g_PathName & g_IniFileName

        If pKbn = "STR" Then
            lngLen = IniFileHandler.GetPrivateProfileString(pSection, pKey, "", strBuffer, Len(strBuffer), strFile)
            ' Only the text before the first null character is kept, dropping the null and the
            ' leftover padding. A missing key yields "" because the default passed in is "".
            strRet = Left(strBuffer, InStr(strBuffer, vbNullChar) - 1)
        ElseIf pKbn = "NUM" Then
            strFile = g_PathName & g_IniFileName
            ' A missing key, or a value that does not start with digits, gives the default 0,
            ' which is returned as the string "0".
            lngLen = IniFileHandler.GetPrivateProfileInt(pSection, pKey, 0, strFile)
            strRet = lngLen
        End If

        ' Any pKbn other than "STR" or "NUM" returns "" without reading the file.
        Return strRet

    End Function

    ''' <summary>
    ''' INIファイル読込み
    ''' </summary>
    ''' <param name="strKey"></param>
    ''' <returns>読込み結果</returns>
    ''' <remarks></remarks>
    Public Function IniFileGet(ByVal strKey As String) As String
        Dim strData As String = ""
        Try
            'INIファイル読込み
            strData = IniFileRead("STR", "SystemValue", strKey)
            ' ACCSEPT is returned exactly as read, even when empty, because ChkAgree treats an
            ' empty value as terms not yet accepted rather than as a broken setup.
            If strKey = "ACCSEPT" Then
                Return strData
            End If
            ' Every other key is required. An empty value shows a warning naming the ini file, and
            ' End stops the whole application, so callers never receive "" for these keys.
            If strData = "" Then
                Beep()
                MessageBox.Show("「" & g_IniFileName & "」が設定されていません。", "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End
            End If
            ' MDBPATH is turned into an absolute path, with a relative value resolved against the
            ' current directory. It is also stored in g_MdbPath, so later database code sees the
            ' same path this call returns.
            If strKey = "MDBPATH" Then
                strData = Path.GetFullPath(strData)
                g_MdbPath = strData
            End If
            Return strData
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try
    End Function

    ''' <summary>
    ''' INIファイルの書き込み
    ''' </summary>
    ''' <param name="strKey">設定キー</param>
    ''' <param name="strVal">設定値(string)</param>
    ''' <remarks></remarks>
    Public Sub IniFileWrite(ByVal strKey As String, ByVal strVal As String)
        Dim strFile As String = ""
        Try
            'INIファイル書き込み
            strFile = g_PathName & g_IniFileName
            ' Writes always go to section "SystemValue", the section IniFileGet reads, so a key
            ' written here is what IniFileGet returns next.
            IniFileHandler.WritePrivateProfileString("SystemValue", strKey, strVal, strFile)
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Reads an ID through the native get_idm call and returns the buffer as a string, or "" when
    ''' the call reports a negative result. An exception shows the error and ends the application.
    ''' </summary>
    Public Function getidm() As String
        Try
            Dim ret As Long
            ' PadLeft on the single null character builds 1023 spaces followed by one null, a
            ' 1024-character buffer for the native call to fill.
            Dim ids = vbNullChar.PadLeft(1024)
            Dim pswd As Integer = &H32A0
            ''読み込み
            ret = get_idm(pswd, ids)
            ' Zero or any positive result counts as success. ids is returned without trimming, so
            ' callers receive the whole buffer as it stands, padding included.
            If ret >= 0 Then
                '成功
                getidm = ids
            Else
                'エラー
                getidm = ""
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try
    End Function

#End Region

#Region " メイン "

    ''' <summary>
    ''' Entry point. It refuses a second instance, opens the database beside the executable and
    ''' makes sure the Temp folder exists. It then runs the startup updates and shows the terms form
    ''' when needed, followed by the login form.
    ''' </summary>
    Public Sub Main()
        '** 二重起動チェック
        Dim strProcNm As String = ""
        strProcNm = Process.GetCurrentProcess.ProcessName
        ' GetProcessesByName includes this process itself, so an upper bound of 0 means it runs
        ' alone. Anything above 0 means another process with the same name is already running.
        If Process.GetProcessesByName(strProcNm).GetUpperBound(0) > 0 Then
            MessageBox.Show("既に起動されています。", "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End     'アプリケーション終了
        End If


        ' The database path is the executable's folder joined directly to g_MdbFileName, so that
        ' name must begin with a path separator for the path to land inside the folder. g_MdbPath
        ' is set from the same expression.
        Dim strMdbPath As String = My.Application.Info.DirectoryPath & g_MdbFileName

        g_MdbPath = My.Application.Info.DirectoryPath & g_MdbFileName

        If strMdbPath = "" Then
            End     'アプリケーション終了
        End If

        '** データベース接続
        If MDB_Connect(strMdbPath) = False Then
            End     'アプリケーション終了
        End If


        ' The Temp folder must exist before SaveEncryptFile, MakeDecryptFile and DeleteTempFile
        ' run, since they build file paths in it and DeleteTempFile lists its files.
        If Not Directory.Exists(My.Application.Info.DirectoryPath & "\Temp\") Then
            Dim di As System.IO.DirectoryInfo
            di = System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\Temp\")
        End If
        UpdateUserNmSize()

        UpdateQTEVENT()

        ' Visual styles must be enabled before the first form is created and run, which is why
        ' this comes after the database work but before Application.Run.
        System.Windows.Forms.Application.EnableVisualStyles()

        'quameNia_ACS.iniの内容を参照し、ACCSEPTが設定されていない場合、利用規約を表示
        If ChkAgree() = False Then
            ' Each Application.Run blocks until its form closes. The login form's message loop
            ' starts only after the agreement form has closed, and only when g_AgreeFlg was set to
            ' True while that form was open.
            System.Windows.Forms.Application.Run(frmAgree)
            If g_AgreeFlg = True Then
                System.Windows.Forms.Application.Run(frmLogin)
            End If
        Else
            '** メインフォーム起動
            System.Windows.Forms.Application.Run(frmLogin)


        End If

    End Sub

#End Region

#Region " データベース切断 "

    ''' <summary>
    ''' Closes only the database connection through MDB_Disconnect; the serial port is left as it
    ''' is.
    ''' </summary>
    Public Sub Disconnect_InterLock()

        '** データベース切断
        Call MDB_Disconnect()

    End Sub

#End Region

#Region " ドアロック接続 "

    ''' <summary>
    ''' Tries every port name in pPortNm twice, opening each at 115200 baud, 8 data bits, no parity
    ''' and one stop bit, then sending a probe frame. A port is accepted when the reply has more
    ''' than 3 bytes, byte 2 is "A", and GetDlId then returns a non-empty ID. The port is then left
    ''' open, g_blnConnectFlg is set and True returned; otherwise a warning is shown and False
    ''' returned.
    ''' </summary>
    Public Function ConnectInterLock(ByVal pSerialPort As System.IO.Ports.SerialPort, ByVal pPortNm() As String) As Boolean
        Dim i As Integer
        Dim j As Integer

        Dim strDlId As String

        i = 0
        j = 0

        Try

            For j = 0 To 1
                For i = 0 To pPortNm.Length - 1

                    ' PortName can be changed only while the port is closed, which is why every
                    ' path that moves on to the next name closes the port first.
                    pSerialPort.PortName = pPortNm(i)        '通信ポート
                    pSerialPort.BaudRate = 115200            '通信速度
                    pSerialPort.Parity = IO.Ports.Parity.None    'パリティ
                    pSerialPort.DataBits = 8                 'データビット
                    pSerialPort.StopBits = IO.Ports.StopBits.One '停止ビット

                    Try
                        pSerialPort.Open()      'ドアロックに接続
                    Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
                        ' A port that is absent or held by another program is passed over.
                        Continue For
                    End Try

                    ' Request frames share one layout: first byte &H2, then byte 1 counting the
                    ' bytes from byte 2 up to the checksum, the command in byte 2, any data, the
                    ' XOR of those bytes, and a final &H3. Here the single command byte &H43 is
                    ' its own checksum, since X Xor 0 = X.
                    Dim SendData(4) As Byte '送信データ
                    SendData(0) = &H2
                    SendData(1) = &H1
                    SendData(2) = &H43
                    SendData(3) = SendData(2) Xor 0
                    SendData(4) = &H3

                    'ドアロックへデータを送信
                    pSerialPort.Write(SendData, 0, SendData.GetLength(0))
                    'ドアロックからの受信データを受信バッファーから読み出し
                    System.Threading.Thread.Sleep(INT_RIREKI_KIJYUN)
                    ' The reply is whatever arrived during the fixed sleep, with BytesToRead
                    ' sizing the array. When nothing arrived the upper bound is -1, giving an
                    ' empty array rather than an error. Bytes still arriving after the sleep are
                    ' not seen, so a slow reply is judged short.
                    Dim rcvData(pSerialPort.BytesToRead - 1) As Byte
                    pSerialPort.Read(rcvData, 0, rcvData.GetLength(0))

                    ' Byte 2 of a reply holds the status compared with "A". A reply of 3 bytes or
                    ' fewer, or one with another status, closes the port and moves on to the next
                    ' name.
                    If rcvData.GetLength(0) > 3 Then
                        If rcvData(2) = Asc("A") Then
                            ' A port that answers the probe but yields no ID from GetDlId is
                            ' closed and passed over.
                            strDlId = GetDlId(pSerialPort)
                            If strDlId = "" Then
                                pSerialPort.Close()
                                Continue For
                            End If
                            MessageBox.Show("接続完了。（" & pSerialPort.PortName & "）", "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            g_blnConnectFlg = True
                            Return True
                        Else
                            pSerialPort.Close()
                        End If
                    Else
                        pSerialPort.Close()
                    End If
                Next
                ' This extra close ends each pass with the port closed before the outer loop tries
                ' the whole list again.
                pSerialPort.Close()
            Next

            ' Reached only after both passes over every name. Any exception other than the two
            ' skipped at Open shows the error and ends the application.
            MessageBox.Show("ドアロックに接続できません。ドアロックの状態を確認してください。", "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try
    End Function

#End Region

#Region " ドアロック切断 "

    ''' <summary>
    ''' Sends command &amp;H52 up to twice. The first attempt that gets any reply bytes closes the
    ''' port, shows a completion message, clears g_blnConnectFlg and returns True. With no reply on
    ''' either attempt, the port is not closed here and False is returned.
    ''' </summary>
    Public Function CloseInterLock(ByVal pSerialPort As System.IO.Ports.SerialPort) As Boolean
        Dim blnRet As Boolean
        Dim i As Integer
        Dim SendData(4) As Byte '送信データ

        SendData(0) = &H2
        SendData(1) = &H1
        SendData(2) = &H52
        SendData(3) = SendData(2) Xor 0
        SendData(4) = &H3

        i = 0

        blnRet = False

        Try

            For i = 0 To 1
                'ドアロックへデータを送信
                pSerialPort.Write(SendData, 0, SendData.GetLength(0))
                'ドアロックからの受信データを受信バッファーから読み出し
                System.Threading.Thread.Sleep(INT_RIREKI_KIJYUN)

                Dim rcvData(pSerialPort.BytesToRead - 1) As Byte
                pSerialPort.Read(rcvData, 0, rcvData.GetLength(0))

                ' Only the presence of reply bytes is checked; their content is not examined.
                If rcvData.GetLength(0) > 0 Then
                    pSerialPort.Close()
                    MessageBox.Show("切断完了。", "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    g_blnConnectFlg = False
                    blnRet = True
                    Exit For
                End If

            Next

            Return blnRet

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try
    End Function

#End Region

#Region " ドアロックＩＤ取得 "

    ''' <summary>
    ''' Asks the lock for its ID with command &amp;H70, trying up to 11 times because i runs from 0
    ''' to 10. A reply of at least 6 bytes with "A" in byte 2 supplies bytes 4 and 5, which
    ''' GetEditDlId combines into a 4-digit decimal string. If no attempt gets such a reply, "" is
    ''' returned.
    ''' </summary>
    Public Function GetDlId(ByVal pSerialPort As System.IO.Ports.SerialPort) As String

        Dim i As Integer
        Dim arrData() As String
        Dim strDLID As String
        Dim rcvData() As Byte
        Dim SendData(4) As Byte '送信データ

        ReDim arrData(1)

        i = 0
        strDLID = ""

        Try
            For i = 0 To 10

                SendData(0) = &H2
                SendData(1) = &H1
                SendData(2) = &H70
                SendData(3) = SendData(2) Xor 0
                SendData(4) = &H3

                'ドアロックへデータを送信
                pSerialPort.Write(SendData, 0, SendData.GetLength(0))
                'ドアロックからの受信データを受信バッファーから読み出し
                System.Threading.Thread.Sleep(INT_RIREKI_KIJYUN)
                Dim rcvData_a(pSerialPort.BytesToRead - 1) As Byte

                pSerialPort.Read(rcvData_a, 0, rcvData_a.GetLength(0))
                rcvData = rcvData_a

                If rcvData_a.GetLength(0) >= 6 Then
                    If rcvData_a(2) = Asc("A") Then
                        ' Assigning a Byte to a String element stores its decimal text, so bytes 1
                        ' and 44 become "1" and "44", which GetEditDlId turns into "0300".
                        arrData(0) = rcvData_a(4)
                        arrData(1) = rcvData_a(5)
                        strDLID = GetEditDlId(arrData)
                        Exit For
                    End If
                End If
            Next
            Return strDLID
        Catch ex As Exception
            Dim k As Integer
            Dim strData As String = ""

            k = 0

            ' rcvData is Nothing only when the failure came before the first read. Otherwise each
            ' received byte is appended in decimal inside brackets, for example "[2][7]", and
            ' shown with the error before the application ends.
            If Not rcvData Is Nothing Then
                For k = 0 To rcvData.Length - 1
                    strData = strData & "[" & rcvData(k) & "]"
                Next
            End If
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString & vbCrLf & strData, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try
    End Function

#End Region

#Region " ドアロックバージョン取得 "

    ''' <summary>
    ''' Sends command &amp;H76 up to twice and returns byte 4 of the first reply longer than 4
    ''' bytes, as hexadecimal without padding: &amp;H0A gives "A" and &amp;H12 gives "12". Returns
    ''' "" when neither attempt gets such a reply.
    ''' </summary>
    Public Function GetVer(ByVal pSerialPort As System.IO.Ports.SerialPort) As String

        Dim i As Integer
        Dim strVer As String
        Dim rcvData() As Byte
        Dim SendData(4) As Byte '送信データ

        strVer = ""

        i = 0

        Try

            For i = 0 To 1

                SendData(0) = &H2
                SendData(1) = &H1
                SendData(2) = &H76
                SendData(3) = SendData(2) Xor 0
                SendData(4) = &H3

                'ドアロックへデータを送信
                pSerialPort.Write(SendData, 0, SendData.GetLength(0))

                'ドアロックからの受信データを受信バッファーから読み出し
                System.Threading.Thread.Sleep(INT_RIREKI_KIJYUN)

                Dim rcvData_a(pSerialPort.BytesToRead - 1) As Byte
                pSerialPort.Read(rcvData_a, 0, rcvData_a.GetLength(0))
                rcvData = rcvData_a

                If rcvData_a.GetLength(0) > 4 Then
                    ' rcvData is reduced to one element and serves only to hold the byte being
                    ' formatted.
                    ReDim rcvData(0)
                    rcvData(0) = rcvData_a(4)
                    strVer = strVer & Hex(rcvData(0))
                    Exit For
                End If
            Next
            Return strVer

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try
    End Function

#End Region

#Region " ドアロック電池電圧取得 "

    ''' <summary>
    ''' Same exchange as GetVer but with command &amp;H56. Byte 4 of the first reply longer than 4
    ''' bytes is returned as unpadded hexadecimal, or "" after two short replies.
    ''' </summary>
    Public Function GetVolt(ByVal pSerialPort As System.IO.Ports.SerialPort) As String

        Dim i As Integer
        Dim strVolt As String
        Dim rcvData() As Byte
        Dim SendData(4) As Byte '送信データ

        strVolt = ""

        i = 0

        Try

            For i = 0 To 1

                SendData(0) = &H2
                SendData(1) = &H1
                SendData(2) = &H56
                SendData(3) = SendData(2) Xor 0
                SendData(4) = &H3

                'ドアロックへデータを送信
                pSerialPort.Write(SendData, 0, SendData.GetLength(0))
                'ドアロックからの受信データを受信バッファーから読み出し
                System.Threading.Thread.Sleep(INT_RIREKI_KIJYUN)
                Dim rcvData_a(pSerialPort.BytesToRead - 1) As Byte
                pSerialPort.Read(rcvData_a, 0, rcvData_a.GetLength(0))
                rcvData = rcvData_a

                If rcvData_a.GetLength(0) > 4 Then
                    ReDim rcvData(0)
                    rcvData(0) = rcvData_a(4)
                    strVolt = strVolt & Hex(rcvData(0))

                    Exit For
                End If
            Next
            Return strVolt
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try
    End Function

#End Region

#Region " ドアロック日付取得 "

    ''' <summary>
    ''' Sends command &amp;H74 up to twice and needs a reply of at least 10 bytes. Bytes 4 to 9
    ''' become "20YY/MM/DD HH:MM:SS", each printed as two hexadecimal digits, so byte &amp;H09 reads
    ''' "09". This is the same packing UpdTime uses when it sends a time.
    ''' </summary>
    Public Function GetDate(ByVal pSerialPort As System.IO.Ports.SerialPort) As String

        Dim i As Integer
        Dim strDate As String
        Dim rcvData() As Byte
        Dim SendData(4) As Byte '送信データ

        strDate = ""

        i = 0

        Try

            For i = 0 To 1

                SendData(0) = &H2
                SendData(1) = &H1
                SendData(2) = &H74
                SendData(3) = SendData(2) Xor 0
                SendData(4) = &H3

                'ドアロックへデータを送信
                pSerialPort.Write(SendData, 0, SendData.GetLength(0))
                'ドアロックからの受信データを受信バッファーから読み出し

                System.Threading.Thread.Sleep(INT_RIREKI_KIJYUN)

                Dim rcvData_a(pSerialPort.BytesToRead - 1) As Byte
                pSerialPort.Read(rcvData_a, 0, rcvData_a.GetLength(0))
                rcvData = rcvData_a

                If rcvData_a.GetLength(0) > 9 Then
                    ReDim rcvData(0)
                    rcvData(0) = rcvData_a(4)
                    strDate = strDate & Hex(rcvData(0)).PadLeft(2, "0"c) & "/"
                    ' The "20" prefix goes in front after the year's two digits are added, turning
                    ' "YY/" into "20YY/"; the century is always taken as 20.
                    strDate = "20" & strDate

                    rcvData(0) = rcvData_a(5)
                    strDate = strDate & Hex(rcvData(0)).PadLeft(2, "0"c) & "/"

                    rcvData(0) = rcvData_a(6)
                    strDate = strDate & Hex(rcvData(0)).PadLeft(2, "0"c) & " "

                    rcvData(0) = rcvData_a(7)
                    strDate = strDate & Hex(rcvData(0)).PadLeft(2, "0"c) & ":"

                    rcvData(0) = rcvData_a(8)
                    strDate = strDate & Hex(rcvData(0)).PadLeft(2, "0"c) & ":"

                    rcvData(0) = rcvData_a(9)
                    strDate = strDate & Hex(rcvData(0)).PadLeft(2, "0"c)
                    Exit For
                End If
            Next

            Return strDate

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try
    End Function

#End Region

#Region " ドアロック運用モード取得 "

    ''' <summary>
    ''' Sends command &amp;H75 and returns byte 4 of the reply as unpadded hexadecimal. Because
    ''' UpdMode writes 1, 2 or 3, the expected results are "1", "2" or "3", the codes GetModeName
    ''' translates.
    ''' </summary>
    Public Function GetMode(ByVal pSerialPort As System.IO.Ports.SerialPort) As String

        Dim i As Integer
        Dim strMode As String
        Dim rcvData() As Byte
        Dim SendData(4) As Byte '送信データ

        strMode = ""

        i = 0

        Try

            For i = 0 To 1

                SendData(0) = &H2
                SendData(1) = &H1
                SendData(2) = &H75
                SendData(3) = SendData(2) Xor 0
                SendData(4) = &H3

                'ドアロックへデータを送信
                pSerialPort.Write(SendData, 0, SendData.GetLength(0))
                'ドアロックからの受信データを受信バッファーから読み出し
                System.Threading.Thread.Sleep(INT_RIREKI_KIJYUN)

                Dim rcvData_a(pSerialPort.BytesToRead - 1) As Byte
                pSerialPort.Read(rcvData_a, 0, rcvData_a.GetLength(0))
                rcvData = rcvData_a

                If rcvData_a.GetLength(0) > 4 Then
                    ReDim rcvData(0)
                    rcvData(0) = rcvData_a(4)
                    strMode = strMode & Hex(rcvData(0))
                    Exit For
                End If
            Next
            Return strMode

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try
    End Function

#End Region

#Region " ドアロックマスターパスワード取得 "

    ''' <summary>
    ''' Sends command &amp;H6D up to twice and needs a reply of at least 18 bytes. Bytes 5 to 17, 13
    ''' in all, are each turned into hexadecimal and passed through EditPass in read mode. That mode
    ''' drops zero bytes and turns &amp;HA back into the digit "0".
    ''' </summary>
    Public Function GetMastPass(ByVal pSerialPort As System.IO.Ports.SerialPort) As String

        Dim i As Integer
        Dim strPass As String
        Dim rcvData() As Byte
        Dim SendData(4) As Byte '送信データ

        strPass = ""

        i = 0

        Try

            For i = 0 To 1

                SendData(0) = &H2
                SendData(1) = &H1
                SendData(2) = &H6D
                SendData(3) = SendData(2) Xor 0
                SendData(4) = &H3

                'ドアロックへデータを送信
                pSerialPort.Write(SendData, 0, SendData.GetLength(0))

                'ドアロックからの受信データを受信バッファーから読み出し
                System.Threading.Thread.Sleep(INT_RIREKI_KIJYUN)

                Dim rcvData_a(pSerialPort.BytesToRead - 1) As Byte
                pSerialPort.Read(rcvData_a, 0, rcvData_a.GetLength(0))
                rcvData = rcvData_a

                If rcvData_a.GetLength(0) > 17 Then
                    ReDim rcvData(0)

                    ' Worked example: bytes 3, &HA and 5 followed by zeros give "3" & "0" & "5" &
                    ' "" and so on, which is "305". This reverses the encoding UpdMastPass uses.
                    rcvData(0) = rcvData_a(5)
                    strPass = EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(6)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(7)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(8)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(9)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(10)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(11)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(12)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(13)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(14)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(15)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(16)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(17)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    Exit For

                End If
            Next

            Return strPass

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try
    End Function

#End Region

#Region " ドアロックユーザーパスワード取得 "

    ''' <summary>
    ''' Same exchange and decoding as GetMastPass, but with command &amp;H62, reading bytes 5 to 17
    ''' of a reply of at least 18 bytes.
    ''' </summary>
    Public Function GetUserPass(ByVal pSerialPort As System.IO.Ports.SerialPort) As String

        Dim i As Integer
        Dim strPass As String
        Dim rcvData() As Byte
        Dim SendData(4) As Byte

        strPass = ""

        i = 0

        Try

            For i = 0 To 1
                SendData(0) = &H2
                SendData(1) = &H1
                SendData(2) = &H62
                SendData(3) = SendData(2) Xor 0
                SendData(4) = &H3

                'ドアロックへデータを送信
                pSerialPort.Write(SendData, 0, SendData.GetLength(0))

                'ドアロックからの受信データを受信バッファーから読み出し
                System.Threading.Thread.Sleep(INT_RIREKI_KIJYUN)

                Dim rcvData_a(pSerialPort.BytesToRead - 1) As Byte
                pSerialPort.Read(rcvData_a, 0, rcvData_a.GetLength(0))
                rcvData = rcvData_a

                If rcvData_a.GetLength(0) > 17 Then
                    ReDim rcvData(0)

                    rcvData(0) = rcvData_a(5)
                    strPass = EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(6)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(7)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(8)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(9)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(10)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(11)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(12)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(13)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(14)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(15)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(16)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    rcvData(0) = rcvData_a(17)
                    strPass = strPass & EditPass(Hex(rcvData(0)), "0")
                    Exit For
                End If
            Next
            Return strPass

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try
    End Function

#End Region

#Region " DLから履歴取得 "

    ''' <summary>
    ''' Downloads the lock's history into g_Rireki. Command &amp;H65 returns the record count, then
    ''' command &amp;H45 is sent repeatedly, each reply holding one record. Reading stops on a reply
    ''' with "Z" in byte 2, on an empty reply once the count is reached, or after ten empty replies
    ''' in a row, which raise a TimeoutException. Errors are shown but do not end the application,
    ''' and the progress bar runs from 0 to 70.
    ''' </summary>
    Public Sub GetRireki(ByVal pSerialPort As System.IO.Ports.SerialPort)

        Dim i As Integer
        Dim pRecCnt As Integer
        Dim SendData(4) As Byte '送信データ
        Dim strEvent_no As String = ""
        i = 0
        pRecCnt = 0

        Dim pMaxCnt As Integer
        Dim KeyIdCnt As Integer
        Dim intNoReply As Integer = 0
        pMaxCnt = 0
        KeyIdCnt = 0

        Try

            ' g_Rireki is cleared first, so callers find Nothing when the lock reports no records.
            g_Rireki = Nothing

            'カード内履歴データの件数を取得
            SendData(0) = &H2
            SendData(1) = &H1
            SendData(2) = &H65
            SendData(3) = SendData(2) Xor 0
            SendData(4) = &H3

            'ドアロックへデータを送信
            pSerialPort.Write(SendData, 0, SendData.GetLength(0))

            'ドアロックからの受信データを受信バッファーから読み出し
            System.Threading.Thread.Sleep(INT_RIREKI_KIJYUN)

            Dim line As String = ""
            Dim rcvData_a(pSerialPort.BytesToRead - 1) As Byte
            pSerialPort.Read(rcvData_a, 0, rcvData_a.GetLength(0))

            If rcvData_a.GetLength(0) > 0 Then
                '履歴件数を取得
                pMaxCnt = 0

                ' The count spans two bytes, high byte first: bytes 1 and 44 give 1*256+44 = 300.
                ' A count of zero returns before the progress bar appears. If the count reply was
                ' empty, pMaxCnt stays 0 and the first empty record reply ends the loop.
                pMaxCnt = rcvData_a(4) * 256 + rcvData_a(5)

                If pMaxCnt = 0 Then

                    Exit Sub
                End If
            End If
            g_frmMain.prgBar.Visible = True
            g_frmMain.prgBar.Value = 0
            g_frmMain.lblStatus.Visible = True
            g_frmMain.lblStatus.Text = "0" & "%"
            g_frmMain.StatusStrip1.Refresh()
            g_frmMain.Cursor = Cursors.WaitCursor
            g_frmMain.Refresh()

            Do

                'カード内履歴データを取得
                SendData(0) = &H2
                SendData(1) = &H1
                SendData(2) = &H45
                SendData(3) = SendData(2) Xor 0
                SendData(4) = &H3

                Dim KeyIdData() As Byte
                'ドアロックへデータを送信
                pSerialPort.Write(SendData, 0, SendData.GetLength(0))

                'ドアロックからの受信データを受信バッファーから読み出し
                System.Threading.Thread.Sleep(INT_RIREKI_KIJYUN)

                Dim rcvData_b(pSerialPort.BytesToRead - 1) As Byte
                pSerialPort.Read(rcvData_b, 0, rcvData_b.GetLength(0))

                If rcvData_b.GetLength(0) > 0 Then
                    intNoReply = 0

                    ReDim KeyIdData(0)

                    KeyIdData(0) = rcvData_b(2)
                    ' Byte 2 is decoded as one Shift-JIS character, and "Z" marks the end of the
                    ' records.
                    If System.Text.Encoding.GetEncoding("SHIFT-JIS").GetString(KeyIdData) = "Z" Then
                        line = line & vbCrLf & "[" & System.Text.Encoding.GetEncoding("SHIFT-JIS").GetString(KeyIdData) & "]"
                        Exit Do
                    Else
                        ' The array grows before the record is filled, so a record that breaks off
                        ' part-way leaves one partly filled slot, which the Catch trims away.
                        ReDim Preserve g_Rireki(pRecCnt)
                        KeyIdData(0) = rcvData_b(4)

                        ' Bytes 4 to 9 become "20YY/MM/DD HH:MM:SS", each byte shown as two
                        ' hexadecimal digits, the same layout GetDate produces.
                        line = Hex(KeyIdData(0)).PadLeft(2, "0"c) & "/"
                        line = "20" & line

                        KeyIdData(0) = rcvData_b(5)
                        line = line & Hex(KeyIdData(0)).PadLeft(2, "0"c) & "/"

                        KeyIdData(0) = rcvData_b(6)
                        line = line & Hex(KeyIdData(0)).PadLeft(2, "0"c) & " "

                        KeyIdData(0) = rcvData_b(7)
                        line = line & Hex(KeyIdData(0)).PadLeft(2, "0"c) & ":"

                        KeyIdData(0) = rcvData_b(8)
                        line = line & Hex(KeyIdData(0)).PadLeft(2, "0"c) & ":"

                        KeyIdData(0) = rcvData_b(9)
                        line = line & Hex(KeyIdData(0)).PadLeft(2, "0"c)

                        g_Rireki(pRecCnt).REC_DATE = line

                        KeyIdData(0) = rcvData_b(10)

                        strEvent_no = Hex(KeyIdData(0))
                        ' Converting to hexadecimal and back with CLng("&H" ...) yields the byte's
                        ' own numeric value, so byte &HA5 stores 165.
                        g_Rireki(pRecCnt).EVENT_NO = CLng("&H" & strEvent_no)
                        ' For event codes &H91, &H92, &H9A, &H9B, &H9F and &HA0, bytes 11 to 18
                        ' form KEY_ID as 16 hexadecimal digits, each byte padded to two. All other
                        ' codes leave KEY_ID unset.
                        Select Case rcvData_b(10)
                            Case &H91, &H92, &H9A, &H9B, &H9F, &HA0 'KeyID
                                KeyIdData(0) = rcvData_b(11)
                                line = Hex(KeyIdData(0))

                                KeyIdData(0) = rcvData_b(11)
                                line = Hex(KeyIdData(0)).PadLeft(2, "0"c)

                                KeyIdData(0) = rcvData_b(12)
                                line = line & Hex(KeyIdData(0)).PadLeft(2, "0"c)

                                KeyIdData(0) = rcvData_b(13)
                                line = line & Hex(KeyIdData(0)).PadLeft(2, "0"c)

                                KeyIdData(0) = rcvData_b(14)
                                line = line & Hex(KeyIdData(0)).PadLeft(2, "0"c)

                                KeyIdData(0) = rcvData_b(15)
                                line = line & Hex(KeyIdData(0)).PadLeft(2, "0"c)

                                KeyIdData(0) = rcvData_b(16)
                                line = line & Hex(KeyIdData(0)).PadLeft(2, "0"c)

                                KeyIdData(0) = rcvData_b(17)
                                line = line & Hex(KeyIdData(0)).PadLeft(2, "0"c)

                                KeyIdData(0) = rcvData_b(18)
                                line = line & Hex(KeyIdData(0)).PadLeft(2, "0"c)

                                g_Rireki(pRecCnt).KEY_ID = line

                            Case &HA5 '設定の編集により書き換えられたテーブル番号
                                KeyIdData(0) = rcvData_b(11)
                                strEvent_no = Hex(KeyIdData(0)) '変更された運用モード
                                ' For &HA5, a byte 11 value of 1 keeps 165, while 2 and 3 replace
                                ' it with 169 and 170. Any other value keeps the raw code 165.
                                Select Case strEvent_no
                                    Case "1"
                                        g_Rireki(pRecCnt).EVENT_NO = "165"
                                    Case "2"
                                        g_Rireki(pRecCnt).EVENT_NO = "169"
                                    Case "3"
                                        g_Rireki(pRecCnt).EVENT_NO = "170"
                                End Select

                            Case &HA6 '設定者の編集により書き換えられたテーブル番号
                                KeyIdData(0) = rcvData_b(11)
                                strEvent_no = Hex(KeyIdData(0)) '変更された運用モード
                                ' For &HA6, a byte 11 value of 0 gives 171 and 1 gives 166. Any
                                ' other value keeps the raw code 166.
                                Select Case strEvent_no
                                    Case "0"
                                        g_Rireki(pRecCnt).EVENT_NO = "171"
                                    Case "1"
                                        g_Rireki(pRecCnt).EVENT_NO = "166"
                                End Select
                        End Select
                        pRecCnt = pRecCnt + 1

                        ' Progress is pRecCnt/pMaxCnt scaled to 70 and truncated, so 150 of 300
                        ' gives 35. A result of 70 or more is not applied, keeping the bar below
                        ' 70 inside the loop; it is set to exactly 70 after the loop.
                        If Fix(pRecCnt / pMaxCnt * 70) < 70 Then
                            g_frmMain.prgBar.Value = Fix(pRecCnt / pMaxCnt * 70)
                        End If
                        g_frmMain.lblStatus.Text = g_frmMain.prgBar.Value & "%"
                        g_frmMain.StatusStrip1.Refresh()
                        g_frmMain.Cursor = Cursors.WaitCursor

                    End If
                Else
                    'バグの発生する場合があるため0件であっても0件取得するようにする
                    If pRecCnt >= pMaxCnt Then
                        ' Once every reported record has arrived, an empty reply means the lock
                        ' has nothing more to send, and the loop ends normally.
                        Exit Do
                    End If
                    ' A lock that no longer answers ends the read after ten empty replies in a row.
                    intNoReply = intNoReply + 1
                    ' Any non-empty reply resets intNoReply to 0, so only consecutive empty
                    ' replies reach the limit. The exception text comes from GetMESSAGE, and the
                    ' Catch below keeps the completed records.
                    If intNoReply >= 10 Then Throw New TimeoutException(GetMESSAGE(INT_MESSAGE_SEQ_42, Nothing))
                End If

            Loop

            ' Reached only on normal completion, which leaves the bar at 70.
            g_frmMain.prgBar.Value = 70
            g_frmMain.lblStatus.Text = g_frmMain.prgBar.Value & "%"

            g_frmMain.StatusStrip1.Refresh()
        Catch ex As Exception
            ' The records read whole are kept; one that broke off is dropped and the error shown.
            If pRecCnt = 0 Then g_Rireki = Nothing Else ReDim Preserve g_Rireki(pRecCnt - 1)
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region

#Region " DLから管理情報取得 "

    ''' <summary>
    ''' Downloads the lock's stored card entries into g_Download. Command &amp;H64 gives the entry
    ''' count in byte 4 alone, so at most 255, and command &amp;H44 then returns one entry per
    ''' reply. The first two entries received are counted but not stored. Any error, including ten
    ''' empty replies in a row, shows the message and ends the application.
    ''' </summary>
    Public Sub GetDownloadInfo(ByVal pSerialPort As System.IO.Ports.SerialPort)
        Dim strData As String = ""
        Dim SendData(4) As Byte '送信データ
        Dim pRecCnt As Integer
        Dim i As Integer
        Dim j As Integer
        Dim MaxCnt As Integer
        Dim intNoReply As Integer = 0

        i = 0
        pRecCnt = 0
        j = 0
        MaxCnt = 0

        Try

            ' g_Download is cleared first, so it stays Nothing when no entry is stored.
            g_Download = Nothing

            'DLからDL件数の取得
            SendData(0) = &H2
            SendData(1) = &H1
            SendData(2) = &H64
            SendData(3) = SendData(2) Xor 0
            SendData(4) = &H3

            'ドアロックへデータを送信
            pSerialPort.Write(SendData, 0, SendData.GetLength(0))

            'ドアロックからの受信データを受信バッファーから読み出し
            System.Threading.Thread.Sleep(INT_RIREKI_KIJYUN)

            Dim rcvData_a(pSerialPort.BytesToRead - 1) As Byte
            pSerialPort.Read(rcvData_a, 0, rcvData_a.GetLength(0))

            ' A count reply of 4 bytes or fewer leaves MaxCnt at 0.
            If rcvData_a.GetLength(0) > 4 Then
                MaxCnt = rcvData_a(4)
            End If

            g_frmMain.prgBar.Visible = True
            g_frmMain.prgBar.Value = 0
            g_frmMain.lblStatus.Visible = True
            g_frmMain.lblStatus.Text = "0" & "%"
            g_frmMain.StatusStrip1.Refresh()
            g_frmMain.Cursor = Cursors.WaitCursor
            g_frmMain.Refresh()

            ' Do ... Loop While tests at the bottom, so at least one &H44 request is sent even
            ' when MaxCnt is 0.
            Do

                'DLからDLコードの取得
                SendData(0) = &H2
                SendData(1) = &H1
                SendData(2) = &H44
                SendData(3) = SendData(2) Xor 0
                SendData(4) = &H3

                'ドアロックへデータを送信
                pSerialPort.Write(SendData, 0, SendData.GetLength(0))

                'ドアロックからの受信データを受信バッファーから読み出し
                System.Threading.Thread.Sleep(INT_RIREKI_KIJYUN)

                Dim rcvData_b(pSerialPort.BytesToRead - 1) As Byte
                pSerialPort.Read(rcvData_b, 0, rcvData_b.GetLength(0))

                If rcvData_b.GetLength(0) > 0 Then
                    intNoReply = 0
                    Dim KeyIdData() As Byte
                    ReDim KeyIdData(0)

                    KeyIdData(0) = rcvData_b(2)
                    If System.Text.Encoding.GetEncoding("SHIFT-JIS").GetString(KeyIdData) = "Z" Then
                        Exit Do
                    Else
                        ' Entries 0 and 1 are skipped, so j, the index into g_Download, trails
                        ' pRecCnt by two. With MaxCnt 5, replies three to five become
                        ' g_Download(0) to g_Download(2).
                        If pRecCnt >= 2 Then
                            ReDim Preserve g_Download(j)

                            KeyIdData(0) = rcvData_b(4)
                            strData = Hex(KeyIdData(0))
                            ' RANK is byte 4 in unpadded hexadecimal, so byte 4 gives "4", the
                            ' value UpdIdmInfo treats as a manager card when sending entries back.
                            g_Download(j).RANK = strData

                            KeyIdData(0) = rcvData_b(5)
                            strData = Hex(KeyIdData(0))
                            ' CTRL_NO holds byte 5's numeric value. KEY_ID joins bytes 6 to 13 as
                            ' 16 hexadecimal digits, the form UpdIdmInfo splits back into bytes.
                            g_Download(j).CTRL_NO = CLng("&H" & strData)

                            KeyIdData(0) = rcvData_b(6)
                            strData = Hex(KeyIdData(0)).PadLeft(2, "0"c)

                            KeyIdData(0) = rcvData_b(7)
                            strData = strData & Hex(KeyIdData(0)).PadLeft(2, "0"c)

                            KeyIdData(0) = rcvData_b(8)
                            strData = strData & Hex(KeyIdData(0)).PadLeft(2, "0"c)

                            KeyIdData(0) = rcvData_b(9)
                            strData = strData & Hex(KeyIdData(0)).PadLeft(2, "0"c)

                            KeyIdData(0) = rcvData_b(10)
                            strData = strData & Hex(KeyIdData(0)).PadLeft(2, "0"c)

                            KeyIdData(0) = rcvData_b(11)
                            strData = strData & Hex(KeyIdData(0)).PadLeft(2, "0"c)

                            KeyIdData(0) = rcvData_b(12)
                            strData = strData & Hex(KeyIdData(0)).PadLeft(2, "0"c)

                            KeyIdData(0) = rcvData_b(13)
                            strData = strData & Hex(KeyIdData(0)).PadLeft(2, "0"c)

                            g_Download(j).KEY_ID = strData
                            j = j + 1

                        End If
                        pRecCnt = pRecCnt + 1

                        ' Same 70-point scale as GetRireki, so 3 of 6 gives 35.
                        If Fix(pRecCnt / MaxCnt * 70) < 70 Then
                            g_frmMain.prgBar.Value = Fix(pRecCnt / MaxCnt * 70)
                        End If
                        g_frmMain.lblStatus.Text = g_frmMain.prgBar.Value & "%"
                        g_frmMain.StatusStrip1.Refresh()
                        g_frmMain.Cursor = Cursors.WaitCursor

                    End If
                Else
                    ' A lock that no longer answers ends the download after ten empty replies in a row.
                    intNoReply = intNoReply + 1
                    If intNoReply >= 10 Then Throw New TimeoutException(GetMESSAGE(INT_MESSAGE_SEQ_42, Nothing))
                End If
            Loop While pRecCnt < MaxCnt

            g_frmMain.prgBar.Value = 70
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try

    End Sub

#End Region

#Region " ドアロック初期化 "

    ''' <summary>
    ''' Sends command &amp;H49 up to twice, waiting a fixed 700 milliseconds instead of
    ''' INT_RIREKI_KIJYUN. Any reply bytes count as success, and their content is not checked.
    ''' </summary>
    Public Function InitDl(ByVal pSerialPort As System.IO.Ports.SerialPort) As Boolean
        Dim i As Integer
        Dim SendData(4) As Byte '送信データ

        i = 0

        Dim rst As Boolean
        rst = False

        Try

            For i = 0 To 1

                SendData(0) = &H2
                SendData(1) = &H1
                SendData(2) = &H49
                SendData(3) = SendData(2) Xor 0
                SendData(4) = &H3

                'ドアロックへデータを送信
                pSerialPort.Write(SendData, 0, SendData.GetLength(0))

                'ドアロックからの受信データを受信バッファーから読み出し
                System.Threading.Thread.Sleep(700)
                Dim rcvData(pSerialPort.BytesToRead - 1) As Byte
                pSerialPort.Read(rcvData, 0, rcvData.GetLength(0))

                If rcvData.GetLength(0) > 0 Then
                    rst = True
                    Exit For
                End If
            Next
            Return rst
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try

    End Function

#End Region

#Region " ドアロックID書込 "

    ''' <summary>
    ''' Writes a new lock ID. UpdEditDlId splits the decimal ID into high and low bytes, which go
    ''' into bytes 3 and 4 after command &amp;H50. Byte 1 is 3 because three bytes, the command and
    ''' two data bytes, come before the checksum. Any reply counts as success, with up to two
    ''' attempts.
    ''' </summary>
    Public Function UpdDlID(ByVal pSerialPort As System.IO.Ports.SerialPort, ByVal pstrDlId As String) As Boolean

        Dim blnRet As Boolean
        Dim i As Integer
        Dim arrData() As String
        Dim SendData(6) As Byte '送信データ

        i = 0
        blnRet = False

        Try

            For i = 0 To 1

                SendData(0) = &H2
                SendData(1) = &H3
                SendData(2) = &H50
                arrData = UpdEditDlId(pstrDlId)
                ' The strings from UpdEditDlId convert implicitly to Byte. An ID above 65535
                ' yields a high part over 255, the conversion throws, and the Catch ends the
                ' application.
                SendData(3) = arrData(0)
                SendData(4) = arrData(1)

                ' Example: ID "0300" gives bytes 1 and 44, so the checksum is &H50 Xor 1 Xor 44.
                SendData(5) = SendData(2) Xor SendData(3) Xor SendData(4)
                SendData(6) = &H3

                'ドアロックへデータを送信
                pSerialPort.Write(SendData, 0, SendData.GetLength(0))
                'ドアロックからの受信データを受信バッファーから読み出し
                System.Threading.Thread.Sleep(INT_RIREKI_KIJYUN)
                Dim rcvData(pSerialPort.BytesToRead - 1) As Byte
                pSerialPort.Read(rcvData, 0, rcvData.GetLength(0))

                If rcvData.GetLength(0) > 0 Then
                    blnRet = True
                    Exit For
                End If
            Next

            Return blnRet

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try
    End Function

#End Region

#Region " ドアロック時刻設定 "
    ''' <summary>
    ''' Sets the lock's clock to pstrTime. CDate parses the text under the current culture, and the
    ''' result is reformatted as yyyyMMddHHmmss. Each two-digit part, starting from the year's last
    ''' two digits, is then sent as one byte whose hexadecimal digits equal the decimal digits.
    ''' </summary>
    Public Function UpdTime(ByVal pSerialPort As System.IO.Ports.SerialPort, ByVal pstrTime As String) As Boolean
        Dim blnRet As Boolean

        Dim pDate As String = CDate(pstrTime).ToString("yyyyMMddHHmmss")

        Dim i As Integer
        Dim SendData(10) As Byte '送信データ

        i = 0
        blnRet = False

        Try

            For i = 0 To 1

                SendData(0) = &H2
                SendData(1) = &H7
                SendData(2) = &H54
                ' "&H" plus the two decimal digits makes the byte, so month "12" becomes &H12 and
                ' minute "45" becomes &H45. GetDate reads this packing back with Hex. Substring(2,
                ' 2) skips the century.
                SendData(3) = CByte("&H" & pDate.Substring(2, 2))
                SendData(4) = CByte("&H" & pDate.Substring(4, 2))
                SendData(5) = CByte("&H" & pDate.Substring(6, 2))
                SendData(6) = CByte("&H" & pDate.Substring(8, 2))
                SendData(7) = CByte("&H" & pDate.Substring(10, 2))
                SendData(8) = CByte("&H" & pDate.Substring(12, 2))

                ' The checksum XORs the command and the six time bytes. Byte 1 is 7 because seven
                ' bytes come before the checksum.
                SendData(9) = SendData(2) Xor SendData(3) Xor SendData(4) Xor SendData(5) Xor SendData(6) Xor SendData(7) Xor SendData(8)

                SendData(10) = &H3

                'ドアロックへデータを送信
                pSerialPort.Write(SendData, 0, SendData.GetLength(0))
                'ドアロックからの受信データを受信バッファーから読み出し

                System.Threading.Thread.Sleep(INT_RIREKI_KIJYUN)
                Dim rcvData(pSerialPort.BytesToRead - 1) As Byte
                pSerialPort.Read(rcvData, 0, rcvData.GetLength(0))

                If rcvData.GetLength(0) > 0 Then
                    blnRet = True
                    Exit For
                End If
            Next

            Return blnRet

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try
    End Function

#End Region

#Region " ドアロックマスターパスワード設定 "

    ''' <summary>
    ''' Writes the master password with command &amp;H4D and a fixed byte 3 of &amp;H1. Bytes 4 to
    ''' 18 are zeroed, then each character fills the next slot through EditPass in write mode, so
    ''' "0" becomes 10 and other digits keep their value. Unused slots stay 0, which GetMastPass
    ''' skips when reading back.
    ''' </summary>
    Public Function UpdMastPass(ByVal pSerialPort As System.IO.Ports.SerialPort, ByVal pstrMastPass As String) As Boolean
        Dim blnRet As Boolean

        Dim i As Integer
        Dim j As Integer

        Dim SendData(20) As Byte '送信データ

        i = 0
        blnRet = False

        Try

            For i = 0 To 1
                SendData(0) = &H2
                SendData(1) = &H11
                SendData(2) = &H4D
                SendData(3) = &H1
                For j = 4 To 18
                    SendData(j) = &H0
                Next

                For j = 1 To pstrMastPass.Length
                    ' Example: "305" gives bytes 3, 10 and 5 in slots 4 to 6. A character other
                    ' than a digit makes CInt throw, and the Catch ends the application.
                    SendData(3 + j) = CInt(EditPass(pstrMastPass.Substring(j - 1, 1), "1"))
                Next

                ' The checksum covers the command, byte 3 and all 15 password slots. Byte 1 is
                ' &H11, or 17, the count of those bytes.
                SendData(19) = SendData(2) Xor _
                             SendData(3) Xor _
                             SendData(4) Xor _
                             SendData(5) Xor _
                             SendData(6) Xor _
                             SendData(7) Xor _
                             SendData(8) Xor _
                             SendData(9) Xor _
                             SendData(10) Xor _
                             SendData(11) Xor _
                             SendData(12) Xor _
                             SendData(13) Xor _
                             SendData(14) Xor _
                             SendData(15) Xor _
                             SendData(16) Xor _
                             SendData(17) Xor _
                             SendData(18)

                SendData(20) = &H3
                'ドアロックへデータを送信
                pSerialPort.Write(SendData, 0, SendData.GetLength(0))
                'ドアロックからの受信データを受信バッファーから読み出し
                System.Threading.Thread.Sleep(INT_RIREKI_KIJYUN)
                Dim rcvData(pSerialPort.BytesToRead - 1) As Byte
                pSerialPort.Read(rcvData, 0, rcvData.GetLength(0))

                If rcvData.GetLength(0) > 0 Then
                    blnRet = True
                    Exit For
                End If
            Next

            Return blnRet

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try
    End Function

#End Region

#Region " ドアロックユーザーパスワード設定 "

    ''' <summary>
    ''' Same frame as UpdMastPass, but with command &amp;H42 and byte 3 set to &amp;H3. The password
    ''' is encoded the same way, so "0" travels as 10 and empty slots as 0.
    ''' </summary>
    Public Function UpdUserPass(ByVal pSerialPort As System.IO.Ports.SerialPort, ByVal pstrUserPass As String) As Boolean

        Dim blnRet As Boolean

        Dim i As Integer
        Dim j As Integer

        Dim SendData(20) As Byte '送信データ

        i = 0
        blnRet = False

        Try

            For i = 0 To 1

                SendData(0) = &H2
                SendData(1) = &H11
                SendData(2) = &H42
                SendData(3) = &H3
                For j = 4 To 18
                    SendData(j) = &H0
                Next

                For j = 1 To pstrUserPass.Length
                    SendData(3 + j) = CInt(EditPass(pstrUserPass.Substring(j - 1, 1), "1"))
                Next

                SendData(19) = SendData(2) Xor _
                             SendData(3) Xor _
                             SendData(4) Xor _
                             SendData(5) Xor _
                             SendData(6) Xor _
                             SendData(7) Xor _
                             SendData(8) Xor _
                             SendData(9) Xor _
                             SendData(10) Xor _
                             SendData(11) Xor _
                             SendData(12) Xor _
                             SendData(13) Xor _
                             SendData(14) Xor _
                             SendData(15) Xor _
                             SendData(16) Xor _
                             SendData(17) Xor _
                             SendData(18)

                SendData(20) = &H3
                'ドアロックへデータを送信
                pSerialPort.Write(SendData, 0, SendData.GetLength(0))
                'ドアロックからの受信データを受信バッファーから読み出し
                System.Threading.Thread.Sleep(INT_RIREKI_KIJYUN)
                Dim rcvData(pSerialPort.BytesToRead - 1) As Byte
                pSerialPort.Read(rcvData, 0, rcvData.GetLength(0))

                If rcvData.GetLength(0) > 0 Then
                    blnRet = True
                    Exit For
                End If
            Next

            Return blnRet

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try
    End Function

#End Region

#Region " ドアロック運用モード設定 "

    ''' <summary>
    ''' Sets the operating mode with command &amp;H55, sending pintMod 0, 1 and 2 as 1, 2 and 3. Any
    ''' other value leaves byte 3 at 0, which makes the checksum equal the command byte. Any reply
    ''' counts as success.
    ''' </summary>
    Public Function UpdMode(ByVal pSerialPort As System.IO.Ports.SerialPort, ByVal pintMod As Integer) As Boolean

        Dim blnRet As Boolean
        Dim i As Integer
        Dim SendData(5) As Byte '送信データ

        i = 0
        blnRet = False

        Try

            For i = 0 To 1
                SendData(0) = &H2
                SendData(1) = &H2
                SendData(2) = &H55
                Select Case pintMod
                    Case 0
                        SendData(3) = &H1
                    Case 1
                        SendData(3) = &H2
                    Case 2
                        SendData(3) = &H3
                End Select
                SendData(4) = SendData(2) Xor SendData(3)

                SendData(5) = &H3
                'ドアロックへデータを送信
                pSerialPort.Write(SendData, 0, SendData.GetLength(0))
                'ドアロックからの受信データを受信バッファーから読み出し
                System.Threading.Thread.Sleep(INT_RIREKI_KIJYUN)
                Dim rcvData(pSerialPort.BytesToRead - 1) As Byte
                pSerialPort.Read(rcvData, 0, rcvData.GetLength(0))

                If rcvData.GetLength(0) > 0 Then
                    blnRet = True
                    Exit For
                End If
            Next

            Return blnRet

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try
    End Function

#End Region

#Region " ドアロックカードＩＤ設定 "

    ''' <summary>
    ''' Replaces the card list in the lock. One &amp;H6B command goes first and its reply is read
    ''' and discarded. Each entry is then sent with command &amp;H4B, and command &amp;H5A is sent
    ''' last, up to twice. The progress bar uses a 0 to 100 scale here.
    ''' </summary>
    Public Function UpdIdmInfo(ByVal pSerialPort As System.IO.Ports.SerialPort, ByVal pdtUpload() As gt_Upload) As Boolean
        Dim blnRet As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim SendData(20) As Byte '送信データ

        Dim SendData_end(4) As Byte '送信データ

        i = 0
        j = 0
        blnRet = True

        Try
            'カード内情報初期化
            SendData_end(0) = &H2
            SendData_end(1) = &H1
            SendData_end(2) = &H6B
            SendData_end(3) = SendData_end(2) Xor 0
            SendData_end(4) = &H3

            'ドアロックへデータを送信
            pSerialPort.Write(SendData_end, 0, SendData_end.GetLength(0))

            'ドアロックからの受信データを受信バッファーから読み出し
            System.Threading.Thread.Sleep(INT_RIREKI_KIJYUN)

            ' Reading this reply empties the receive buffer, so its bytes are not taken as the
            ' answer to the first entry.
            Dim rcvData(pSerialPort.BytesToRead - 1) As Byte
            pSerialPort.Read(rcvData, 0, rcvData.GetLength(0))

            g_frmMain.prgBar.Visible = True
            g_frmMain.prgBar.Value = 0
            g_frmMain.lblStatus.Visible = True
            g_frmMain.lblStatus.Text = "0" & "%"
            g_frmMain.StatusStrip1.Refresh()
            g_frmMain.Cursor = Cursors.WaitCursor
            g_frmMain.Refresh()

            For i = 0 To pdtUpload.Length - 1
                SendData(0) = &H2
                SendData(1) = &H11
                SendData(2) = &H4B
                ' RANK "4" is sent as &H4 and every other rank as &H2, matching the RANK text
                ' GetDownloadInfo produces.
                If pdtUpload(i).RANK = "4" Then 'マネージャーカード
                    SendData(3) = &H4
                Else '一般カードの場合
                    SendData(3) = &H2
                End If

                ' CTRL_NO passes through hexadecimal text into one byte. A value above 255 does
                ' not fit, so the conversion throws and the Catch ends the application.
                SendData(4) = CByte("&H" & Hex(pdtUpload(i).CTRL_NO))

                For j = 5 To 18
                    SendData(j) = &H0
                Next
                ' KEY_ID is read as pairs of hexadecimal digits into slots 5 onward, so 16 digits
                ' fill slots 5 to 12. An odd final digit is dropped by the integer division, and a
                ' pair that is not hexadecimal throws. CheckKeyId tests the same parsing in
                ' advance.
                For j = 1 To pdtUpload(i).KEY_ID.Length \ 2
                    SendData(4 + j) = CByte("&H" & pdtUpload(i).KEY_ID.Substring((j - 1) * 2, 2))
                Next

                SendData(19) = SendData(2) Xor _
                             SendData(3) Xor _
                             SendData(4) Xor _
                             SendData(5) Xor _
                             SendData(6) Xor _
                             SendData(7) Xor _
                             SendData(8) Xor _
                             SendData(9) Xor _
                             SendData(10) Xor _
                             SendData(11) Xor _
                             SendData(12) Xor _
                             SendData(13) Xor _
                             SendData(14) Xor _
                             SendData(15) Xor _
                             SendData(16) Xor _
                             SendData(17) Xor _
                             SendData(18)

                SendData(20) = &H3
                'ドアロックへデータを送信
                pSerialPort.Write(SendData, 0, SendData.GetLength(0))

                System.Threading.Thread.Sleep(INT_RIREKI_KIJYUN)
                'ドアロックからの受信データを受信バッファーから読み出し
                Dim rcvData_a(pSerialPort.BytesToRead - 1) As Byte

                pSerialPort.Read(rcvData_a, 0, rcvData_a.GetLength(0))

                ' The first entry that gets no reply stops the sending with blnRet False, but the
                ' closing command below is still sent.
                If rcvData_a.GetLength(0) = 0 Then
                    blnRet = False
                    Exit For
                Else
                    ' Progress is taken before the current entry is counted, so entry index 2 of 4
                    ' shows 50 and the bar never reaches 100 here.
                    g_frmMain.prgBar.Value = Fix(i / pdtUpload.Length * 100)
                    g_frmMain.lblStatus.Text = g_frmMain.prgBar.Value & "%"
                    g_frmMain.StatusStrip1.Refresh()
                    g_frmMain.Cursor = Cursors.WaitCursor
                End If

            Next

            For j = 0 To 1
                SendData_end(0) = &H2
                SendData_end(1) = &H1
                SendData_end(2) = &H5A
                SendData_end(3) = SendData_end(2) Xor 0
                SendData_end(4) = &H3

                'ドアロックへデータを送信
                pSerialPort.Write(SendData_end, 0, SendData_end.GetLength(0))

                'ドアロックからの受信データを受信バッファーから読み出し
                System.Threading.Thread.Sleep(INT_RIREKI_KIJYUN)

                Dim rcvData_Last(pSerialPort.BytesToRead - 1) As Byte
                pSerialPort.Read(rcvData_Last, 0, rcvData_Last.GetLength(0))
                ' blnRet is overwritten by this exchange, so the value returned reflects only
                ' whether the closing command was answered.
                If rcvData_Last.GetLength(0) = 0 Then
                    blnRet = False
                Else

                    blnRet = True
                    Exit For
                End If
            Next

            Return blnRet

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try

    End Function

    ''' <summary>
    ''' Boolean値を数値に変換します。
    ''' </summary>
    ''' <param name="pVal">変換する値</param>
    ''' <returns>0:False,1:True</returns>
    ''' <remarks></remarks>
    Public Function CheckValNum(ByVal pVal As Boolean) As Integer
        If pVal = True Then
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Runs UpdIdmInfo's KEY_ID parsing on a scratch array. It returns False when a pair is not
    ''' hexadecimal, or when there are more than 16 digit pairs, which would push the index past
    ''' slot 20; otherwise it returns True. An odd last digit is ignored, as in UpdIdmInfo.
    ''' </summary>
    Public Function CheckKeyId(ByVal pstrKey As String) As Boolean
        Dim j As Integer = 0

        Dim SendData(20) As Byte '送信データ
        CheckKeyId = True
        Try
            For j = 1 To pstrKey.Length \ 2
                SendData(4 + j) = CByte("&H" & pstrKey.Substring((j - 1) * 2, 2))
            Next
        Catch ex As Exception
            CheckKeyId = False
        End Try

    End Function


#End Region

#Region " ＤＬＩＤ作成 "
    ''' <summary>
    ''' Combines a high and a low byte, given as decimal text, into one number padded to four
    ''' digits. "1" and "44" give 256 + 44 = 300, returned as "0300", while values of five digits,
    ''' up to 65535, keep all their digits.
    ''' </summary>
    Public Function GetEditDlId(ByVal pstrDlId() As String) As String
        Dim i As Integer
        Dim tmp As String = ""

        i = 0

        Try
            tmp = CInt(pstrDlId(0)) * 256 + CInt(pstrDlId(1))

            Return tmp.PadLeft(4, "0"c)

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try

    End Function

#End Region

#Region " ＤＬＩＤ編集 "

    ''' <summary>
    ''' Reverses GetEditDlId by splitting a decimal ID into high and low parts as decimal text.
    ''' "300" divided by 256 gives 1.171875; the text before the decimal point, "1", is the high
    ''' part, and 300 - 256 = 44 is the low part. A quotient with no fraction, such as 512 / 256 =
    ''' 2, has no point and is used whole.
    ''' </summary>
    Public Function UpdEditDlId(ByVal pstrDlId As String) As String()
        Dim i As Integer
        Dim tmp As String = ""
        Dim arrData(1) As String

        i = 0

        Try

            ' "/" always produces a Double, and its text is stored in tmp so the whole part can be
            ' cut off at the decimal point.
            tmp = CInt(pstrDlId) / 256
            i = tmp.IndexOf(".")

            If i > 0 Then
                tmp = tmp.Substring(0, i)
            End If

            arrData(0) = tmp
            arrData(1) = CInt(pstrDlId) - (CInt(tmp) * 256)

            Return arrData

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try

    End Function

#End Region

#Region "  "

    ''' <summary>
    ''' Converts one password digit between the lock's byte form and text. In read mode ("0"), the
    ''' hexadecimal of a byte comes in: "0", an empty slot, gives "" and "A" gives "0". In any other
    ''' mode a digit "0" becomes "10", later turned into byte 10, and all other values pass through
    ''' unchanged.
    ''' </summary>
    Public Function EditPass(ByVal pstrValue As String, ByVal pstrKbn As String) As String

        If pstrKbn = "0" Then
            If pstrValue = "0" Then
                Return ""
            ElseIf pstrValue = "A" Then
                Return "0"
            End If
        Else
            If pstrValue = "0" Then
                Return "1" & "0"
            End If
        End If

        Return pstrValue

    End Function

#End Region

#Region " 運用モード名称取得 "

    ''' <summary>
    ''' Maps mode codes "1", "2" and "3", as returned by GetMode, to the names in STR_MODNAME_USER,
    ''' STR_MODNAME_MST and STR_MODNAME_MNG. Any other code gives "".
    ''' </summary>
    Public Function GetModeName(ByVal pstrModKbn As String) As String
        Dim rtn As String = ""

        Select Case pstrModKbn
            Case "1"
                rtn = STR_MODNAME_USER
            Case "2"
                rtn = STR_MODNAME_MST
            Case "3"
                rtn = STR_MODNAME_MNG
        End Select

        Return rtn

    End Function

#End Region

#Region " メッセージ出力 "
    ''' <summary>
    ''' メッセージ出力
    ''' </summary>
    ''' <param name="pintMsgSeq">メッセージシーケンス</param>
    ''' <param name="pstrParam">メッセージ埋込値（不要な場合はNothing）</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OutputMESSAGE(ByVal pintMsgSeq As Integer, ByVal ParamArray pstrParam() As String) As Integer
        Dim dbTbl As DataTable = New DataTable

        Dim i As Integer = 0
        Dim jRet As Integer = 0

        Dim strMsg As String = ""
        Dim strBtn As String = ""
        Dim strIcon As String = ""

        Try

            ' The message row is fetched by sequence number through GetQTMESSAGE. An unknown
            ' number shows a critical box and returns 0 without showing the message.
            dbTbl = GetQTMESSAGE(pintMsgSeq)

            If dbTbl.Rows.Count = 0 Then
                MsgBox("未登録のメッセージシーケンスが指定されました。" & _
                       "メッセージシーケンス「" & pintMsgSeq & "」", MsgBoxStyle.Critical)
                Return 0
            End If

            strMsg = dbTbl.Rows(0).Item("MESSAGE")
            strBtn = dbTbl.Rows(0).Item("MESSAGE_BTN")
            strIcon = dbTbl.Rows(0).Item("MESSAGE_ICON")

            ' Placeholders are numbered from 1: the first argument replaces "%s1", the second
            ' "%s2", and so on. Called with no extra arguments, the ParamArray is an empty array
            ' and the text is shown as stored.
            If Not pstrParam Is Nothing Then
                For i = 0 To pstrParam.Length - 1
                    strMsg = strMsg.Replace("%s" & i + 1, pstrParam(i))
                Next
            End If

            ' Button code "OK" shows an Information icon for "I" and a Warning icon otherwise, and
            ' the function returns 0. "YN" returns the DialogResult as an integer, Yes being 6 and
            ' No 7. Any other button code shows nothing and returns 0.
            Select Case strBtn
                Case "OK"
                    If strIcon = "I" Then
                        MessageBox.Show(strMsg, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show(strMsg, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                Case "YN"
                    If strIcon = "Q" Then
                        jRet = MessageBox.Show(strMsg, "quameNia　Access Control System", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    Else
                        jRet = MessageBox.Show(strMsg, "quameNia　Access Control System", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    End If
            End Select

            Return jRet

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try

    End Function

#End Region

#Region " メッセージ取得 "

    ''' <summary>
    ''' メッセージ取得
    ''' </summary>
    ''' <param name="pintMsgSeq">メッセージシーケンス</param>
    ''' <param name="pstrParam">メッセージ埋込値（不要な場合はNothing）</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMESSAGE(ByVal pintMsgSeq As Integer, ByVal pstrParam() As String) As String
        ' Same lookup and "%sN" substitution as OutputMESSAGE, but the text is returned instead of
        ' shown. GetRireki and GetDownloadInfo use it for their timeout message. An unknown
        ' sequence shows a critical box and returns "".
        Dim dbTbl As DataTable = New DataTable

        Dim i As Integer = 0

        Dim strMsg As String = ""

        Try

            dbTbl = GetQTMESSAGE(pintMsgSeq)

            If dbTbl.Rows.Count = 0 Then
                MsgBox("未登録のメッセージシーケンスが指定されました。" & _
                       "メッセージシーケンス「" & pintMsgSeq & "」", MsgBoxStyle.Critical)
                Return ""
            End If

            strMsg = dbTbl.Rows(0).Item("MESSAGE")

            If Not pstrParam Is Nothing Then
                For i = 0 To pstrParam.Length - 1
                    strMsg = strMsg.Replace("%s" & i + 1, pstrParam(i))
                Next
            End If


            Return strMsg

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try

    End Function

#End Region

#Region " エラーメッセージのファイル出力 "

    ''' <summary>
    ''' Appends a timestamp line and the message to ErrLog\yyyyMMdd_Err.log under the executable's
    ''' folder, one file per day, creating the folder first when it is missing.
    ''' </summary>
    Public Sub PrintErrMsg(ByVal strErrMsg As String)
        Dim pwrtno As Integer
        Dim strFileName As String = ""

        Try
            If Not Directory.Exists(My.Application.Info.DirectoryPath & "\ErrLog\") Then
                Dim di As System.IO.DirectoryInfo
                di = System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\ErrLog\")
            End If

            ' FreeFile supplies an unused file number, shared by FileOpen, PrintLine and the
            ' FileClose in the Finally block.
            pwrtno = FreeFile()
            strFileName = My.Application.Info.DirectoryPath & "\ErrLog\" & Now.ToString("yyyyMMdd") & "_Err.log"
            FileOpen(pwrtno, strFileName, OpenMode.Append)

            'エラーログに出力
            PrintLine(pwrtno, Now.ToString("yyyy/MM/dd HH:mm:ss"))
            PrintLine(pwrtno, strErrMsg)

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        Finally
            FileClose(pwrtno)
        End Try

    End Sub

#End Region

#Region " File 暗号化 "

    ''' <summary>
    ''' Encrypts sourceFile into destFile with RijndaelManaged under its default mode and padding,
    ''' reading the source in 1024-byte chunks through a CryptoStream. DecryptFile must use the same
    ''' key and IV bytes to read the result back.
    ''' </summary>
    Public Sub EncryptFile(ByVal sourceFile As String, ByVal destFile As String)

        Dim rijn As New RijndaelManaged()
        Try
            ' Key and IV are each 16 bytes of UTF-8 text, which gives a 128-bit key; DecryptFile
            ' sets identical values.
            rijn.Key = System.Text.Encoding.UTF8.GetBytes("ABCDEFGHIJKLMNOP")
            rijn.IV = System.Text.Encoding.UTF8.GetBytes("ABCDEFGHIJKLMNOP")

            'FileStreamの作成
            Dim desFileStream As New System.IO.FileStream(destFile, System.IO.FileMode.Create, System.IO.FileAccess.Write)

            Dim encryptor As ICryptoTransform = rijn.CreateEncryptor()

            'Streamの作成
            Dim encStream As New CryptoStream(desFileStream, encryptor, CryptoStreamMode.Write)

            'ファイルをEncryptしつつ書き込む
            Dim srcFileStream As New FileStream(sourceFile, FileMode.Open, FileAccess.Read)
            Dim data(1023) As Byte
            Dim size As Integer
            Do
                size = srcFileStream.Read(data, 0, data.Length)
                If size = 0 Then Exit Do
                encStream.Write(data, 0, size)
            Loop
            ' The source is closed first. Closing encStream next writes the final padded block,
            ' without which the file would lack its last block and fail to decrypt.
            srcFileStream.Close()

            '閉じる
            encStream.Close()
            encryptor.Dispose()
            desFileStream.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了
        End Try

    End Sub

#End Region

#Region " File 複合化 "
    ''' <summary>
    ''' Decrypts sourceFile into destFile with the same key and IV as EncryptFile and returns True
    ''' on success. The streams are opened before the Try, so a failure to open them passes to the
    ''' caller. A failure while copying closes both file streams, then returns False when Err.Number
    ''' is 5, or shows the error and ends the application otherwise.
    ''' </summary>
    Public Function DecryptFile(ByVal sourceFile As String, ByVal destFile As String) As Boolean

        Dim rijn As New RijndaelManaged()

        rijn.Key = System.Text.Encoding.UTF8.GetBytes("ABCDEFGHIJKLMNOP")
        rijn.IV = System.Text.Encoding.UTF8.GetBytes("ABCDEFGHIJKLMNOP")


        'FileStreamの作成
        Dim fs As New System.IO.FileStream(sourceFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)

        Dim decryptor As ICryptoTransform = rijn.CreateDecryptor()

        'Streamの作成
        Dim decStream As New CryptoStream(fs, decryptor, CryptoStreamMode.Read)
        ' FileMode.Create truncates any existing destFile, so a leftover file with the same name
        ' is replaced.
        Dim desFileStream As New FileStream(destFile, FileMode.Create, FileAccess.Write)

        Dim data(1023) As Byte
        Dim size As Integer
        Try
            'ファイルをDecryptionしつつ読み込む
            Do
                size = decStream.Read(data, 0, data.Length)

                If size = 0 Then Exit Do
                desFileStream.Write(data, 0, size)
            Loop
            desFileStream.Close()
            '閉じる
            decStream.Close()
            decryptor.Dispose()
            fs.Close()

            Return True
        Catch ex As Exception
            desFileStream.Close()
            fs.Close()

            If Err.Number = 5 Then  'DB接続中にEXCELを開いている場合
                Return False

            Else
                MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End     'アプリケーション終了

            End If


        End Try

    End Function

#End Region

#Region " FileとしてSave "
    ''' <summary>
    ''' 作成したファイルを暗号化してSaveするとともに作成済みの台帳は全て削除する
    ''' </summary>
    ''' <param name="pstrSaveFileName">一時ファイル名(FullPath)</param>
    ''' <remarks></remarks>
    Public Sub SaveEncryptFile(ByVal pstrSaveFileName As String)
        ' Encrypts a file in place. The encrypted copy is written to a timestamped .xls in Temp,
        ' the original is deleted, and the copy is written over the original path; then every file
        ' in Temp is removed.
        Dim tmpFile As String = ""
        Try
            ' The name has one-second resolution. A second call within the same second reuses it,
            ' and EncryptFile's FileMode.Create overwrites the earlier file.
            tmpFile = My.Application.Info.DirectoryPath & "\Temp\" & Now.ToString("yyyyMMddHHmmss") & ".xls"

            Call EncryptFile(pstrSaveFileName, tmpFile)     '暗号化ファイルsave
            My.Computer.FileSystem.DeleteFile(pstrSaveFileName)    '元ファイル削除
            File.Copy(tmpFile, pstrSaveFileName, True)      'Tempファイルからコピー
            ' DeleteTempFile empties the whole Temp folder, including any decrypted copy made
            ' earlier by MakeDecryptFile.
            DeleteTempFile()
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了

        End Try


    End Sub

#End Region

#Region " File として作成 "
    ''' <summary>
    ''' Decrypts pstrFileName into a new timestamped .xls in Temp and returns its path, or "" when
    ''' DecryptFile returns False. The copy stays in Temp until DeleteTempFile runs, for instance
    ''' through SaveEncryptFile.
    ''' </summary>
    Public Function MakeDecryptFile(ByVal pstrFileName As String) As String
        Dim tmpFile As String = ""

        Try
            tmpFile = My.Application.Info.DirectoryPath & "\Temp\" & Now.ToString("yyyyMMddHHmmss") & ".xls"

            If DecryptFile(pstrFileName, tmpFile) = True Then
                '正常終了
                Return tmpFile
            Else
                Return ""
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了

        End Try

    End Function

#End Region

#Region " 初期値変換 "

    ''' <summary>
    ''' Returns pDefault, which is Nothing unless given, when pVALUE is DBNull or Nothing. Any other
    ''' value, including "" or 0, is returned unchanged.
    ''' </summary>
    Public Function nvl(ByVal pVALUE As Object, Optional ByVal pDefault As Object = Nothing) As Object
        If IsDBNull(pVALUE) OrElse IsNothing(pVALUE) Then
            Return pDefault
        Else
            Return pVALUE
        End If
    End Function

#End Region

#Region " 一時ファイル　削除 "
    ''' <summary>
    ''' 一時ファイル台帳削除用
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DeleteTempFile()
        Try
            Dim f As String
            ' Deletes every file directly inside Temp; subfolders are not touched. The folder must
            ' exist, as Main ensures, or GetFiles throws and the Catch ends the application.
            For Each f In System.IO.Directory.GetFiles(My.Application.Info.DirectoryPath & "\Temp\", "*.*")
                My.Computer.FileSystem.DeleteFile(f)
            Next f
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了

        End Try

    End Sub
#End Region

#Region "利用規約チェック"
    ''' <summary>
    ''' Returns True only when ACCSEPT in the ini file equals this computer's name, so an ini file
    ''' carried to another computer brings up the terms form again. An empty value returns False.
    ''' </summary>
    Public Function ChkAgree() As Boolean

        Try
            Dim strAgree As String = ""
            strAgree = IniFileGet("ACCSEPT")
            '値がなかったら未読返却
            If strAgree = "" Then
                Return False
            End If
            If strAgree = Environment.MachineName Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.ToString, "quameNia　Access Control System", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End     'アプリケーション終了

        End Try
    End Function
#End Region
#Region " INIファイル操作関数宣言 "

    '** INIファイル操作関数 **
    Public Class IniFileHandler
        ''' <summary>
        ''' ANSI declarations of the Windows profile functions. GetPrivateProfileString copies the
        ''' value, or the default, into the caller's buffer, ends it with a null character, and
        ''' returns the number of characters copied, not counting the null.
        ''' </summary>
        Declare Function GetPrivateProfileString _
            Lib "KERNEL32.DLL" _
            Alias "GetPrivateProfileStringA" _
            (ByVal lpAppName As String, _
             ByVal lpKeyName As String, _
             ByVal lpDefault As String, _
             ByVal lpReturnedString As String, _
             ByVal nSize As Integer, _
             ByVal lpFileName As String) _
        As Integer

        ''' <summary>
        ''' Returns the key's value as an integer, or nDefault when the key is missing.
        ''' </summary>
        Declare Function GetPrivateProfileInt _
            Lib "KERNEL32.DLL" _
            Alias "GetPrivateProfileIntA" _
            (ByVal lpAppName As String, _
             ByVal lpKeyName As String, _
             ByVal nDefault As Integer, _
             ByVal lpFileName As String) _
        As Integer

        ''' <summary>
        ''' Creates the section and key when they are absent. Under the Windows API, a Nothing
        ''' lpKeyName or lpString deletes entries instead of writing them.
        ''' </summary>
        Declare Function WritePrivateProfileString _
            Lib "KERNEL32.DLL" _
            Alias "WritePrivateProfileStringA" _
            (ByVal lpAppName As String, _
             ByVal lpKeyName As String, _
             ByVal lpString As String, _
             ByVal lpFileName As String) _
        As Integer

        Declare Function WritePrivateProfileInt _
            Lib "KERNEL32.DLL" _
            Alias "WritePrivateProfileIntA" _
            (ByVal lpAppName As String, _
             ByVal lpKeyName As String, _
             ByVal lpInt As Integer, _
             ByVal lpFileName As String) _
        As Integer

    End Class
#End Region

End Module
