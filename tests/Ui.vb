' Test helper: runs the program's forms on one UI thread, answers its message boxes and dialogs as a
' user would, and gives each test a fresh copy of the shipped database and INI file.
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Ui
    Private host As Control
    Private ReadOnly answers As New Queue(Of String)
    Private ReadOnly handlers As New List(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    Private ReadOnly seen As New HashSet(Of Form)
    ''' <summary>The texts of the message boxes shown since the last Fresh.</summary>
    Public ReadOnly Shown As New List(Of String)
    Public ReadOnly Dir As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>Runs body on the UI thread with a fresh database and INI; message boxes with no
    ''' answer queued are closed with their first button.</summary>
    Public Sub Run(body As Action)
        If host Is Nothing Then Start()
        Dim err As Exception = Nothing
        Dim done As New ManualResetEvent(False)
        host.BeginInvoke(New MethodInvoker(Sub()
                                          Try
                                              Fresh()
                                              body()
                                          Catch ex As Exception
                                              err = ex
                                          Finally
                                              For Each f In Application.OpenForms.Cast(Of Form).ToList()
                                                  f.Dispose()
                                              Next
                                              done.Set()
                                          End Try
                                      End Sub))
        If Not done.WaitOne(180000) Then Throw New TimeoutException("the program did not finish: " & String.Join(" / ", Shown))
        If err IsNot Nothing Then ExceptionDispatchInfo.Capture(err).Throw()
    End Sub

    Private Sub Start()
        Dim ready As New ManualResetEvent(False)
        Dim t As New Thread(Sub()
                                host = New Control
                                host.CreateControl()
                                Dim timer As New Windows.Forms.Timer With {.Interval = 100}
                                AddHandler timer.Tick, AddressOf Tick
                                timer.Start()
                                ready.Set()
                                Application.Run()
                            End Sub)
        t.IsBackground = True
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        ready.WaitOne()
    End Sub

    Private Sub Fresh()
        answers.Clear() : handlers.Clear() : Shown.Clear()
        ' the program's own state as a new start leaves it (Main makes the Temp folder)
        g_blnConnectFlg = False : g_SearchFlg = False : g_SearchSpdDbWhere = "" : g_MaxUser = 0 : Db_trn = Nothing
        Directory.CreateDirectory(Dir & "Temp")
        MDB_Disconnect()
        g_MdbPath = Dir.TrimEnd("/"c) & g_MdbFileName
        For Each f In {g_MdbFileName.Replace("\", "/").TrimStart("/"c), g_IniFileName}
            If Not File.Exists(Dir & f & ".orig") Then File.Copy(Dir & f, Dir & f & ".orig")
            File.Copy(Dir & f & ".orig", Dir & f, True)
        Next
        MDB_Connect(g_MdbPath)
    End Sub

    ''' <summary>Logs in through frmLogin as the first administrator (1/1) and runs act on the main
    ''' window it opens, inside that window's modal loop; then ends the program with 終了's Yes.</summary>
    Public Sub LoggedIn(act As Action(Of frmMain))
        Dim err As Exception = Nothing
        Run(Sub()
                Dim login As New frmLogin
                login.Show()
                login.txtUserId.Text = "1"
                login.txtPassword.Text = "1"
                OnForm(Of frmMain)(Sub(m)
                                       Try
                                           act(m)
                                       Catch ex As Exception
                                           err = ex
                                       End Try
                                       answers.Clear()
                                       Answer("Yes")
                                       m.Close()
                                   End Sub)
                login.btnOK.PerformClick()
            End Sub)
        If err IsNot Nothing Then ExceptionDispatchInfo.Capture(err).Throw()
    End Sub

    ''' <summary>Answers the next message boxes with these buttons ("Yes", "No", "OK").</summary>
    Public Sub Answer(ParamArray buttons As String())
        For Each b In buttons
            answers.Enqueue(b)
        Next
    End Sub

    ''' <summary>Runs act on the next open form of type T, inside the modal loop that shows it, once it has been
    ''' shown (Mono pumps messages inside a form's Load, where act would otherwise run before Load ends).</summary>
    Public Sub OnForm(Of T As Form)(act As Action(Of T))
        handlers.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
                     Function(f) TypeOf f Is T AndAlso f.Visible AndAlso CBool(GetType(Form).GetField("shown_raised", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)),
                     Sub(f) act(CType(f, T))))
    End Sub

    ''' <summary>Answers the next file or folder dialog with path (Nothing cancels it).</summary>
    Public Sub FileAnswer(path As String)
        handlers.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
                     Function(f) TypeOf Owner(f) Is FileDialog OrElse TypeOf Owner(f) Is FolderBrowserDialog,
                     Sub(f)
                         Dim d = Owner(f)
                         If path Is Nothing Then
                             f.DialogResult = DialogResult.Cancel
                         ElseIf TypeOf d Is FileDialog Then
                             CType(Field(d, "fileNameComboBox"), Control).Text = path
                             CType(Field(d, "openSaveButton"), Button).PerformClick()
                         Else
                             CType(d, FolderBrowserDialog).SelectedPath = path
                             f.DialogResult = DialogResult.OK
                         End If
                     End Sub))
    End Sub

    ''' <summary>The common dialog that a dialog form shows, or Nothing.</summary>
    Public Function Owner(f As Form) As Object
        Dim fi = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(fi Is Nothing, Nothing, fi.GetValue(f))
    End Function

    Private Function Field(o As Object, name As String) As Object
        Return GetType(FileDialog).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o)
    End Function

    ''' <summary>Lets the UI thread process its queued events (timers, posted clicks) for ms milliseconds.</summary>
    Public Sub Pump(ms As Integer)
        Dim until = Now.AddMilliseconds(ms)
        Do While Now < until
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>Picks a row of a grid as a user clicks it (the grid's current cell moves, LeaveCell follows).</summary>
    Public Sub Pick(spd As FarPoint.Win.Spread.FpSpread, row As Integer, Optional col As Integer = 1)
        Pump(50)
        Dim g = spd.Controls.OfType(Of DataGridView)().First()
        g.CurrentCell = g(col, row)
    End Sub

    Private Sub Tick(sender As Object, e As EventArgs)
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            If seen.Contains(f) OrElse f.IsDisposed Then Continue For
            If Environment.GetEnvironmentVariable("UI_TRACE") IsNot Nothing Then Console.Error.WriteLine("form: " & f.GetType().FullName & " " & f.Text)
            If f.GetType().Name = "MessageBoxForm" Then
                seen.Add(f)
                Shown.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                Dim buttons = f.Controls.OfType(Of Button)().ToList()
                Dim want = If(answers.Count > 0, answers.Dequeue(), buttons(0).Text)
                Dim click As MethodInvoker = AddressOf buttons.First(Function(b) b.Text = want).PerformClick
                If f.InvokeRequired Then f.BeginInvoke(click) Else click()
                Continue For
            End If
            Dim h = handlers.FirstOrDefault(Function(x) x.Key(f))
            If h.Value Is Nothing Then Continue For
            seen.Add(f)
            handlers.Remove(h)
            ' posted, so that a dialog the action opens gets this timer's ticks in its own loop
            ' (a form of another UI thread, e.g. mdlMain.Main's, gets it in that thread's loop)
            Dim target As Control = If(f.InvokeRequired, f, host)
            target.BeginInvoke(New MethodInvoker(Sub() h.Value.Invoke(f)))
        Next
    End Sub
End Module
