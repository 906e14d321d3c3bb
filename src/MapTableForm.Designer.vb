<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MapTableForm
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
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.SureButton = New System.Windows.Forms.Button()
        Me.CannelButton = New System.Windows.Forms.Button()
        Me.MenuTreeView = New System.Windows.Forms.TreeView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(268, 39)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowTemplate.Height = 23
        Me.DataGridView1.Size = New System.Drawing.Size(567, 399)
        Me.DataGridView1.TabIndex = 1
        '
        'SureButton
        '
        Me.SureButton.Location = New System.Drawing.Point(653, 462)
        Me.SureButton.Name = "SureButton"
        Me.SureButton.Size = New System.Drawing.Size(87, 29)
        Me.SureButton.TabIndex = 2
        Me.SureButton.Text = "确定"
        Me.SureButton.UseVisualStyleBackColor = True
        '
        'CannelButton
        '
        Me.CannelButton.Location = New System.Drawing.Point(748, 462)
        Me.CannelButton.Name = "CannelButton"
        Me.CannelButton.Size = New System.Drawing.Size(87, 29)
        Me.CannelButton.TabIndex = 3
        Me.CannelButton.Text = "取消"
        Me.CannelButton.UseVisualStyleBackColor = True
        '
        'MenuTreeView
        '
        Me.MenuTreeView.Location = New System.Drawing.Point(29, 39)
        Me.MenuTreeView.Name = "MenuTreeView"
        Me.MenuTreeView.Size = New System.Drawing.Size(219, 397)
        Me.MenuTreeView.TabIndex = 4
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(15, 16)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(835, 485)
        Me.Panel1.TabIndex = 5
        '
        'MapTableForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(860, 511)
        Me.ControlBox = False
        Me.Controls.Add(Me.MenuTreeView)
        Me.Controls.Add(Me.CannelButton)
        Me.Controls.Add(Me.SureButton)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "MapTableForm"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "请选择要加载的工作表"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents SureButton As System.Windows.Forms.Button
    Friend WithEvents CannelButton As System.Windows.Forms.Button
    Friend WithEvents MenuTreeView As System.Windows.Forms.TreeView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
