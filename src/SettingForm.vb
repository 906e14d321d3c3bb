' Settings dialog that edits the server address kept in the shared CurrentConfig. Each tree node's
' page is checked in one of three modes: 0 fills the page from CurrentConfig, 1 hides it and
' stages its edits, and 2 stages its edits without hiding it. Staged values sit in tempConfig
' until SaveSetting copies them into CurrentConfig and calls SaveAppConfig.
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Public Class SettingForm

    Dim lastSelectedNodeName = ""

    ''' <summary>
    ''' Staged edits, keyed like CurrentConfig; cleared of a key once the input matches the saved
    ''' value again.
    ''' </summary>
    Dim tempConfig = New Dictionary(Of String, Object)

    Private Sub SettingForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If Not HasInit Then
            LoadAppConfig()
        End If

        MenuTreeView.Nodes(0).Expand()
        MenuTreeView.SelectedNode = MenuTreeView.Nodes(0)

        CheckServerSetting(0)

    End Sub

    Private Sub SureButton_Click(sender As Object, e As EventArgs) Handles SureButton.Click
        SaveSetting()
        Close()
    End Sub

    Private Sub CannelButton_Click(sender As Object, e As EventArgs) Handles CannelButton.Click
        Close()
    End Sub

    Private Sub ApplyButton_Click(sender As Object, e As EventArgs) Handles ApplyButton.Click
        SaveSetting()
    End Sub

    Private Sub MenuTreeView_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles MenuTreeView.AfterSelect


        ' The page being left is validated and staged in mode 1 before the new page is filled in
        ' mode 0.
        If lastSelectedNodeName <> "" Then CheckSetting(lastSelectedNodeName, 1)
        CheckSetting(MenuTreeView.SelectedNode.Name, 0)

        lastSelectedNodeName = MenuTreeView.SelectedNode.Name

    End Sub

    '保存设置
    Private Sub SaveSetting()
        ' Stages the visible page's edits first, so edits made without changing pages are also
        ' saved.
        CheckSetting(MenuTreeView.SelectedNode.Name, 2)

        For Each kv In tempConfig
            CurrentConfig(kv.Key) = kv.Value
        Next
        If tempConfig.ContainsKey("apiUri") Then renverel.apiUri = tempConfig("apiUri")
        SaveAppConfig()

    End Sub

    Private Sub CheckSetting(name As String, mode As Integer)
        Select Case name
            Case "Server"
                CheckServerSetting(mode)
        End Select
    End Sub

    Private Sub CheckServerSetting(mode As Integer)
        Select Case mode
            Case 0
                ServerGroupBox.Visible = True
                Try
                    ' A missing or Nothing apiUri becomes an empty string, so the comparisons
                    ' below work.
                    If (CurrentConfig("apiUri") Is Nothing) Then
                        CurrentConfig("apiUri") = ""
                    End If
                Catch ex As Exception
                    CurrentConfig("apiUri") = ""
                End Try
                If CurrentConfig("apiUri") <> "" Then

                    Dim apiUri As String = CurrentConfig("apiUri")
                    Dim _uri = Split(apiUri, ":")
                    ServerTextBox.Text = _uri(0) + ":" + _uri(1)

                    If Split(apiUri, ":").Length > 2 Then
                        ServerPortTextBox.Text = Split(apiUri, ":")(2)
                    End If
                End If
            Case 1, 2
                If mode = 1 Then ServerGroupBox.Visible = False

                Dim server = ServerTextBox.Text
                server = Regex.Replace(server, "\s*$", "")

                If ServerPortTextBox.Text <> "" Then
                    server = server + String.Format(":{0}", Regex.Replace(ServerPortTextBox.Text, "^\s*", ""))
                End If

                server = Regex.Replace(server, "^\s*", "")
                server = Regex.Replace(server, "\s*$", "")

                server = Regex.Match(server, "^https?://[\w\._-]+(:\d{1,5}){0,1}$").Groups(0).ToString()


                If server <> "" Then

                    ' Only a changed address is staged, and it goes live when it is saved; an address
                    ' set back to the saved one drops the staged value.
                    If server <> CurrentConfig("apiUri") Then
                        tempConfig("apiUri") = server
                    Else
                        tempConfig.Remove("apiUri")
                    End If

                Else
                    MsgBox("配置错误，请重新输入。" + vbNewLine + "例：" + vbNewLine + "服务器地址：http://127.0.0.1" + vbNewLine + "端口：8080")
                    ' Returning leaves tempConfig unchanged, so a save still applies earlier
                    ' staged values.
                    Return
                End If

        End Select
    End Sub
End Class
