''' <summary>
''' Checks the ribbon the add-in builds on load and the About dialog. Download and upload show as
''' disabled before connecting, and the settings button appears only when PluginModule.DomainType is
''' AppType.Private.
''' </summary>
<Collection("ui")>
Public Class RibbonTests

    <Fact>
    Public Sub LoadShowsTheTabAndTheSettingsOnlyInPrivateBuilds()
        Using excel As New Excel()
            Assert.Equal({"连接BDP", "下载数据 off", "上传数据 off", "帮助中心", "关于"}, excel.Shown())
            Assert.Equal("RENVEREL", excel.Ribbon.Tabs(0).Label)
        End Using
        PluginModule.DomainType = AppType.Private
        Try
            Using excel As New Excel()
                Assert.Contains("设置", excel.Shown())
            End Using
        Finally
            ' Finally resets the shared module field to 2 even when the assertion fails, since the
            ' field outlives this test.
            PluginModule.DomainType = 2
        End Try
    End Sub

    <Fact>
    Public Sub AboutOpensAboutForm()
        Using excel As New Excel()
            Dim version = ""
            excel.Click(excel.Ribbon.AboutButton, Sub(f As AboutForm)
                                                      version = f.VersionLabel.Text
                                                      f.SureButton.PerformClick()
                                                  End Sub)
            Assert.Equal("版本 1.0.2", version)
        End Using
    End Sub
End Class
