' Stand-in for the door lock on the far side of the serial line (mdlMain.Functions.vb ConnectInterLock ..
' UpdIdmInfo, and the "F" card frames frmUserEdit's Timer reads). Written from what that code sends
' and parses; see stubs/devices.sh for how it is started.
'
'   mono DoorLock.exe serve [line]       plays the lock on [line] (default $DOORLOCK_DIR/pty)
'   mono DoorLock.exe touch <16 hex>     touches a card on the running lock
'
' Frames both ways: 02 len code data.. xor 03, len = 1 + data bytes, xor over code and data.
' Replies: "A" + the command's code + its data; "Z" + the code when a list has no more rows;
' "F" + the card's 8 ID bytes, sent unasked when a card is touched while the program is connected.
' A table row (a password or a key) is 16 bytes, as M, B and K send it: kind (1 master password,
' 3 user password, 4 or 2 key rank), then for a password up to 15 digits (digit 0 coded 10, unused
' 0), for a key its number and 8 ID bytes. State is kept in memory for the life of the process.
' Event codes (GetRireki, QTEVENT): 91/92 opened by an M card (rank 2) / user card, 96 card refused,
' 9A/9B and 9F/A0 M / user card registered and deleted by an upload, A1 clock
' set, A2 ID changed, A3 initialised, A5 + mode, A6 + 0 master / 1 user password changed.
Imports System.IO
Imports System.Threading

