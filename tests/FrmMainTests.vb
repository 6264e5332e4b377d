' Drives frmMain as the program joins it: the form shown, its grid selected cell by cell as a drag
' selects it, and each window it opens answered by a timer that records the window's caption.
Public Class FrmMainTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own form and folder; Dispose
    ''' closes the form and deletes the folder recursively.
    ''' </summary>
    Private ReadOnly form As New frmMain
    Private ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    Public Sub New()
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        Directory.Delete(folder, True)
    End Sub

    Private ReadOnly Property View As WorkbookView
        Get
            ' Single fails unless exactly one WorkbookView sits directly on the form, not nested
            ' in another control.
            Return form.Controls.OfType(Of WorkbookView)().Single()
        End Get
    End Property

    Private ReadOnly Property Grid As DataGridView
        Get
            Return View.Controls.OfType(Of DataGridView)().Single()
        End Get
    End Property

    Private ReadOnly Property Tabs As TabControl
        Get
            Return View.Controls.OfType(Of TabControl)().Single()
        End Get
    End Property

    ''' <summary>
    ''' Column comes first, as in the grid's indexer. Each Selected raises CellStateChanged and the
    ''' last report spans the block, so (1, 1, 3, 4) ends as B2:D5.
    ''' </summary>
    Private Sub SelectBlock(col1 As Integer, row1 As Integer, col2 As Integer, row2 As Integer)
        Grid.CurrentCell = Grid(col1, row1)
        For row = row1 To row2
            For col = col1 To col2
                Grid(col, row).Selected = True
            Next
        Next
    End Sub

    ''' <summary>
    ''' EndEdit commits through CellValuePushed, whose Store keeps "12" as the number 12 and "Hello"
    ''' as text.
    ''' </summary>
    Private Sub TypeInto(col As Integer, row As Integer, text As String)
        Grid.CurrentCell = Grid(col, row)
        Grid.BeginEdit(True)
        Grid.EditingControl.Text = text
        Grid.EndEdit()
    End Sub

    ''' <summary>
    ''' A window opened modally runs its own message loop while action waits, so the timer still
    ''' ticks every 300 ms, records each open form except the main one, and accepts or closes it; if
    ''' no window opens, the list is empty.
    ''' </summary>
    Private Function Answering(action As Action) As List(Of String)
        Dim captions As New List(Of String)
        Using timer As New Timer With {.Interval = 300}
            AddHandler timer.Tick, Sub()
                                       For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToList()
                                           captions.Add(box.Text)
                                           If box.AcceptButton IsNot Nothing Then box.AcceptButton.PerformClick() Else box.Close()
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return captions
    End Function

    ' Sheets First and Second; First holds 12 in B2 and Hello in C2 (22 point), and column C is 10 wide.
    Private Function Book() As String
        Dim file = Path.Combine(folder, "book.xlsx")
        Using wb As New XLWorkbook
            Dim first = wb.AddWorksheet("First")
            first.Cell("B2").Value = 12
            first.Cell("C2").Value = "Hello"
            first.Cell("C2").Style.Font.FontSize = 22
            first.Column(3).Width = 10
            wb.AddWorksheet("Second")
            wb.SaveAs(file)
        End Using
        Return file
    End Function

    <Fact>
    Public Sub StartsWithTheRibbonOverABlankSheet()
        ' Each panel is flattened to its caption and button texts, so the order of panels and
        ' buttons is checked too.
        Dim home = form.Controls.OfType(Of Ribbon)().Single().Tabs.Cast(Of RibbonTab)().Single()
        Dim panels = home.Panels.Cast(Of RibbonPanel)().Select(Function(p) p.Text & ": " & String.Join(", ", p.Items.Cast(Of RibbonButton)().Select(Function(b) b.Text)))
        Assert.Equal({"File: Open, Save", "Insert: Export DXF", "Info: About"}, panels)
        Assert.Equal("Home", home.Text)
        Assert.Equal("ZALMETIX - Excel to DXF", form.Text)
        Assert.Equal("Sheet1", Tabs.SelectedTab.Text)
    End Sub

    <Fact>
    Public Sub OpensXlsxAndCsvAndSuggestsTheBaseName()
        form.SetActiveWorkbook(View, Book())
        Assert.Equal({"First", "Second"}, Tabs.TabPages.Cast(Of TabPage)().Select(Function(t) t.Text))
        Assert.Equal("Hello", Grid(2, 1).Value)
        Assert.Equal(Path.Combine(folder, "book"), form.SaveFileDialog1.FileName)

        Dim csv = Path.Combine(folder, "list.csv")
        ' The quoted field keeps its comma, 7 parses as a number and reads back as 7.0, and the
        ' sheet takes the file's base name.
        File.WriteAllText(csv, "7,""a, b""")
        form.SetActiveWorkbook(View, csv)
        Assert.Equal({"list"}, Tabs.TabPages.Cast(Of TabPage)().Select(Function(t) t.Text))
        Assert.Equal({7.0, "a, b"}, {Grid(0, 0).Value, Grid(1, 0).Value})
        Assert.Equal(Path.Combine(folder, "list"), form.SaveFileDialog1.FileName)
    End Sub

    <Fact>
    Public Sub SelectionNamesItsRangeAndATabNamesItsSheet()
        form.SetActiveWorkbook(View, Book())
        SelectBlock(1, 1, 3, 4)
        Assert.Equal("ZALMETIX - Excel to DXF | B2:D5", form.Text)
        Assert.True(frmMain.CanCreateBool)
        SelectBlock(2, 3, 2, 3)
        ' A single cell turns CanCreateBool off; CurrRow and CurrCol then hold its zero-based grid
        ' row 3 and column 2.
        Assert.False(frmMain.CanCreateBool)
        Assert.Equal({3, 2}, {frmMain.CurrRow, frmMain.CurrCol})

        ' Setting SelectedIndex raises SelectedIndexChanged, so the view switches sheet and raises
        ' ActiveTabChanged.
        Tabs.SelectedIndex = 1
        Assert.Equal("Second", frmMain.ActiveSheetName)
        Assert.Equal("Second", View.ActiveWorkbook.ActiveSheet.Name)
    End Sub

    <Fact>
    Public Sub SavesTypedValuesAsXlsxWhateverTheExtension()
        TypeInto(1, 1, "12")
        TypeInto(2, 1, "Hello")
        Dim file = Path.Combine(folder, "typed.txt")
        ' Exactly one window, captioned with the application name, is answered, and the .txt file
        ' still holds an .xlsx workbook.
        Assert.Equal({"ZALMETIX"}, Answering(Sub() form.SaveActiveWorkbook(View, file)))
        Using wb As New XLWorkbook(IO.File.OpenRead(file))
            Assert.Equal(12.0, wb.Worksheet(1).Cell("B2").Value.GetNumber())
            Assert.Equal("Hello", wb.Worksheet(1).Cell("C2").Value.GetText())
        End Using
    End Sub

    <Fact>
    Public Sub ExportIsRefusedBeforeAWorkbookIsOpenedOrSaved()
        Assert.Equal({"ZALMETIX"}, Answering(Sub() form.btnDXF.PerformClick()))
    End Sub

    ' B2:C3 of the book: four rectangles, columns B (177.03 wide, after A) and C (210 wide), rows
    ' running down 60 each; text only for the filled cells B2 and C2, centred, 2.27272727 units a point.
    <Fact>
    Public Sub ExportDrawsEachSelectedCellAndCentresItsText()
        form.SetActiveWorkbook(View, Book())
        SelectBlock(1, 1, 2, 2)
        form.SaveFileDialog1.FileName = Path.Combine(folder, "out.dxf")
        ' An existing Test folder beside the output, and the file in it, must survive the export.
        File.WriteAllText(Directory.CreateDirectory(Path.Combine(folder, "Test")).FullName & "/keep.txt", "")
        form.PublishDXF()
        Assert.True(File.Exists(Path.Combine(folder, "Test", "keep.txt")))

        Dim dxf = IO.File.ReadAllLines(form.SaveFileDialog1.FileName)
        Dim records As New List(Of Dictionary(Of String, String))
        ' Lines alternate group code and value; each code 0 opens a new record, keyed by code,
        ' which the following pairs fill.
        For i = 0 To dxf.Length - 2 Step 2
            If dxf(i) = "0" Then records.Add(New Dictionary(Of String, String))
            records.Last()(dxf(i)) = dxf(i + 1)
        Next
        ' Rounding to six places lets 177.03 + 177.03 compare equal to 354.06.
        Dim number = Function(record As Dictionary(Of String, String), code As String) Math.Round(CDbl(record(code)), 6)
        Dim lines = records.Where(Function(r) r("0") = "LINE").ToList()
        ' Four cells times four sides; x steps 177.03, 354.06 and 564.06, since B is 177.03 wide
        ' and C is 10 × 21 = 210, and y steps down by 60.
        Assert.Equal(16, lines.Count)
        Assert.Equal({177.03, 354.06, 564.06}, lines.Select(Function(l) number(l, "10")).Distinct().OrderBy(Function(x) x))
        Assert.Equal({-120.0, -60.0, 0.0}, lines.Select(Function(l) number(l, "20")).Distinct().OrderBy(Function(y) y))
        ' Codes 11 and 21 are written only for centred text: 265.545 is 177.03 + 177.03 / 2,
        ' 459.06 is 354.06 + 105, and the heights 25 and 50 are 2.27272727 times 11 and 22 points.
        Dim texts = records.Where(Function(r) r("0") = "TEXT").Select(Function(t) String.Join(" ", t("1"), number(t, "11"), number(t, "21"), number(t, "40")))
        Assert.Equal({"12 265.545 -30 25", "Hello 459.06 -30 50"}, texts)

        ' A save that fails is reported, and the view is unlocked for other threads again.
        form.SaveFileDialog1.FileName = Directory.CreateDirectory(Path.Combine(folder, "taken.dxf")).FullName
        Assert.Single(Answering(Sub() form.PublishDXF()))
        ' Monitor lets the thread that holds it enter again, so the lock is tried from another
        ' thread, which would block until Wait gives up if the form had kept it.
        Assert.True(Task.Run(Sub() View.GetLock()).Wait(2000))
    End Sub

    <Fact>
    Public Sub CellWidthIsColumnWidthTimes21AndZeroBeforeColumnB()
        Assert.Equal(0, form.GetCellWidth(0))
        Assert.Equal(177, form.GetCellWidth(1))
    End Sub

    <Fact>
    Public Sub AboutOpensAndClosesAgain()
        Assert.Equal({"About"}, Answering(Sub() form.RibbonButton1.PerformClick()))
    End Sub
End Class
