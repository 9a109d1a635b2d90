' Stand-in for FarPoint Spread's Excel import and export (FarPoint.Excel.ExcelSaveFlags, FpSpread.SaveExcel,
' SheetView.OpenExcel). Workbooks are real .xls files written and read with NPOI (HSSF): one sheet "Sheet1",
' data from its first row, no header row, each column at its own index.
Imports NPOI.SS.UserModel
Imports XCellType = NPOI.SS.UserModel.CellType

Namespace Global.FarPoint.Excel
    <Flags>
    Public Enum ExcelSaveFlags
        NoFlagsSet = 0
        ''' <summary>Hidden columns are left out (the remaining columns close up).</summary>
        SaveAsFiltered = 1
    End Enum
End Namespace

Namespace Global.FarPoint.Win.Spread
    Friend Module ExcelIO
        Friend Function Save(ByVal sheet As SheetView, ByVal fileName As String, ByVal flags As FarPoint.Excel.ExcelSaveFlags) As Boolean
            Dim wb As New NPOI.HSSF.UserModel.HSSFWorkbook()
            Dim ws = wb.CreateSheet("Sheet1")
            Dim cols = Enumerable.Range(0, sheet.ColumnCount).Where(
                Function(c) sheet.ColList(c).Visible OrElse (flags And FarPoint.Excel.ExcelSaveFlags.SaveAsFiltered) = 0).ToList()
            For i = 0 To cols.Count - 1
                ws.SetColumnWidth(i, CInt(Math.Min(255 * 256, sheet.ColList(cols(i)).Width * 256 / 7)))
            Next
            For r = 0 To sheet.RowCount - 1
                Dim xr = ws.CreateRow(r)
                For i = 0 To cols.Count - 1
                    Dim xc = xr.CreateCell(i)
                    Dim d = sheet.Data(r, cols(i), False)
                    If d Is Nothing OrElse d.Value Is Nothing Then Continue For
                    If TypeOf d.Value Is Boolean Then
                        xc.SetCellValue(CBool(d.Value))
                    Else
                        ' Every value except a Boolean is written as the cell's display text, so
                        ' numbers land in the workbook as string cells, whereas Spread's own
                        ' export writes numeric values as numbers.
                        Dim t = sheet.GetText(r, cols(i))
                        If t <> "" Then xc.SetCellValue(t)
                    End If
                Next
            Next
            Using fs As New IO.FileStream(fileName, IO.FileMode.Create, IO.FileAccess.Write)
                wb.Write(fs)
            End Using
            Return True
        End Function

        Friend Function Load(ByVal sheet As SheetView, ByVal fileName As String, ByVal sheetName As String) As Boolean
            Dim wb As IWorkbook
            Using fs As New IO.FileStream(fileName, IO.FileMode.Open, IO.FileAccess.Read)
                wb = WorkbookFactory.Create(fs)
            End Using
            Dim ws = wb.GetSheet(sheetName)
            If ws Is Nothing Then Return False
            Dim fmt As New DataFormatter()
            Dim rowCount = If(ws.PhysicalNumberOfRows = 0, 0, ws.LastRowNum + 1)
            Dim colCount = 0
            For r = 0 To rowCount - 1
                Dim xr = ws.GetRow(r)
                If xr IsNot Nothing Then colCount = Math.Max(colCount, CInt(xr.LastCellNum))
            Next
            ' The file replaces the sheet's rows and columns (labels, widths and cell types included).
            sheet.RowList.Clear()
            sheet.ColList.Clear()
            sheet.ColumnCount = colCount
            sheet.RowCount = rowCount
            For r = 0 To rowCount - 1
                Dim xr = ws.GetRow(r)
                If xr Is Nothing Then Continue For
                For c = 0 To colCount - 1
                    Dim xc = xr.GetCell(c)
                    If xc Is Nothing Then Continue For
                    Dim kind = If(xc.CellType = XCellType.Formula, xc.CachedFormulaResultType, xc.CellType)
                    Select Case kind
                        Case XCellType.String
                            sheet.Data(r, c, True).Value = xc.StringCellValue
                        Case XCellType.Boolean
                            sheet.Data(r, c, True).Value = xc.BooleanCellValue
                        Case XCellType.Numeric
                            ' Numbers come back as text (the formatted value, or a formula's
                            ' cached result as a plain string), not as the numeric values Spread's
                            ' import puts into the cell.
                            sheet.Data(r, c, True).Value = If(xc.CellType = XCellType.Formula, xc.NumericCellValue.ToString(), fmt.FormatCellValue(xc))
                    End Select
                Next
            Next
            sheet.SetActiveCell(0, 0)
            Return True
        End Function
    End Module
End Namespace
