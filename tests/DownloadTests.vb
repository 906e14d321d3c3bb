''' <summary>
''' Download tests drive the add-in through Excel.Click, where each step answers the next dialog in
''' turn: a Sub for a MapTableForm, or "OK"/"Cancel" for a message box. Each test connects first. It
''' then checks the sheet's cells, the message-box texts Click returns, and PluginModule.SheetMap,
''' which maps a workbook-and-sheet key to a table id. The xUnit "ui" collection keeps these classes
''' from running in parallel, because they share one UI thread, one server and that map.
''' </summary>
<Collection("ui")>
Public Class DownloadTests

    ''' <summary>
    ''' Renders a tree level as comma-joined node texts, with each node's children in parentheses
    ''' after it, so a root holding A and B, where B holds C, gives "root(A,B(C))".
    ''' </summary>
    Private Shared Function Describe(nodes As TreeNodeCollection) As String
        Return String.Join(",", nodes.Cast(Of TreeNode).Select(Function(n) n.Text + If(n.Nodes.Count > 0, "(" + Describe(n.Nodes) + ")", "")))
    End Function

    <Fact>
    Public Sub DownloadWritesTheUnflaggedFieldsAndLinksTheSheet()
        Using excel As New Excel({{"old", "old", "old", "old", "old"}})
            excel.Connect()
            Dim preview As String() = Nothing
            ' The single step picks the first entry under the root and reads the grid's first row
            ' before confirming, and a successful download shows no message box.
            Assert.Empty(excel.Click(excel.Ribbon.DownloadButton, Sub(f As MapTableForm)
                                                                      f.MenuTreeView.SelectedNode = f.MenuTreeView.Nodes(0).Nodes(0)
                                                                      preview = f.DataGridView1.Rows(0).Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value.ToString()).ToArray()
                                                                      f.SureButton.PerformClick()
                                                                  End Sub))
            Assert.Equal({"华东", "茶叶", "120"}, preview)
            ' The sheet started as five "old" cells in one row, so this shape shows the download
            ' clears the whole used range rather than only writing over its top-left part.
            Dim table = {({"地区", "产品", "销量"}), ({"华东", "茶叶", "120"}), ({"华北", "瓷器", "95"}), ({"华南", "丝绸", "87"})}
            Assert.Equal(table, excel.Cells())
            excel.Sheet.Range("A1", "A1").Value = {{"changed"}}
            ' No steps are given, so any dialog here would end up as an "unexpected" text; the
            ' sheet's saved link is reused and the changed A1 is written back.
            Assert.Empty(excel.Click(excel.Ribbon.DownloadButton))
            Assert.Equal(table, excel.Cells())
        End Using
    End Sub

    <Fact>
    Public Sub TheTreeListsTheExcelTablesAndAsksForOne()
        Using excel As New Excel()
            excel.Connect()
            Dim tree = ""
            ' Three dialogs come in order: confirming with nothing selected, then confirming a
            ' folder, each gives a message box; then a table two levels down is previewed and
            ' cancelled.
            Dim texts = excel.Click(excel.Ribbon.DownloadButton,
                Sub(f As MapTableForm)
                    tree = Describe(f.MenuTreeView.Nodes)
                    f.MenuTreeView.SelectedNode = Nothing
                    f.SureButton.PerformClick()
                End Sub, "OK",
                Sub(f As MapTableForm)
                    f.MenuTreeView.SelectedNode = f.MenuTreeView.Nodes(0).Nodes(1)
                    f.SureButton.PerformClick()
                End Sub, "OK",
                Sub(f As MapTableForm)
                    f.MenuTreeView.SelectedNode = f.MenuTreeView.Nodes(0).Nodes(1).Nodes(0).Nodes(0)
                    ' Headers come from the column header text, so the grid's first row already
                    ' holds data.
                    tree += ";" + f.DataGridView1.Columns(0).HeaderText + "=" + f.DataGridView1.Rows(0).Cells(0).Value
                    f.CannelButton.PerformClick()
                End Sub)
            Assert.Equal("根目录(销售明细,人事(2024(备注),员工名单));内容=年会", tree)
            Assert.Equal({"请选择文件夹和工作表", "请选择工作表"}, texts)
            ' Cancelling the preview writes nothing and records no link for the sheet.
            Assert.Empty(excel.Cells())
            Assert.Empty(PluginModule.SheetMap)
        End Using
    End Sub

    <Fact>
    Public Sub DownloadNeedsASavedWorkbookAndReportsAFailedPreview()
        Using excel As New Excel(saved:=False)
            excel.Connect()
            ' An unsaved workbook is refused with a message before any tree opens.
            Assert.Equal({"请先保存"}, excel.Click(excel.Ribbon.DownloadButton, "OK"))
        End Using
        Using excel As New Excel()
            excel.Connect()
            ' A link seeded under the key FullName + "_Sheet1" makes the download skip the tree
            ' and preview the linked table, so an id the server lacks yields the failure text with
            ' its reason appended.
            PluginModule.SheetMap(excel.App.ActiveWorkbook.FullName + "_Sheet1") = "tb_gone"
            Assert.Equal({"获取数据失败：工作表不存在：tb_gone"}, excel.Click(excel.Ribbon.DownloadButton, "OK"))
        End Using
    End Sub
End Class
