<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingForm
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
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("服务器配置")
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.CannelButton = New System.Windows.Forms.Button()
        Me.SureButton = New System.Windows.Forms.Button()
        Me.ServerGroupBox = New System.Windows.Forms.GroupBox()
        Me.ServerPortTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ServerTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MenuTreeView = New System.Windows.Forms.TreeView()
        Me.Panel1.SuspendLayout()
        Me.ServerGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ApplyButton)
        Me.Panel1.Controls.Add(Me.CannelButton)
        Me.Panel1.Controls.Add(Me.SureButton)
        Me.Panel1.Controls.Add(Me.ServerGroupBox)
        Me.Panel1.Controls.Add(Me.MenuTreeView)
        Me.Panel1.Location = New System.Drawing.Point(14, 15)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(415, 216)
        Me.Panel1.TabIndex = 0
        '
        'ApplyButton
        '
        Me.ApplyButton.Location = New System.Drawing.Point(321, 176)
        Me.ApplyButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(87, 29)
        Me.ApplyButton.TabIndex = 4
        Me.ApplyButton.Text = "应用"
        Me.ApplyButton.UseVisualStyleBackColor = True
        '
        'CannelButton
        '
        Me.CannelButton.Location = New System.Drawing.Point(226, 176)
        Me.CannelButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CannelButton.Name = "CannelButton"
        Me.CannelButton.Size = New System.Drawing.Size(87, 29)
        Me.CannelButton.TabIndex = 3
        Me.CannelButton.Text = "取消"
        Me.CannelButton.UseVisualStyleBackColor = True
        '
        'SureButton
        '
        Me.SureButton.Location = New System.Drawing.Point(131, 176)
        Me.SureButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SureButton.Name = "SureButton"
        Me.SureButton.Size = New System.Drawing.Size(87, 29)
        Me.SureButton.TabIndex = 2
        Me.SureButton.Text = "确定"
        Me.SureButton.UseVisualStyleBackColor = True
        '
        'ServerGroupBox
        '
        Me.ServerGroupBox.Controls.Add(Me.ServerPortTextBox)
        Me.ServerGroupBox.Controls.Add(Me.Label2)
        Me.ServerGroupBox.Controls.Add(Me.ServerTextBox)
        Me.ServerGroupBox.Controls.Add(Me.Label1)
        Me.ServerGroupBox.Location = New System.Drawing.Point(3, 3)
        Me.ServerGroupBox.Name = "ServerGroupBox"
        Me.ServerGroupBox.Size = New System.Drawing.Size(412, 164)
        Me.ServerGroupBox.TabIndex = 1
        Me.ServerGroupBox.TabStop = False
        Me.ServerGroupBox.Text = "服务器配置"
        '
        'ServerPortTextBox
        '
        Me.ServerPortTextBox.Location = New System.Drawing.Point(113, 88)
        Me.ServerPortTextBox.Name = "ServerPortTextBox"
        Me.ServerPortTextBox.Size = New System.Drawing.Size(272, 21)
        Me.ServerPortTextBox.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(53, 91)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(43, 15)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "端口："
        '
        'ServerTextBox
        '
        Me.ServerTextBox.Location = New System.Drawing.Point(113, 52)
        Me.ServerTextBox.Name = "ServerTextBox"
        Me.ServerTextBox.Size = New System.Drawing.Size(272, 21)
        Me.ServerTextBox.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 55)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "服务器地址："
        '
        'MenuTreeView
        '
        Me.MenuTreeView.Location = New System.Drawing.Point(3, 3)
        Me.MenuTreeView.Name = "MenuTreeView"
        TreeNode1.Name = "Server"
        TreeNode1.Text = "服务器配置"
        Me.MenuTreeView.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1})
        Me.MenuTreeView.Size = New System.Drawing.Size(203, 394)
        Me.MenuTreeView.TabIndex = 0
        Me.MenuTreeView.Visible = False
        '
        'SettingForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(443, 241)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SettingForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "设置"
        Me.Panel1.ResumeLayout(False)
        Me.ServerGroupBox.ResumeLayout(False)
        Me.ServerGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents MenuTreeView As System.Windows.Forms.TreeView
    Friend WithEvents ApplyButton As System.Windows.Forms.Button
    Friend WithEvents CannelButton As System.Windows.Forms.Button
    Friend WithEvents SureButton As System.Windows.Forms.Button
    Friend WithEvents ServerGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ServerPortTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ServerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
