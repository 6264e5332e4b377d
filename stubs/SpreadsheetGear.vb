' Stand-in for SpreadsheetGear (not served here): a workbook model over ClosedXML, which reads and writes
' .xlsx, and WorkbookView, a grid control on a DataGridView with the sheets as tabs below it.
Imports System.Globalization
Imports System.IO
Imports System.Windows.Forms
Imports ClosedXML.Excel
Imports Microsoft.VisualBasic.FileIO

Namespace SpreadsheetGear

    Public Enum FileFormat
        OpenXMLWorkbook
    End Enum

    Public Class Factory
        Public Shared Function GetWorkbook(fileName As String, culture As CultureInfo) As IWorkbook
            If Not Path.GetExtension(fileName).Equals(".csv", StringComparison.OrdinalIgnoreCase) Then
                ' Any file that is not .csv goes to ClosedXML, which cannot open the older .xls
                ' format that SpreadsheetGear reads.
                Return New IWorkbook(New XLWorkbook(fileName))
            End If
            Dim book As New XLWorkbook
            Dim sheet = book.AddWorksheet(Path.GetFileNameWithoutExtension(fileName))
            Using parser As New TextFieldParser(fileName) With {.Delimiters = {","}, .HasFieldsEnclosedInQuotes = True}
                Dim row = 0
                Do Until parser.EndOfData
                    row += 1
                    Dim fields = parser.ReadFields()
                    For col = 0 To fields.Length - 1
                        Store(sheet.Cell(row, col + 1), fields(col), culture)
                    Next
                Loop
            End Using
            Return New IWorkbook(book)
        End Function

        ' Text that parses as a number in the culture given is stored as a number, empty text as a blank.
        Friend Shared Sub Store(cell As IXLCell, text As String, culture As CultureInfo)
            Dim number As Double
            If String.IsNullOrEmpty(text) Then
                cell.Value = Blank.Value
            ElseIf Double.TryParse(text, NumberStyles.Float, culture, number) Then
                cell.Value = number
            Else
                cell.Value = text
            End If
        End Sub
    End Class

    Public Class IWorkbook
        Friend ReadOnly Book As XLWorkbook
        Friend ActiveIndex As Integer

        Friend Sub New(book As XLWorkbook)
            Me.Book = book
        End Sub

        Public ReadOnly Property ActiveWorksheet As IWorksheet
            Get
                Return New IWorksheet(Book.Worksheet(ActiveIndex + 1))
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As IWorksheet
            Get
                Return ActiveWorksheet
            End Get
        End Property

        ' ClosedXML refuses a path whose extension is not an Excel one, so the file is written through a stream.
        Public Sub SaveAs(fileName As String, format As FileFormat)
            Using stream = File.Create(fileName)
                ' The format argument is ignored and the workbook is always written as .xlsx,
                ' whereas SpreadsheetGear writes the format passed.
                Book.SaveAs(stream)
            End Using
        End Sub
    End Class

    Public Class IWorksheet
        Friend ReadOnly Sheet As IXLWorksheet

        Friend Sub New(sheet As IXLWorksheet)
            Me.Sheet = sheet
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Sheet.Name
            End Get
        End Property

        Public ReadOnly Property Cells As IRange
            Get
                Return New IRange(Sheet, 0, 0, XLHelper.MaxRowNumber - 1, XLHelper.MaxColumnNumber - 1)
            End Get
        End Property
    End Class

    Public Class IFont
        Public ReadOnly Name As String, Size As Double

        Friend Sub New(font As IXLFont)
            ' Name and Size are copied once and cannot be set, unlike SpreadsheetGear's IFont,
            ' whose properties read and change the range's font.
            Name = font.FontName : Size = font.FontSize
        End Sub
    End Class

    ' A block of cells; rows and columns count from zero.
    Public Class IRange
        Private ReadOnly sheet As IXLWorksheet, row1, col1, row2, col2 As Integer

        Friend Sub New(sheet As IXLWorksheet, row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer)
            Me.sheet = sheet : Me.row1 = row1 : Me.col1 = col1 : Me.row2 = row2 : Me.col2 = col2
        End Sub

        Default Public ReadOnly Property Item(address As String) As IRange
            Get
                Dim a = sheet.Range(address).RangeAddress
                Return New IRange(sheet, a.FirstAddress.RowNumber - 1, a.FirstAddress.ColumnNumber - 1, a.LastAddress.RowNumber - 1, a.LastAddress.ColumnNumber - 1)
            End Get
        End Property

        Default Public ReadOnly Property Item(row As Integer, column As Integer) As IRange
            Get
                Return New IRange(sheet, row1 + row, col1 + column, row1 + row, col1 + column)
            End Get
        End Property

        Private ReadOnly Property Cell As IXLCell
            Get
                Return sheet.Cell(row1 + 1, col1 + 1)
            End Get
        End Property

        ' "$B$2:$D$5", or "$B$2" for one cell.
        Public ReadOnly Property Address As String
            Get
                If RowCount = 1 AndAlso ColumnCount = 1 Then Return Cell.Address.ToStringFixed()
                Return sheet.Range(row1 + 1, col1 + 1, row2 + 1, col2 + 1).RangeAddress.ToStringFixed()
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return col1
            End Get
        End Property

        Public ReadOnly Property RowCount As Integer
            Get
                Return row2 - row1 + 1
            End Get
        End Property

        Public ReadOnly Property ColumnCount As Integer
            Get
                Return col2 - col1 + 1
            End Get
        End Property

        Public ReadOnly Property ColumnWidth As Double
            Get
                Return sheet.Column(col1 + 1).Width
            End Get
        End Property

        Public ReadOnly Property Value As Object
            Get
                Dim v = Cell.Value
                If v.IsBlank Then Return Nothing
                If v.IsNumber Then Return v.GetNumber()
                ' Booleans, dates and error values come back as text here, whereas SpreadsheetGear
                ' gives a Boolean for a logical value, a Double for a date and an error value for
                ' an error.
                Return v.ToString()
            End Get
        End Property

        Public ReadOnly Property Font As IFont
            Get
                Return New IFont(Cell.Style.Font)
            End Get
        End Property
    End Class
