' Stand-in for Excel's object model (Excel can't run here): only the members the add-in calls, over
' a ClosedXML workbook that the Excel stand-in opens, shows and saves.

Namespace Microsoft.Office.Interop.Excel
    Public Class Application
        ''' <summary>
        ''' Fixed here, while Excel reports the version of the Excel that is running.
        ''' </summary>
        Public ReadOnly Property Version As String = "16.0"
        Public Property ActiveWorkbook As Workbook

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return ActiveWorkbook.ActiveSheet
            End Get
        End Property
    End Class

    Public Class Workbook
        Public ReadOnly Book As XLWorkbook
        ''' <summary>
        ''' Fixed to the first sheet here; in Excel the active sheet changes when another sheet is
        ''' activated.
        ''' </summary>
        Public ReadOnly ActiveSheet As Worksheet
        ''' <summary>The file's full path, or "" while the workbook was never saved.</summary>
        Public Property File As String

        ''' <summary>Opens the xlsx file given, or with none a new, unsaved workbook.</summary>
        Public Sub New(Optional file As String = "")
            Me.File = file
            If file = "" Then
                Book = New XLWorkbook()
                Book.AddWorksheet("Sheet1")
            Else
                Book = New XLWorkbook(file)
            End If
            ActiveSheet = New Worksheet(Book.Worksheets.First())
        End Sub

        Public ReadOnly Property Path As String
            Get
                Return If(File = "", "", IO.Path.GetDirectoryName(File))
            End Get
        End Property

        Public ReadOnly Property FullName As String
            Get
                Return If(File = "", Name, File)
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return If(File = "", "工作簿1", IO.Path.GetFileName(File))
            End Get
        End Property

        Public Sub Save()
            Book.SaveAs(File)
        End Sub
    End Class

    Public Class Worksheet
        Public ReadOnly Sheet As IXLWorksheet

        Public Sub New(sheet As IXLWorksheet)
            Me.Sheet = sheet
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Sheet.Name
            End Get
        End Property

        Public ReadOnly Property UsedRange As Range
            Get
                Return New Range(If(Sheet.RangeUsed(), Sheet.Range("A1")))
            End Get
        End Property

        Public ReadOnly Property Range(cell1 As String, cell2 As String) As Range
            Get
                Return New Range(Sheet.Range(cell1 + ":" + cell2))
            End Get
        End Property
    End Class

    Public Class Range
        Private ReadOnly cells As IXLRange

        Public Sub New(cells As IXLRange)
            Me.cells = cells
        End Sub

        ''' <summary>Writes a 2-D array from the range's top left cell.</summary>
        Public WriteOnly Property Value As Object
            Set(value As Object)
                ' This is write-only here and needs a 2-D array, which is written whole from the
                ' top-left cell. Excel's Range.Value can also be read, and a single value fills
                ' the whole range.
                For row As Integer = 0 To value.GetUpperBound(0)
                    For col As Integer = 0 To value.GetUpperBound(1)
                        cells.Cell(row + 1, col + 1).Value = value(row, col)
                    Next
                Next
            End Set
        End Property

        Public Sub ClearContents()
            cells.Clear(XLClearOptions.Contents)
        End Sub

        Public Sub ClearFormats()
            cells.Clear(XLClearOptions.AllFormats)
        End Sub
    End Class
End Namespace
