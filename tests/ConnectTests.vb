''' <summary>
''' Tests the connect flow through the ribbon: a login with empty fields, a password remembered
''' across two Excel sessions, the picture code after a failed login, logging out, the expiry of an
''' eight-hour-old login, and a Private build's server address taken from settings. Each test opens
''' its Excel in a Using block, so it is closed before the next test starts. The tests share
''' PluginModule's fields, the config file at ConfigPath, Platform.Codes and the override file on
''' C:, and the "ui" collection keeps xUnit from running them in parallel with one another.
''' </summary>
<Collection("ui")>
Public Class ConnectTests

    Private Shared Function Shown(excel As Excel) As String()
        ' The first three entries are the texts of the connect, download and upload buttons, as
        ' the asserts read them; " off" marks a disabled button.
        Return excel.Shown().Take(3).ToArray()
    End Function

    <Fact>
    Public Sub ConnectLogsInAndRemembersThePasswordAfterARestart()
        ' With no config at the start, the second Excel's prefilled fields can only come from this
        ' test's remembered login.
        IO.File.Delete(PluginModule.ConfigPath)
        Using excel As New Excel()
            ' The steps alternate: an action on the open ConnectForm, then "OK" for the message it
            ' raises. Logging in with empty fields gives the "please fill in all login details"
            ' message, and cancelling afterwards leaves the add-in disconnected.
            Dim texts = excel.Click(excel.Ribbon.ConnectButton, Sub(f As ConnectForm) f.LoginButton.PerformClick(), "OK",
                                    Sub(f As ConnectForm) f.CannelButton.PerformClick())
            Assert.Equal({"请填写完整登录信息"}, texts)
            ' A successful login raises no message, so Connect returns an empty list.
            Assert.Empty(excel.Connect(remember:=True))
            Assert.Equal({"断开连接", "下载数据", "上传数据"}, Shown(excel))
            Assert.Empty(Application.OpenForms.OfType(Of ConnectForm))
        End Using
        Dim saved = IO.File.ReadAllText(PluginModule.ConfigPath)
        ' The remembered user name must not appear verbatim in the saved file.
        Assert.DoesNotContain("alice", saved)
        Using excel As New Excel()
            Dim filled = ""
            Assert.Empty(excel.Click(excel.Ribbon.ConnectButton, Sub(f As ConnectForm)
                                                        filled = String.Join(",", f.DomainTextBox.Text, f.UsernameTextBox.Text, f.PasswordTextBox.Text, f.RememberCheckBox.Checked)
                                                        f.RememberCheckBox.Checked = False
                                                        f.LoginButton.PerformClick()
                                                    End Sub))
            ' The second session's form comes prefilled with the domain, user name, password and a
            ' ticked remember box.
            Assert.Equal("demo,alice,alice123,True", filled)
            Assert.Equal("断开连接", Shown(excel)(0))
            ' Unticking remember before logging in rewrites the config, and the entry keyed by
            ' domain and user keeps an empty password.
            Assert.NotEqual(saved, IO.File.ReadAllText(PluginModule.ConfigPath))
            Assert.Equal("", ConfigHelper.LoadConfig(PluginModule.ConfigPath)("renverel_demo_alice")("password"))
        End Using
    End Sub

    <Fact>
    Public Sub AFailedLoginAsksForThePictureCode()
        ' Clearing the codes first means Single at the last step finds only the code issued during
        ' this test.
        Platform.Codes.Clear()
        Using excel As New Excel()
            Dim pictureShown = False
            Dim texts = excel.Click(excel.Ribbon.ConnectButton,
                Sub(f As ConnectForm)
                    f.DomainTextBox.Text = "demo"
                    f.UsernameTextBox.Text = "bob"
                    f.PasswordTextBox.Text = "wrong"
                    f.LoginButton.PerformClick()
                End Sub, "OK",
                Sub(f As ConnectForm)
                    ' After the failed login, the right password alone raises no message. The form
                    ' stays open, and the next step finds the picture shown.
                    f.PasswordTextBox.Text = "bob123"
                    f.LoginButton.PerformClick()
                End Sub,
                Sub(f As ConnectForm)
                    pictureShown = f.VerifyPictureBox.Visible AndAlso f.VerifyPictureBox.Image IsNot Nothing
                    ' Logging in with the picture shown but no code typed gives the "please enter
                    ' the code" message.
                    f.LoginButton.PerformClick()
                End Sub, "OK",
                Sub(f As ConnectForm)
                    ' The picture's code is read back from the server's Codes and typed in, so
                    ' this login succeeds.
                    f.VerifyTextBox.Text = Platform.Codes.Values.Single()
                    f.LoginButton.PerformClick()
                End Sub)
            Assert.Equal({"登录失败：用户名或密码错误", "请输入验证码"}, texts)
            Assert.True(pictureShown)
            Assert.Equal("断开连接", Shown(excel)(0))
        End Using
    End Sub

    <Fact>
    Public Sub DisconnectLogsOut()
        Using excel As New Excel()
            excel.Connect()
            ' The helper is kept so that the test can check that disconnecting replaces it with a
            ' new one.
            Dim helper = PluginModule.renverel
            ' Clicking connect while connected logs out. The download and upload buttons turn off,
            ' and the new helper is not logged in.
            excel.Click(excel.Ribbon.ConnectButton)
            Assert.Equal({"连接BDP", "下载数据 off", "上传数据 off"}, Shown(excel))
            Assert.NotSame(helper, PluginModule.renverel)
            Assert.False(PluginModule.renverel.CheckLogin())
        End Using
    End Sub

    <Fact>
    Public Sub ALoginEightHoursOldExpires()
        Using excel As New Excel()
            excel.Connect()
            ' Backdating the login by eight hours makes it expire with no click. The loop pumps
            ' messages for up to ten seconds until the connect button reads 连接BDP again, and "OK"
            ' dismisses the expiry message.
            PluginModule.lastLoginTime = Now.AddHours(-8)
            Dim texts = Drive(Sub()
                                  Dim until = Now.AddSeconds(10)
                                  Do While Now < until AndAlso Shown(excel)(0) <> "连接BDP"
                                      Application.DoEvents()
                                      Threading.Thread.Sleep(50)
                                  Loop
                                  Threading.Thread.Sleep(300)
                                  Application.DoEvents()
                              End Sub, "OK")
            Assert.Equal({"登录失效，请重新登录"}, texts)
            Assert.Equal({"连接BDP", "下载数据 off", "上传数据 off"}, Shown(excel))
        End Using
    End Sub

    <Fact>
    Public Sub APrivateBuildLogsInToTheAddressSetInSettings()
        ' Plays a Private build, which is 3; Finally restores DomainType to 2.
        PluginModule.DomainType = AppType.Private
        Using excel As New Excel()
            ' With the override file moved away, the first login has no server address and gives
            ' "please set the server address". The file is moved back at the end.
            IO.File.Move("C:\excel_plugin.txt", "excel_plugin.away")
            IO.File.Delete(PluginModule.ConfigPath)
            Try
                Dim login = Sub(f As ConnectForm)
                                f.DomainTextBox.Text = "demo"
                                f.UsernameTextBox.Text = "alice"
                                f.PasswordTextBox.Text = "alice123"
                                f.LoginButton.PerformClick()
                            End Sub
                Assert.Equal({"请设置服务器地址"}, excel.Click(excel.Ribbon.ConnectButton, login, "OK", Sub(f As ConnectForm) f.CannelButton.PerformClick()))
                Dim settings = Function() Application.OpenForms.OfType(Of SettingForm).Single()
                ' Button1 opens the SettingForm that settings() finds among the open forms.
                excel.Click(excel.Ribbon.Button1)
                Run(Sub() settings().ServerTextBox.Text = "127.0.0.1")
                ' A server given without a scheme is rejected on Apply with a message that begins
                ' "配置错误，请重新输入。".
                Assert.StartsWith("配置错误，请重新输入。", Drive(Sub() settings().ApplyButton.PerformClick(), "OK").Single())
                Run(Sub()
                        settings().ServerTextBox.Text = "http://127.0.0.1"
                        settings().ServerPortTextBox.Text = "8097"
                        settings().SureButton.PerformClick()
                    End Sub)
                ' With a scheme and a separate port, the sure button sets the helper's apiUri to
                ' Address and saves it under the config's current key.
                Assert.Equal(Address, PluginModule.renverel.apiUri)
                Dim config = ConfigHelper.LoadConfig(PluginModule.ConfigPath)
                Assert.Equal(Address, config(config("currentKey").ToString())("apiUri").ToString())
                excel.Click(excel.Ribbon.Button1)
                Run(Sub()
                        ' Reopened settings split the saved address back into the server and the
                        ' port.
                        Assert.Equal({"http://127.0.0.1", "8097"}, {settings().ServerTextBox.Text, settings().ServerPortTextBox.Text})
                        settings().Close()
                    End Sub)
                ' An override file that doesn't hold two addresses leaves the saved one in charge.
                IO.File.WriteAllText("C:\excel_plugin.txt", Address)
                ' The helper is pointed at another port first, so the successful login at the next
                ' line shows that the address is set again when connecting.
                PluginModule.renverel.apiUri = "http://127.0.0.1:1"
                Assert.Empty(excel.Click(excel.Ribbon.ConnectButton, login))
                Assert.Equal("断开连接", Shown(excel)(0))
                excel.Click(excel.Ribbon.Button1)
                Run(Sub()
                        ' The port field still shows the saved port and not anything from the
                        ' override file, and changing only the port updates apiUri.
                        Assert.Equal("8097", settings().ServerPortTextBox.Text)
                        settings().ServerPortTextBox.Text = "8098"
                        settings().SureButton.PerformClick()
                    End Sub)
                Assert.Equal("http://127.0.0.1:8098", PluginModule.renverel.apiUri)
            Finally
                ' These lines put back the default domain type and the original override file for
                ' the other tests.
                PluginModule.DomainType = 2
                IO.File.Delete("C:\excel_plugin.txt")
                IO.File.Move("excel_plugin.away", "C:\excel_plugin.txt")
            End Try
        End Using
    End Sub
End Class
