Partial Class MainRibbon
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Windows.Forms 类撰写设计师所必需的。
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New(Globals.Factory.GetRibbonFactory())

        '此调用是设计师所必需的。
        InitializeComponent()

    End Sub

    '组件重写 Dispose，以清理组件列表。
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

    '设计师所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是设计师所必需的
    '可以使用设计师修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.RENVERELTab = Me.Factory.CreateRibbonTab()
        Me.Group1 = Me.Factory.CreateRibbonGroup()
        Me.Group2 = Me.Factory.CreateRibbonGroup()
        Me.Group3 = Me.Factory.CreateRibbonGroup()
        Me.Group4 = Me.Factory.CreateRibbonGroup()
        Me.Button1 = Me.Factory.CreateRibbonButton()
        Me.ConnectButton = Me.Factory.CreateRibbonButton()
        Me.DownloadButton = Me.Factory.CreateRibbonButton()
        Me.UploadButton = Me.Factory.CreateRibbonButton()
        Me.HelpButton = Me.Factory.CreateRibbonButton()
        Me.AboutButton = Me.Factory.CreateRibbonButton()
        Me.RENVERELTab.SuspendLayout()
        Me.Group1.SuspendLayout()
        Me.Group2.SuspendLayout()
        Me.Group3.SuspendLayout()
        Me.Group4.SuspendLayout()
        Me.SuspendLayout()
        '
        'RENVERELTab
        '
        Me.RENVERELTab.Groups.Add(Me.Group1)
        Me.RENVERELTab.Groups.Add(Me.Group2)
        Me.RENVERELTab.Groups.Add(Me.Group4)
        Me.RENVERELTab.Groups.Add(Me.Group3)
        Me.RENVERELTab.Label = "RENVEREL"
        Me.RENVERELTab.Name = "RENVERELTab"
        '
        'Group1
        '
        Me.Group1.Items.Add(Me.ConnectButton)
        Me.Group1.Name = "Group1"
        '
        'Group2
        '
        Me.Group2.Items.Add(Me.DownloadButton)
        Me.Group2.Items.Add(Me.UploadButton)
        Me.Group2.Name = "Group2"
        '
        'Group3
        '
        Me.Group3.Items.Add(Me.HelpButton)
        Me.Group3.Items.Add(Me.AboutButton)
        Me.Group3.Name = "Group3"
        '
        'Group4
        '
        Me.Group4.Items.Add(Me.Button1)
        Me.Group4.Name = "Group4"
        Me.Group4.Visible = False
        '
        'Button1
        '
        Me.Button1.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.Button1.Image = My.Resources.Resources.setting
        Me.Button1.Label = "设置"
        Me.Button1.Name = "Button1"
        Me.Button1.ShowImage = True
        '
        'ConnectButton
        '
        Me.ConnectButton.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ConnectButton.Image = My.Resources.Resources.connect
        Me.ConnectButton.Label = "连接BDP"
        Me.ConnectButton.Name = "ConnectButton"
        Me.ConnectButton.ShowImage = True
        '
        'DownloadButton
        '
        Me.DownloadButton.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.DownloadButton.Enabled = False
        Me.DownloadButton.Image = My.Resources.Resources.download
        Me.DownloadButton.Label = "下载数据"
        Me.DownloadButton.Name = "DownloadButton"
        Me.DownloadButton.ShowImage = True
        '
        'UploadButton
        '
        Me.UploadButton.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.UploadButton.Enabled = False
        Me.UploadButton.Image = My.Resources.Resources.upload
        Me.UploadButton.Label = "上传数据"
        Me.UploadButton.Name = "UploadButton"
        Me.UploadButton.ShowImage = True
        '
        'HelpButton
        '
        Me.HelpButton.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.HelpButton.Image = My.Resources.Resources.help
        Me.HelpButton.Label = "帮助中心"
        Me.HelpButton.Name = "HelpButton"
        Me.HelpButton.ShowImage = True
        '
        'AboutButton
        '
        Me.AboutButton.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.AboutButton.Image = My.Resources.Resources.about
        Me.AboutButton.Label = "关于"
        Me.AboutButton.Name = "AboutButton"
        Me.AboutButton.ShowImage = True
        '
        'MainRibbon
        '
        Me.Name = "MainRibbon"
        Me.RibbonType = "Microsoft.Excel.Workbook"
        Me.Tabs.Add(Me.RENVERELTab)
        Me.RENVERELTab.ResumeLayout(False)
        Me.RENVERELTab.PerformLayout()
        Me.Group1.ResumeLayout(False)
        Me.Group1.PerformLayout()
        Me.Group2.ResumeLayout(False)
        Me.Group2.PerformLayout()
        Me.Group3.ResumeLayout(False)
        Me.Group3.PerformLayout()
        Me.Group4.ResumeLayout(False)
        Me.Group4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents RENVERELTab As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents Group1 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents ConnectButton As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Group2 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents DownloadButton As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents UploadButton As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Group3 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents HelpButton As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents AboutButton As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Group4 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Button1 As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class

<System.Diagnostics.DebuggerNonUserCode()> _
<System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "15.0.0.0")> _
Friend NotInheritable Class ThisRibbonCollection
    Inherits Microsoft.Office.Tools.Ribbon.RibbonCollectionBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Friend ReadOnly Property MainRibbon() As MainRibbon
        Get
            Return Me.GetRibbon(Of MainRibbon)()
        End Get
    End Property

    Friend Sub New(ByVal factory As Microsoft.Office.Tools.Ribbon.RibbonFactory)
        MyBase.New(factory)
    End Sub
End Class
