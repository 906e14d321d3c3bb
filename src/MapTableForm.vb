' Lets the user pick a folder or an Excel table from a tree built from folder JSON, previews a
' chosen table in a grid, and hands the choice back through public fields. The tree is filled only
' by InitMenuTree. Selecting a node fills the preview and relabels the confirm button, and the
' confirm handler reads that label to choose between naming a new table in the folder and
' returning an existing table's id. Nodes are told apart by image index: 0 for folders and 1 for
' tables.
Imports Newtonsoft.Json.Linq

Public Class MapTableForm
    Private folderList As ArrayList
    ''' <summary>
    ''' These fields carry the result to the caller. TbId is set when an existing table is
    ''' confirmed, and TbName with FolderId when a new table is named.
    ''' </summary>
    Public TbId As String
    Public TbName As String
    Public FolderId As String
    Public Action As String
    Private Sub MapTableForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The folder image is added first so that it gets index 0 and the file image gets index 1,
        ' matching the indexes that AddTbList assigns.
        MenuTreeView.ImageList = New ImageList
        MenuTreeView.ImageList.Images.Add("folder", My.Resources.menu_folder)
        MenuTreeView.ImageList.Images.Add("file", My.Resources.menu_file)
    End Sub

    Private Sub SureButton_Click(sender As Object, e As EventArgs) Handles SureButton.Click
        Dim node As TreeNode = MenuTreeView.SelectedNode
        If node Is Nothing Then
            MsgBox("请选择文件夹和工作表", , "")
        Else
            If node.ImageIndex = 0 And SureButton.Text = "新建工作表" Then
                Dim addform As New AddTableForm
                ' The suggested name is the workbook name without its last extension, so
                ' "Sales.2024.xlsx" becomes "Sales.2024" and a name with no dot stays whole.
                addform.TextBox1.Text = IO.Path.GetFileNameWithoutExtension(Globals.ThisAddIn.Application.ActiveWorkbook.Name)
                addform.ShowDialog()
                ' If the dialog returns a Nothing name, this form stays open and its result fields
                ' are left untouched.
                If addform.TbName IsNot Nothing Then
                    TbName = addform.TbName
                    FolderId = node.Tag("folder_id").ToString
                Else
                    Exit Sub
                End If
            Else
                ' When a folder is selected and the button reads "确定", no table has been picked
                ' yet, so the form stays open.
                If node.ImageIndex = 0 And SureButton.Text = "确定" Then
                    MsgBox("请选择工作表", , "")
                    Exit Sub
                Else
                    TbId = node.Tag("tb_id").ToString
                End If
            End If
            Close()
        End If
    End Sub

    Private Sub CannelButton_Click(sender As Object, e As EventArgs) Handles CannelButton.Click
        Close()
    End Sub

    Private Sub MenuTreeView_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles MenuTreeView.AfterSelect
        If MenuTreeView.SelectedNode.ImageIndex = 0 Then
            ' 目录
            If Action = "upload" Then
                ' 上传时允许新建表操作
                SureButton.Text = "新建工作表"
            End If
        Else
            ' Table
            Dim res = renverel.TbPreview(MenuTreeView.SelectedNode.Tag("tb_id").ToString, 1000)
            Dim table As New DataTable
            Dim columnList As New List(Of String)
            Dim columnIndexList As New List(Of Integer)
            ' Fields that carry any "flag" value are left out, and columnIndexList keeps each kept
            ' field's original position so that row values still line up. For fields a, b
            ' (flagged) and c with the row [1, 2, 3], the grid gets a = 1 and c = 3.
            For i As Integer = 0 To res("result")("fields").Count - 1
                If res("result")("fields")(i)("flag") Is Nothing Then
                    table.Columns.Add(res("result")("fields")(i)("title").ToString)
                    columnList.Add(res("result")("fields")(i)("title").ToString)
                    columnIndexList.Add(i)
                End If
            Next
            For Each row In res("result")("data")
                Dim newRow As DataRow = table.NewRow
                For i As Integer = 0 To columnList.Count - 1
                    newRow(columnList(i)) = row(columnIndexList(i)).ToString
                Next
                table.Rows.Add(newRow)
            Next
            DataGridView1.DataSource = table
            ' SureButton_Click reads this label to return the table's id.
            SureButton.Text = "确定"
            AutoSizeColumn(DataGridView1)
        End If
    End Sub

    Private Sub AutoSizeColumn(ByVal grid As DataGridView)
        Dim colwidth As Integer = 0
        ' Each column is first fitted to all its cells, and then the summed width decides the
        ' mode. If it is wider than the grid, the grid keeps displayed-cell sizing; otherwise the
        ' columns stretch to fill the grid.
        For i As Integer = 0 To grid.Columns.Count - 1
            grid.AutoResizeColumn(i, DataGridViewAutoSizeColumnMode.AllCells)
            colwidth = colwidth + grid.Columns(i).Width
        Next
        If colwidth > grid.Size.Width Then
            grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
        Else
            grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        End If
        ' With at least two columns, the first two stay in view while scrolling sideways.
        If grid.Columns.Count > 1 Then
            grid.Columns(1).Frozen = True
        End If
    End Sub


    Public Sub InitMenuTree(ByVal fdList)
        Dim root = New TreeNode
        MenuTreeView.Nodes.Add(root)
        MakeTree(root, fdList)
        MenuTreeView.Nodes(0).Expand()
    End Sub
    ''' <summary>
    ''' The "folder_root" entry gets no node of its own. Its name is overwritten in the JSON with
    ''' the root label, and its tables go onto the given root. Every other folder becomes a child
    ''' node, and its subfolders are built before its tables are added.
    ''' </summary>
    Public Function MakeTree(root, fdList)
        For Each fd In fdList
            Dim childNode = New TreeNode
            If fd("folder_id").ToString = "folder_root" Then
                fd("name") = "根目录"
                AddTbList(root, fd)
            Else
                root.Nodes.Add(childNode)
                If fd("sub_folders") IsNot Nothing Then
                    MakeTree(childNode, fd("sub_folders"))
                End If
                AddTbList(childNode, fd)
            End If
        Next
    End Function

    ''' <summary>
    ''' The folder JSON is kept in Tag, where SureButton_Click later reads "folder_id".
    ''' </summary>
    Private Function AddTbList(fn, fd)
        fn.ImageIndex = 0
        fn.SelectedImageIndex = 0
        fn.Name = fd("name")
        fn.Text = fd("name")
        fn.Tag = fd

        For Each tb In fd("tb_list")
            ' Only tables of type "excel" whose id starts with "tb_" get a node. Their JSON in Tag
            ' supplies "tb_id" for both the preview and the confirm step.
            If tb("type").ToString = "excel" And tb("tb_id").ToString.IndexOf("tb_") = 0 Then
                Dim tbn = New TreeNode
                tbn.ImageIndex = 1
                tbn.SelectedImageIndex = 1
                tbn.Name = tb("name")
                tbn.Text = tb("name")
                tbn.Tag = tb
                fn.Nodes.Add(tbn)
            End If
        Next
    End Function
End Class
