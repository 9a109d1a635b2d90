' Sets up the main form's initial display and saves and restores its window position and size.
' initDisp hides every function button and every tab except the first. It then shows only the tabs
' and buttons whose permission flag on the first login-user entry equals 1. Next it puts the
' connection controls and status labels into the unconnected state and runs initTabs0 through
' initTabs5. SaveInitFrm writes the TOP, LEFT, WIDTH, HEIGHT and WINDOWSTATE keys to the INI file,
' and SetInitFrm reads the same keys back to place the window.
#Region "Imports"
Imports System.Xml.Serialization
Imports System.Security.Cryptography
Imports FarPoint.Win.Spread

Imports FarPoint.Excel
Imports JRO
Imports System.Threading
Imports System.Runtime.CompilerServices

Imports System.Runtime.InteropServices
Imports System.Threading.Thread
Imports System.ComponentModel

Imports System.Data.OleDb
#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "画面の初期表示"

    ''' <summary>
    ''' 画面の初期表示
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub initDisp()

        '******************************************************************************
        '機能：データ一覧の画面項目の初期化を行う。
        '引数：なし
        '戻値：なし
        '******************************************************************************

        '機能ボタンの非表示
        tlsMenuFunc01.Visible = False
        tlsSepFunc01.Visible = False
        tlsMenuFunc02.Visible = False
        tlsSepFunc02.Visible = False
        tlsMenuFunc03.Visible = False
        tlsSepFunc03.Visible = False
        tlsMenuFunc04.Visible = False
        tlsSepFunc04.Visible = False
        tlsMenuFunc05.Visible = False
        tlsSepFunc05.Visible = False
        tlsMenuFunc06.Visible = False


        'タブ[参照][鍵][ユーザ][利用状況]を非表示
        For i = 2 To utbMain.Tabs.Count
            ' The loop runs from 2 and subtracts 1, so tab index 0 keeps its current visibility.
            ' With six tabs, indexes 1 through 5 are hidden.
            utbMain.Tabs(i - 1).Visible = False
        Next

        ' Only entry 0 of g_LoginUserAuth is checked; the login label below also reads entry 0
        ' directly.
        Dim userIndex As Integer = 0

        ' The first function button is shown for every user, whatever the permission flags.
        tlsMenuFunc01.Visible = True

        ' Each flag must equal exactly 1. Any other value leaves that tab, its button and its
        ' separator hidden.
        If g_LoginUserAuth(userIndex).AUTH_REFER = 1 Then
            'タブ[参照]を表示
            utbMain.Tabs(2).Visible = True
            '機能ボタンの表示
            tlsMenuFunc03.Visible = True
            tlsSepFunc02.Visible = True
        End If

        If g_LoginUserAuth(userIndex).AUTH_KEY = 1 Then
            'タブ[鍵]を表示
            utbMain.Tabs(3).Visible = True
            '機能ボタンの表示
            tlsMenuFunc04.Visible = True
            tlsSepFunc03.Visible = True
        End If

        If g_LoginUserAuth(userIndex).AUTH_USER = 1 Then
            'タブ[ユーザ]を表示
            utbMain.Tabs(4).Visible = True
            '機能ボタンの表示
            tlsMenuFunc05.Visible = True
            tlsSepFunc04.Visible = True
        End If

        If g_LoginUserAuth(userIndex).AUTH_DATA = 1 Then
            'タブ[利用状況]を表示
            utbMain.Tabs(5).Visible = True
            '機能ボタンの表示
            tlsMenuFunc06.Visible = True
            tlsSepFunc05.Visible = True
        End If

        ' Connect is enabled and Disconnect is disabled, which matches the red "not connected"
        ' label set below.
        btnConn.Enabled = True
        tlsMenuConn.Enabled = True
        btnDisconn.Enabled = False
        tlsMenuDisconn.Enabled = False

        '開錠予約
        lblDisconn.Visible = True

        'ログインユーザ
        lblLogin.Text = "ログイン情報 ［ " & g_LoginUserAuth(0).USERID & "：" & g_LoginUserAuth(0).USERNM & " ］"

        '接続先
        lblDoorlock_1.Text = "接続先 "
        lblDoorlock_2.Text = "［未接続］"
        lblDoorlock_2.Font = New Font("MS UI Gothic", 12, FontStyle.Bold)
        lblDoorlock_2.ForeColor = Color.Red

        ' Both timers are left stopped in the initial state.
        Timer.Enabled = False
        TimerDlDate.Enabled = False

        '各タブの初期表示
        initTabs0()
        ' initTabs0 runs first and, through SetDlList, fills the data list.
        initTabs1()
        initTabs2()
        initTabs3()
        initTabs4()
        initTabs5()

    End Sub


    Private Sub SetInitFrm()
        Dim frmTop As String = ""
        Dim frmLeft As String = ""
        Dim frmWidth As String = ""
        Dim frmHeight As String = ""
        Dim frmWindowState As String = ""

        ' ウィンドウの大きさを取得
        frmTop = mdlMain.IniFileGet("TOP")
        frmLeft = mdlMain.IniFileGet("LEFT")
        frmWidth = mdlMain.IniFileGet("WIDTH")
        frmHeight = mdlMain.IniFileGet("HEIGHT")
        frmWindowState = mdlMain.IniFileGet("WINDOWSTATE")

        ' All four stored values equal to "0" are taken as the first launch. On a 1920x1080
        ' primary screen the form becomes 1728x972, with top 54 and left 96, which centres it.
        If frmTop = "0" AndAlso frmLeft = "0" AndAlso frmWidth = "0" AndAlso _
            frmHeight = "0" Then
            ' 初期の設定はINIファイルに記録がないので、初めての起動時となる
            Me.Width = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 0.9
            Me.Height = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 0.9
            Me.Top = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - _
                Me.Height) / 2
            Me.Left = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - _
                Me.Width) / 2

            ' A stored WINDOWSTATE of "2" maximizes the form even on the first-launch path.
            If frmWindowState = "2" Then
                ' 最大化
                Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
            End If

        Else
            ' 初めての起動時ではない場合
            Me.Top = CInt(frmTop)
            ' CInt throws if a stored value is not numeric, so these INI entries must hold
            ' integers.
            Me.Left = CInt(frmLeft)
            Me.Width = CInt(frmWidth)
            Me.Height = CInt(frmHeight)

            ' A stored top beyond ±700 or a left beyond ±1000 is treated as off screen. For
            ' example, a top of 800 recentres the window using the stored width and height.
            If CInt(frmTop) > 700 OrElse CInt(frmLeft) > 1000 OrElse CInt(frmTop) < -700 OrElse CInt(frmLeft) < -1000 Then
                Me.Top = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - _
                    Me.Height) / 2
                Me.Left = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - _
                    Me.Width) / 2
            End If

            ' A stored minimized state is not restored. The stored size is replaced with the 90%
            ' centred layout, so the form opens in the normal state.
            If frmWindowState = "1" Then
                ' 最小化
                Me.Width = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 0.9
                Me.Height = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 0.9
                Me.Top = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - _
                    Me.Height) / 2
                Me.Left = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - _
                    Me.Width) / 2
            End If

            If frmWindowState = "2" Then
                ' 最大化
                Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
            End If
        End If
    End Sub


    ''' <summary>
    ''' 終了時ウィンドウの状態を保存する
    ''' </summary>
    ''' <remarks>現在のウィンドウの状態をINIファイルに書き込む</remarks>
    Private Sub SaveInitFrm()
        ' For a maximized or minimized window only WINDOWSTATE is written. The earlier TOP, LEFT,
        ' WIDTH and HEIGHT values remain and are what SetInitFrm reads next time.
        If Me.WindowState = System.Windows.Forms.FormWindowState.Maximized Then
            mdlMain.IniFileWrite("WINDOWSTATE", CStr(2))
        ElseIf Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
            mdlMain.IniFileWrite("WINDOWSTATE", CStr(1))
        Else
            ' 通常の状態の場合は、大きさを記録
            mdlMain.IniFileWrite("TOP", CStr(Me.Top))
            mdlMain.IniFileWrite("LEFT", CStr(Me.Left))
            mdlMain.IniFileWrite("WIDTH", CStr(Me.Width))
            mdlMain.IniFileWrite("HEIGHT", CStr(Me.Height))
            mdlMain.IniFileWrite("WINDOWSTATE", CStr(0))
        End If
    End Sub

    ''' <summary>
    ''' Resets the first tab. txtInfo01 and txtInfo06 are cleared and made editable again with the
    ''' normal window background. txtInfo02 through txtInfo05 only have their text cleared.
    ''' </summary>
    Private Sub initTabs0()


        'テキストボックスの初期化
        txtInfo01.Text = ""
        txtInfo01.ReadOnly = False
        txtInfo01.BackColor = System.Drawing.SystemColors.Window
        txtInfo01.TabStop = True

        txtInfo06.Text = ""
        txtInfo06.ReadOnly = False
        txtInfo06.BackColor = System.Drawing.SystemColors.Window
        txtInfo06.TabStop = True

        txtInfo02.Text = ""
        txtInfo03.Text = ""
        txtInfo04.Text = ""
        txtInfo05.Text = ""

        '****************************************
        '一覧選択時の操作
        '****************************************

        '選択データ抽出処理実行
        SetDlList()

        '更新・削除ボタンの初期化
        btnDLListUpd.Enabled = True
        ' The update and delete buttons are enabled only after SetDlList has returned.
        btnDLListDelete.Enabled = True


    End Sub

#End Region

End Class
