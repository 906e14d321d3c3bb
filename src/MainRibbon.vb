' Ribbon handlers for an Excel add-in that connects to a remote data service, pulls a remote table
' into the active sheet and pushes the active sheet back as a remote table. PluginModule.SheetMap
' is the shared state. It keys each sheet by workbook full name plus "_" plus sheet name and
' stores the remote table id. Once a sheet has an entry, Download and Upload reuse that id and
' skip the MapTableForm picker. SetLogin enables or disables both transfer buttons. Connecting
' clears SheetMap, so table bindings last only for one connection.
Imports Microsoft.Office.Tools.Ribbon
Imports Newtonsoft.Json.Linq

Partial Public Class MainRibbon

    Private Sub MainRibbon_Load(sender As Object, e As RibbonUIEventArgs) Handles MyBase.Load
        ' Group4 is made visible only for the Private domain type; otherwise it keeps its designer
        ' visibility.
        If PluginModule.DomainType = AppType.Private Then
            Group4.Visible = True
        End If
    End Sub

    Private Sub ConnectButton_Click(sender As Object, e As RibbonControlEventArgs) Handles ConnectButton.Click
        ' The button label doubles as the connection state: the connect caption starts a fresh
        ' session, and any other caption disconnects.
        If ConnectButton.Label = "连接BDP" Then
            PluginModule.SheetMap = New Dictionary(Of String, String)
            PluginModule.LoadAppConfig()
            Dim connectForm As ConnectForm = New ConnectForm()
            connectForm.ShowDialog()
        Else
            SetLogin(False)
        End If
    End Sub

    Private Sub DownloadButton_Click(sender As Object, e As RibbonControlEventArgs) Handles DownloadButton.Click
        ' An unsaved workbook has an empty Path, and the sheet key depends on the workbook's full
        ' name, so both transfers refuse to run until it is saved.
        If Globals.ThisAddIn.Application.ActiveWorkbook.Path = "" Then
            MsgBox("请先保存")
            Return
        End If
        Try
            Download()
        Catch exception As Exception
            MsgBox(exception.Message)
        End Try
    End Sub

    Private Sub UploadButton_Click(sender As Object, e As RibbonControlEventArgs) Handles UploadButton.Click
        If Globals.ThisAddIn.Application.ActiveWorkbook.Path = "" Then
            MsgBox("请先保存")
            Return
        End If
        Dim result As MsgBoxResult = MsgBox("该操作无法撤销，是否确认上传？", MsgBoxStyle.OkCancel)
        If result <> MsgBoxResult.Ok Then
            Return
        End If
        Try
            ' The workbook is saved first because ExcelCreate2 and ExcelReplace2 receive the file
            ' path, not the sheet contents, so unsaved edits would not be uploaded.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Upload()
        Catch exception As Exception
            MsgBox(exception.Message)
        End Try
    End Sub

    Private Sub HelpButton_Click(sender As Object, e As RibbonControlEventArgs) Handles HelpButton.Click
        System.Diagnostics.Process.Start("https://help.example/")
    End Sub

    Private Sub AboutButton_Click(sender As Object, e As RibbonControlEventArgs) Handles AboutButton.Click
        Dim aboutForm As AboutForm = New AboutForm()
        aboutForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Runs under lockObj so the button states, tokens and isLogin change together; disconnecting
    ''' also replaces renverel and clears opendsToken, dropping the old session.
    ''' </summary>
    Public Function SetLogin(ByVal stat As Boolean)
        SyncLock lockObj
            If stat Then
                DownloadButton.Enabled = True
                UploadButton.Enabled = True
                ConnectButton.Label = "断开连接"
                ConnectButton.Image = My.Resources.disconnect
                lastLoginTime = System.DateTime.Now
            Else
                UploadButton.Enabled = False
                DownloadButton.Enabled = False
                ConnectButton.Label = "连接BDP"
                ConnectButton.Image = My.Resources.connect
                renverel = New RENVERELHelper()
                opendsToken = ""
            End If
            isLogin = stat
        End SyncLock
    End Function


    ''' <summary>
    ''' An already mapped key returns only its tbId. Otherwise the user picks from the folder tree.
    ''' A Nothing tbId means no existing table was chosen: Download treats it as cancel, and Upload
    ''' treats it as create new when tbName is set.
    ''' </summary>
    Private Function MapSheet(ByVal key As String, ByVal action As String) As Dictionary(Of String, String)
        If PluginModule.SheetMap.ContainsKey(key) Then
            Return New Dictionary(Of String, String) From {{"tbId", PluginModule.SheetMap(key)}, {"tbName", Nothing}, {"folderId", Nothing}}
        Else
            Dim res As JObject = PluginModule.renverel.FolderList()
            Dim mapTableForm As MapTableForm = New MapTableForm()
            mapTableForm.Action = action
            mapTableForm.InitMenuTree(res.Item("result"))
            mapTableForm.ShowDialog()
            Return New Dictionary(Of String, String) From {{"tbId", mapTableForm.TbId}, {"tbName", mapTableForm.TbName}, {"folderId", mapTableForm.FolderId}}
        End If
    End Function


    Private Function Download()
        Dim xlsKey = Globals.ThisAddIn.Application.ActiveWorkbook.FullName + "_" + Globals.ThisAddIn.Application.ActiveSheet.Name
        Dim param As Dictionary(Of String, String) = MapSheet(xlsKey, "download")
        If param("tbId") Is Nothing Then
            Return Nothing
        End If
        Dim result As JObject = PluginModule.renverel.TbPreview(param("tbId"), 100000)
        If Int(result("status")) <> 0 Then
            MsgBox("获取数据失败：" + result("errstr").ToString())
            Return Nothing
        End If
        Dim fieldList As Generic.List(Of String) = New Generic.List(Of String)()
        Dim validIndexList As Generic.List(Of Integer) = New Generic.List(Of Integer)
        ' Fields carrying a "flag" are dropped; validIndexList remembers the original positions so
        ' data cells line up. Example: with three fields and the middle one flagged, fieldList
        ' holds two titles, validIndexList is {0, 2} and cols is 1.
        For i As Integer = 0 To result("result")("fields").Count() - 1
            If result("result")("fields")(i)("flag") Is Nothing Then
                fieldList.Add(result("result")("fields")(i)("title").ToString())
                validIndexList.Add(i)
            End If
        Next

        Dim rows As Integer = result("result")("data").Count()
        Dim cols As Integer = fieldList.Count() - 1
        ' VB array bounds are inclusive, so this is (rows + 1) by (cols + 1): row 0 holds headers
        ' and rows 1..rows hold data. With 5 data rows and cols 1 it is 6 by 2.
        Dim data As Object(,) = New Object(rows, cols) {}
        For col As Integer = 0 To cols
            data(0, col) = fieldList(col)
        Next
        For row As Integer = 1 To rows
            For col As Integer = 0 To cols
                data(row, col) = result("result")("data")(row - 1)(validIndexList(col)).ToString()
            Next
        Next
        ' The old used range is wiped first so leftover cells from a larger earlier table do not
        ' remain outside the new block.
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.ClearFormats()
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.ClearContents()
        Globals.ThisAddIn.Application.ActiveSheet.Range("a1", GetEngRange(cols + 1) + (rows + 1).ToString()).Value = data

        ' The sheet is bound to the table only after a successful write.
        PluginModule.SheetMap.Item(xlsKey) = param("tbId")
        Return Nothing
    End Function

    Private Function Upload()
        Dim sheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
        Dim xlsKey = Globals.ThisAddIn.Application.ActiveWorkbook.FullName + "_" + sheetName
        Dim param As Dictionary(Of String, String) = MapSheet(xlsKey, "upload")
        If param("tbId") Is Nothing Then
            If param("tbName") IsNot Nothing Then
                Dim result As Dictionary(Of String, Object) = PluginModule.renverel.ExcelCreate2(Globals.ThisAddIn.Application.ActiveWorkbook.FullName, param("tbName"), param("folderId"), sheetName)
                ' A reason containing the no-data phrase is swapped for a longer message that also
                ' mentions columns without headers.
                If Not result("status") = 0 Then
                    If result("reason").ToString().IndexOf("工作表无数据") >= 0 Then
                        result("reason") = "工作表无数据或存在无表头数据列，请检查数据格式正确后再上传。"
                    End If
                    MsgBox(result("reason").ToString())
                Else
                    ' The new table's id comes from the first element of the result and is stored
                    ' so later uploads replace that table.
                    PluginModule.SheetMap.Item(xlsKey) = result("result")(0)("tb_id")
                    MsgBox("上传成功")
                End If
            End If
            Return Nothing
        End If
        ' The mapping is stored before the replace call, so it persists even if the replace fails.
        PluginModule.SheetMap.Item(xlsKey) = param("tbId")
        Dim res As Dictionary(Of String, Object) = PluginModule.renverel.ExcelReplace2(Globals.ThisAddIn.Application.ActiveWorkbook.FullName, param("tbId"), sheetName)
        If Not res("status") = 0 Then
            If res("reason").ToString().IndexOf("工作表无数据") >= 0 Then
                res("reason") = "工作表无数据或存在无表头数据列，请检查数据格式正确后再上传。"
            End If
            MsgBox(res("reason").ToString())
        Else
            MsgBox("上传成功")
        End If
        Return Nothing
    End Function


    Private Sub Button1_Click(sender As Object, e As RibbonControlEventArgs) Handles Button1.Click
        Dim sf As SettingForm = New SettingForm()
        ' Show rather than ShowDialog opens the settings form without blocking the ribbon.
        sf.Show()
    End Sub
End Class
