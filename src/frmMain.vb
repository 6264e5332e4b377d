' Shows a spreadsheet in a SpreadsheetGear WorkbookView, where the user can open a file, save it
' as .xlsx, and export the selected cell range to a DXF drawing of cell outlines and values using
' netDxf. Selection events store the range and its zero-based start row and column in fields that
' CreateBS reads later. SaveFileDialog1.FileName is the shared base path for saving and export,
' and each step strips known extensions from it. Export runs btnDXF_Click, then PublishDXF, then
' CreateBS, and needs CanGo, which only opening or saving a workbook sets.
Imports SpreadsheetGear
Imports System.IO
Imports System.Drawing.Color

Public Class frmMain
    ''' <summary>
    ''' Name of the sheet whose tab was last activated in the view.
    ''' </summary>
    Public Shared ActiveSheetName As String
    ''' <summary>
    ''' Zero-based row and column of the selected range's first cell; CreateBS starts its loops from
    ''' these values.
    ''' </summary>
    Public Shared CurrRow As Integer
    Public Shared CurrCol As Integer
    Dim currRange As SpreadsheetGear.IRange
    ''' <summary>
    ''' True only after a selection address has been parsed through to its end cell.
    ''' </summary>
    Public Shared CanCreateBool As Boolean
    ''' <summary>
    ''' Gate for DXF export, set once a workbook has been opened or saved.
    ''' </summary>
    Dim CanGo As Boolean

    Private Sub WorkbookView1_ActiveTabChanged(ByVal sender As System.Object, ByVal e As SpreadsheetGear.Windows.Forms.ActiveTabChangedEventArgs) Handles WorkbookView1.ActiveTabChanged
        ActiveSheetName = e.Sheet.Name
    End Sub
    Public Sub WorkbookView1_RangeSelectionChanged(ByVal sender As Object, ByVal e As SpreadsheetGear.Windows.Forms.RangeSelectionChangedEventArgs) Handles WorkbookView1.RangeSelectionChanged
        CanCreateBool = False
        Try
            ' Example: "$B$3:$D$7" becomes "B$3$D$7" after the colon and leading dollar are
            ' removed, then splits into B, 3, D, 7, giving CurrRow 2 and CurrCol 1 from cell B3.
            Dim newStr As String = e.RangeSelection.Address.Replace(":", "")

            Dim faddress = newStr.Substring(1, newStr.Length - 1).Split("$"c)

            Dim wb As SpreadsheetGear.IWorkbook = WorkbookView1.ActiveWorkbook
            Dim currCell As SpreadsheetGear.IRange = wb.ActiveWorksheet.Cells(faddress(0) + faddress(1))
            ' The row text is converted implicitly and reduced by one so it is zero-based, like
            ' currCell.Column.
            CurrRow = faddress(1) - 1
            CurrCol = currCell.Column
            ' The range is taken only with the row and column it starts at, so a whole row or
            ' column, whose address does not parse, leaves the previous selection in force.
            currRange = e.RangeSelection

            ' A single-cell address splits into only two parts, so this line throws and
            ' CanCreateBool stays False, while CurrRow, CurrCol and currRange keep the values just set.
            Me.Text = "ZALMETIX - Excel to DXF | " + faddress(0) + faddress(1) + ":" + faddress(2) + faddress(3)
            CanCreateBool = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnOpen_Click(sender As Object, e As EventArgs) Handles btnOpen.Click
        OpenFileDialog1.Filter = "SpreadSheet|*.xlsx*|Comma Delimited|*.csv|All Files|*.*"
        If OpenFileDialog1.ShowDialog() = DialogResult.Cancel Then Exit Sub
        SetActiveWorkbook(WorkbookView1, OpenFileDialog1.FileName)
    End Sub

    ''' <summary>
    ''' Loads the file under the view's lock, so the view cannot be read while its workbook is
    ''' swapped; the lock is released in Finally even if loading throws.
    ''' </summary>
    Public Function SetActiveWorkbook(ByRef WorkbookView As SpreadsheetGear.Windows.Forms.WorkbookView, ByVal wbName As String)
        WorkbookView.GetLock()
        Dim success As Boolean
        Try
            ' The current culture decides how a CSV file's numbers and separators are read.
            Dim wb As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook(wbName, System.Globalization.CultureInfo.CurrentCulture)
            WorkbookView.ActiveWorkbook = wb
            success = True
            Me.WorkbookView1.Visible = True
            CanGo = True
        Finally
            WorkbookView.ReleaseLock()
        End Try
        ' ".xlsx" is tested before ".xls" because ".xls" also matches ".xlsx" and would leave "x"
        ' behind, so "plan.xlsx" becomes "plan", which the save and export dialogs then suggest.
        If wbName.Contains(".xlsx") Then
            SaveFileDialog1.FileName = wbName.Replace(".xlsx", "")
        ElseIf wbName.Contains(".xls") Then
            SaveFileDialog1.FileName = wbName.Replace(".xls", "")
        End If
        If wbName.Contains(".csv") Then
            SaveFileDialog1.FileName = wbName.Replace(".csv", "")
        End If
        Return success
    End Function
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        ' Removes the extension left by an earlier DXF export so the save dialog suggests a bare
        ' name.
        If SaveFileDialog1.FileName.Contains(".dxf") Then
            SaveFileDialog1.FileName = SaveFileDialog1.FileName.Replace(".dxf", "")
        End If
        SaveFileDialog1.Filter = "SpreadSheet|*.xlsx"
        If SaveFileDialog1.ShowDialog() = DialogResult.Cancel Then Exit Sub
        SaveActiveWorkbook(WorkbookView1, SaveFileDialog1.FileName)
        CanGo = True
    End Sub

    Public Sub SaveActiveWorkbook(ByRef WorkbookView As SpreadsheetGear.Windows.Forms.WorkbookView, ByVal wbName As String)

        WorkbookView.GetLock()
        Try
            ' Always written as Open XML, whatever extension the user typed.
            WorkbookView.ActiveWorkbook.SaveAs(wbName, FileFormat.OpenXMLWorkbook)
            MsgBox("Saved as " & wbName, MsgBoxStyle.Information, "ZALMETIX")

        Finally
            WorkbookView.ReleaseLock()
        End Try
    End Sub

    Public Sub PublishDXF()

        Try
            ' The folder comes from the path just chosen in the DXF dialog.
            Dim path As String = IO.Path.GetDirectoryName(SaveFileDialog1.FileName)
            Try
                ' Write access is probed by creating and deleting a new Test subfolder, named apart
                ' from any folder already there.
                Dim probe As String = path & "\Test" & Guid.NewGuid().ToString("N")
                My.Computer.FileSystem.CreateDirectory(probe)
                My.Computer.FileSystem.DeleteDirectory(probe, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
            Catch ex As Exception
                MsgBox("Cannot get write access to the model folder location. Please save the model to a different location first.", MsgBoxStyle.Information, "ZALMETIX")
                Exit Sub
            End Try
            ' CreateBS catches its own exceptions, so this lock is released after it returns.
            WorkbookView1.GetLock()
            CreateBS("SELSAFEN_" & WorkbookView1.ActiveWorkbook.ActiveSheet.Name & "-" & Date.Now.Year & Date.Now.Month & Date.Now.Day & Date.Now.Hour & Date.Now.Minute & Date.Now.Second)
            WorkbookView1.ReleaseLock()


        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Draws every cell of the stored selection as four red lines on the SELSAFEN_Lines layer and
    ''' places each non-empty cell's value as text at its centre, then saves the drawing to
    ''' SaveFileDialog1.FileName.
    ''' </summary>
    Public Function CreateBS(ByVal Name As String)
        Try


            WorkbookView1.GetLock()
            Dim wb As SpreadsheetGear.IWorkbook = WorkbookView1.ActiveWorkbook
            ' Create a new DXF document.
            Dim dxf As New netDxf.DxfDocument()
            dxf.DrawingVariables.LUnits = netDxf.Units.LinearUnitType.Decimal
            dxf.DrawingVariables.InsUnits = netDxf.Units.DrawingUnits.Inches
            Dim myLayer As New netDxf.Tables.Layer("SELSAFEN_Lines")
            myLayer.Color = netDxf.AciColor.Red
            myLayer.LineType = netDxf.Tables.LineType.Continuous
            dxf.Layers.Add(myLayer)

            Dim Cells As SpreadsheetGear.IRange = wb.ActiveWorksheet.Cells
            Dim selectedRange As SpreadsheetGear.IRange = currRange

            Dim currRowVar = CurrRow

            ' Every row is drawn 60 units high, whatever its height in the sheet.
            Dim row1Height As Double = 60
            Dim colsum As Double
            Dim rowsum As Double
            Dim CellHeight As Double

            ' The counter starts at CurrRow and rises by one, so the loop runs once for each
            ' selected row; a missing selection throws here and is reported by the Catch.
            Do Until currRowVar = selectedRange.RowCount + CurrRow
                CellHeight = row1Height
                ' Rows accumulate downward: the first row spans y 0 to -60, the second -60 to
                ' -120.
                rowsum += CellHeight

                Dim tCol As Integer = CurrCol
                ' Reset per row so every row starts from the same x position.
                colsum = 0
                Do Until tCol = selectedRange.ColumnCount + CurrCol
                    Dim CellWidth As Double = Cells(0, tCol).ColumnWidth * 21
                    ' The width of the column before each cell is added before it is drawn, so
                    ' cells sit end to end; with the selection starting at column C and each
                    ' column 10 wide, C spans 210 to 420 and D 420 to 630, while a selection
                    ' starting at column A begins at 0.
                    If tCol > 0 Then
                        colsum += (Cells(0, tCol - 1).ColumnWidth * 21)
                    End If
                        ' Create some points.
                        Dim tpointa As New netDxf.Vector3(colsum, rowsum * -1, 0)
                        ' Points a and b are the bottom corners and c and d the top corners, so
                        ' the lines a-b, b-c, c-d and d-a close the cell outline.
                        Dim tpointb As New netDxf.Vector3(colsum + CellWidth, rowsum * -1, 0)
                        Dim tpointc As New netDxf.Vector3(colsum + CellWidth, (rowsum - CellHeight) * -1, 0)
                        Dim tpointd As New netDxf.Vector3(colsum, (rowsum - CellHeight) * -1, 0)

                        Dim myLine1 As New netDxf.Entities.Line(tpointa, tpointb)
                    Dim myLine2 As New netDxf.Entities.Line(tpointb, tpointc)
                    Dim myLine3 As New netDxf.Entities.Line(tpointc, tpointd)
                    Dim myLine4 As New netDxf.Entities.Line(tpointd, tpointa)
                    ' Set the layer
                    myLine1.Layer = myLayer
                    myLine2.Layer = myLayer
                    myLine3.Layer = myLayer
                    myLine4.Layer = myLayer

                    ' Insert the line.
                    dxf.AddEntity(myLine1)
                    dxf.AddEntity(myLine2)
                    dxf.AddEntity(myLine3)
                    dxf.AddEntity(myLine4)
                    ' Empty cells get only their outline.
                    If Not Cells(currRowVar, tCol).Value Is Nothing Then
                        Dim centerX As Double = (tpointa.X + tpointc.X) / 2
                        Dim centerY As Double = (tpointa.Y + tpointc.Y) / 2

                        Dim v3 As New netDxf.Vector3(centerX, centerY, 0)

                        Dim tTextStyle As New netDxf.Tables.TextStyle(Cells(currRowVar, tCol).Font.Name)

                        ' The cell's own font name and its size times 2.27272727 set the text's
                        ' style and height.
                        Dim t1 As New netDxf.Entities.Text(Cells(currRowVar, tCol).Value, v3, Cells(currRowVar, tCol).Font.Size * 2.27272727, tTextStyle)
                        ' A new layer object is made for each text entity, all named SELSAFEN_Text
                        ' and given colour index 8.
                        t1.Layer = New netDxf.Tables.Layer("SELSAFEN_Text")
                        t1.Layer.Color.Index = 8
                        t1.Alignment = netDxf.Entities.TextAlignment.BaselineCenter

                        dxf.AddEntity(t1)

                    End If

                    tCol = tCol + 1
                Loop

                currRowVar = currRowVar + 1

            Loop

            Dim savePath As String = SaveFileDialog1.FileName
            dxf.DrawingVariables.AcadVer = netDxf.Header.DxfVersion.AutoCad2000
            dxf.Save(savePath, False)

        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            WorkbookView1.ReleaseLock()
        End Try

        ' Returns True even when an error was caught and shown.
        Return True

    End Function

    ''' <summary>
    ''' Returns a column's width scaled by 21 and rounded to a whole number, or 0 for column index 0
    ''' or below; a width of 8.43 gives 177.
    ''' </summary>
    Public Function GetCellWidth(coli As Integer)

        Dim selColWidth As Integer
        'Get active workbook and selected cell address
        Dim wb As SpreadsheetGear.IWorkbook = WorkbookView1.ActiveWorkbook
        'Instantiate cell related to current workbook
        Dim Cells As SpreadsheetGear.IRange = wb.ActiveWorksheet.Cells
        If coli < 1 Then
            selColWidth = 0
        Else

            selColWidth = Cells(0, coli).ColumnWidth * 21
        End If

        Return selColWidth
    End Function

    ''' <summary>
    ''' Checks the CanGo gate, strips spreadsheet extensions so the dialog suggests a bare name,
    ''' asks for the DXF path, and checks that a range is selected before calling PublishDXF.
    ''' </summary>
    Private Sub btnDXF_Click(sender As Object, e As EventArgs) Handles btnDXF.Click
        If CanGo = False Then
            MsgBox("Open an existing Spreadhseet or save the current sheet first.", MsgBoxStyle.Information, "ZALMETIX")
            Exit Sub
        End If
        If SaveFileDialog1.FileName.Contains(".xlsx") Then
            SaveFileDialog1.FileName = SaveFileDialog1.FileName.Replace(".xlsx", "")
        End If

        If SaveFileDialog1.FileName.Contains(".xls") Then
            SaveFileDialog1.FileName = SaveFileDialog1.FileName.Replace(".xls", "")
        End If
        If SaveFileDialog1.FileName.Contains(".csv") Then
            SaveFileDialog1.FileName = SaveFileDialog1.FileName.Replace(".csv", "")
        End If
        SaveFileDialog1.Filter = "DXF|*.dxf"
        If SaveFileDialog1.ShowDialog() = DialogResult.Cancel Then Exit Sub
        WorkbookView1.GetLock()
        Dim xCount As Integer = currRange.RowCount
        Dim yCount As Integer = currRange.ColumnCount
        ' The message appears only when both counts are below 1.
        If xCount < 1 And yCount < 1 Then
            MsgBox("Please select the region to insert from the Spreadsheet below.", MsgBoxStyle.Information, "ZALMETIX")
            WorkbookView1.ReleaseLock()
            Exit Sub
        End If
        WorkbookView1.ReleaseLock()
        PublishDXF()
    End Sub

    Private Sub RibbonButton1_Click(sender As Object, e As EventArgs) Handles RibbonButton1.Click
        Dim frmAbout As New frmAbout
        frmAbout.ShowDialog()
    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Export stays blocked until a workbook is opened or saved.
        CanGo = False
    End Sub
End Class
