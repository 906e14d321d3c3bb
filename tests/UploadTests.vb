''' <summary>
''' Upload tests check the messages, the server's folder list and a fresh download of what was sent.
''' On an unlinked sheet, an upload asks for confirmation, then for a folder or table in
''' MapTableForm, and for a folder it asks for a name in AddTableForm. On a linked sheet, it goes
''' straight from confirmation to upload.
''' </summary>
<Collection("ui")>
Public Class UploadTests

    ''' <summary>
    ''' The sheet is cleared first so that the returned cells come only from the server; no steps
    ''' are given, so this works only on a sheet that is already linked.
    ''' </summary>
    Private Shared Function Download(excel As Excel) As String()()
        excel.Sheet.UsedRange.ClearContents()
        Assert.Empty(excel.Click(excel.Ribbon.DownloadButton))
        Return excel.Cells()
    End Function

    <Fact>
    Public Sub UploadCreatesATableThatDownloadsTheSameAndReplacesIt()
        Dim rows = {({"城市", "人口"}), ({"杭州", "1200"}), ({"苏州", "1300"})}
        Using excel As New Excel({{"城市", "人口"}, {"杭州", "1200"}, {"苏州", "1300"}})
            excel.Connect()
            Dim proposed = ""
            ' Cancelling the naming dialog reopens the tree, which is confirmed as it stands, and
            ' the name is then entered; the last "OK" answers the success message.
            Dim texts = excel.Click(excel.Ribbon.UploadButton, "OK",
                Sub(f As MapTableForm)
                    f.MenuTreeView.SelectedNode = f.MenuTreeView.Nodes(0).Nodes(1)
                    f.SureButton.PerformClick()
                End Sub,
                Sub(f As AddTableForm)
                    proposed = f.TextBox1.Text
                    f.CannelButton.PerformClick()
                End Sub,
                Sub(f As MapTableForm) f.SureButton.PerformClick(),
                Sub(f As AddTableForm)
                    f.TextBox1.Text = "城市人口"
                    f.SureButton.PerformClick()
                End Sub, "OK")
            Assert.Equal({"该操作无法撤销，是否确认上传？", "上传成功"}, texts)
            ' The suggested name is the workbook's file name without its extension, so
            ' "book1a2b3c.xlsx" gives "book1a2b3c".
            Assert.Equal(IO.Path.GetFileNameWithoutExtension(excel.App.ActiveWorkbook.Name), proposed)
            Dim tbId = PluginModule.SheetMap(excel.App.ActiveWorkbook.FullName + "_Sheet1")
            Assert.Contains(PluginModule.renverel.FolderList()("result")(1)("tb_list"), Function(t) t("tb_id") = tbId AndAlso t("name") = "城市人口")
            Assert.Equal(rows, Download(excel))

            ' The third column holds only empty strings and is missing from the download, so the
            ' replaced table has two columns.
            excel.Sheet.Range("A1", "C3").Value = {{"城市", "面积", ""}, {"杭州", "16850", ""}, {"南京", "6587", ""}}
            Assert.Equal({"该操作无法撤销，是否确认上传？", "上传成功"}, excel.Click(excel.Ribbon.UploadButton, "OK", "OK"))
            Assert.Equal({({"城市", "面积"}), ({"杭州", "16850"}), ({"南京", "6587"})}, Download(excel))
        End Using
    End Sub

    <Fact>
    Public Sub UploadRefusesEmptySheetsDependedFieldsAndFlaggedTitles()
        Using excel As New Excel()
            excel.Connect()
            ' Answering "Cancel" at confirmation ends the upload with no further dialog.
            Assert.Equal({"该操作无法撤销，是否确认上传？"}, excel.Click(excel.Ribbon.UploadButton, "Cancel"))
            Dim texts = excel.Click(excel.Ribbon.UploadButton, "OK",
                Sub(f As MapTableForm)
                    f.MenuTreeView.SelectedNode = f.MenuTreeView.Nodes(0)
                    f.SureButton.PerformClick()
                End Sub,
                Sub(f As AddTableForm) f.SureButton.PerformClick(), "OK")
            Assert.Equal("工作表无数据或存在无表头数据列，请检查数据格式正确后再上传。", texts(1))
            Assert.Empty(PluginModule.SheetMap)

            excel.Sheet.Range("A1", "B2").Value = {{"产品", "销量"}, {"茶叶", "1"}}
            texts = excel.Click(excel.Ribbon.UploadButton, "OK",
                Sub(f As MapTableForm)
                    f.MenuTreeView.SelectedNode = f.MenuTreeView.Nodes(0).Nodes(0)
                    f.SureButton.PerformClick()
                End Sub, "OK")
            ' Uploading over an existing table whose fields differ from the sheet's is refused
            ' with this message.
            Assert.Equal("替换失败，请检查删除的字段是否有依赖", texts(1))

            excel.Sheet.Range("A1", "D2").Value = {{"编号", "地区", "产品", "销量"}, {"9", "西北", "茶叶", "1"}}
            ' With no tree step given, this upload goes to the table chosen in the previous
            ' attempt.
            Assert.Equal("替换失败，已存在字段：编号", excel.Click(excel.Ribbon.UploadButton, "OK", "OK")(1))
            ' The original table's data is unchanged after both refusals.
            Assert.Equal("华东", PluginModule.renverel.TbPreview("tb_sales", 1)("result")("data")(0)(1).ToString())
        End Using
    End Sub
End Class
