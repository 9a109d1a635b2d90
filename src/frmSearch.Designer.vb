<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSearch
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSearch))
        Me.btnPro_1 = New System.Windows.Forms.Button()
        Me.btnPro_0 = New System.Windows.Forms.Button()
        Me.lblKey = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblModKbn = New System.Windows.Forms.Label()
        Me.txtKey = New System.Windows.Forms.TextBox()
        Me.txtEmpCdJkn = New System.Windows.Forms.TextBox()
        Me.lblEmpCdJkn = New System.Windows.Forms.Label()
        Me.lblCtrlNo = New System.Windows.Forms.Label()
        Me.cmbRank = New System.Windows.Forms.ComboBox()
        Me.lblRank = New System.Windows.Forms.Label()
        Me.txtCtrlNo = New GrapeCity.Win.Input.Number()
        Me.chkWoMan = New System.Windows.Forms.CheckBox()
        Me.chkMan = New System.Windows.Forms.CheckBox()
        Me.grpSex = New System.Windows.Forms.GroupBox()
        Me.lblSex = New System.Windows.Forms.Label()
        Me.txtRemarks = New System.Windows.Forms.TextBox()
        Me.lblRemarks = New System.Windows.Forms.Label()
        CType(Me.txtCtrlNo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSex.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnPro_1
        '
        Me.btnPro_1.Location = New System.Drawing.Point(182, 254)
        Me.btnPro_1.Name = "btnPro_1"
        Me.btnPro_1.Size = New System.Drawing.Size(86, 29)
        Me.btnPro_1.TabIndex = 9
        Me.btnPro_1.Text = "検索"
        Me.btnPro_1.UseVisualStyleBackColor = True
        '
        'btnPro_0
        '
        Me.btnPro_0.Location = New System.Drawing.Point(274, 254)
        Me.btnPro_0.Name = "btnPro_0"
        Me.btnPro_0.Size = New System.Drawing.Size(86, 29)
        Me.btnPro_0.TabIndex = 10
        Me.btnPro_0.Text = "閉じる"
        Me.btnPro_0.UseVisualStyleBackColor = True
        '
        'lblKey
        '
        Me.lblKey.AutoSize = True
        Me.lblKey.BackColor = System.Drawing.Color.Transparent
        Me.lblKey.Location = New System.Drawing.Point(12, 53)
        Me.lblKey.Name = "lblKey"
        Me.lblKey.Size = New System.Drawing.Size(60, 15)
        Me.lblKey.TabIndex = 20
        Me.lblKey.Text = "カギ情報"
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.BackColor = System.Drawing.Color.Transparent
        Me.lblName.Location = New System.Drawing.Point(12, 23)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(57, 15)
        Me.lblName.TabIndex = 19
        Me.lblName.Text = "名　　前"
        '
        'txtName
        '
        Me.txtName.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtName.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtName.Location = New System.Drawing.Point(106, 20)
        Me.txtName.MaxLength = 40
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(254, 22)
        Me.txtName.TabIndex = 0
        '
        'lblModKbn
        '
        Me.lblModKbn.AutoSize = True
        Me.lblModKbn.Location = New System.Drawing.Point(13, 96)
        Me.lblModKbn.Name = "lblModKbn"
        Me.lblModKbn.Size = New System.Drawing.Size(0, 15)
        Me.lblModKbn.TabIndex = 23
        Me.lblModKbn.Visible = False
        '
        'txtKey
        '
        Me.txtKey.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtKey.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtKey.Location = New System.Drawing.Point(106, 50)
        Me.txtKey.MaxLength = 16
        Me.txtKey.Name = "txtKey"
        Me.txtKey.Size = New System.Drawing.Size(254, 22)
        Me.txtKey.TabIndex = 1
        '
        'txtEmpCdJkn
        '
        Me.txtEmpCdJkn.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtEmpCdJkn.Location = New System.Drawing.Point(106, 184)
        Me.txtEmpCdJkn.MaxLength = 10
        Me.txtEmpCdJkn.Name = "txtEmpCdJkn"
        Me.txtEmpCdJkn.Size = New System.Drawing.Size(104, 22)
        Me.txtEmpCdJkn.TabIndex = 7
        '
        'lblEmpCdJkn
        '
        Me.lblEmpCdJkn.AutoSize = True
        Me.lblEmpCdJkn.Location = New System.Drawing.Point(12, 187)
        Me.lblEmpCdJkn.Name = "lblEmpCdJkn"
        Me.lblEmpCdJkn.Size = New System.Drawing.Size(85, 15)
        Me.lblEmpCdJkn.TabIndex = 62
        Me.lblEmpCdJkn.Text = "従業員コード"
        '
        'lblCtrlNo
        '
        Me.lblCtrlNo.AutoSize = True
        Me.lblCtrlNo.BackColor = System.Drawing.Color.Transparent
        Me.lblCtrlNo.Location = New System.Drawing.Point(13, 113)
        Me.lblCtrlNo.Name = "lblCtrlNo"
        Me.lblCtrlNo.Size = New System.Drawing.Size(67, 15)
        Me.lblCtrlNo.TabIndex = 67
        Me.lblCtrlNo.Text = "管理番号"
        '
        'cmbRank
        '
        Me.cmbRank.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRank.FormattingEnabled = True
        Me.cmbRank.Items.AddRange(New Object() {"全て", "0001", "0002", "0003"})
        Me.cmbRank.Location = New System.Drawing.Point(106, 80)
        Me.cmbRank.Name = "cmbRank"
        Me.cmbRank.Size = New System.Drawing.Size(130, 23)
        Me.cmbRank.TabIndex = 2
        '
        'lblRank
        '
        Me.lblRank.AutoSize = True
        Me.lblRank.BackColor = System.Drawing.Color.Transparent
        Me.lblRank.Location = New System.Drawing.Point(12, 83)
        Me.lblRank.Name = "lblRank"
        Me.lblRank.Size = New System.Drawing.Size(58, 15)
        Me.lblRank.TabIndex = 65
        Me.lblRank.Text = "ラ　ン　ク"
        '
        'txtCtrlNo
        '
        Me.txtCtrlNo.DisplayFormat = New GrapeCity.Win.Input.NumberDisplayFormat("", "", "", "-", "", "", "")
        Me.txtCtrlNo.DropDown = New GrapeCity.Win.Input.DropDown(CType(0, GrapeCity.Win.Input.ButtonPosition), True, CType(0, GrapeCity.Win.Input.Visibility), System.Windows.Forms.FlatStyle.System)
        Me.txtCtrlNo.Format = New GrapeCity.Win.Input.NumberFormat("", "", "", "-", "", "", "")
        Me.txtCtrlNo.Location = New System.Drawing.Point(106, 110)
        Me.txtCtrlNo.MaxValue = New Decimal(New Integer() {250, 0, 0, 0})
        Me.txtCtrlNo.MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtCtrlNo.Name = "txtCtrlNo"
        Me.txtCtrlNo.Size = New System.Drawing.Size(61, 23)
        Me.txtCtrlNo.Spin = New GrapeCity.Win.Input.Spin(0, 1, True, True, CType(0, GrapeCity.Win.Input.ButtonPosition), True, CType(1, GrapeCity.Win.Input.Visibility), System.Windows.Forms.FlatStyle.System)
        Me.txtCtrlNo.TabIndex = 3
        Me.txtCtrlNo.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'chkWoMan
        '
        Me.chkWoMan.AutoSize = True
        Me.chkWoMan.Location = New System.Drawing.Point(83, 15)
        Me.chkWoMan.Name = "chkWoMan"
        Me.chkWoMan.Size = New System.Drawing.Size(41, 19)
        Me.chkWoMan.TabIndex = 6
        Me.chkWoMan.Text = "女"
        Me.chkWoMan.UseVisualStyleBackColor = True
        '
        'chkMan
        '
        Me.chkMan.AutoSize = True
        Me.chkMan.Location = New System.Drawing.Point(16, 15)
        Me.chkMan.Name = "chkMan"
        Me.chkMan.Size = New System.Drawing.Size(41, 19)
        Me.chkMan.TabIndex = 5
        Me.chkMan.Text = "男"
        Me.chkMan.UseVisualStyleBackColor = True
        '
        'grpSex
        '
        Me.grpSex.Controls.Add(Me.chkWoMan)
        Me.grpSex.Controls.Add(Me.chkMan)
        Me.grpSex.Location = New System.Drawing.Point(106, 136)
        Me.grpSex.Name = "grpSex"
        Me.grpSex.Size = New System.Drawing.Size(148, 39)
        Me.grpSex.TabIndex = 4
        Me.grpSex.TabStop = False
        '
        'lblSex
        '
        Me.lblSex.AutoSize = True
        Me.lblSex.Location = New System.Drawing.Point(12, 151)
        Me.lblSex.Name = "lblSex"
        Me.lblSex.Size = New System.Drawing.Size(57, 15)
        Me.lblSex.TabIndex = 69
        Me.lblSex.Text = "性　　別"
        '
        'txtRemarks
        '
        Me.txtRemarks.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.txtRemarks.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtRemarks.Location = New System.Drawing.Point(106, 214)
        Me.txtRemarks.MaxLength = 0
        Me.txtRemarks.Name = "txtRemarks"
        Me.txtRemarks.Size = New System.Drawing.Size(254, 22)
        Me.txtRemarks.TabIndex = 8
        '
        'lblRemarks
        '
        Me.lblRemarks.AutoSize = True
        Me.lblRemarks.Location = New System.Drawing.Point(12, 217)
        Me.lblRemarks.Name = "lblRemarks"
        Me.lblRemarks.Size = New System.Drawing.Size(57, 15)
        Me.lblRemarks.TabIndex = 71
        Me.lblRemarks.Text = "備　　考"
        '
        'frmSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(374, 296)
        Me.Controls.Add(Me.lblRemarks)
        Me.Controls.Add(Me.txtRemarks)
        Me.Controls.Add(Me.lblSex)
        Me.Controls.Add(Me.grpSex)
        Me.Controls.Add(Me.lblCtrlNo)
        Me.Controls.Add(Me.cmbRank)
        Me.Controls.Add(Me.lblRank)
        Me.Controls.Add(Me.txtCtrlNo)
        Me.Controls.Add(Me.txtEmpCdJkn)
        Me.Controls.Add(Me.lblEmpCdJkn)
        Me.Controls.Add(Me.txtKey)
        Me.Controls.Add(Me.lblModKbn)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblKey)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.btnPro_1)
        Me.Controls.Add(Me.btnPro_0)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSearch"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "検索"
        CType(Me.txtCtrlNo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSex.ResumeLayout(False)
        Me.grpSex.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnPro_1 As System.Windows.Forms.Button
    Friend WithEvents btnPro_0 As System.Windows.Forms.Button
    Friend WithEvents lblKey As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblModKbn As System.Windows.Forms.Label
    Friend WithEvents txtKey As System.Windows.Forms.TextBox
    Friend WithEvents txtEmpCdJkn As System.Windows.Forms.TextBox
    Friend WithEvents lblEmpCdJkn As System.Windows.Forms.Label
    Friend WithEvents lblCtrlNo As System.Windows.Forms.Label
    Friend WithEvents cmbRank As System.Windows.Forms.ComboBox
    Friend WithEvents lblRank As System.Windows.Forms.Label
    Friend WithEvents txtCtrlNo As GrapeCity.Win.Input.Number
    Friend WithEvents chkWoMan As System.Windows.Forms.CheckBox
    Friend WithEvents chkMan As System.Windows.Forms.CheckBox
    Friend WithEvents grpSex As System.Windows.Forms.GroupBox
    Friend WithEvents lblSex As System.Windows.Forms.Label
    Friend WithEvents txtRemarks As System.Windows.Forms.TextBox
    Friend WithEvents lblRemarks As System.Windows.Forms.Label
End Class