End Namespace

Namespace SpreadsheetGear.Windows.Forms

    Public Class RangeSelectionChangedEventArgs
        Inherits EventArgs
        Public ReadOnly RangeSelection As IRange

        Public Sub New(rangeSelection As IRange)
            Me.RangeSelection = rangeSelection
        End Sub
    End Class

    Public Class ActiveTabChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Sheet As IWorksheet

        Public Sub New(sheet As IWorksheet)
            Me.Sheet = sheet
        End Sub
    End Class

    Public Class WorkbookView
        Inherits UserControl
        Private WithEvents grid As New DataGridView With {.Dock = DockStyle.Fill, .VirtualMode = True, .AllowUserToAddRows = False, .RowHeadersWidth = 60}
        Private WithEvents tabs As New TabControl With {.Dock = DockStyle.Bottom, .Alignment = TabAlignment.Bottom, .Height = 24}
        Private ReadOnly sync As New Object
        Private workbook As IWorkbook
        Public Property WorkbookSetState As String
        Public Event RangeSelectionChanged(sender As Object, e As RangeSelectionChangedEventArgs)
        Public Event ActiveTabChanged(sender As Object, e As ActiveTabChangedEventArgs)

        Public Sub New()
            Controls.Add(grid)
            Controls.Add(tabs)
            Dim blank As New XLWorkbook
            blank.AddWorksheet("Sheet1")
            ActiveWorkbook = New IWorkbook(blank)
        End Sub

        Public Property ActiveWorkbook As IWorkbook
            Get
                Return workbook
            End Get
            Set(value As IWorkbook)
                workbook = value
                tabs.TabPages.Clear()
                For Each sheet In value.Book.Worksheets
                    tabs.TabPages.Add(sheet.Name)
                Next
                ShowSheet()
            End Set
        End Property

        ' Held by one thread at a time; that thread may take it again.
        Public Sub GetLock()
            Threading.Monitor.Enter(sync)
        End Sub

        Public Sub ReleaseLock()
            Threading.Monitor.Exit(sync)
        End Sub

        Private Sub ShowSheet()
            Dim sheet = workbook.ActiveWorksheet.Sheet
            Dim used = sheet.LastCellUsed()
            grid.ColumnCount = Math.Max(26, If(used Is Nothing, 0, used.Address.ColumnNumber))
            grid.RowCount = Math.Max(100, If(used Is Nothing, 0, used.Address.RowNumber))
            For Each column As DataGridViewColumn In grid.Columns
                column.HeaderText = XLHelper.GetColumnLetterFromNumber(column.Index + 1)
                column.Width = CInt(sheet.Column(column.Index + 1).Width * 7 + 5)
                column.SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            For Each row As DataGridViewRow In grid.Rows
                row.HeaderCell.Value = (row.Index + 1).ToString()
            Next
            grid.Invalidate()
        End Sub

        Private Sub tabs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tabs.SelectedIndexChanged
            If tabs.SelectedIndex < 0 Then Return
            workbook.ActiveIndex = tabs.SelectedIndex
            ShowSheet()
            RaiseEvent ActiveTabChanged(Me, New ActiveTabChangedEventArgs(workbook.ActiveSheet))
        End Sub

        Private Sub grid_CellValueNeeded(sender As Object, e As DataGridViewCellValueEventArgs) Handles grid.CellValueNeeded
            e.Value = workbook.ActiveWorksheet.Cells(e.RowIndex, e.ColumnIndex).Value
        End Sub

        Private Sub grid_CellValuePushed(sender As Object, e As DataGridViewCellValueEventArgs) Handles grid.CellValuePushed
            Factory.Store(workbook.ActiveWorksheet.Sheet.Cell(e.RowIndex + 1, e.ColumnIndex + 1), CStr(e.Value), CultureInfo.CurrentCulture)
        End Sub

        ' Mono's grid does not select by dragging: entering a cell with the left button held selects the
        ' block from the current cell to that cell.
        Private Sub grid_CellMouseEnter(sender As Object, e As DataGridViewCellEventArgs) Handles grid.CellMouseEnter
            Dim start = grid.CurrentCell
            If MouseButtons <> MouseButtons.Left OrElse start Is Nothing OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            grid.ClearSelection()
            For row = Math.Min(start.RowIndex, e.RowIndex) To Math.Max(start.RowIndex, e.RowIndex)
                For column = Math.Min(start.ColumnIndex, e.ColumnIndex) To Math.Max(start.ColumnIndex, e.ColumnIndex)
                    grid(column, row).Selected = True
                Next
            Next
        End Sub

        ' The selection is reported as the block that spans the selected cells.
        Private Sub grid_CellStateChanged(sender As Object, e As DataGridViewCellStateChangedEventArgs) Handles grid.CellStateChanged
            Dim cells = grid.SelectedCells.Cast(Of DataGridViewCell)().ToList()
            If cells.Count = 0 Then Return
            Dim range As New IRange(workbook.ActiveWorksheet.Sheet, cells.Min(Function(c) c.RowIndex), cells.Min(Function(c) c.ColumnIndex), cells.Max(Function(c) c.RowIndex), cells.Max(Function(c) c.ColumnIndex))
            RaiseEvent RangeSelectionChanged(Me, New RangeSelectionChangedEventArgs(range))
        End Sub
    End Class
End Namespace
