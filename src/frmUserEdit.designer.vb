<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserEdit
    Inherits System.Windows.Forms.Form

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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserEdit))
        Me.PicPreview = New System.Windows.Forms.PictureBox()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtIDm = New System.Windows.Forms.TextBox()
        Me.lblIDm = New System.Windows.Forms.Label()
        Me.btnPro_0 = New System.Windows.Forms.Button()
        Me.btnRead = New System.Windows.Forms.Button()
        Me.btnPro_1 = New System.Windows.Forms.Button()
        Me.txtEmpCd = New System.Windows.Forms.TextBox()
        Me.lblEmpCd = New System.Windows.Forms.Label()
        Me.lblRemarks = New System.Windows.Forms.Label()
        Me.txtRemarks = New System.Windows.Forms.TextBox()
        Me.btnImgClear = New System.Windows.Forms.Button()
        Me.btnImgSel = New System.Windows.Forms.Button()
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        Me.cmbKeyKbn = New System.Windows.Forms.ComboBox()
        Me.txtCtrlNo = New GrapeCity.Win.Input.Number()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbRank = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblSex = New System.Windows.Forms.Label()
        Me.grpSex = New System.Windows.Forms.GroupBox()
        Me.rdoWoman = New System.Windows.Forms.RadioButton()
        Me.rdoMan = New System.Windows.Forms.RadioButton()
        Me.lblSub = New System.Windows.Forms.Label()
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCtrlNo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSex.SuspendLayout()
        Me.SuspendLayout()
        '
        'PicPreview
        '
        Me.PicPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicPreview.Location = New System.Drawing.Point(433, 15)
        Me.PicPreview.Name = "PicPreview"
        Me.PicPreview.Size = New System.Drawing.Size(106, 114)
        Me.PicPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicPreview.TabIndex = 0
        Me.PicPreview.TabStop = False
        '
        'txtName
        '
        Me.txtName.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtName.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtName.Location = New System.Drawing.Point(102, 15)
        Me.txtName.MaxLength = 40
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(174, 22)
        Me.txtName.TabIndex = 0
        Me.txtName.Text = "山田 太郎"
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.BackColor = System.Drawing.Color.Transparent
        Me.lblName.Location = New System.Drawing.Point(14, 18)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(57, 15)
        Me.lblName.TabIndex = 9
        Me.lblName.Text = "名　　前"
        '
        'txtIDm
        '
        Me.txtIDm.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtIDm.ImeMode = System.Windows.Forms.ImeMode.Alpha
        Me.txtIDm.Location = New System.Drawing.Point(102, 45)
        Me.txtIDm.MaxLength = 16
        Me.txtIDm.Name = "txtIDm"
        Me.txtIDm.Size = New System.Drawing.Size(174, 22)
        Me.txtIDm.TabIndex = 3
        Me.txtIDm.Text = "12345678901234"
        '
        'lblIDm
        '
        Me.lblIDm.AutoSize = True
        Me.lblIDm.BackColor = System.Drawing.Color.Transparent
        Me.lblIDm.Location = New System.Drawing.Point(14, 48)
        Me.lblIDm.Name = "lblIDm"
        Me.lblIDm.Size = New System.Drawing.Size(60, 15)
        Me.lblIDm.TabIndex = 11
        Me.lblIDm.Text = "カギ情報"
        '
        'btnPro_0
        '
        Me.btnPro_0.Location = New System.Drawing.Point(453, 286)
        Me.btnPro_0.Name = "btnPro_0"
        Me.btnPro_0.Size = New System.Drawing.Size(86, 29)
        Me.btnPro_0.TabIndex = 15
        Me.btnPro_0.Text = "ｷｬﾝｾﾙ"
        Me.btnPro_0.UseVisualStyleBackColor = True
        '
        'btnRead
        '
        Me.btnRead.Location = New System.Drawing.Point(361, 100)
        Me.btnRead.Name = "btnRead"
        Me.btnRead.Size = New System.Drawing.Size(51, 29)
        Me.btnRead.TabIndex = 4
        Me.btnRead.Text = "読込"
        Me.btnRead.UseVisualStyleBackColor = True
        '
        'btnPro_1
        '
        Me.btnPro_1.Location = New System.Drawing.Point(361, 286)
        Me.btnPro_1.Name = "btnPro_1"
        Me.btnPro_1.Size = New System.Drawing.Size(86, 29)
        Me.btnPro_1.TabIndex = 14
        Me.btnPro_1.Text = "登録"
        Me.btnPro_1.UseVisualStyleBackColor = True
        '
        'txtEmpCd
        '
        Me.txtEmpCd.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtEmpCd.ImeMode = System.Windows.Forms.ImeMode.Alpha
        Me.txtEmpCd.Location = New System.Drawing.Point(102, 180)
        Me.txtEmpCd.MaxLength = 10
        Me.txtEmpCd.Name = "txtEmpCd"
        Me.txtEmpCd.Size = New System.Drawing.Size(129, 22)
        Me.txtEmpCd.TabIndex = 10
        Me.txtEmpCd.Text = "0000000001"
        '
        'lblEmpCd
        '
        Me.lblEmpCd.AutoSize = True
        Me.lblEmpCd.BackColor = System.Drawing.Color.Transparent
        Me.lblEmpCd.Location = New System.Drawing.Point(14, 183)
        Me.lblEmpCd.Name = "lblEmpCd"
        Me.lblEmpCd.Size = New System.Drawing.Size(85, 15)
        Me.lblEmpCd.TabIndex = 17
        Me.lblEmpCd.Text = "従業員コード"
        '
        'lblRemarks
        '
        Me.lblRemarks.AutoSize = True
        Me.lblRemarks.Location = New System.Drawing.Point(14, 213)
        Me.lblRemarks.Name = "lblRemarks"
        Me.lblRemarks.Size = New System.Drawing.Size(57, 15)
        Me.lblRemarks.TabIndex = 19
        Me.lblRemarks.Text = "備　　考"
        '
        'txtRemarks
        '
        Me.txtRemarks.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtRemarks.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtRemarks.Location = New System.Drawing.Point(102, 210)
        Me.txtRemarks.MaxLength = 100
        Me.txtRemarks.Multiline = True
        Me.txtRemarks.Name = "txtRemarks"
        Me.txtRemarks.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtRemarks.Size = New System.Drawing.Size(308, 60)
        Me.txtRemarks.TabIndex = 11
        '
        'btnImgClear
        '
        Me.btnImgClear.Location = New System.Drawing.Point(488, 137)
        Me.btnImgClear.Name = "btnImgClear"
        Me.btnImgClear.Size = New System.Drawing.Size(51, 29)
        Me.btnImgClear.TabIndex = 13
        Me.btnImgClear.Text = "クリア"
        Me.btnImgClear.UseVisualStyleBackColor = True
        '
        'btnImgSel
        '
        Me.btnImgSel.Location = New System.Drawing.Point(431, 137)
        Me.btnImgSel.Name = "btnImgSel"
        Me.btnImgSel.Size = New System.Drawing.Size(51, 29)
        Me.btnImgSel.TabIndex = 12
        Me.btnImgSel.Text = "選択"
        Me.btnImgSel.UseVisualStyleBackColor = True
        '
        'Timer
        '
        Me.Timer.Interval = 1000
        '
        'cmbKeyKbn
        '
        Me.cmbKeyKbn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbKeyKbn.FormattingEnabled = True
        Me.cmbKeyKbn.Location = New System.Drawing.Point(280, 14)
        Me.cmbKeyKbn.Name = "cmbKeyKbn"
        Me.cmbKeyKbn.Size = New System.Drawing.Size(130, 23)
        Me.cmbKeyKbn.TabIndex = 2
        '
        'txtCtrlNo
        '
        Me.txtCtrlNo.DisplayFormat = New GrapeCity.Win.Input.NumberDisplayFormat("", "", "", "-", "", "", "")
        Me.txtCtrlNo.DropDown = New GrapeCity.Win.Input.DropDown(CType(0, GrapeCity.Win.Input.ButtonPosition), True, CType(0, GrapeCity.Win.Input.Visibility), System.Windows.Forms.FlatStyle.System)
        Me.txtCtrlNo.Format = New GrapeCity.Win.Input.NumberFormat("", "", "", "-", "", "", "")
        Me.txtCtrlNo.Location = New System.Drawing.Point(102, 105)
        Me.txtCtrlNo.MaxValue = New Decimal(New Integer() {250, 0, 0, 0})
        Me.txtCtrlNo.MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtCtrlNo.Name = "txtCtrlNo"
        Me.txtCtrlNo.Size = New System.Drawing.Size(61, 23)
        Me.txtCtrlNo.Spin = New GrapeCity.Win.Input.Spin(System.Windows.Forms.Orientation.Horizontal, 1, True, True, CType(0, GrapeCity.Win.Input.ButtonPosition), True, CType(1, GrapeCity.Win.Input.Visibility), System.Windows.Forms.FlatStyle.System)
        Me.txtCtrlNo.TabIndex = 6
        Me.txtCtrlNo.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(14, 78)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 15)
        Me.Label1.TabIndex = 60
        Me.Label1.Text = "ラ　ン　ク"
        '
        'cmbRank
        '
        Me.cmbRank.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRank.FormattingEnabled = True
        Me.cmbRank.Items.AddRange(New Object() {"全て", "0001", "0002", "0003"})
        Me.cmbRank.Location = New System.Drawing.Point(102, 75)
        Me.cmbRank.Name = "cmbRank"
        Me.cmbRank.Size = New System.Drawing.Size(130, 23)
        Me.cmbRank.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(14, 108)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 15)
        Me.Label2.TabIndex = 62
        Me.Label2.Text = "管理番号"
        '
        'lblSex
        '
        Me.lblSex.AutoSize = True
        Me.lblSex.BackColor = System.Drawing.Color.Transparent
        Me.lblSex.Location = New System.Drawing.Point(14, 144)
        Me.lblSex.Name = "lblSex"
        Me.lblSex.Size = New System.Drawing.Size(57, 15)
        Me.lblSex.TabIndex = 63
        Me.lblSex.Text = "性　　別"
        '
        'grpSex
        '
        Me.grpSex.Controls.Add(Me.rdoWoman)
        Me.grpSex.Controls.Add(Me.rdoMan)
        Me.grpSex.Location = New System.Drawing.Point(102, 130)
        Me.grpSex.Name = "grpSex"
        Me.grpSex.Size = New System.Drawing.Size(130, 39)
        Me.grpSex.TabIndex = 7
        Me.grpSex.TabStop = False
        '
        'rdoWoman
        '
        Me.rdoWoman.AutoSize = True
        Me.rdoWoman.Location = New System.Drawing.Point(73, 13)
        Me.rdoWoman.Name = "rdoWoman"
        Me.rdoWoman.Size = New System.Drawing.Size(40, 19)
        Me.rdoWoman.TabIndex = 9
        Me.rdoWoman.TabStop = True
        Me.rdoWoman.Text = "女"
        Me.rdoWoman.UseVisualStyleBackColor = True
        '
        'rdoMan
        '
        Me.rdoMan.AutoSize = True
        Me.rdoMan.Location = New System.Drawing.Point(17, 13)
        Me.rdoMan.Name = "rdoMan"
        Me.rdoMan.Size = New System.Drawing.Size(40, 19)
        Me.rdoMan.TabIndex = 8
        Me.rdoMan.TabStop = True
        Me.rdoMan.Text = "男"
        Me.rdoMan.UseVisualStyleBackColor = True
        '
        'lblSub
        '
        Me.lblSub.Location = New System.Drawing.Point(282, 45)
        Me.lblSub.Name = "lblSub"
        Me.lblSub.Size = New System.Drawing.Size(128, 48)
        Me.lblSub.TabIndex = 64
        Me.lblSub.Text = "説明"
        '
        'frmUserEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(554, 327)
        Me.Controls.Add(Me.lblSub)
        Me.Controls.Add(Me.grpSex)
        Me.Controls.Add(Me.lblSex)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbRank)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtCtrlNo)
        Me.Controls.Add(Me.cmbKeyKbn)
        Me.Controls.Add(Me.btnImgSel)
        Me.Controls.Add(Me.btnImgClear)
        Me.Controls.Add(Me.txtRemarks)
        Me.Controls.Add(Me.lblRemarks)
        Me.Controls.Add(Me.txtEmpCd)
        Me.Controls.Add(Me.lblEmpCd)
        Me.Controls.Add(Me.btnPro_1)
        Me.Controls.Add(Me.btnRead)
        Me.Controls.Add(Me.btnPro_0)
        Me.Controls.Add(Me.txtIDm)
        Me.Controls.Add(Me.lblIDm)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.PicPreview)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUserEdit"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ユーザー編集"
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCtrlNo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSex.ResumeLayout(False)
        Me.grpSex.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PicPreview As System.Windows.Forms.PictureBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtIDm As System.Windows.Forms.TextBox
    Friend WithEvents lblIDm As System.Windows.Forms.Label
    Friend WithEvents btnPro_0 As System.Windows.Forms.Button
    Friend WithEvents btnRead As System.Windows.Forms.Button
    Friend WithEvents btnPro_1 As System.Windows.Forms.Button
    Friend WithEvents txtEmpCd As System.Windows.Forms.TextBox
    Friend WithEvents lblEmpCd As System.Windows.Forms.Label
    Friend WithEvents lblRemarks As System.Windows.Forms.Label
    Friend WithEvents txtRemarks As System.Windows.Forms.TextBox
    Friend WithEvents btnImgClear As System.Windows.Forms.Button
    Friend WithEvents btnImgSel As System.Windows.Forms.Button
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Friend WithEvents cmbKeyKbn As System.Windows.Forms.ComboBox
    Friend WithEvents txtCtrlNo As GrapeCity.Win.Input.Number
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbRank As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblSex As System.Windows.Forms.Label
    Friend WithEvents grpSex As System.Windows.Forms.GroupBox
    Friend WithEvents rdoMan As System.Windows.Forms.RadioButton
    Friend WithEvents rdoWoman As System.Windows.Forms.RadioButton
    Friend WithEvents lblSub As System.Windows.Forms.Label
End Class
