<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddTableForm
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.SureButton = New System.Windows.Forms.Button()
        Me.CannelButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "工作表名称"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(110, 26)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(220, 21)
        Me.TextBox1.TabIndex = 1
        '
        'SureButton
        '
        Me.SureButton.Location = New System.Drawing.Point(148, 70)
        Me.SureButton.Name = "SureButton"
        Me.SureButton.Size = New System.Drawing.Size(87, 29)
        Me.SureButton.TabIndex = 2
        Me.SureButton.Text = "确定"
        Me.SureButton.UseVisualStyleBackColor = True
        '
        'CannelButton
        '
        Me.CannelButton.Location = New System.Drawing.Point(243, 70)
        Me.CannelButton.Name = "CannelButton"
        Me.CannelButton.Size = New System.Drawing.Size(87, 29)
        Me.CannelButton.TabIndex = 3
        Me.CannelButton.Text = "取消"
        Me.CannelButton.UseVisualStyleBackColor = True
        '
        'AddTableForm
        '
        Me.AcceptButton = Me.SureButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CannelButton
        Me.ClientSize = New System.Drawing.Size(355, 115)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.SureButton)
        Me.Controls.Add(Me.CannelButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AddTableForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "新建工作表"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents SureButton As System.Windows.Forms.Button
    Friend WithEvents CannelButton As System.Windows.Forms.Button
End Class
