<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogin
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLogin))
        Me.splTitle = New System.Windows.Forms.SplitContainer()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtUserId = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.stsUserLogin = New System.Windows.Forms.StatusStrip()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.lblUserId = New System.Windows.Forms.Label()
        Me.splTitle.Panel2.SuspendLayout()
        Me.splTitle.SuspendLayout()
        Me.SuspendLayout()
        '
        'splTitle
        '
        Me.splTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splTitle.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splTitle.IsSplitterFixed = True
        Me.splTitle.Location = New System.Drawing.Point(0, 0)
        Me.splTitle.Name = "splTitle"
        Me.splTitle.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splTitle.Panel1
        '
        Me.splTitle.Panel1.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.splTitle.Panel1.BackgroundImage = CType(resources.GetObject("splTitle.Panel1.BackgroundImage"), System.Drawing.Image)
        Me.splTitle.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        '
        'splTitle.Panel2
        '
        Me.splTitle.Panel2.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.splTitle.Panel2.Controls.Add(Me.txtPassword)
        Me.splTitle.Panel2.Controls.Add(Me.txtUserId)
        Me.splTitle.Panel2.Controls.Add(Me.btnCancel)
        Me.splTitle.Panel2.Controls.Add(Me.btnOK)
        Me.splTitle.Panel2.Controls.Add(Me.stsUserLogin)
        Me.splTitle.Panel2.Controls.Add(Me.lblPassword)
        Me.splTitle.Panel2.Controls.Add(Me.lblUserId)
        Me.splTitle.Size = New System.Drawing.Size(407, 202)
        Me.splTitle.SplitterDistance = 74
        Me.splTitle.TabIndex = 10
        Me.splTitle.TabStop = False
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(115, 59)
        Me.txtPassword.MaxLength = 10
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(147, 22)
        Me.txtPassword.TabIndex = 1
        '
        'txtUserId
        '
        Me.txtUserId.Location = New System.Drawing.Point(115, 22)
        Me.txtUserId.MaxLength = 10
        Me.txtUserId.Name = "txtUserId"
        Me.txtUserId.Size = New System.Drawing.Size(147, 22)
        Me.txtUserId.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("HGPｺﾞｼｯｸE", 11.25!)
        Me.btnCancel.Location = New System.Drawing.Point(287, 55)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(96, 29)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Font = New System.Drawing.Font("HGPｺﾞｼｯｸE", 11.25!)
        Me.btnOK.Location = New System.Drawing.Point(287, 16)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(96, 29)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'stsUserLogin
        '
        Me.stsUserLogin.Location = New System.Drawing.Point(0, 102)
        Me.stsUserLogin.Name = "stsUserLogin"
        Me.stsUserLogin.Size = New System.Drawing.Size(407, 22)
        Me.stsUserLogin.SizingGrip = False
        Me.stsUserLogin.TabIndex = 8
        Me.stsUserLogin.Text = "StatusStrip1"
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Font = New System.Drawing.Font("HGPｺﾞｼｯｸE", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPassword.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblPassword.Location = New System.Drawing.Point(33, 62)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(74, 15)
        Me.lblPassword.TabIndex = 5
        Me.lblPassword.Text = "パスワード"
        '
        'lblUserId
        '
        Me.lblUserId.AutoSize = True
        Me.lblUserId.Font = New System.Drawing.Font("HGPｺﾞｼｯｸE", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblUserId.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblUserId.Location = New System.Drawing.Point(33, 25)
        Me.lblUserId.Name = "lblUserId"
        Me.lblUserId.Size = New System.Drawing.Size(76, 15)
        Me.lblUserId.TabIndex = 4
        Me.lblUserId.Text = "ユーザーID"
        '
        'frmLogin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(407, 202)
        Me.Controls.Add(Me.splTitle)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "quameNia　Access Control System ログイン"
        Me.splTitle.Panel2.ResumeLayout(False)
        Me.splTitle.Panel2.PerformLayout()
        Me.splTitle.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents splTitle As System.Windows.Forms.SplitContainer
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents stsUserLogin As System.Windows.Forms.StatusStrip
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblUserId As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtUserId As System.Windows.Forms.TextBox
End Class
