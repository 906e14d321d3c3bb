' Stand-in for Excel (which can't run here): it opens a workbook, loads the add-in as Excel's add-in
' runtime does, shows the ribbon tab's buttons and the active sheet's cells, and saves the workbook.
Public Module ExcelHost

    ''' <summary>Creates ThisAddIn with the Application, builds its ribbon and raises its Load.</summary>
    Public Function LoadAddIn(app As Microsoft.Office.Interop.Excel.Application) As RibbonBase
        Dim addIn As New DorlaNix.ThisAddIn(app, New Microsoft.Office.Tools.Excel.ApplicationFactory())
        Dim ribbon = addIn.CreateRibbonObjects()(0)
        ribbon.RaiseLoad()
        Return ribbon
    End Function

    ''' <summary>
    ''' Arguments: [--domain-type N] [workbook.xlsx]. A workbook that doesn't exist yet is made and
    ''' saved there; with none the workbook is new and unsaved. --domain-type plays a build of the
    ''' add-in with that DomainType (3 is a Private build).
    ''' </summary>
    Public Sub Main(args As String())
        Dim file = ""
        For i = 0 To args.Length - 1
            If args(i) = "--domain-type" Then
                i += 1
                GetType(DorlaNix.ThisAddIn).Assembly.GetType("DorlaNix.PluginModule").GetField("DomainType").SetValue(Nothing, CInt(args(i)))
            Else
                file = IO.Path.GetFullPath(args(i))
            End If
        Next
        Dim book As New Microsoft.Office.Interop.Excel.Workbook(If(IO.File.Exists(file), file, ""))
        If file <> "" AndAlso book.File = "" Then
            book.File = file
            book.Save()
        End If
        Dim app As New Microsoft.Office.Interop.Excel.Application With {.ActiveWorkbook = book}
        AddHandler Application.ThreadException, Sub(sender, e) Console.Error.WriteLine(e.Exception)
        Application.Run(New ExcelWindow(app, LoadAddIn(app)))
    End Sub
End Module

''' <summary>The ribbon tab's visible groups as buttons, and the active sheet's cells below.</summary>
Public Class ExcelWindow
    Inherits Form
    Private ReadOnly app As Microsoft.Office.Interop.Excel.Application
    Public ReadOnly Grid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False}
    Public ReadOnly Buttons As New Dictionary(Of RibbonButton, Button)

    Public Sub New(app As Microsoft.Office.Interop.Excel.Application, ribbon As RibbonBase)
        Me.app = app
        Text = app.ActiveWorkbook.Name + " - Excel"
        Size = New Size(900, 600)
        Dim tabs As New TabControl With {.Dock = DockStyle.Top, .Height = 110}
        For Each ribbonTab In ribbon.Tabs
            Dim page As New TabPage(ribbonTab.Label)
            Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
            For Each group In ribbonTab.Groups.Where(Function(g) g.Visible)
                For Each item In group.Items
                    Dim button As New Button With {.Size = New Size(90, 70), .TextImageRelation = TextImageRelation.ImageAboveText}
                    AddHandler button.Click, Sub()
                                                 ' Like Excel, an error in the add-in's handler is logged and Excel goes on.
                                                 Try
                                                     item.PerformClick()
                                                 Catch ex As Exception
                                                     Console.Error.WriteLine(ex)
                                                 End Try
                                                 ShowSheet()
                                             End Sub
                    AddHandler item.Changed, Sub()
                                                  If Not InvokeRequired Then
                                                      ShowButton(item)
                                                  ElseIf IsHandleCreated Then
                                                      BeginInvoke(Sub() ShowButton(item))
                                                  End If
                                              End Sub
                    Buttons(item) = button
                    ShowButton(item)
                    bar.Controls.Add(button)
                Next
            Next
            page.Controls.Add(bar)
            tabs.TabPages.Add(page)
        Next
        Dim save As New Button With {.Text = "保存", .Dock = DockStyle.Bottom}
        AddHandler save.Click, Sub() app.ActiveWorkbook.Save()
        save.Enabled = app.ActiveWorkbook.File <> ""
        AddHandler Grid.CellEndEdit, Sub(s, e) Sheet.Cell(e.RowIndex + 1, e.ColumnIndex + 1).Value = If(Grid(e.ColumnIndex, e.RowIndex).Value, "")
        Controls.Add(Grid)
        Controls.Add(save)
        Controls.Add(tabs)
        ShowSheet()
    End Sub

    Private ReadOnly Property Sheet As ClosedXML.Excel.IXLWorksheet
        Get
            Return app.ActiveWorkbook.ActiveSheet.Sheet
        End Get
    End Property

    Private Sub ShowButton(item As RibbonButton)
        Buttons(item).Text = item.Label
        Buttons(item).Image = item.Image
        Buttons(item).Enabled = item.Enabled
    End Sub

    ''' <summary>Shows the used cells of the sheet, with room around them to type.</summary>
    Public Sub ShowSheet()
        Dim used = Sheet.RangeUsed()
        Dim rows = If(used Is Nothing, 0, used.LastRow().RowNumber()) + 20
        Dim cols = If(used Is Nothing, 0, used.LastColumn().ColumnNumber()) + 5
        Grid.Columns.Clear()
        For col = 1 To cols
            Grid.Columns.Add(ClosedXML.Excel.XLHelper.GetColumnLetterFromNumber(col), ClosedXML.Excel.XLHelper.GetColumnLetterFromNumber(col))
        Next
        Grid.Rows.Add(rows)
        For row = 1 To rows
            Grid.Rows(row - 1).HeaderCell.Value = row.ToString()
            For col = 1 To cols
                Grid(col - 1, row - 1).Value = Sheet.Cell(row, col).GetFormattedString()
            Next
        Next
    End Sub
End Class
