Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents utbMain As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents utbUpdate As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage2 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl4 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl5 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl6 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl7 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents UltraTabPageControl8 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl9 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents UltraTabPageControl10 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents numNewDLId As GrapeCity.Win.Input.Number
    Friend WithEvents txtDLId As System.Windows.Forms.TextBox
    Friend WithEvents UltraTabPageControl11 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents txtCurDate As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnIdUpdate As System.Windows.Forms.Button
    Friend WithEvents datNewDate As GrapeCity.Win.Input.Date
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents btnDisconn As System.Windows.Forms.Button
    Friend WithEvents btnConn As System.Windows.Forms.Button
    Friend WithEvents btnDateUpdate As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnMpwdUpdate As System.Windows.Forms.Button
    Friend WithEvents txtNewMPwd As System.Windows.Forms.TextBox
    Friend WithEvents txtMPwd As System.Windows.Forms.TextBox
    Friend WithEvents btnUpwdUpdate As System.Windows.Forms.Button
    Friend WithEvents txtNewUPwd As System.Windows.Forms.TextBox
    Friend WithEvents txtUPwd As System.Windows.Forms.TextBox
    Friend WithEvents btnModeUpdate As System.Windows.Forms.Button
    Friend WithEvents cmbNewMode As System.Windows.Forms.ComboBox
    Friend WithEvents txtMode As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblIniWarning As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents btnInitial As System.Windows.Forms.Button
    Friend WithEvents lblModWarning As System.Windows.Forms.Label
    Friend WithEvents tlsMenuProc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsMenuFunc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsMenuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblLogin As System.Windows.Forms.Label
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents lblDisconn As System.Windows.Forms.Label
    Friend WithEvents lblInfo03 As System.Windows.Forms.Label
    Friend WithEvents lblInfo02 As System.Windows.Forms.Label
    Friend WithEvents lblInfo01 As System.Windows.Forms.Label
    Friend WithEvents lblInfo05 As System.Windows.Forms.Label
    Friend WithEvents lblInfo04 As System.Windows.Forms.Label
    Friend WithEvents txtInfo05 As System.Windows.Forms.TextBox
    Friend WithEvents txtInfo04 As System.Windows.Forms.TextBox
    Friend WithEvents txtInfo03 As System.Windows.Forms.TextBox
    Friend WithEvents txtInfo02 As System.Windows.Forms.TextBox
    Friend WithEvents txtUserNm As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents txtPwd As System.Windows.Forms.TextBox
    Friend WithEvents txtPwdConfirm As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtUserId As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkUpdate1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkAuth3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkAuth2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkAuth1 As System.Windows.Forms.CheckBox
    Friend WithEvents btnUserSave As System.Windows.Forms.Button
    Friend WithEvents btnUserNew As System.Windows.Forms.Button
    Friend WithEvents spdUser As FarPoint.Win.Spread.FpSpread
    Friend WithEvents FpSpread1_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents btnUserDel As System.Windows.Forms.Button
    Friend WithEvents btnRefDL As System.Windows.Forms.Button
    Friend WithEvents lblDL As System.Windows.Forms.Label
    Friend WithEvents UltraTabPageControl12 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents chkAuth4 As System.Windows.Forms.CheckBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents datCondTime2 As GrapeCity.Win.Input.Date
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents datCondTime1 As GrapeCity.Win.Input.Date
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents cmbCondDLId As System.Windows.Forms.ComboBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents datCondDate2 As GrapeCity.Win.Input.Date
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents datCondDate1 As GrapeCity.Win.Input.Date
    Friend WithEvents cmbCondEvent As System.Windows.Forms.ComboBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents spdRefer As FarPoint.Win.Spread.FpSpread
    Friend WithEvents FpSpread2_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents btnRefExec As System.Windows.Forms.Button
    Friend WithEvents btnFolderOpen1 As System.Windows.Forms.Button
    Friend WithEvents txtDataBackup As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents btnDataBackup As System.Windows.Forms.Button
    Friend WithEvents btnDataRestore As System.Windows.Forms.Button
    Friend WithEvents btnFolderOpen2 As System.Windows.Forms.Button
    Friend WithEvents txtDataRestore As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents btnRefExcel As System.Windows.Forms.Button
    Friend WithEvents btnRefClear As System.Windows.Forms.Button
    Friend WithEvents txtNewDLName As System.Windows.Forms.TextBox
    Friend WithEvents txtDLName As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents lblDoorlock_1 As System.Windows.Forms.Label
    Friend WithEvents txtInfo06 As System.Windows.Forms.TextBox
    Friend WithEvents btnDBRefresh As System.Windows.Forms.Button
    Friend WithEvents btnDBSend As System.Windows.Forms.Button
    Friend WithEvents btnDBDel As System.Windows.Forms.Button
    Friend WithEvents tlsMenuConn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tlsMenuDisconn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tlsMenuEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsMenuFunc01 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsSepFunc01 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tlsMenuFunc02 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsSepFunc02 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tlsMenuFunc03 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsSepFunc03 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tlsMenuFunc04 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsSepFunc04 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tlsMenuFunc05 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsSepFunc05 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tlsMenuFunc06 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtNewMPwd2 As System.Windows.Forms.TextBox
    Friend WithEvents txtMPwd2 As System.Windows.Forms.TextBox
    Friend WithEvents lblNewMPwd2 As System.Windows.Forms.Label
    Friend WithEvents lblMPwd2 As System.Windows.Forms.Label
    Friend WithEvents grpDLList As System.Windows.Forms.GroupBox
    Friend WithEvents spdDLList As FarPoint.Win.Spread.FpSpread
    Friend WithEvents FpSpread1_SheetView2 As FarPoint.Win.Spread.SheetView
    Friend WithEvents chkPCTime As System.Windows.Forms.CheckBox
    Friend WithEvents btnInpFile As System.Windows.Forms.Button
    Friend WithEvents btnDBUpd As System.Windows.Forms.Button
    Friend WithEvents btnDLListDelete As System.Windows.Forms.Button
    Friend WithEvents btnDLListUpd As System.Windows.Forms.Button
    Friend WithEvents SerialPort As System.IO.Ports.SerialPort
    Friend WithEvents txtNameRirekiJkn As System.Windows.Forms.TextBox
    Friend WithEvents txtIdmRirekiJkn As System.Windows.Forms.TextBox
    Friend WithEvents lblDoorlock_2 As System.Windows.Forms.Label
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Friend WithEvents txtInfo01 As GrapeCity.Win.Input.Number
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents spdDb As FarPoint.Win.Spread.FpSpread
    Friend WithEvents spdDb_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents spdEditList As FarPoint.Win.Spread.FpSpread
    Friend WithEvents spdEditList_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents btnEditListDel As System.Windows.Forms.Button
    Friend WithEvents btnDlDL As System.Windows.Forms.Button
    Friend WithEvents btnListUp As System.Windows.Forms.Button
    Friend WithEvents btnLsitDL As System.Windows.Forms.Button
    Friend WithEvents btnOpenList As System.Windows.Forms.Button
    Friend WithEvents btnExpList As System.Windows.Forms.Button
    Friend WithEvents btnRefRireki As System.Windows.Forms.Button
    Friend WithEvents spdRefer_Taihi As FarPoint.Win.Spread.FpSpread
    Friend WithEvents spdRefer_Taihi_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents btnOpenData As System.Windows.Forms.Button
    Friend WithEvents btnExpData As System.Windows.Forms.Button
    Friend WithEvents spdDb_Taihi As FarPoint.Win.Spread.FpSpread

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab6 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab7 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab8 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab9 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab10 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab11 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab12 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim ComboBoxCellType1 As FarPoint.Win.Spread.CellType.ComboBoxCellType = New FarPoint.Win.Spread.CellType.ComboBoxCellType()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.tlsMenuProc = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlsMenuConn = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tlsMenuDisconn = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tlsMenuEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlsMenuFunc = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlsMenuFunc01 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlsSepFunc01 = New System.Windows.Forms.ToolStripSeparator()
        Me.tlsMenuFunc02 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlsSepFunc02 = New System.Windows.Forms.ToolStripSeparator()
        Me.tlsMenuFunc03 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlsSepFunc03 = New System.Windows.Forms.ToolStripSeparator()
        Me.tlsMenuFunc04 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlsSepFunc04 = New System.Windows.Forms.ToolStripSeparator()
        Me.tlsMenuFunc05 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlsSepFunc05 = New System.Windows.Forms.ToolStripSeparator()
        Me.tlsMenuFunc06 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlsMenuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.tlsMenuManual = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.prgBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.utbMain = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl5 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl6 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.utbUpdate = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage2 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.UltraTabPageControl7 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl8 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl9 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl10 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl11 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.UltraTabPageControl12 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.btnConn = New System.Windows.Forms.Button()
        Me.btnDisconn = New System.Windows.Forms.Button()
        Me.lblDoorlock_1 = New System.Windows.Forms.Label()
        Me.lblDoorlock_2 = New System.Windows.Forms.Label()
        Me.lblLogin = New System.Windows.Forms.Label()
        Me.btnEnd = New System.Windows.Forms.Button()
        Me.lblInfo01 = New System.Windows.Forms.Label()
        Me.txtInfo01 = New GrapeCity.Win.Input.Number()
        Me.txtInfo06 = New System.Windows.Forms.TextBox()
        Me.lblInfo02 = New System.Windows.Forms.Label()
        Me.txtInfo02 = New System.Windows.Forms.TextBox()
        Me.lblInfo03 = New System.Windows.Forms.Label()
        Me.txtInfo03 = New System.Windows.Forms.TextBox()
        Me.lblInfo04 = New System.Windows.Forms.Label()
        Me.txtInfo04 = New System.Windows.Forms.TextBox()
        Me.lblInfo05 = New System.Windows.Forms.Label()
        Me.txtInfo05 = New System.Windows.Forms.TextBox()
        Me.btnDLListUpd = New System.Windows.Forms.Button()
        Me.btnDLListDelete = New System.Windows.Forms.Button()
        Me.lblDisconn = New System.Windows.Forms.Label()
        Me.spdDLList = New FarPoint.Win.Spread.FpSpread()
        Me.FpSpread1_SheetView2 = New FarPoint.Win.Spread.SheetView()
        Me.grpDLList = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtDLId = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtDLName = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.numNewDLId = New GrapeCity.Win.Input.Number()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.txtNewDLName = New System.Windows.Forms.TextBox()
        Me.btnIdUpdate = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtCurDate = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.datNewDate = New GrapeCity.Win.Input.Date()
        Me.chkPCTime = New System.Windows.Forms.CheckBox()
        Me.btnDateUpdate = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtMPwd = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtNewMPwd = New System.Windows.Forms.TextBox()
        Me.btnMpwdUpdate = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtUPwd = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtNewUPwd = New System.Windows.Forms.TextBox()
        Me.btnUpwdUpdate = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtMode = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cmbNewMode = New System.Windows.Forms.ComboBox()
        Me.lblMPwd2 = New System.Windows.Forms.Label()
        Me.txtMPwd2 = New System.Windows.Forms.TextBox()
        Me.lblNewMPwd2 = New System.Windows.Forms.Label()
        Me.txtNewMPwd2 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblModWarning = New System.Windows.Forms.Label()
        Me.btnModeUpdate = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lblIniWarning = New System.Windows.Forms.Label()
        Me.btnInitial = New System.Windows.Forms.Button()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.datCondDate1 = New GrapeCity.Win.Input.Date()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.datCondDate2 = New GrapeCity.Win.Input.Date()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.datCondTime1 = New GrapeCity.Win.Input.Date()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.datCondTime2 = New GrapeCity.Win.Input.Date()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.cmbCondDLId = New System.Windows.Forms.ComboBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.cmbCondEvent = New System.Windows.Forms.ComboBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txtNameRirekiJkn = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.txtIdmRirekiJkn = New System.Windows.Forms.TextBox()
        Me.btnRefExec = New System.Windows.Forms.Button()
        Me.btnRefClear = New System.Windows.Forms.Button()
        Me.btnRefDL = New System.Windows.Forms.Button()
        Me.lblDL = New System.Windows.Forms.Label()
        Me.btnInpFile = New System.Windows.Forms.Button()
        Me.btnRefRireki = New System.Windows.Forms.Button()
        Me.btnRefExcel = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.spdRefer = New FarPoint.Win.Spread.FpSpread()
        Me.FpSpread2_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.spdRefer_Taihi = New FarPoint.Win.Spread.FpSpread()
        Me.spdRefer_Taihi_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.spdReferCsv = New FarPoint.Win.Spread.FpSpread()
        Me.spdReferCsv_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.chkSpdDbAll = New System.Windows.Forms.CheckBox()
        Me.btnDBRefresh = New System.Windows.Forms.Button()
        Me.btnDBUpd = New System.Windows.Forms.Button()
        Me.btnDBDel = New System.Windows.Forms.Button()
        Me.btnListUp = New System.Windows.Forms.Button()
        Me.btnOpenData = New System.Windows.Forms.Button()
        Me.btnExpData = New System.Windows.Forms.Button()
        Me.btnExpDb = New System.Windows.Forms.Button()
        Me.btnPrintDb = New System.Windows.Forms.Button()
        Me.btnDefSortDb = New System.Windows.Forms.Button()
        Me.spdDb = New FarPoint.Win.Spread.FpSpread()
        Me.spdDb_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.spdDb_Taihi = New FarPoint.Win.Spread.FpSpread()
        Me.spdDb_Taihi_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkSpdEditListAll = New System.Windows.Forms.CheckBox()
        Me.btnDlDL = New System.Windows.Forms.Button()
        Me.btnDBSend = New System.Windows.Forms.Button()
        Me.btnLsitDL = New System.Windows.Forms.Button()
        Me.btnOpenList = New System.Windows.Forms.Button()
        Me.btnExpList = New System.Windows.Forms.Button()
        Me.btnExpEditList = New System.Windows.Forms.Button()
        Me.btnPrintEditList = New System.Windows.Forms.Button()
        Me.btnEditListDel = New System.Windows.Forms.Button()
        Me.btnAutoCtrlNo = New System.Windows.Forms.Button()
        Me.btnDefSortEditList = New System.Windows.Forms.Button()
        Me.spdEditList = New FarPoint.Win.Spread.FpSpread()
        Me.spdEditList_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.spdEditList_taihi = New FarPoint.Win.Spread.FpSpread()
        Me.spdEditList_taihi_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.spdUser = New FarPoint.Win.Spread.FpSpread()
        Me.FpSpread1_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtUserId = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtUserNm = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtPwd = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtPwdConfirm = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkAuth1 = New System.Windows.Forms.CheckBox()
        Me.chkUpdate1 = New System.Windows.Forms.CheckBox()
        Me.chkAuth2 = New System.Windows.Forms.CheckBox()
        Me.chkAuth3 = New System.Windows.Forms.CheckBox()
        Me.chkAuth4 = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnUserNew = New System.Windows.Forms.Button()
        Me.btnUserSave = New System.Windows.Forms.Button()
        Me.btnUserDel = New System.Windows.Forms.Button()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.txtDataBackup = New System.Windows.Forms.TextBox()
        Me.btnFolderOpen1 = New System.Windows.Forms.Button()
        Me.btnDataBackup = New System.Windows.Forms.Button()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.txtDataRestore = New System.Windows.Forms.TextBox()
        Me.btnFolderOpen2 = New System.Windows.Forms.Button()
        Me.btnDataRestore = New System.Windows.Forms.Button()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        Me.TimerDlDate = New System.Windows.Forms.Timer(Me.components)
        Me.SerialPort = New System.IO.Ports.SerialPort(Me.components)
        CType(Me.txtInfo01, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numNewDLId, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.datNewDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.datCondDate1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.datCondDate2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.datCondTime1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.datCondTime2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.utbMain.SuspendLayout()
        Me.UltraTabPageControl1.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.UltraTabPageControl3.SuspendLayout()
        Me.UltraTabPageControl4.SuspendLayout()
        Me.UltraTabPageControl5.SuspendLayout()
        Me.UltraTabPageControl6.SuspendLayout()
        Me.utbUpdate.SuspendLayout()
        Me.UltraTabPageControl7.SuspendLayout()
        Me.UltraTabPageControl8.SuspendLayout()
        Me.UltraTabPageControl9.SuspendLayout()
        Me.UltraTabPageControl10.SuspendLayout()
        Me.UltraTabPageControl11.SuspendLayout()
        Me.UltraTabPageControl12.SuspendLayout()
        Me.grpDLList.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlsMenuProc, Me.tlsMenuFunc, Me.tlsMenuAbout})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(984, 24)
        Me.MenuStrip1.TabIndex = 0
        '
        'tlsMenuProc
        '
        Me.tlsMenuProc.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlsMenuConn, Me.ToolStripSeparator1, Me.tlsMenuDisconn, Me.ToolStripSeparator2, Me.tlsMenuEnd})
        Me.tlsMenuProc.Name = "tlsMenuProc"
        Me.tlsMenuProc.Text = "処理(&P)"
        '
        'tlsMenuConn
        '
        Me.tlsMenuConn.Name = "tlsMenuConn"
        Me.tlsMenuConn.Text = "接続(&C)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'tlsMenuDisconn
        '
        Me.tlsMenuDisconn.Name = "tlsMenuDisconn"
        Me.tlsMenuDisconn.Text = "切断(&D)"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'tlsMenuEnd
        '
        Me.tlsMenuEnd.Name = "tlsMenuEnd"
        Me.tlsMenuEnd.Text = "終了(&X)"
        '
        'tlsMenuFunc
        '
        Me.tlsMenuFunc.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlsMenuFunc01, Me.tlsSepFunc01, Me.tlsMenuFunc02, Me.tlsSepFunc02, Me.tlsMenuFunc03, Me.tlsSepFunc03, Me.tlsMenuFunc04, Me.tlsSepFunc04, Me.tlsMenuFunc05, Me.tlsSepFunc05, Me.tlsMenuFunc06})
        Me.tlsMenuFunc.Name = "tlsMenuFunc"
        Me.tlsMenuFunc.Text = "機能(&F)"
        '
        'tlsMenuFunc01
        '
        Me.tlsMenuFunc01.Name = "tlsMenuFunc01"
        Me.tlsMenuFunc01.Text = "ドアロック選択"
        '
        'tlsSepFunc01
        '
        Me.tlsSepFunc01.Name = "tlsSepFunc01"
        '
        'tlsMenuFunc02
        '
        Me.tlsMenuFunc02.Name = "tlsMenuFunc02"
        Me.tlsMenuFunc02.Text = "ドアロック設定"
        '
        'tlsSepFunc02
        '
        Me.tlsSepFunc02.Name = "tlsSepFunc02"
        '
        'tlsMenuFunc03
        '
        Me.tlsMenuFunc03.Name = "tlsMenuFunc03"
        Me.tlsMenuFunc03.Text = "入退室履歴一覧"
        '
        'tlsSepFunc03
        '
        Me.tlsSepFunc03.Name = "tlsSepFunc03"
        '
        'tlsMenuFunc04
        '
        Me.tlsMenuFunc04.Name = "tlsMenuFunc04"
        Me.tlsMenuFunc04.Text = "DBバックアップデータDL/UP"
        '
        'tlsSepFunc04
        '
        Me.tlsSepFunc04.Name = "tlsSepFunc04"
        '
        'tlsMenuFunc05
        '
        Me.tlsMenuFunc05.Name = "tlsMenuFunc05"
        Me.tlsMenuFunc05.Text = "管理ユーザー設定"
        '
        'tlsSepFunc05
        '
        Me.tlsSepFunc05.Name = "tlsSepFunc05"
        '
        'tlsMenuFunc06
        '
        Me.tlsMenuFunc06.Name = "tlsMenuFunc06"
        Me.tlsMenuFunc06.Text = "データ変換"
        '
        'tlsMenuAbout
        '
        Me.tlsMenuAbout.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tlsMenuManual})
        Me.tlsMenuAbout.Name = "tlsMenuAbout"
        Me.tlsMenuAbout.Text = "ヘルプ(&H)"
        '
        'tlsMenuManual
        '
        Me.tlsMenuManual.Name = "tlsMenuManual"
        Me.tlsMenuManual.Text = "操作マニュアル(&M)"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.prgBar, Me.lblStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 639)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(984, 22)
        Me.StatusStrip1.TabIndex = 2
        '
        'prgBar
        '
        Me.prgBar.Name = "prgBar"
        Me.prgBar.Size = New System.Drawing.Size(200, 16)
        Me.prgBar.Visible = False
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Visible = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnEnd)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblLogin)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblDoorlock_2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblDoorlock_1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnDisconn)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnConn)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.utbMain)
        Me.SplitContainer1.Size = New System.Drawing.Size(984, 615)
        Me.SplitContainer1.SplitterDistance = 40
        Me.SplitContainer1.TabIndex = 1
        '
        'utbMain
        '
        Me.utbMain.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.utbMain.Controls.Add(Me.UltraTabPageControl1)
        Me.utbMain.Controls.Add(Me.UltraTabPageControl2)
        Me.utbMain.Controls.Add(Me.UltraTabPageControl3)
        Me.utbMain.Controls.Add(Me.UltraTabPageControl4)
        Me.utbMain.Controls.Add(Me.UltraTabPageControl5)
        Me.utbMain.Controls.Add(Me.UltraTabPageControl6)
        Me.utbMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.utbMain.Location = New System.Drawing.Point(0, 0)
        Me.utbMain.Name = "utbMain"
        Me.utbMain.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.utbMain.Size = New System.Drawing.Size(984, 571)
        Me.utbMain.TabIndex = 0
        UltraTab1.TabPage = Me.UltraTabPageControl1
        UltraTab1.Text = "ドアロック選択"
        UltraTab2.TabPage = Me.UltraTabPageControl2
        UltraTab2.Text = "ドアロック設定"
        UltraTab3.TabPage = Me.UltraTabPageControl3
        UltraTab3.Text = "入退室履歴一覧"
        UltraTab4.TabPage = Me.UltraTabPageControl4
        UltraTab4.Text = "DBバックアップデータDL/UP"
        UltraTab5.TabPage = Me.UltraTabPageControl5
        UltraTab5.Text = "管理ユーザー設定"
        UltraTab6.TabPage = Me.UltraTabPageControl6
        UltraTab6.Text = "データ変換"
        Me.utbMain.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3, UltraTab4, UltraTab5, UltraTab6})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.grpDLList)
        Me.UltraTabPageControl1.Controls.Add(Me.btnDLListDelete)
        Me.UltraTabPageControl1.Controls.Add(Me.btnDLListUpd)
        Me.UltraTabPageControl1.Controls.Add(Me.lblDisconn)
        Me.UltraTabPageControl1.Controls.Add(Me.txtInfo05)
        Me.UltraTabPageControl1.Controls.Add(Me.lblInfo05)
        Me.UltraTabPageControl1.Controls.Add(Me.txtInfo04)
        Me.UltraTabPageControl1.Controls.Add(Me.lblInfo04)
        Me.UltraTabPageControl1.Controls.Add(Me.txtInfo03)
        Me.UltraTabPageControl1.Controls.Add(Me.lblInfo03)
        Me.UltraTabPageControl1.Controls.Add(Me.txtInfo02)
        Me.UltraTabPageControl1.Controls.Add(Me.lblInfo02)
        Me.UltraTabPageControl1.Controls.Add(Me.txtInfo06)
        Me.UltraTabPageControl1.Controls.Add(Me.txtInfo01)
        Me.UltraTabPageControl1.Controls.Add(Me.lblInfo01)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(980, 544)
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.utbUpdate)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(980, 544)
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.spdReferCsv)
        Me.UltraTabPageControl3.Controls.Add(Me.spdRefer_Taihi)
        Me.UltraTabPageControl3.Controls.Add(Me.spdRefer)
        Me.UltraTabPageControl3.Controls.Add(Me.btnPrint)
        Me.UltraTabPageControl3.Controls.Add(Me.btnRefExcel)
        Me.UltraTabPageControl3.Controls.Add(Me.btnRefRireki)
        Me.UltraTabPageControl3.Controls.Add(Me.btnInpFile)
        Me.UltraTabPageControl3.Controls.Add(Me.lblDL)
        Me.UltraTabPageControl3.Controls.Add(Me.btnRefDL)
        Me.UltraTabPageControl3.Controls.Add(Me.btnRefClear)
        Me.UltraTabPageControl3.Controls.Add(Me.btnRefExec)
        Me.UltraTabPageControl3.Controls.Add(Me.txtIdmRirekiJkn)
        Me.UltraTabPageControl3.Controls.Add(Me.Label27)
        Me.UltraTabPageControl3.Controls.Add(Me.txtNameRirekiJkn)
        Me.UltraTabPageControl3.Controls.Add(Me.Label28)
        Me.UltraTabPageControl3.Controls.Add(Me.cmbCondEvent)
        Me.UltraTabPageControl3.Controls.Add(Me.Label29)
        Me.UltraTabPageControl3.Controls.Add(Me.cmbCondDLId)
        Me.UltraTabPageControl3.Controls.Add(Me.Label25)
        Me.UltraTabPageControl3.Controls.Add(Me.datCondTime2)
        Me.UltraTabPageControl3.Controls.Add(Me.Label22)
        Me.UltraTabPageControl3.Controls.Add(Me.datCondTime1)
        Me.UltraTabPageControl3.Controls.Add(Me.Label26)
        Me.UltraTabPageControl3.Controls.Add(Me.datCondDate2)
        Me.UltraTabPageControl3.Controls.Add(Me.Label24)
        Me.UltraTabPageControl3.Controls.Add(Me.datCondDate1)
        Me.UltraTabPageControl3.Controls.Add(Me.Label23)
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        Me.UltraTabPageControl3.Size = New System.Drawing.Size(980, 544)
        '
        'UltraTabPageControl4
        '
        Me.UltraTabPageControl4.Controls.Add(Me.SplitContainer2)
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        Me.UltraTabPageControl4.Size = New System.Drawing.Size(980, 544)
        '
        'UltraTabPageControl5
        '
        Me.UltraTabPageControl5.Controls.Add(Me.btnUserDel)
        Me.UltraTabPageControl5.Controls.Add(Me.btnUserSave)
        Me.UltraTabPageControl5.Controls.Add(Me.btnUserNew)
        Me.UltraTabPageControl5.Controls.Add(Me.GroupBox2)
        Me.UltraTabPageControl5.Controls.Add(Me.GroupBox1)
        Me.UltraTabPageControl5.Controls.Add(Me.GroupBox4)
        Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
        Me.UltraTabPageControl5.Size = New System.Drawing.Size(980, 544)
        '
        'UltraTabPageControl6
        '
        Me.UltraTabPageControl6.Controls.Add(Me.Label32)
        Me.UltraTabPageControl6.Controls.Add(Me.btnDataRestore)
        Me.UltraTabPageControl6.Controls.Add(Me.btnFolderOpen2)
        Me.UltraTabPageControl6.Controls.Add(Me.txtDataRestore)
        Me.UltraTabPageControl6.Controls.Add(Me.Label31)
        Me.UltraTabPageControl6.Controls.Add(Me.btnDataBackup)
        Me.UltraTabPageControl6.Controls.Add(Me.btnFolderOpen1)
        Me.UltraTabPageControl6.Controls.Add(Me.txtDataBackup)
        Me.UltraTabPageControl6.Controls.Add(Me.Label30)
        Me.UltraTabPageControl6.Name = "UltraTabPageControl6"
        Me.UltraTabPageControl6.Size = New System.Drawing.Size(980, 544)
        '
        'utbUpdate
        '
        Me.utbUpdate.Controls.Add(Me.UltraTabSharedControlsPage2)
        Me.utbUpdate.Controls.Add(Me.UltraTabPageControl7)
        Me.utbUpdate.Controls.Add(Me.UltraTabPageControl8)
        Me.utbUpdate.Controls.Add(Me.UltraTabPageControl9)
        Me.utbUpdate.Controls.Add(Me.UltraTabPageControl10)
        Me.utbUpdate.Controls.Add(Me.UltraTabPageControl11)
        Me.utbUpdate.Controls.Add(Me.UltraTabPageControl12)
        Me.utbUpdate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.utbUpdate.Location = New System.Drawing.Point(0, 0)
        Me.utbUpdate.Name = "utbUpdate"
        Me.utbUpdate.SharedControlsPage = Me.UltraTabSharedControlsPage2
        Me.utbUpdate.Size = New System.Drawing.Size(980, 544)
        Me.utbUpdate.TabIndex = 0
        UltraTab7.TabPage = Me.UltraTabPageControl7
        UltraTab7.Text = "ドアロックID変更"
        UltraTab8.TabPage = Me.UltraTabPageControl8
        UltraTab8.Text = "設定時刻変更"
        UltraTab9.TabPage = Me.UltraTabPageControl9
        UltraTab9.Text = "管理者パスワード変更"
        UltraTab10.TabPage = Me.UltraTabPageControl10
        UltraTab10.Text = "使用者パスワード変更"
        UltraTab11.TabPage = Me.UltraTabPageControl11
        UltraTab11.Text = "モード変更"
        UltraTab12.TabPage = Me.UltraTabPageControl12
        UltraTab12.Text = "初期化"
        Me.utbUpdate.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab7, UltraTab8, UltraTab9, UltraTab10, UltraTab11, UltraTab12})
        '
        'UltraTabSharedControlsPage2
        '
        Me.UltraTabSharedControlsPage2.Name = "UltraTabSharedControlsPage2"
        '
        'UltraTabPageControl7
        '
        Me.UltraTabPageControl7.Controls.Add(Me.btnIdUpdate)
        Me.UltraTabPageControl7.Controls.Add(Me.txtNewDLName)
        Me.UltraTabPageControl7.Controls.Add(Me.Label34)
        Me.UltraTabPageControl7.Controls.Add(Me.numNewDLId)
        Me.UltraTabPageControl7.Controls.Add(Me.Label33)
        Me.UltraTabPageControl7.Controls.Add(Me.txtDLName)
        Me.UltraTabPageControl7.Controls.Add(Me.Label2)
        Me.UltraTabPageControl7.Controls.Add(Me.txtDLId)
        Me.UltraTabPageControl7.Controls.Add(Me.Label1)
        Me.UltraTabPageControl7.Name = "UltraTabPageControl7"
        Me.UltraTabPageControl7.Size = New System.Drawing.Size(976, 518)
        '
        'UltraTabPageControl8
        '
        Me.UltraTabPageControl8.Controls.Add(Me.btnDateUpdate)
        Me.UltraTabPageControl8.Controls.Add(Me.chkPCTime)
        Me.UltraTabPageControl8.Controls.Add(Me.datNewDate)
        Me.UltraTabPageControl8.Controls.Add(Me.Label4)
        Me.UltraTabPageControl8.Controls.Add(Me.txtCurDate)
        Me.UltraTabPageControl8.Controls.Add(Me.Label3)
        Me.UltraTabPageControl8.Name = "UltraTabPageControl8"
        Me.UltraTabPageControl8.Size = New System.Drawing.Size(976, 518)
        '
        'UltraTabPageControl9
        '
        Me.UltraTabPageControl9.Controls.Add(Me.btnMpwdUpdate)
        Me.UltraTabPageControl9.Controls.Add(Me.txtNewMPwd)
        Me.UltraTabPageControl9.Controls.Add(Me.Label6)
        Me.UltraTabPageControl9.Controls.Add(Me.txtMPwd)
        Me.UltraTabPageControl9.Controls.Add(Me.Label5)
        Me.UltraTabPageControl9.Name = "UltraTabPageControl9"
        Me.UltraTabPageControl9.Size = New System.Drawing.Size(976, 518)
        '
        'UltraTabPageControl10
        '
        Me.UltraTabPageControl10.Controls.Add(Me.btnUpwdUpdate)
        Me.UltraTabPageControl10.Controls.Add(Me.txtNewUPwd)
        Me.UltraTabPageControl10.Controls.Add(Me.Label8)
        Me.UltraTabPageControl10.Controls.Add(Me.txtUPwd)
        Me.UltraTabPageControl10.Controls.Add(Me.Label7)
        Me.UltraTabPageControl10.Name = "UltraTabPageControl10"
        Me.UltraTabPageControl10.Size = New System.Drawing.Size(976, 518)
        '
        'UltraTabPageControl11
        '
        Me.UltraTabPageControl11.Controls.Add(Me.btnModeUpdate)
        Me.UltraTabPageControl11.Controls.Add(Me.lblModWarning)
        Me.UltraTabPageControl11.Controls.Add(Me.Label11)
        Me.UltraTabPageControl11.Controls.Add(Me.txtNewMPwd2)
        Me.UltraTabPageControl11.Controls.Add(Me.lblNewMPwd2)
        Me.UltraTabPageControl11.Controls.Add(Me.txtMPwd2)
        Me.UltraTabPageControl11.Controls.Add(Me.lblMPwd2)
        Me.UltraTabPageControl11.Controls.Add(Me.cmbNewMode)
        Me.UltraTabPageControl11.Controls.Add(Me.Label10)
        Me.UltraTabPageControl11.Controls.Add(Me.txtMode)
        Me.UltraTabPageControl11.Controls.Add(Me.Label9)
        Me.UltraTabPageControl11.Name = "UltraTabPageControl11"
        Me.UltraTabPageControl11.Size = New System.Drawing.Size(976, 518)
        '
        'UltraTabPageControl12
        '
        Me.UltraTabPageControl12.Controls.Add(Me.btnInitial)
        Me.UltraTabPageControl12.Controls.Add(Me.lblIniWarning)
        Me.UltraTabPageControl12.Controls.Add(Me.Label16)
        Me.UltraTabPageControl12.Name = "UltraTabPageControl12"
        Me.UltraTabPageControl12.Size = New System.Drawing.Size(976, 518)
        '
        'btnConn
        '
        Me.btnConn.Location = New System.Drawing.Point(8, 6)
        Me.btnConn.Name = "btnConn"
        Me.btnConn.Size = New System.Drawing.Size(80, 28)
        Me.btnConn.TabIndex = 0
        Me.btnConn.Text = "接続"
        '
        'btnDisconn
        '
        Me.btnDisconn.Location = New System.Drawing.Point(94, 6)
        Me.btnDisconn.Name = "btnDisconn"
        Me.btnDisconn.Size = New System.Drawing.Size(80, 28)
        Me.btnDisconn.TabIndex = 1
        Me.btnDisconn.Text = "切断"
        '
        'lblDoorlock_1
        '
        Me.lblDoorlock_1.AutoSize = True
        Me.lblDoorlock_1.Location = New System.Drawing.Point(190, 14)
        Me.lblDoorlock_1.Name = "lblDoorlock_1"
        Me.lblDoorlock_1.Text = "接続先"
        '
        'lblDoorlock_2
        '
        Me.lblDoorlock_2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblDoorlock_2.Location = New System.Drawing.Point(240, 9)
        Me.lblDoorlock_2.Name = "lblDoorlock_2"
        Me.lblDoorlock_2.Size = New System.Drawing.Size(300, 24)
        Me.lblDoorlock_2.Text = "［未接続］"
        '
        'lblLogin
        '
        Me.lblLogin.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.lblLogin.Location = New System.Drawing.Point(660, 10)
        Me.lblLogin.Name = "lblLogin"
        Me.lblLogin.Size = New System.Drawing.Size(220, 20)
        Me.lblLogin.Text = "ログイン情報"
        Me.lblLogin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnEnd
        '
        Me.btnEnd.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnEnd.Location = New System.Drawing.Point(892, 6)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(80, 28)
        Me.btnEnd.TabIndex = 5
        Me.btnEnd.Text = "終了"
        '
        'lblInfo01
        '
        Me.lblInfo01.AutoSize = True
        Me.lblInfo01.Location = New System.Drawing.Point(16, 15)
        Me.lblInfo01.Name = "lblInfo01"
        Me.lblInfo01.Text = "ドアロックID／名称"
        '
        'txtInfo01
        '
        Me.txtInfo01.DisplayFormat = New GrapeCity.Win.Input.NumberDisplayFormat("0000", "", "", "-", "", "", "")
        Me.txtInfo01.DropDown = New GrapeCity.Win.Input.DropDown(CType(0, GrapeCity.Win.Input.ButtonPosition), True, CType(0, GrapeCity.Win.Input.Visibility), System.Windows.Forms.FlatStyle.System)
        Me.txtInfo01.Format = New GrapeCity.Win.Input.NumberFormat("0000", "", "", "-", "", "", "")
        Me.txtInfo01.Location = New System.Drawing.Point(130, 12)
        Me.txtInfo01.MaxValue = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.txtInfo01.MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtInfo01.Name = "txtInfo01"
        Me.txtInfo01.Size = New System.Drawing.Size(70, 23)
        Me.txtInfo01.Spin = New GrapeCity.Win.Input.Spin(0, 1, True, True, CType(0, GrapeCity.Win.Input.ButtonPosition), True, CType(1, GrapeCity.Win.Input.Visibility), System.Windows.Forms.FlatStyle.System)
        Me.txtInfo01.TabIndex = 1
        '
        'txtInfo06
        '
        Me.txtInfo06.Location = New System.Drawing.Point(206, 12)
        Me.txtInfo06.Name = "txtInfo06"
        Me.txtInfo06.Size = New System.Drawing.Size(250, 22)
        Me.txtInfo06.TabIndex = 2
        '
        'lblInfo02
        '
        Me.lblInfo02.AutoSize = True
        Me.lblInfo02.Location = New System.Drawing.Point(16, 45)
        Me.lblInfo02.Name = "lblInfo02"
        Me.lblInfo02.Text = "バージョン"
        '
        'txtInfo02
        '
        Me.txtInfo02.BackColor = System.Drawing.SystemColors.Info
        Me.txtInfo02.Location = New System.Drawing.Point(130, 42)
        Me.txtInfo02.Name = "txtInfo02"
        Me.txtInfo02.ReadOnly = True
        Me.txtInfo02.Size = New System.Drawing.Size(70, 22)
        Me.txtInfo02.TabIndex = 4
        '
        'lblInfo03
        '
        Me.lblInfo03.AutoSize = True
        Me.lblInfo03.Location = New System.Drawing.Point(16, 75)
        Me.lblInfo03.Name = "lblInfo03"
        Me.lblInfo03.Text = "電池電圧"
        '
        'txtInfo03
        '
        Me.txtInfo03.BackColor = System.Drawing.SystemColors.Info
        Me.txtInfo03.Location = New System.Drawing.Point(130, 72)
        Me.txtInfo03.Name = "txtInfo03"
        Me.txtInfo03.ReadOnly = True
        Me.txtInfo03.Size = New System.Drawing.Size(70, 22)
        Me.txtInfo03.TabIndex = 6
        '
        'lblInfo04
        '
        Me.lblInfo04.AutoSize = True
        Me.lblInfo04.Location = New System.Drawing.Point(490, 45)
        Me.lblInfo04.Name = "lblInfo04"
        Me.lblInfo04.Text = "ドアロック時刻"
        '
        'txtInfo04
        '
        Me.txtInfo04.BackColor = System.Drawing.SystemColors.Info
        Me.txtInfo04.Location = New System.Drawing.Point(590, 42)
        Me.txtInfo04.Name = "txtInfo04"
        Me.txtInfo04.ReadOnly = True
        Me.txtInfo04.Size = New System.Drawing.Size(200, 22)
        Me.txtInfo04.TabIndex = 8
        '
        'lblInfo05
        '
        Me.lblInfo05.AutoSize = True
        Me.lblInfo05.Location = New System.Drawing.Point(490, 75)
        Me.lblInfo05.Name = "lblInfo05"
        Me.lblInfo05.Text = "モード"
        '
        'txtInfo05
        '
        Me.txtInfo05.BackColor = System.Drawing.SystemColors.Info
        Me.txtInfo05.Location = New System.Drawing.Point(590, 72)
        Me.txtInfo05.Name = "txtInfo05"
        Me.txtInfo05.ReadOnly = True
        Me.txtInfo05.Size = New System.Drawing.Size(200, 22)
        Me.txtInfo05.TabIndex = 10
        '
        'btnDLListUpd
        '
        Me.btnDLListUpd.Location = New System.Drawing.Point(490, 9)
        Me.btnDLListUpd.Name = "btnDLListUpd"
        Me.btnDLListUpd.Size = New System.Drawing.Size(96, 28)
        Me.btnDLListUpd.TabIndex = 11
        Me.btnDLListUpd.Text = "登録・更新"
        '
        'btnDLListDelete
        '
        Me.btnDLListDelete.Location = New System.Drawing.Point(592, 9)
        Me.btnDLListDelete.Name = "btnDLListDelete"
        Me.btnDLListDelete.Size = New System.Drawing.Size(96, 28)
        Me.btnDLListDelete.TabIndex = 12
        Me.btnDLListDelete.Text = "削除"
        '
        'lblDisconn
        '
        Me.lblDisconn.AutoSize = True
        Me.lblDisconn.ForeColor = System.Drawing.Color.Red
        Me.lblDisconn.Location = New System.Drawing.Point(16, 102)
        Me.lblDisconn.Name = "lblDisconn"
        Me.lblDisconn.Text = "※ドアロックに接続されていません"
        '
        'spdDLList
        '
        Me.spdDLList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spdDLList.Location = New System.Drawing.Point(3, 16)
        Me.spdDLList.Name = "spdDLList"
        Me.spdDLList.Size = New System.Drawing.Size(958, 397)
        Me.spdDLList.TabIndex = 0
        Me.spdDLList.ActiveSheet = Me.FpSpread1_SheetView2
        '
        'FpSpread1_SheetView2
        '
        Me.FpSpread1_SheetView2.ColumnCount = 4
        Me.FpSpread1_SheetView2.RowCount = 0
        Me.FpSpread1_SheetView2.ColumnHeader.Cells(0, 0).Text = "接続"
        Me.FpSpread1_SheetView2.ColumnHeader.Cells(0, 1).Text = "ドアロックID"
        Me.FpSpread1_SheetView2.ColumnHeader.Cells(0, 2).Text = "ドアロック名称"
        Me.FpSpread1_SheetView2.ColumnHeader.Cells(0, 3).Text = "最終接続日時"
        Me.FpSpread1_SheetView2.Columns(0).Width = 50F
        Me.FpSpread1_SheetView2.Columns(1).Width = 100F
        Me.FpSpread1_SheetView2.Columns(2).Width = 260F
        Me.FpSpread1_SheetView2.Columns(3).Width = 200F
        Me.FpSpread1_SheetView2.Columns(0).Locked = True
        Me.FpSpread1_SheetView2.Columns(1).Locked = True
        Me.FpSpread1_SheetView2.Columns(2).Locked = True
        Me.FpSpread1_SheetView2.Columns(3).Locked = True
        '
        'grpDLList
        '
        Me.grpDLList.Controls.Add(Me.spdDLList)
        Me.grpDLList.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.grpDLList.Location = New System.Drawing.Point(8, 124)
        Me.grpDLList.Name = "grpDLList"
        Me.grpDLList.Size = New System.Drawing.Size(964, 416)
        Me.grpDLList.TabIndex = 14
        Me.grpDLList.TabStop = False
        Me.grpDLList.Text = "ドアロック一覧"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(24, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "現在のドアロックID"
        '
        'txtDLId
        '
        Me.txtDLId.BackColor = System.Drawing.SystemColors.Info
        Me.txtDLId.Location = New System.Drawing.Point(210, 24)
        Me.txtDLId.Name = "txtDLId"
        Me.txtDLId.ReadOnly = True
        Me.txtDLId.Size = New System.Drawing.Size(70, 22)
        Me.txtDLId.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(24, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "現在のドアロック名称"
        '
        'txtDLName
        '
        Me.txtDLName.BackColor = System.Drawing.SystemColors.Info
        Me.txtDLName.Location = New System.Drawing.Point(210, 54)
        Me.txtDLName.Name = "txtDLName"
        Me.txtDLName.ReadOnly = True
        Me.txtDLName.Size = New System.Drawing.Size(260, 22)
        Me.txtDLName.TabIndex = 3
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(24, 97)
        Me.Label33.Name = "Label33"
        Me.Label33.Text = "新しいドアロックID"
        '
        'numNewDLId
        '
        Me.numNewDLId.DisplayFormat = New GrapeCity.Win.Input.NumberDisplayFormat("0000", "", "", "-", "", "", "")
        Me.numNewDLId.DropDown = New GrapeCity.Win.Input.DropDown(CType(0, GrapeCity.Win.Input.ButtonPosition), True, CType(0, GrapeCity.Win.Input.Visibility), System.Windows.Forms.FlatStyle.System)
        Me.numNewDLId.Format = New GrapeCity.Win.Input.NumberFormat("0000", "", "", "-", "", "", "")
        Me.numNewDLId.Location = New System.Drawing.Point(210, 94)
        Me.numNewDLId.MaxValue = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.numNewDLId.MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numNewDLId.Name = "numNewDLId"
        Me.numNewDLId.Size = New System.Drawing.Size(70, 23)
        Me.numNewDLId.Spin = New GrapeCity.Win.Input.Spin(0, 1, True, True, CType(0, GrapeCity.Win.Input.ButtonPosition), True, CType(1, GrapeCity.Win.Input.Visibility), System.Windows.Forms.FlatStyle.System)
        Me.numNewDLId.TabIndex = 5
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(24, 127)
        Me.Label34.Name = "Label34"
        Me.Label34.Text = "新しいドアロック名称"
        '
        'txtNewDLName
        '
        Me.txtNewDLName.Location = New System.Drawing.Point(210, 124)
        Me.txtNewDLName.Name = "txtNewDLName"
        Me.txtNewDLName.Size = New System.Drawing.Size(260, 22)
        Me.txtNewDLName.TabIndex = 7
        '
        'btnIdUpdate
        '
        Me.btnIdUpdate.Location = New System.Drawing.Point(210, 164)
        Me.btnIdUpdate.Name = "btnIdUpdate"
        Me.btnIdUpdate.Size = New System.Drawing.Size(100, 28)
        Me.btnIdUpdate.TabIndex = 8
        Me.btnIdUpdate.Text = "変更"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(24, 27)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "現在の設定時刻"
        '
        'txtCurDate
        '
        Me.txtCurDate.BackColor = System.Drawing.SystemColors.Info
        Me.txtCurDate.Location = New System.Drawing.Point(210, 24)
        Me.txtCurDate.Name = "txtCurDate"
        Me.txtCurDate.ReadOnly = True
        Me.txtCurDate.Size = New System.Drawing.Size(200, 22)
        Me.txtCurDate.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(24, 67)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "新しい設定時刻"
        '
        'datNewDate
        '
        Me.datNewDate.Format = New GrapeCity.Win.Input.DateFormat("yyyy/MM/dd HH:mm:ss")
        Me.datNewDate.Location = New System.Drawing.Point(210, 64)
        Me.datNewDate.Name = "datNewDate"
        Me.datNewDate.Size = New System.Drawing.Size(160, 23)
        Me.datNewDate.TabIndex = 3
        '
        'chkPCTime
        '
        Me.chkPCTime.AutoSize = True
        Me.chkPCTime.Location = New System.Drawing.Point(390, 66)
        Me.chkPCTime.Name = "chkPCTime"
        Me.chkPCTime.TabIndex = 4
        Me.chkPCTime.Text = "PCの時刻に合わせる"
        '
        'btnDateUpdate
        '
        Me.btnDateUpdate.Location = New System.Drawing.Point(210, 104)
        Me.btnDateUpdate.Name = "btnDateUpdate"
        Me.btnDateUpdate.Size = New System.Drawing.Size(100, 28)
        Me.btnDateUpdate.TabIndex = 5
        Me.btnDateUpdate.Text = "変更"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(24, 27)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "現在の管理者パスワード"
        '
        'txtMPwd
        '
        Me.txtMPwd.BackColor = System.Drawing.SystemColors.Info
        Me.txtMPwd.Location = New System.Drawing.Point(210, 24)
        Me.txtMPwd.Name = "txtMPwd"
        Me.txtMPwd.ReadOnly = True
        Me.txtMPwd.Size = New System.Drawing.Size(140, 22)
        Me.txtMPwd.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(24, 67)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "新しい管理者パスワード"
        '
        'txtNewMPwd
        '
        Me.txtNewMPwd.Location = New System.Drawing.Point(210, 64)
        Me.txtNewMPwd.Name = "txtNewMPwd"
        Me.txtNewMPwd.Size = New System.Drawing.Size(140, 22)
        Me.txtNewMPwd.TabIndex = 3
        '
        'btnMpwdUpdate
        '
        Me.btnMpwdUpdate.Location = New System.Drawing.Point(210, 104)
        Me.btnMpwdUpdate.Name = "btnMpwdUpdate"
        Me.btnMpwdUpdate.Size = New System.Drawing.Size(100, 28)
        Me.btnMpwdUpdate.TabIndex = 4
        Me.btnMpwdUpdate.Text = "変更"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(24, 27)
        Me.Label7.Name = "Label7"
        Me.Label7.Text = "現在の使用者パスワード"
        '
        'txtUPwd
        '
        Me.txtUPwd.BackColor = System.Drawing.SystemColors.Info
        Me.txtUPwd.Location = New System.Drawing.Point(210, 24)
        Me.txtUPwd.Name = "txtUPwd"
        Me.txtUPwd.ReadOnly = True
        Me.txtUPwd.Size = New System.Drawing.Size(140, 22)
        Me.txtUPwd.TabIndex = 1
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(24, 67)
        Me.Label8.Name = "Label8"
        Me.Label8.Text = "新しい使用者パスワード"
        '
        'txtNewUPwd
        '
        Me.txtNewUPwd.Location = New System.Drawing.Point(210, 64)
        Me.txtNewUPwd.Name = "txtNewUPwd"
        Me.txtNewUPwd.Size = New System.Drawing.Size(140, 22)
        Me.txtNewUPwd.TabIndex = 3
        '
        'btnUpwdUpdate
        '
        Me.btnUpwdUpdate.Location = New System.Drawing.Point(210, 104)
        Me.btnUpwdUpdate.Name = "btnUpwdUpdate"
        Me.btnUpwdUpdate.Size = New System.Drawing.Size(100, 28)
        Me.btnUpwdUpdate.TabIndex = 4
        Me.btnUpwdUpdate.Text = "変更"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(24, 27)
        Me.Label9.Name = "Label9"
        Me.Label9.Text = "現在のモード"
        '
        'txtMode
        '
        Me.txtMode.BackColor = System.Drawing.SystemColors.Info
        Me.txtMode.Location = New System.Drawing.Point(210, 24)
        Me.txtMode.Name = "txtMode"
        Me.txtMode.ReadOnly = True
        Me.txtMode.Size = New System.Drawing.Size(200, 22)
        Me.txtMode.TabIndex = 1
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(24, 57)
        Me.Label10.Name = "Label10"
        Me.Label10.Text = "新しいモード"
        '
        'cmbNewMode
        '
        Me.cmbNewMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNewMode.FormattingEnabled = True
        Me.cmbNewMode.Location = New System.Drawing.Point(210, 54)
        Me.cmbNewMode.Name = "cmbNewMode"
        Me.cmbNewMode.Size = New System.Drawing.Size(200, 20)
        Me.cmbNewMode.TabIndex = 3
        '
        'lblMPwd2
        '
        Me.lblMPwd2.AutoSize = True
        Me.lblMPwd2.Location = New System.Drawing.Point(24, 97)
        Me.lblMPwd2.Name = "lblMPwd2"
        Me.lblMPwd2.Text = "現在の管理者パスワード"
        '
        'txtMPwd2
        '
        Me.txtMPwd2.BackColor = System.Drawing.SystemColors.Info
        Me.txtMPwd2.Location = New System.Drawing.Point(210, 94)
        Me.txtMPwd2.Name = "txtMPwd2"
        Me.txtMPwd2.ReadOnly = True
        Me.txtMPwd2.Size = New System.Drawing.Size(140, 22)
        Me.txtMPwd2.TabIndex = 5
        '
        'lblNewMPwd2
        '
        Me.lblNewMPwd2.AutoSize = True
        Me.lblNewMPwd2.Location = New System.Drawing.Point(24, 127)
        Me.lblNewMPwd2.Name = "lblNewMPwd2"
        Me.lblNewMPwd2.Text = "新しい管理者パスワード"
        '
        'txtNewMPwd2
        '
        Me.txtNewMPwd2.Location = New System.Drawing.Point(210, 124)
        Me.txtNewMPwd2.Name = "txtNewMPwd2"
        Me.txtNewMPwd2.Size = New System.Drawing.Size(140, 22)
        Me.txtNewMPwd2.TabIndex = 7
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(24, 157)
        Me.Label11.Name = "Label11"
        Me.Label11.Text = "※マスターモード・マネジメントモードでは管理者パスワードを入力してください。"
        '
        'lblModWarning
        '
        Me.lblModWarning.ForeColor = System.Drawing.Color.Red
        Me.lblModWarning.Location = New System.Drawing.Point(24, 182)
        Me.lblModWarning.Name = "lblModWarning"
        Me.lblModWarning.Size = New System.Drawing.Size(700, 40)
        '
        'btnModeUpdate
        '
        Me.btnModeUpdate.Location = New System.Drawing.Point(210, 228)
        Me.btnModeUpdate.Name = "btnModeUpdate"
        Me.btnModeUpdate.Size = New System.Drawing.Size(100, 28)
        Me.btnModeUpdate.TabIndex = 10
        Me.btnModeUpdate.Text = "変更"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(24, 27)
        Me.Label16.Name = "Label16"
        Me.Label16.Text = "ドアロック情報を初期化します。"
        '
        'lblIniWarning
        '
        Me.lblIniWarning.ForeColor = System.Drawing.Color.Red
        Me.lblIniWarning.Location = New System.Drawing.Point(24, 54)
        Me.lblIniWarning.Name = "lblIniWarning"
        Me.lblIniWarning.Size = New System.Drawing.Size(700, 40)
        '
        'btnInitial
        '
        Me.btnInitial.Location = New System.Drawing.Point(24, 104)
        Me.btnInitial.Name = "btnInitial"
        Me.btnInitial.Size = New System.Drawing.Size(100, 28)
        Me.btnInitial.TabIndex = 2
        Me.btnInitial.Text = "初期化"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(16, 15)
        Me.Label23.Name = "Label23"
        Me.Label23.Text = "日付"
        '
        'datCondDate1
        '
        Me.datCondDate1.Format = New GrapeCity.Win.Input.DateFormat("yyyy/MM/dd")
        Me.datCondDate1.Location = New System.Drawing.Point(90, 12)
        Me.datCondDate1.Name = "datCondDate1"
        Me.datCondDate1.Size = New System.Drawing.Size(110, 23)
        Me.datCondDate1.TabIndex = 1
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(206, 15)
        Me.Label24.Name = "Label24"
        Me.Label24.Text = "～"
        '
        'datCondDate2
        '
        Me.datCondDate2.Format = New GrapeCity.Win.Input.DateFormat("yyyy/MM/dd")
        Me.datCondDate2.Location = New System.Drawing.Point(226, 12)
        Me.datCondDate2.Name = "datCondDate2"
        Me.datCondDate2.Size = New System.Drawing.Size(110, 23)
        Me.datCondDate2.TabIndex = 3
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(360, 15)
        Me.Label26.Name = "Label26"
        Me.Label26.Text = "時刻"
        '
        'datCondTime1
        '
        Me.datCondTime1.Format = New GrapeCity.Win.Input.DateFormat("HH:mm:ss")
        Me.datCondTime1.Location = New System.Drawing.Point(420, 12)
        Me.datCondTime1.Name = "datCondTime1"
        Me.datCondTime1.Size = New System.Drawing.Size(80, 23)
        Me.datCondTime1.TabIndex = 5
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(506, 15)
        Me.Label22.Name = "Label22"
        Me.Label22.Text = "～"
        '
        'datCondTime2
        '
        Me.datCondTime2.Format = New GrapeCity.Win.Input.DateFormat("HH:mm:ss")
        Me.datCondTime2.Location = New System.Drawing.Point(526, 12)
        Me.datCondTime2.Name = "datCondTime2"
        Me.datCondTime2.Size = New System.Drawing.Size(80, 23)
        Me.datCondTime2.TabIndex = 7
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(16, 45)
        Me.Label25.Name = "Label25"
        Me.Label25.Text = "ドアロック"
        '
        'cmbCondDLId
        '
        Me.cmbCondDLId.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCondDLId.FormattingEnabled = True
        Me.cmbCondDLId.Location = New System.Drawing.Point(90, 42)
        Me.cmbCondDLId.Name = "cmbCondDLId"
        Me.cmbCondDLId.Size = New System.Drawing.Size(246, 20)
        Me.cmbCondDLId.TabIndex = 9
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(360, 45)
        Me.Label29.Name = "Label29"
        Me.Label29.Text = "イベント"
        '
        'cmbCondEvent
        '
        Me.cmbCondEvent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCondEvent.FormattingEnabled = True
        Me.cmbCondEvent.Location = New System.Drawing.Point(420, 42)
        Me.cmbCondEvent.Name = "cmbCondEvent"
        Me.cmbCondEvent.Size = New System.Drawing.Size(186, 20)
        Me.cmbCondEvent.TabIndex = 11
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(16, 75)
        Me.Label28.Name = "Label28"
        Me.Label28.Text = "氏名"
        '
        'txtNameRirekiJkn
        '
        Me.txtNameRirekiJkn.Location = New System.Drawing.Point(90, 72)
        Me.txtNameRirekiJkn.Name = "txtNameRirekiJkn"
        Me.txtNameRirekiJkn.Size = New System.Drawing.Size(246, 22)
        Me.txtNameRirekiJkn.TabIndex = 13
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(360, 75)
        Me.Label27.Name = "Label27"
        Me.Label27.Text = "カギ情報"
        '
        'txtIdmRirekiJkn
        '
        Me.txtIdmRirekiJkn.Location = New System.Drawing.Point(420, 72)
        Me.txtIdmRirekiJkn.Name = "txtIdmRirekiJkn"
        Me.txtIdmRirekiJkn.Size = New System.Drawing.Size(186, 22)
        Me.txtIdmRirekiJkn.TabIndex = 15
        '
        'btnRefExec
        '
        Me.btnRefExec.Location = New System.Drawing.Point(630, 40)
        Me.btnRefExec.Name = "btnRefExec"
        Me.btnRefExec.Size = New System.Drawing.Size(90, 28)
        Me.btnRefExec.TabIndex = 16
        Me.btnRefExec.Text = "検索"
        '
        'btnRefClear
        '
        Me.btnRefClear.Location = New System.Drawing.Point(726, 40)
        Me.btnRefClear.Name = "btnRefClear"
        Me.btnRefClear.Size = New System.Drawing.Size(90, 28)
        Me.btnRefClear.TabIndex = 17
        Me.btnRefClear.Text = "クリア"
        '
        'btnRefDL
        '
        Me.btnRefDL.Location = New System.Drawing.Point(630, 8)
        Me.btnRefDL.Name = "btnRefDL"
        Me.btnRefDL.Size = New System.Drawing.Size(186, 28)
        Me.btnRefDL.TabIndex = 18
        Me.btnRefDL.Text = "ドアロックから履歴取得"
        '
        'lblDL
        '
        Me.lblDL.AutoSize = True
        Me.lblDL.ForeColor = System.Drawing.Color.Red
        Me.lblDL.Location = New System.Drawing.Point(630, 75)
        Me.lblDL.Name = "lblDL"
        Me.lblDL.Text = "※ドアロック未接続"
        '
        'btnInpFile
        '
        Me.btnInpFile.Location = New System.Drawing.Point(16, 104)
        Me.btnInpFile.Name = "btnInpFile"
        Me.btnInpFile.Size = New System.Drawing.Size(130, 28)
        Me.btnInpFile.TabIndex = 20
        Me.btnInpFile.Text = "履歴ファイル取込"
        '
        'btnRefRireki
        '
        Me.btnRefRireki.Location = New System.Drawing.Point(152, 104)
        Me.btnRefRireki.Name = "btnRefRireki"
        Me.btnRefRireki.Size = New System.Drawing.Size(130, 28)
        Me.btnRefRireki.TabIndex = 21
        Me.btnRefRireki.Text = "履歴ファイル出力"
        '
        'btnRefExcel
        '
        Me.btnRefExcel.Location = New System.Drawing.Point(288, 104)
        Me.btnRefExcel.Name = "btnRefExcel"
        Me.btnRefExcel.Size = New System.Drawing.Size(110, 28)
        Me.btnRefExcel.TabIndex = 22
        Me.btnRefExcel.Text = "Excel/CSV出力"
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(404, 104)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(80, 28)
        Me.btnPrint.TabIndex = 23
        Me.btnPrint.Text = "印刷"
        '
        'spdRefer
        '
        Me.spdRefer.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.spdRefer.Location = New System.Drawing.Point(8, 140)
        Me.spdRefer.Name = "spdRefer"
        Me.spdRefer.Size = New System.Drawing.Size(964, 396)
        Me.spdRefer.TabIndex = 24
        Me.spdRefer.ActiveSheet = Me.FpSpread2_Sheet1
        '
        'FpSpread2_Sheet1
        '
        Me.FpSpread2_Sheet1.ColumnCount = 9
        Me.FpSpread2_Sheet1.RowCount = 0
        Me.FpSpread2_Sheet1.ColumnHeader.Cells(0, 0).Text = "日付"
        Me.FpSpread2_Sheet1.ColumnHeader.Cells(0, 1).Text = "時刻"
        Me.FpSpread2_Sheet1.ColumnHeader.Cells(0, 2).Text = "管理番号"
        Me.FpSpread2_Sheet1.ColumnHeader.Cells(0, 3).Text = "カギ情報"
        Me.FpSpread2_Sheet1.ColumnHeader.Cells(0, 4).Text = "氏名"
        Me.FpSpread2_Sheet1.ColumnHeader.Cells(0, 5).Text = "ドアロックID"
        Me.FpSpread2_Sheet1.ColumnHeader.Cells(0, 6).Text = "ドアロック名称"
        Me.FpSpread2_Sheet1.ColumnHeader.Cells(0, 7).Text = "イベント"
        Me.FpSpread2_Sheet1.ColumnHeader.Cells(0, 8).Text = "イベントNo."
        Me.FpSpread2_Sheet1.Columns(0).Width = 110F
        Me.FpSpread2_Sheet1.Columns(1).Width = 70F
        Me.FpSpread2_Sheet1.Columns(2).Width = 70F
        Me.FpSpread2_Sheet1.Columns(3).Width = 140F
        Me.FpSpread2_Sheet1.Columns(4).Width = 150F
        Me.FpSpread2_Sheet1.Columns(5).Width = 90F
        Me.FpSpread2_Sheet1.Columns(6).Width = 160F
        Me.FpSpread2_Sheet1.Columns(7).Width = 150F
        Me.FpSpread2_Sheet1.Columns(0).Locked = True
        Me.FpSpread2_Sheet1.Columns(1).Locked = True
        Me.FpSpread2_Sheet1.Columns(2).Locked = True
        Me.FpSpread2_Sheet1.Columns(3).Locked = True
        Me.FpSpread2_Sheet1.Columns(4).Locked = True
        Me.FpSpread2_Sheet1.Columns(5).Locked = True
        Me.FpSpread2_Sheet1.Columns(6).Locked = True
        Me.FpSpread2_Sheet1.Columns(7).Locked = True
        Me.FpSpread2_Sheet1.Columns(8).Locked = True
        Me.FpSpread2_Sheet1.Columns(8).Visible = False
        '
        'spdRefer_Taihi
        '
        Me.spdRefer_Taihi.Location = New System.Drawing.Point(8, 140)
        Me.spdRefer_Taihi.Name = "spdRefer_Taihi"
        Me.spdRefer_Taihi.Size = New System.Drawing.Size(200, 100)
        Me.spdRefer_Taihi.TabIndex = 25
        Me.spdRefer_Taihi.Visible = False
        Me.spdRefer_Taihi.ActiveSheet = Me.spdRefer_Taihi_Sheet1
        '
        'spdRefer_Taihi_Sheet1
        '
        Me.spdRefer_Taihi_Sheet1.RowCount = 0
        '
        'spdReferCsv
        '
        Me.spdReferCsv.Location = New System.Drawing.Point(8, 140)
        Me.spdReferCsv.Name = "spdReferCsv"
        Me.spdReferCsv.Size = New System.Drawing.Size(200, 100)
        Me.spdReferCsv.TabIndex = 26
        Me.spdReferCsv.Visible = False
        Me.spdReferCsv.ActiveSheet = Me.spdReferCsv_Sheet1
        '
        'spdReferCsv_Sheet1
        '
        Me.spdReferCsv_Sheet1.RowCount = 0
        '
        'chkSpdDbAll
        '
        Me.chkSpdDbAll.AutoSize = True
        Me.chkSpdDbAll.Location = New System.Drawing.Point(12, 25)
        Me.chkSpdDbAll.Name = "chkSpdDbAll"
        Me.chkSpdDbAll.TabIndex = 0
        Me.chkSpdDbAll.Text = "全選択"
        '
        'btnDBRefresh
        '
        Me.btnDBRefresh.Location = New System.Drawing.Point(84, 18)
        Me.btnDBRefresh.Name = "btnDBRefresh"
        Me.btnDBRefresh.Size = New System.Drawing.Size(56, 28)
        Me.btnDBRefresh.TabIndex = 1
        Me.btnDBRefresh.Text = "検索"
        '
        'btnDBUpd
        '
        Me.btnDBUpd.Location = New System.Drawing.Point(144, 18)
        Me.btnDBUpd.Name = "btnDBUpd"
        Me.btnDBUpd.Size = New System.Drawing.Size(84, 28)
        Me.btnDBUpd.TabIndex = 2
        Me.btnDBUpd.Text = "登録・修正"
        '
        'btnDBDel
        '
        Me.btnDBDel.Location = New System.Drawing.Point(232, 18)
        Me.btnDBDel.Name = "btnDBDel"
        Me.btnDBDel.Size = New System.Drawing.Size(50, 28)
        Me.btnDBDel.TabIndex = 3
        Me.btnDBDel.Text = "削除"
        '
        'btnListUp
        '
        Me.btnListUp.Location = New System.Drawing.Point(286, 18)
        Me.btnListUp.Name = "btnListUp"
        Me.btnListUp.Size = New System.Drawing.Size(96, 28)
        Me.btnListUp.TabIndex = 4
        Me.btnListUp.Text = "リストへ反映"
        '
        'btnOpenData
        '
        Me.btnOpenData.Location = New System.Drawing.Point(386, 18)
        Me.btnOpenData.Name = "btnOpenData"
        Me.btnOpenData.Size = New System.Drawing.Size(56, 28)
        Me.btnOpenData.TabIndex = 5
        Me.btnOpenData.Text = "開く"
        '
        'btnExpData
        '
        Me.btnExpData.Location = New System.Drawing.Point(446, 18)
        Me.btnExpData.Name = "btnExpData"
        Me.btnExpData.Size = New System.Drawing.Size(56, 28)
        Me.btnExpData.TabIndex = 6
        Me.btnExpData.Text = "保存"
        '
        'btnExpDb
        '
        Me.btnExpDb.Location = New System.Drawing.Point(506, 18)
        Me.btnExpDb.Name = "btnExpDb"
        Me.btnExpDb.Size = New System.Drawing.Size(84, 28)
        Me.btnExpDb.TabIndex = 7
        Me.btnExpDb.Text = "Excel/CSV"
        '
        'btnPrintDb
        '
        Me.btnPrintDb.Location = New System.Drawing.Point(594, 18)
        Me.btnPrintDb.Name = "btnPrintDb"
        Me.btnPrintDb.Size = New System.Drawing.Size(50, 28)
        Me.btnPrintDb.TabIndex = 8
        Me.btnPrintDb.Text = "印刷"
        '
        'btnDefSortDb
        '
        Me.btnDefSortDb.Location = New System.Drawing.Point(648, 18)
        Me.btnDefSortDb.Name = "btnDefSortDb"
        Me.btnDefSortDb.Size = New System.Drawing.Size(72, 28)
        Me.btnDefSortDb.TabIndex = 9
        Me.btnDefSortDb.Text = "標準順"
        '
        'spdDb
        '
        Me.spdDb.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.spdDb.Location = New System.Drawing.Point(6, 52)
        Me.spdDb.Name = "spdDb"
        Me.spdDb.Size = New System.Drawing.Size(968, 212)
        Me.spdDb.TabIndex = 10
        Me.spdDb.ActiveSheet = Me.spdDb_Sheet1
        '
        'spdDb_Sheet1
        '
        Me.spdDb_Sheet1.ColumnCount = 11
        Me.spdDb_Sheet1.RowCount = 0
        Me.spdDb_Sheet1.ColumnHeader.Cells(0, 0).Text = "選択"
        Me.spdDb_Sheet1.ColumnHeader.Cells(0, 1).Text = "名前"
        Me.spdDb_Sheet1.ColumnHeader.Cells(0, 2).Text = "カギ情報"
        Me.spdDb_Sheet1.ColumnHeader.Cells(0, 3).Text = "ランク"
        Me.spdDb_Sheet1.ColumnHeader.Cells(0, 4).Text = "管理番号"
        Me.spdDb_Sheet1.ColumnHeader.Cells(0, 5).Text = "従業員コード"
        Me.spdDb_Sheet1.ColumnHeader.Cells(0, 6).Text = "性別"
        Me.spdDb_Sheet1.ColumnHeader.Cells(0, 7).Text = "備考"
        Me.spdDb_Sheet1.ColumnHeader.Cells(0, 8).Text = "写真"
        Me.spdDb_Sheet1.ColumnHeader.Cells(0, 9).Text = "カギ情報区分"
        Me.spdDb_Sheet1.ColumnHeader.Cells(0, 10).Text = "ユーザー名"
        Me.spdDb_Sheet1.Columns(0).Width = 40F
        Me.spdDb_Sheet1.Columns(1).Width = 200F
        Me.spdDb_Sheet1.Columns(2).Width = 140F
        Me.spdDb_Sheet1.Columns(3).Width = 50F
        Me.spdDb_Sheet1.Columns(4).Width = 70F
        Me.spdDb_Sheet1.Columns(5).Width = 100F
        Me.spdDb_Sheet1.Columns(6).Width = 50F
        Me.spdDb_Sheet1.Columns(7).Width = 200F
        Me.spdDb_Sheet1.Columns(8).Width = 200F
        Me.spdDb_Sheet1.Columns(0).CellType = New FarPoint.Win.Spread.CellType.CheckBoxCellType()
        Me.spdDb_Sheet1.Columns(1).Locked = True
        Me.spdDb_Sheet1.Columns(2).Locked = True
        Me.spdDb_Sheet1.Columns(3).Locked = True
        Me.spdDb_Sheet1.Columns(4).Locked = True
        Me.spdDb_Sheet1.Columns(5).Locked = True
        Me.spdDb_Sheet1.Columns(6).Locked = True
        Me.spdDb_Sheet1.Columns(7).Locked = True
        Me.spdDb_Sheet1.Columns(8).Locked = True
        Me.spdDb_Sheet1.Columns(9).Locked = True
        Me.spdDb_Sheet1.Columns(10).Locked = True
        Me.spdDb_Sheet1.Columns(9).Visible = False
        Me.spdDb_Sheet1.Columns(10).Visible = False
        Me.spdDb_Sheet1.FrozenColumnCount = 1
        '
        'spdDb_Taihi
        '
        Me.spdDb_Taihi.Location = New System.Drawing.Point(6, 52)
        Me.spdDb_Taihi.Name = "spdDb_Taihi"
        Me.spdDb_Taihi.Size = New System.Drawing.Size(200, 100)
        Me.spdDb_Taihi.TabIndex = 11
        Me.spdDb_Taihi.Visible = False
        Me.spdDb_Taihi.ActiveSheet = Me.spdDb_Taihi_Sheet1
        '
        'spdDb_Taihi_Sheet1
        '
        Me.spdDb_Taihi_Sheet1.ColumnCount = 11
        Me.spdDb_Taihi_Sheet1.RowCount = 0
        Me.spdDb_Taihi_Sheet1.ColumnHeader.Cells(0, 0).Text = "選択"
        Me.spdDb_Taihi_Sheet1.ColumnHeader.Cells(0, 1).Text = "名前"
        Me.spdDb_Taihi_Sheet1.ColumnHeader.Cells(0, 2).Text = "カギ情報"
        Me.spdDb_Taihi_Sheet1.ColumnHeader.Cells(0, 3).Text = "ランク"
        Me.spdDb_Taihi_Sheet1.ColumnHeader.Cells(0, 4).Text = "管理番号"
        Me.spdDb_Taihi_Sheet1.ColumnHeader.Cells(0, 5).Text = "従業員コード"
        Me.spdDb_Taihi_Sheet1.ColumnHeader.Cells(0, 6).Text = "性別"
        Me.spdDb_Taihi_Sheet1.ColumnHeader.Cells(0, 7).Text = "備考"
        Me.spdDb_Taihi_Sheet1.ColumnHeader.Cells(0, 8).Text = "写真"
        Me.spdDb_Taihi_Sheet1.ColumnHeader.Cells(0, 9).Text = "カギ情報区分"
        Me.spdDb_Taihi_Sheet1.ColumnHeader.Cells(0, 10).Text = "ユーザー名"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.spdDb_Taihi)
        Me.GroupBox3.Controls.Add(Me.spdDb)
        Me.GroupBox3.Controls.Add(Me.btnDefSortDb)
        Me.GroupBox3.Controls.Add(Me.btnPrintDb)
        Me.GroupBox3.Controls.Add(Me.btnExpDb)
        Me.GroupBox3.Controls.Add(Me.btnExpData)
        Me.GroupBox3.Controls.Add(Me.btnOpenData)
        Me.GroupBox3.Controls.Add(Me.btnListUp)
        Me.GroupBox3.Controls.Add(Me.btnDBDel)
        Me.GroupBox3.Controls.Add(Me.btnDBUpd)
        Me.GroupBox3.Controls.Add(Me.btnDBRefresh)
        Me.GroupBox3.Controls.Add(Me.chkSpdDbAll)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(980, 270)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "データベース"
        '
        'chkSpdEditListAll
        '
        Me.chkSpdEditListAll.AutoSize = True
        Me.chkSpdEditListAll.Location = New System.Drawing.Point(12, 25)
        Me.chkSpdEditListAll.Name = "chkSpdEditListAll"
        Me.chkSpdEditListAll.TabIndex = 0
        Me.chkSpdEditListAll.Text = "全選択"
        '
        'btnDlDL
        '
        Me.btnDlDL.Location = New System.Drawing.Point(84, 18)
        Me.btnDlDL.Name = "btnDlDL"
        Me.btnDlDL.Size = New System.Drawing.Size(100, 28)
        Me.btnDlDL.TabIndex = 1
        Me.btnDlDL.Text = "ドアロック読込"
        '
        'btnDBSend
        '
        Me.btnDBSend.Location = New System.Drawing.Point(188, 18)
        Me.btnDBSend.Name = "btnDBSend"
        Me.btnDBSend.Size = New System.Drawing.Size(100, 28)
        Me.btnDBSend.TabIndex = 2
        Me.btnDBSend.Text = "ドアロック登録"
        '
        'btnLsitDL
        '
        Me.btnLsitDL.Location = New System.Drawing.Point(292, 18)
        Me.btnLsitDL.Name = "btnLsitDL"
        Me.btnLsitDL.Size = New System.Drawing.Size(76, 28)
        Me.btnLsitDL.TabIndex = 3
        Me.btnLsitDL.Text = "DBへ反映"
        '
        'btnOpenList
        '
        Me.btnOpenList.Location = New System.Drawing.Point(372, 18)
        Me.btnOpenList.Name = "btnOpenList"
        Me.btnOpenList.Size = New System.Drawing.Size(56, 28)
        Me.btnOpenList.TabIndex = 4
        Me.btnOpenList.Text = "開く"
        '
        'btnExpList
        '
        Me.btnExpList.Location = New System.Drawing.Point(432, 18)
        Me.btnExpList.Name = "btnExpList"
        Me.btnExpList.Size = New System.Drawing.Size(56, 28)
        Me.btnExpList.TabIndex = 5
        Me.btnExpList.Text = "保存"
        '
        'btnExpEditList
        '
        Me.btnExpEditList.Location = New System.Drawing.Point(492, 18)
        Me.btnExpEditList.Name = "btnExpEditList"
        Me.btnExpEditList.Size = New System.Drawing.Size(84, 28)
        Me.btnExpEditList.TabIndex = 6
        Me.btnExpEditList.Text = "Excel/CSV"
        '
        'btnPrintEditList
        '
        Me.btnPrintEditList.Location = New System.Drawing.Point(580, 18)
        Me.btnPrintEditList.Name = "btnPrintEditList"
        Me.btnPrintEditList.Size = New System.Drawing.Size(50, 28)
        Me.btnPrintEditList.TabIndex = 7
        Me.btnPrintEditList.Text = "印刷"
        '
        'btnEditListDel
        '
        Me.btnEditListDel.Location = New System.Drawing.Point(634, 18)
        Me.btnEditListDel.Name = "btnEditListDel"
        Me.btnEditListDel.Size = New System.Drawing.Size(50, 28)
        Me.btnEditListDel.TabIndex = 8
        Me.btnEditListDel.Text = "削除"
        '
        'btnAutoCtrlNo
        '
        Me.btnAutoCtrlNo.Location = New System.Drawing.Point(688, 18)
        Me.btnAutoCtrlNo.Name = "btnAutoCtrlNo"
        Me.btnAutoCtrlNo.Size = New System.Drawing.Size(72, 28)
        Me.btnAutoCtrlNo.TabIndex = 9
        Me.btnAutoCtrlNo.Text = "自動採番"
        '
        'btnDefSortEditList
        '
        Me.btnDefSortEditList.Location = New System.Drawing.Point(764, 18)
        Me.btnDefSortEditList.Name = "btnDefSortEditList"
        Me.btnDefSortEditList.Size = New System.Drawing.Size(72, 28)
        Me.btnDefSortEditList.TabIndex = 10
        Me.btnDefSortEditList.Text = "標準順"
        '
        'spdEditList
        '
        Me.spdEditList.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.spdEditList.Location = New System.Drawing.Point(6, 52)
        Me.spdEditList.Name = "spdEditList"
        Me.spdEditList.Size = New System.Drawing.Size(968, 212)
        Me.spdEditList.TabIndex = 11
        Me.spdEditList.ActiveSheet = Me.spdEditList_Sheet1
        '
        'spdEditList_Sheet1
        '
        Me.spdEditList_Sheet1.ColumnCount = 6
        Me.spdEditList_Sheet1.RowCount = 0
        Me.spdEditList_Sheet1.ColumnHeader.Cells(0, 0).Text = "選択"
        Me.spdEditList_Sheet1.ColumnHeader.Cells(0, 1).Text = "名前"
        Me.spdEditList_Sheet1.ColumnHeader.Cells(0, 2).Text = "区分"
        Me.spdEditList_Sheet1.ColumnHeader.Cells(0, 3).Text = "管理番号"
        Me.spdEditList_Sheet1.ColumnHeader.Cells(0, 4).Text = "カギ情報"
        Me.spdEditList_Sheet1.ColumnHeader.Cells(0, 5).Text = "ランク"
        Me.spdEditList_Sheet1.Columns(0).Width = 40F
        Me.spdEditList_Sheet1.Columns(1).Width = 200F
        Me.spdEditList_Sheet1.Columns(2).Width = 120F
        Me.spdEditList_Sheet1.Columns(3).Width = 70F
        Me.spdEditList_Sheet1.Columns(4).Width = 140F
        Me.spdEditList_Sheet1.Columns(0).CellType = New FarPoint.Win.Spread.CellType.CheckBoxCellType()
        ComboBoxCellType1.EditorValue = FarPoint.Win.Spread.CellType.EditorValue.Index
        ComboBoxCellType1.Items = New String() {"ユーザーカード", "Ｍカード"}
        Me.spdEditList_Sheet1.Columns(2).CellType = ComboBoxCellType1
        Me.spdEditList_Sheet1.Columns(3).CellType = New FarPoint.Win.Spread.CellType.NumberCellType()
        Me.spdEditList_Sheet1.Columns(1).Locked = True
        Me.spdEditList_Sheet1.Columns(4).Locked = True
        Me.spdEditList_Sheet1.Columns(5).Locked = True
        Me.spdEditList_Sheet1.Columns(5).Visible = False
        Me.spdEditList_Sheet1.FrozenColumnCount = 1
        '
        'spdEditList_taihi
        '
        Me.spdEditList_taihi.Location = New System.Drawing.Point(6, 52)
        Me.spdEditList_taihi.Name = "spdEditList_taihi"
        Me.spdEditList_taihi.Size = New System.Drawing.Size(200, 100)
        Me.spdEditList_taihi.TabIndex = 12
        Me.spdEditList_taihi.Visible = False
        Me.spdEditList_taihi.ActiveSheet = Me.spdEditList_taihi_Sheet1
        '
        'spdEditList_taihi_Sheet1
        '
        Me.spdEditList_taihi_Sheet1.ColumnCount = 6
        Me.spdEditList_taihi_Sheet1.RowCount = 0
        Me.spdEditList_taihi_Sheet1.ColumnHeader.Cells(0, 0).Text = "選択"
        Me.spdEditList_taihi_Sheet1.ColumnHeader.Cells(0, 1).Text = "名前"
        Me.spdEditList_taihi_Sheet1.ColumnHeader.Cells(0, 2).Text = "区分"
        Me.spdEditList_taihi_Sheet1.ColumnHeader.Cells(0, 3).Text = "管理番号"
        Me.spdEditList_taihi_Sheet1.ColumnHeader.Cells(0, 4).Text = "カギ情報"
        Me.spdEditList_taihi_Sheet1.ColumnHeader.Cells(0, 5).Text = "ランク"
        Me.spdEditList_taihi_Sheet1.Columns(5).Visible = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.spdEditList_taihi)
        Me.GroupBox5.Controls.Add(Me.spdEditList)
        Me.GroupBox5.Controls.Add(Me.btnDefSortEditList)
        Me.GroupBox5.Controls.Add(Me.btnAutoCtrlNo)
        Me.GroupBox5.Controls.Add(Me.btnEditListDel)
        Me.GroupBox5.Controls.Add(Me.btnPrintEditList)
        Me.GroupBox5.Controls.Add(Me.btnExpEditList)
        Me.GroupBox5.Controls.Add(Me.btnExpList)
        Me.GroupBox5.Controls.Add(Me.btnOpenList)
        Me.GroupBox5.Controls.Add(Me.btnLsitDL)
        Me.GroupBox5.Controls.Add(Me.btnDBSend)
        Me.GroupBox5.Controls.Add(Me.btnDlDL)
        Me.GroupBox5.Controls.Add(Me.chkSpdEditListAll)
        Me.GroupBox5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox5.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(980, 270)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "編集リスト"
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox3)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.GroupBox5)
        Me.SplitContainer2.Size = New System.Drawing.Size(980, 544)
        Me.SplitContainer2.SplitterDistance = 270
        Me.SplitContainer2.TabIndex = 0
        '
        'spdUser
        '
        Me.spdUser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spdUser.Location = New System.Drawing.Point(3, 16)
        Me.spdUser.Name = "spdUser"
        Me.spdUser.Size = New System.Drawing.Size(394, 509)
        Me.spdUser.TabIndex = 0
        Me.spdUser.ActiveSheet = Me.FpSpread1_Sheet1
        '
        'FpSpread1_Sheet1
        '
        Me.FpSpread1_Sheet1.ColumnCount = 4
        Me.FpSpread1_Sheet1.RowCount = 0
        Me.FpSpread1_Sheet1.ColumnHeader.Cells(0, 0).Text = "ユーザーID"
        Me.FpSpread1_Sheet1.ColumnHeader.Cells(0, 1).Text = "ユーザー名称"
        Me.FpSpread1_Sheet1.ColumnHeader.Cells(0, 2).Text = "権限"
        Me.FpSpread1_Sheet1.ColumnHeader.Cells(0, 3).Text = "パスワード"
        Me.FpSpread1_Sheet1.Columns(0).Width = 70F
        Me.FpSpread1_Sheet1.Columns(1).Width = 150F
        Me.FpSpread1_Sheet1.Columns(2).Width = 140F
        Me.FpSpread1_Sheet1.Columns(0).Locked = True
        Me.FpSpread1_Sheet1.Columns(1).Locked = True
        Me.FpSpread1_Sheet1.Columns(3).Locked = True
        Me.FpSpread1_Sheet1.Columns(3).Visible = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.spdUser)
        Me.GroupBox4.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.GroupBox4.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(400, 528)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "管理ユーザー一覧"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(16, 27)
        Me.Label18.Name = "Label18"
        Me.Label18.Text = "ユーザーID"
        '
        'txtUserId
        '
        Me.txtUserId.Location = New System.Drawing.Point(150, 24)
        Me.txtUserId.Name = "txtUserId"
        Me.txtUserId.Size = New System.Drawing.Size(120, 22)
        Me.txtUserId.TabIndex = 1
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(16, 57)
        Me.Label19.Name = "Label19"
        Me.Label19.Text = "ユーザー名称"
        '
        'txtUserNm
        '
        Me.txtUserNm.Location = New System.Drawing.Point(150, 54)
        Me.txtUserNm.Name = "txtUserNm"
        Me.txtUserNm.Size = New System.Drawing.Size(240, 22)
        Me.txtUserNm.TabIndex = 3
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(16, 87)
        Me.Label20.Name = "Label20"
        Me.Label20.Text = "パスワード"
        '
        'txtPwd
        '
        Me.txtPwd.Location = New System.Drawing.Point(150, 84)
        Me.txtPwd.Name = "txtPwd"
        Me.txtPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPwd.Size = New System.Drawing.Size(160, 22)
        Me.txtPwd.TabIndex = 5
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(16, 117)
        Me.Label21.Name = "Label21"
        Me.Label21.Text = "パスワード（確認）"
        '
        'txtPwdConfirm
        '
        Me.txtPwdConfirm.Location = New System.Drawing.Point(150, 114)
        Me.txtPwdConfirm.Name = "txtPwdConfirm"
        Me.txtPwdConfirm.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPwdConfirm.Size = New System.Drawing.Size(160, 22)
        Me.txtPwdConfirm.TabIndex = 7
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtPwdConfirm)
        Me.GroupBox1.Controls.Add(Me.Label21)
        Me.GroupBox1.Controls.Add(Me.txtPwd)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.txtUserNm)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.txtUserId)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Location = New System.Drawing.Point(420, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(410, 152)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "ユーザー情報"
        '
        'chkAuth1
        '
        Me.chkAuth1.AutoSize = True
        Me.chkAuth1.Location = New System.Drawing.Point(16, 24)
        Me.chkAuth1.Name = "chkAuth1"
        Me.chkAuth1.TabIndex = 0
        Me.chkAuth1.Text = "ログイン設定"
        '
        'chkUpdate1
        '
        Me.chkUpdate1.AutoSize = True
        Me.chkUpdate1.Location = New System.Drawing.Point(16, 50)
        Me.chkUpdate1.Name = "chkUpdate1"
        Me.chkUpdate1.TabIndex = 1
        Me.chkUpdate1.Text = "各種設定変更"
        '
        'chkAuth2
        '
        Me.chkAuth2.AutoSize = True
        Me.chkAuth2.Location = New System.Drawing.Point(16, 76)
        Me.chkAuth2.Name = "chkAuth2"
        Me.chkAuth2.TabIndex = 2
        Me.chkAuth2.Text = "使用履歴照会"
        '
        'chkAuth3
        '
        Me.chkAuth3.AutoSize = True
        Me.chkAuth3.Location = New System.Drawing.Point(220, 24)
        Me.chkAuth3.Name = "chkAuth3"
        Me.chkAuth3.TabIndex = 3
        Me.chkAuth3.Text = "カギ情報登録"
        '
        'chkAuth4
        '
        Me.chkAuth4.AutoSize = True
        Me.chkAuth4.Location = New System.Drawing.Point(220, 50)
        Me.chkAuth4.Name = "chkAuth4"
        Me.chkAuth4.TabIndex = 4
        Me.chkAuth4.Text = "バックアップ"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkAuth4)
        Me.GroupBox2.Controls.Add(Me.chkAuth3)
        Me.GroupBox2.Controls.Add(Me.chkAuth2)
        Me.GroupBox2.Controls.Add(Me.chkUpdate1)
        Me.GroupBox2.Controls.Add(Me.chkAuth1)
        Me.GroupBox2.Location = New System.Drawing.Point(420, 168)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(410, 108)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "権限"
        '
        'btnUserNew
        '
        Me.btnUserNew.Location = New System.Drawing.Point(420, 290)
        Me.btnUserNew.Name = "btnUserNew"
        Me.btnUserNew.Size = New System.Drawing.Size(90, 28)
        Me.btnUserNew.TabIndex = 3
        Me.btnUserNew.Text = "新規"
        '
        'btnUserSave
        '
        Me.btnUserSave.Location = New System.Drawing.Point(516, 290)
        Me.btnUserSave.Name = "btnUserSave"
        Me.btnUserSave.Size = New System.Drawing.Size(90, 28)
        Me.btnUserSave.TabIndex = 4
        Me.btnUserSave.Text = "登録"
        '
        'btnUserDel
        '
        Me.btnUserDel.Location = New System.Drawing.Point(612, 290)
        Me.btnUserDel.Name = "btnUserDel"
        Me.btnUserDel.Size = New System.Drawing.Size(90, 28)
        Me.btnUserDel.TabIndex = 5
        Me.btnUserDel.Text = "削除"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(16, 20)
        Me.Label30.Name = "Label30"
        Me.Label30.Text = "バックアップ先フォルダ"
        '
        'txtDataBackup
        '
        Me.txtDataBackup.Location = New System.Drawing.Point(16, 42)
        Me.txtDataBackup.Name = "txtDataBackup"
        Me.txtDataBackup.Size = New System.Drawing.Size(600, 22)
        Me.txtDataBackup.TabIndex = 1
        '
        'btnFolderOpen1
        '
        Me.btnFolderOpen1.Location = New System.Drawing.Point(622, 39)
        Me.btnFolderOpen1.Name = "btnFolderOpen1"
        Me.btnFolderOpen1.Size = New System.Drawing.Size(80, 28)
        Me.btnFolderOpen1.TabIndex = 2
        Me.btnFolderOpen1.Text = "参照..."
        '
        'btnDataBackup
        '
        Me.btnDataBackup.Location = New System.Drawing.Point(708, 39)
        Me.btnDataBackup.Name = "btnDataBackup"
        Me.btnDataBackup.Size = New System.Drawing.Size(110, 28)
        Me.btnDataBackup.TabIndex = 3
        Me.btnDataBackup.Text = "バックアップ"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(16, 90)
        Me.Label31.Name = "Label31"
        Me.Label31.Text = "リストアするバックアップファイル"
        '
        'txtDataRestore
        '
        Me.txtDataRestore.Location = New System.Drawing.Point(16, 112)
        Me.txtDataRestore.Name = "txtDataRestore"
        Me.txtDataRestore.Size = New System.Drawing.Size(600, 22)
        Me.txtDataRestore.TabIndex = 5
        '
        'btnFolderOpen2
        '
        Me.btnFolderOpen2.Location = New System.Drawing.Point(622, 109)
        Me.btnFolderOpen2.Name = "btnFolderOpen2"
        Me.btnFolderOpen2.Size = New System.Drawing.Size(80, 28)
        Me.btnFolderOpen2.TabIndex = 6
        Me.btnFolderOpen2.Text = "参照..."
        '
        'btnDataRestore
        '
        Me.btnDataRestore.Location = New System.Drawing.Point(708, 109)
        Me.btnDataRestore.Name = "btnDataRestore"
        Me.btnDataRestore.Size = New System.Drawing.Size(110, 28)
        Me.btnDataRestore.TabIndex = 7
        Me.btnDataRestore.Text = "リストア"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(16, 146)
        Me.Label32.Name = "Label32"
        Me.Label32.Text = "※リストアはドアロックとの接続を切断してから行ってください。"
        '
        'Timer
        '
        Me.Timer.Interval = 1000
        '
        'TimerDlDate
        '
        Me.TimerDlDate.Interval = 1000
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 661)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.Text = "管理用ソフト"
        CType(Me.txtInfo01, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numNewDLId, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.datNewDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.datCondDate1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.datCondDate2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.datCondTime1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.datCondTime2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.grpDLList.ResumeLayout(False)
        Me.grpDLList.PerformLayout()
        Me.UltraTabPageControl12.ResumeLayout(False)
        Me.UltraTabPageControl12.PerformLayout()
        Me.UltraTabPageControl11.ResumeLayout(False)
        Me.UltraTabPageControl11.PerformLayout()
        Me.UltraTabPageControl10.ResumeLayout(False)
        Me.UltraTabPageControl10.PerformLayout()
        Me.UltraTabPageControl9.ResumeLayout(False)
        Me.UltraTabPageControl9.PerformLayout()
        Me.UltraTabPageControl8.ResumeLayout(False)
        Me.UltraTabPageControl8.PerformLayout()
        Me.UltraTabPageControl7.ResumeLayout(False)
        Me.UltraTabPageControl7.PerformLayout()
        Me.utbUpdate.ResumeLayout(False)
        Me.UltraTabPageControl6.ResumeLayout(False)
        Me.UltraTabPageControl6.PerformLayout()
        Me.UltraTabPageControl5.ResumeLayout(False)
        Me.UltraTabPageControl5.PerformLayout()
        Me.UltraTabPageControl4.ResumeLayout(False)
        Me.UltraTabPageControl4.PerformLayout()
        Me.UltraTabPageControl3.ResumeLayout(False)
        Me.UltraTabPageControl3.PerformLayout()
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.UltraTabPageControl2.PerformLayout()
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraTabPageControl1.PerformLayout()
        Me.utbMain.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
