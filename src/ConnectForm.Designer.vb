<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConnectForm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DomainLabel = New System.Windows.Forms.Label()
        Me.DomainTextBox = New System.Windows.Forms.TextBox()
        Me.UsernameTextBox = New System.Windows.Forms.TextBox()
        Me.UsernameLabel = New System.Windows.Forms.Label()
        Me.PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.RememberCheckBox = New System.Windows.Forms.CheckBox()
        Me.LoginButton = New System.Windows.Forms.Button()
        Me.CannelButton = New System.Windows.Forms.Button()
        Me.VerifyPictureBox = New System.Windows.Forms.PictureBox()
        Me.VerifyTextBox = New System.Windows.Forms.TextBox()
        Me.VerifyLabel = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        CType(Me.VerifyPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DomainLabel
        '
        Me.DomainLabel.AutoSize = True
        Me.DomainLabel.Location = New System.Drawing.Point(73, 59)
        Me.DomainLabel.Name = "DomainLabel"
        Me.DomainLabel.Size = New System.Drawing.Size(43, 15)
        Me.DomainLabel.TabIndex = 0
        Me.DomainLabel.Text = "企业域"
        '
        'DomainTextBox
        '
        Me.DomainTextBox.Location = New System.Drawing.Point(142, 55)
        Me.DomainTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.DomainTextBox.Name = "DomainTextBox"
        Me.DomainTextBox.Size = New System.Drawing.Size(220, 21)
        Me.DomainTextBox.TabIndex = 1
        '
        'UsernameTextBox
        '
        Me.UsernameTextBox.Location = New System.Drawing.Point(142, 89)
        Me.UsernameTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.UsernameTextBox.Name = "UsernameTextBox"
        Me.UsernameTextBox.Size = New System.Drawing.Size(220, 21)
        Me.UsernameTextBox.TabIndex = 3
        '
        'UsernameLabel
        '
        Me.UsernameLabel.AutoSize = True
        Me.UsernameLabel.Location = New System.Drawing.Point(73, 92)
        Me.UsernameLabel.Name = "UsernameLabel"
        Me.UsernameLabel.Size = New System.Drawing.Size(43, 15)
        Me.UsernameLabel.TabIndex = 2
        Me.UsernameLabel.Text = "用户名"
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Location = New System.Drawing.Point(142, 122)
        Me.PasswordTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswordTextBox.Size = New System.Drawing.Size(220, 21)
        Me.PasswordTextBox.TabIndex = 5
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(73, 126)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(37, 15)
        Me.PasswordLabel.TabIndex = 4
        Me.PasswordLabel.Text = "密  码"
        '
        'RememberCheckBox
        '
        Me.RememberCheckBox.AutoSize = True
        Me.RememberCheckBox.Location = New System.Drawing.Point(76, 175)
        Me.RememberCheckBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.RememberCheckBox.Name = "RememberCheckBox"
        Me.RememberCheckBox.Size = New System.Drawing.Size(74, 19)
        Me.RememberCheckBox.TabIndex = 6
        Me.RememberCheckBox.Text = "记住密码"
        Me.RememberCheckBox.UseVisualStyleBackColor = True
        '
        'LoginButton
        '
        Me.LoginButton.Location = New System.Drawing.Point(169, 214)
        Me.LoginButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.LoginButton.Name = "LoginButton"
        Me.LoginButton.Size = New System.Drawing.Size(87, 29)
        Me.LoginButton.TabIndex = 7
        Me.LoginButton.Text = "登录"
        Me.LoginButton.UseVisualStyleBackColor = True
        '
        'CannelButton
        '
        Me.CannelButton.Location = New System.Drawing.Point(274, 214)
        Me.CannelButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CannelButton.Name = "CannelButton"
        Me.CannelButton.Size = New System.Drawing.Size(87, 29)
        Me.CannelButton.TabIndex = 8
        Me.CannelButton.Text = "取消"
        Me.CannelButton.UseVisualStyleBackColor = True
        '
        'VerifyPictureBox
        '
        Me.VerifyPictureBox.Location = New System.Drawing.Point(295, 156)
        Me.VerifyPictureBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.VerifyPictureBox.Name = "VerifyPictureBox"
        Me.VerifyPictureBox.Size = New System.Drawing.Size(68, 38)
        Me.VerifyPictureBox.TabIndex = 9
        Me.VerifyPictureBox.TabStop = False
        Me.VerifyPictureBox.Visible = False
        '
        'VerifyTextBox
        '
        Me.VerifyTextBox.Location = New System.Drawing.Point(142, 161)
        Me.VerifyTextBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.VerifyTextBox.Name = "VerifyTextBox"
        Me.VerifyTextBox.Size = New System.Drawing.Size(128, 21)
        Me.VerifyTextBox.TabIndex = 10
        Me.VerifyTextBox.Visible = False
        '
        'VerifyLabel
        '
        Me.VerifyLabel.AutoSize = True
        Me.VerifyLabel.Location = New System.Drawing.Point(73, 165)
        Me.VerifyLabel.Name = "VerifyLabel"
        Me.VerifyLabel.Size = New System.Drawing.Size(43, 15)
        Me.VerifyLabel.TabIndex = 11
        Me.VerifyLabel.Text = "验证码"
        Me.VerifyLabel.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(15, 16)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(398, 234)
        Me.Panel1.TabIndex = 12
        '
        'ConnectForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(422, 260)
        Me.ControlBox = False
        Me.Controls.Add(Me.VerifyLabel)
        Me.Controls.Add(Me.VerifyTextBox)
        Me.Controls.Add(Me.VerifyPictureBox)
        Me.Controls.Add(Me.CannelButton)
        Me.Controls.Add(Me.LoginButton)
        Me.Controls.Add(Me.RememberCheckBox)
        Me.Controls.Add(Me.PasswordTextBox)
        Me.Controls.Add(Me.PasswordLabel)
        Me.Controls.Add(Me.UsernameTextBox)
        Me.Controls.Add(Me.UsernameLabel)
        Me.Controls.Add(Me.DomainTextBox)
        Me.Controls.Add(Me.DomainLabel)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "ConnectForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "连接到BDP"
        CType(Me.VerifyPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DomainLabel As System.Windows.Forms.Label
    Friend WithEvents DomainTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UsernameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UsernameLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents RememberCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LoginButton As System.Windows.Forms.Button
    Friend WithEvents CannelButton As System.Windows.Forms.Button
    Friend WithEvents VerifyPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents VerifyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents VerifyLabel As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
