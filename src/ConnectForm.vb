Imports System.Windows.Forms

Public Class ConnectForm

    ''' <summary>
    ''' Empty until DisplayVerifyPic asks for a new one. Login passes it along with the typed code
    ''' so the server can match that code to the image it issued.
    ''' </summary>
    Dim sessionId As String = ""

    ''' <summary>
    ''' Each CurrentConfig read sits inside Try, so a missing key leaves the fields as they are.
    ''' Because of the inner Try, a missing password key does not stop the domain and username from
    ''' being filled in.
    ''' </summary>
    Private Sub ConnectForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Me.DomainTextBox.Text = CurrentConfig("domain")
            Me.UsernameTextBox.Text = CurrentConfig("username")
            Try
                Me.PasswordTextBox.Text = CurrentConfig("password")
                ' A stored non-empty password can only come from an earlier login with the
                ' remember box checked, so the box starts checked again.
                If (CurrentConfig("password") <> "") Then
                    Me.RememberCheckBox.Checked = True
                Else
                    Me.RememberCheckBox.Checked = False
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        ' Personal mode hides the domain field and fixes its value. This lets the empty-field
        ' check in Login pass without user input.
        If DomainType = AppType.Personal Then
            Me.DomainLabel.Visible = False
            Me.DomainTextBox.Visible = False
            Me.DomainTextBox.Text = "personal"
        End If
    End Sub

    Private Sub LoginButton_Click(sender As Object, e As EventArgs) Handles LoginButton.Click
        Login()
    End Sub

    ''' <summary>
    ''' Login also runs from the Enter key handler. The entered values are written into
    ''' CurrentConfig before validation, but SaveAppConfig only runs after a successful login.
    ''' </summary>
    Sub Login()
        CurrentConfig("domain") = Me.DomainTextBox.Text
        CurrentConfig("username") = Me.UsernameTextBox.Text
        Dim password As String = Me.PasswordTextBox.Text
        If (Me.RememberCheckBox.Checked = True) Then
            CurrentConfig("password") = password
        Else
            ' When remember is off, the stored password is cleared, and the typed password is kept
            ' only in a local variable.
            CurrentConfig("password") = ""
        End If

        ' The check uses the local password, not the config value, so it works whether or not
        ' remember is checked.
        If (CurrentConfig("domain") = "" Or CurrentConfig("username") = "" Or password = "") Then
            MsgBox("请填写完整登录信息")
            Exit Sub
        End If

        Dim isDebug As Boolean = False

        Try
            Dim SR As New System.IO.StreamReader("C:\excel_plugin.txt", System.Text.Encoding.Default)
            Dim options = Split(SR.ReadToEnd(), ",")
            If options(0) <> "" And options.Length = 2 And options(0).IndexOf("http") >= 0 Then
                renverel.apiUri = options(0)
                OpenDS.apiUri = options(1)
                isDebug = True
            End If
            SR.Close()
        Catch ex As Exception
        End Try
        If (Not isDebug) Then
            ' Private mode needs a server address already in CurrentConfig. Otherwise login stops
            ' with a message.
            If (DomainType = AppType.Private) Then
                If (Not CurrentConfig.ContainsKey("apiUri") OrElse CurrentConfig("apiUri") Is Nothing) Then
                    MsgBox("请设置服务器地址")
                    Exit Sub
                Else
                    renverel.apiUri = CurrentConfig("apiUri").ToString()
                End If
            Else
                OpenDS.apiUri = "https://open.platform.example/api"
                ' The domain is looked up through the default open endpoint. Status 0 gives a base
                ' address that gets "/api" appended. Only three known results map to a web host
                ' for renverel, and any other result stops login with an update message. For a
                ' non-zero status, both addresses are left unchanged and login goes on.
                Dim result = OpenDS.ServiceUri(CurrentConfig("domain"))
                If Int(result("status")) = 0 Then
                    OpenDS.apiUri = result("result").ToString() + "/api"
                    If OpenDS.apiUri = "https://open.platform.example/api" Then
                        renverel.apiUri = "https://www.platform.example"
                    ElseIf OpenDS.apiUri = "https://bopen.platform.example/api" Then
                        renverel.apiUri = "https://me.platform.example"
                    ElseIf OpenDS.apiUri = "https://eopen.platform.example/api" Then
                        renverel.apiUri = "https://e.platform.example"
                    Else
                        MsgBox("服务器接口已经变更，请更新插件")
                        Exit Sub
                    End If
                End If
            End If
        End If

        Try
            ' The code is required only while the verification controls are shown. Whitespace-only
            ' input counts as empty.
            If (VerifyTextBox.Visible And System.Text.RegularExpressions.Regex.Replace(VerifyTextBox.Text, "\s", "") = "") Then
                MsgBox("请输入验证码")
                Exit Sub
            End If
            Dim j
            Try
                ' A thrown exception is treated as a connection problem, and the wording depends
                ' on the mode. A returned non-zero status is handled below instead.
                j = renverel.Login(CurrentConfig("domain"), CurrentConfig("username"), password, sessionId, VerifyTextBox.Text, 3)
            Catch ex As Exception
                If (DomainType = AppType.Private) Then
                    MsgBox("登录失败：请检查您的网络或服务器配置")
                Else
                    MsgBox("登录失败：请检查您的网络")
                End If
                Exit Sub
            End Try
            If (Int(j("status")) = 0) Then
                ' On success the ribbon is marked logged in and the config, including any
                ' remembered password, is saved before the form closes.
                Globals.Ribbons.MainRibbon.SetLogin(True)
                SaveAppConfig()
                Me.Close()
            Else
                ' When the server's error text asks for a picture code, a fresh image is fetched.
                ' After any other failure, a visible image is refreshed as well, so the typed code
                ' always goes with a new session id.
                If j("errstr").ToString() = "需要图片验证码" Then
                    DisplayVerifyPic()
                Else
                    MsgBox("登录失败：" + j("errstr").ToString())
                    If VerifyPictureBox.Visible Then
                        DisplayVerifyPic()
                    End If
                End If
            End If

        Catch ex As Exception
            MsgBox("登录失败：" + ex.ToString())
        End Try
    End Sub

    Private Sub DisplayVerifyPic()
        Try
            ' A new session id is made for each image, so the id sent on the next Login matches
            ' the picture on screen.
            Me.sessionId = renverel.GenSessionId()
            Dim s = renverel.RegisterPic(Me.sessionId).GetResponseStream()
            Me.VerifyPictureBox.Image = New Bitmap(Image.FromStream(s))
            ' The layout grows only on first display: 36 pixels taller, with the lower controls
            ' shifted 20 down. CloseVerifyPic reverses these same amounts under the opposite
            ' check, so repeated calls never add up.
            If (Me.VerifyPictureBox.Visible = False) Then
                Me.VerifyPictureBox.Visible = True
                Me.VerifyTextBox.Visible = True
                Me.VerifyLabel.Visible = True
                Me.Panel1.Size = New Size(Me.Panel1.Size.Width, Me.Panel1.Size.Height + 36)
                Me.Size = New Size(Me.Size.Width, Me.Size.Height + 36)
                Me.RememberCheckBox.Location = New Point(Me.RememberCheckBox.Location.X, Me.RememberCheckBox.Location.Y + 20)
                Me.LoginButton.Location = New Point(Me.LoginButton.Location.X, Me.LoginButton.Location.Y + 20)
                Me.CannelButton.Location = New Point(Me.CannelButton.Location.X, Me.CannelButton.Location.Y + 20)
            End If
            s.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub CloseVerifyPic()
        If (Me.VerifyPictureBox.Visible) Then
            Me.VerifyPictureBox.Visible = False
            Me.VerifyTextBox.Visible = False
            Me.VerifyLabel.Visible = False
            Me.VerifyPictureBox.Image = Nothing
            Me.sessionId = 0
            Me.Panel1.Size = New Size(Me.Panel1.Size.Width, Me.Panel1.Size.Height - 36)
            Me.Size = New Size(Me.Size.Width, Me.Size.Height - 36)
            Me.RememberCheckBox.Location = New Point(Me.RememberCheckBox.Location.X, Me.RememberCheckBox.Location.Y - 20)
            Me.LoginButton.Location = New Point(Me.LoginButton.Location.X, Me.LoginButton.Location.Y - 20)
            Me.CannelButton.Location = New Point(Me.CannelButton.Location.X, Me.CannelButton.Location.Y - 20)
        End If
    End Sub

    Private Sub CannelButton_Click(sender As Object, e As EventArgs) Handles CannelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Enter starts the same path as the login button.
    ''' </summary>
    Private Sub ConnectForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode = Keys.Enter) Then
            Login()
        End If
    End Sub
End Class