Module DoorLock

    Private ReadOnly m_Dir As String = If(Environment.GetEnvironmentVariable("DOORLOCK_DIR"), "/tmp/doorlock")
    Private ReadOnly m_Gate As New Object

    ' The lock's state
    Private m_Id As Integer = 0                          ' lock ID (0000 for a new lock)
    Private m_ClockOffset As TimeSpan = TimeSpan.Zero    ' lock clock = PC clock + offset
    Private m_Mode As Byte                               ' 1 user, 2 master, 3 management
    Private m_Master As Byte()                           ' table row kind 1
    Private m_User As Byte()                             ' table row kind 3
    Private m_Keys As New List(Of Byte())                ' table rows of the keys
    Private ReadOnly m_Log As New Queue(Of Byte())       ' event records not yet handed out
    Private m_Connected As Boolean
    Private m_Upload As List(Of Byte())                  ' keys received since "k", until "Z"
    Private m_Row As Integer                             ' next row handed out by "D"

    Private m_Line As FileStream
    Private ReadOnly m_In(255) As Byte
    Private m_InLen As Integer
    Private m_InPos As Integer

    Function Main(ByVal args() As String) As Integer
        If args.Length = 2 AndAlso args(0) = "touch" Then Return SendTouch(args(1))
        If args.Length = 0 OrElse args(0) <> "serve" Then
            Console.Error.WriteLine("usage: DoorLock.exe serve [line] | touch <16 hex digits>")
            Return 2
        End If
        Directory.CreateDirectory(Path.Combine(m_Dir, "touch"))
        Reset()
        Dim t As New Thread(AddressOf WatchTouches) With {.IsBackground = True}
        t.Start()
        Dim line = If(args.Length > 1, args(1), Path.Combine(m_Dir, "pty"))
        m_Line = New FileStream(line, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
        Console.WriteLine("ready on " & line)
        Do
            Dim frame = ReadFrame()
            If frame IsNot Nothing Then
                SyncLock m_Gate
                    Try
                        Answer(frame(0), frame.Skip(1).ToArray())
                    Catch ex As Exception When TypeOf ex IsNot IOException
                        Send("N"c, frame(0))                ' data the command cannot take
                    End Try
                End SyncLock
            End If
        Loop
    End Function

    ''' <summary>Back to a new lock's settings and key table (the ID, clock and log stay).</summary>
    Private Sub Reset()
        m_Mode = 1
        m_Master = PassRow(1, "5678")
        m_User = PassRow(3, "1234")
        m_Keys = New List(Of Byte())
        m_Upload = Nothing
    End Sub

    Private Function PassRow(ByVal kind As Byte, ByVal digits As String) As Byte()
        Dim row(15) As Byte
        row(0) = kind
        For i = 0 To digits.Length - 1
            row(i + 1) = If(digits(i) = "0"c, 10, CByte(Val(digits(i))))
        Next
        Return row
    End Function

#Region " Serial line "

    Private Function NextByte() As Integer
        Do While m_InPos >= m_InLen
            m_InPos = 0
            Try
                m_InLen = m_Line.Read(m_In, 0, m_In.Length)
            Catch ex As IOException
                m_InLen = 0
            End Try
            If m_InLen <= 0 Then Thread.Sleep(50)
        Loop
        m_InPos += 1
        Return m_In(m_InPos - 1)
    End Function

    ''' <summary>Next well-formed frame's code and data; Nothing for a damaged one.</summary>
    Private Function ReadFrame() As Byte()
        Do While NextByte() <> &H2
        Loop
        Dim len = NextByte()
        If len = 0 Then Return Nothing
        Dim body(len - 1) As Byte
        Dim sum As Integer = 0
        For i = 0 To len - 1
            body(i) = CByte(NextByte())
            sum = sum Xor body(i)
        Next
        If NextByte() <> sum OrElse NextByte() <> &H3 Then Return Nothing
        Return body
    End Function

    ''' <summary>Writes one frame in a single write, so the program's one read after its sleep gets all of it.</summary>
    Private Sub Send(ByVal code As Char, ByVal ParamArray data() As Byte)
        Dim f As New List(Of Byte) From {&H2, CByte(data.Length + 1), CByte(AscW(code))}
        f.AddRange(data)
        Dim sum As Byte = CByte(AscW(code))
        For Each b In data
            sum = sum Xor b
        Next
        f.Add(sum)
        f.Add(&H3)
        m_Line.Write(f.ToArray(), 0, f.Count)
        m_Line.Flush()
    End Sub

    Private Sub Ack(ByVal cmd As Byte, ByVal ParamArray data() As Byte)
        Send("A"c, {cmd}.Concat(data).ToArray())
    End Sub

#End Region

#Region " Commands "

    Private Sub Answer(ByVal cmd As Byte, ByVal data() As Byte)
        Select Case ChrW(cmd)
            Case "C"c                                    ' connect
                m_Connected = True
                Ack(cmd)
            Case "R"c                                    ' disconnect
                m_Connected = False
                Ack(cmd)
            Case "p"c                                    ' ID, high and low byte
                Ack(cmd, CByte(m_Id \ 256), CByte(m_Id Mod 256))
            Case "v"c                                    ' firmware version 1.0 (read as the hex digits "10")
                Ack(cmd, &H10)
            Case "V"c                                    ' battery 3.0 V (hex digits "30")
                Ack(cmd, &H30)
            Case "t"c                                    ' clock, BCD yy MM dd HH mm ss
                Ack(cmd, Bcd(Now.Add(m_ClockOffset)))
            Case "u"c
                Ack(cmd, m_Mode)
            Case "m"c
                Ack(cmd, m_Master)
            Case "b"c
                Ack(cmd, m_User)
            Case "e"c                                    ' number of events not yet handed out
                Ack(cmd, CByte(m_Log.Count \ 256), CByte(m_Log.Count Mod 256))
            Case "E"c                                    ' oldest event, handed out once
                If m_Log.Count = 0 Then Send("Z"c, cmd) Else Ack(cmd, m_Log.Dequeue())
            Case "d"c                                    ' rows of the table: the two password rows, then the keys
                m_Row = 0
                Ack(cmd, CByte(2 + m_Keys.Count))
            Case "D"c
                Dim rows = {m_Master, m_User}.Concat(m_Keys).ToList()
                If m_Row < rows.Count Then
                    m_Row += 1
                    Ack(cmd, rows(m_Row - 1))
                Else
                    Send("Z"c, cmd)
                End If
            Case "I"c                                    ' initialise
                Reset()
                LogEvent(&HA3)
                Ack(cmd)
            Case "P"c                                    ' set ID
                m_Id = data(0) * 256 + data(1)
                LogEvent(&HA2)
                Ack(cmd)
            Case "T"c                                    ' set clock
                Dim d As New DateTime(2000 + FromBcd(data(0)), FromBcd(data(1)), FromBcd(data(2)), FromBcd(data(3)), FromBcd(data(4)), FromBcd(data(5)))
                m_ClockOffset = d - Now
                LogEvent(&HA1)
                Ack(cmd)
            Case "M"c, "B"c                              ' set master / user password (a table row)
                If cmd = AscW("M"c) Then m_Master = data.Take(16).ToArray() Else m_User = data.Take(16).ToArray()
                LogEvent(&HA6, If(cmd = AscW("M"c), 0, 1))
                Ack(cmd)
            Case "U"c                                    ' set mode
                m_Mode = data(0)
                LogEvent(&HA5, data(0))
                Ack(cmd)
            Case "k"c                                    ' key upload begins
                m_Upload = New List(Of Byte())
                Ack(cmd)
            Case "K"c                                    ' one key row
                If m_Upload Is Nothing Then m_Upload = New List(Of Byte())
                m_Upload.Add(data.Take(16).ToArray())
                Ack(cmd)
            Case "Z"c                                    ' key upload ends: the uploaded rows replace the key table
                If m_Upload IsNot Nothing Then
                    For Each r In m_Keys.Where(Function(o) Find(m_Upload, o) Is Nothing)
                        LogEvent(If(r(0) = 2, &H9F, &HA0), KeyId(r))
                    Next
                    For Each r In m_Upload.Where(Function(n) Find(m_Keys, n) Is Nothing)
                        LogEvent(If(r(0) = 2, &H9A, &H9B), KeyId(r))
                    Next
                    m_Keys = m_Upload
                    m_Upload = Nothing
                End If
                Ack(cmd)
            Case Else
                Send("N"c, cmd)
        End Select
    End Sub

    Private Function KeyId(ByVal row() As Byte) As Byte()
        Return row.Skip(2).Take(8).ToArray()
    End Function

    Private Function Find(ByVal rows As List(Of Byte()), ByVal row() As Byte) As Byte()
        Return rows.FirstOrDefault(Function(r) KeyId(r).SequenceEqual(KeyId(row)))
    End Function

    ''' <summary>An event record: BCD date and time, event code, 8 bytes (a key ID, or the changed table / mode first).</summary>
    Private Sub LogEvent(ByVal code As Byte, ByVal ParamArray detail() As Byte)
        Dim rec(14) As Byte
        Bcd(Now.Add(m_ClockOffset)).CopyTo(rec, 0)
        rec(6) = code
        detail.CopyTo(rec, 7)
        m_Log.Enqueue(rec)
    End Sub

    Private Function Bcd(ByVal d As DateTime) As Byte()
        Return {d.Year Mod 100, d.Month, d.Day, d.Hour, d.Minute, d.Second}.Select(Function(n) CByte((n \ 10) * 16 + n Mod 10)).ToArray()
    End Function

    Private Function FromBcd(ByVal b As Byte) As Integer
        Return (b >> 4) * 10 + (b And 15)
    End Function

#End Region

#Region " Card touches "

    Private Function IdBytes(ByVal hex As String) As Byte()
        If hex.Length <> 16 OrElse Not hex.All(AddressOf Uri.IsHexDigit) Then Return Nothing
        Return Enumerable.Range(0, 8).Select(Function(i) Convert.ToByte(hex.Substring(i * 2, 2), 16)).ToArray()
    End Function

    ''' <summary>Client side: hands the card to the running lock through its touch folder.</summary>
    Private Function SendTouch(ByVal hex As String) As Integer
        If IdBytes(hex) Is Nothing Then
            Console.Error.WriteLine("a card ID is 16 hex digits")
            Return 2
        End If
        Dim dir = Path.Combine(m_Dir, "touch")
        Dim tmp = Path.Combine(dir, Guid.NewGuid().ToString("N"))
        File.WriteAllText(tmp, hex.ToUpperInvariant())
        File.Move(tmp, tmp & ".id")
        Return 0
    End Function

    Private Sub WatchTouches()
        Dim dir = Path.Combine(m_Dir, "touch")
        Do
            For Each f In Directory.GetFiles(dir, "*.id").OrderBy(Function(n) File.GetLastWriteTimeUtc(n))
                Dim id = IdBytes(File.ReadAllText(f).Trim())
                File.Delete(f)
                If id IsNot Nothing Then
                    SyncLock m_Gate
                        Touch(id)
                    End SyncLock
                End If
            Next
            Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>A card held to the lock: it opens for a key in its table and refuses any other card.</summary>
    Private Sub Touch(ByVal id() As Byte)
        Dim key = Find(m_Keys, New Byte() {0, 0}.Concat(id).ToArray())
        If key Is Nothing Then
            LogEvent(&H96, id)
            Console.WriteLine("refused " & BitConverter.ToString(id))
        Else
            LogEvent(If(key(0) = 2, &H91, &H92), id)
            Console.WriteLine("opened for " & BitConverter.ToString(id))
        End If
        If m_Connected Then Send("F"c, id)
    End Sub

#End Region

End Module
