' Stand-in for FarPoint Spread printing (FpSpread.PrintSheet with the sheet's PrintInfo). Prints the shown columns of
' the sheet through System.Drawing.Printing on the default printer: a header line with the Spread codes
' (/l /c /r sections, /fb1 /fb0 bold, /p page, /pc page count), the column labels, then the rows, page after page.
' ShowPrintDialog asks with a PrintDialog first; Preview shows a PrintPreviewDialog, from which the user prints.
Imports System.Drawing.Printing

Namespace Global.FarPoint.Win.Spread
    Friend Class SheetPrinter
        Private ReadOnly mSheet As SheetView, mInfo As PrintInfo
        Private mRow, mPage, mPageCount As Integer

        Private Sub New(ByVal sheet As SheetView)
            mSheet = sheet
            mInfo = If(sheet.PrintInfo, New PrintInfo)
        End Sub

        Friend Shared Sub Print(ByVal sheet As SheetView)
            Dim p As New SheetPrinter(sheet)
            Using doc As New PrintDocument()
                AddHandler doc.BeginPrint, Sub(s, e)
                                               p.mRow = 0
                                               p.mPage = 0
                                           End Sub
                AddHandler doc.PrintPage, AddressOf p.PrintPage
                If p.mInfo.ShowPrintDialog Then
                    Using dlg As New PrintDialog With {.PrinterSettings = doc.PrinterSettings, .UseEXDialog = True}
                        If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
                    End Using
                End If
                If p.mInfo.Preview Then
                    Using pv As New PrintPreviewDialog With {.Document = doc, .Width = 800, .Height = 600}
                        ' Mono's preview leaves its print button (the toolbar's first) without an action and the
                        ' document on its preview controller: the button prints here.
                        Dim bar = pv.Controls.OfType(Of ToolBar)().FirstOrDefault()
                        If bar IsNot Nothing Then AddHandler bar.ButtonClick, Sub(s, e)
                                                                               If e.Button IsNot bar.Buttons(0) Then Exit Sub
                                                                               doc.PrintController = New StandardPrintController()
                                                                               doc.Print()
                                                                           End Sub
                        pv.PrintPreviewControl.Zoom = 1.0   ' full size: Mono's fitted page is too small to read
                        pv.ShowDialog()
                    End Using
                Else
                    doc.Print()
                End If
            End Using
        End Sub

        Private ReadOnly Property Zoom As Single
            Get
                Return If(mInfo.ZoomFactor > 0, mInfo.ZoomFactor, 1.0F)
            End Get
        End Property

        Private Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
            Dim g = e.Graphics
            ' Work in hundredths of an inch: a printed page through a point page unit (Mono's printing clips text drawn
            ' in Display units at the page width taken as points), a preview's bitmap through pixels (its text
            ' drawn in points lands at the wrong place).
            Dim preview = CType(sender, PrintDocument).PrintController.IsPreview
            g.PageUnit = If(preview, GraphicsUnit.Pixel, GraphicsUnit.Point)
            g.ScaleTransform(If(preview, g.DpiX / 100, 0.72F), If(preview, g.DpiY / 100, 0.72F))
            Dim bounds = e.PageBounds
            ' The right and bottom edges sit at fixed distances from the page edge (40 and 50
            ' hundredths of an inch), and only the Header and Left margins are read. Spread's
            ' PrintMargin also has Top, Bottom, Right and Footer margins, which the stub's
            ' PrintMargin does not carry.
            Dim left = CSng(mInfo.Margin.Left), right = bounds.Width - 40.0F
            Using font As New Font(SystemFonts.DefaultFont.FontFamily, 9.0F * Zoom),
                  hfont As New Font(SystemFonts.DefaultFont.FontFamily, 10.0F),
                  bfont As New Font(SystemFonts.DefaultFont.FontFamily, 10.0F, FontStyle.Bold),
                  fmt As New StringFormat(StringFormatFlags.NoWrap) With {.Trimming = StringTrimming.Character, .LineAlignment = StringAlignment.Center}
                Dim rowH = font.GetHeight(g) * 1.5F
                Dim headerY = CSng(mInfo.Margin.Header)
                Dim top = headerY + hfont.GetHeight(g) * 2
                Dim bottom = bounds.Height - 50.0F
                Dim perPage = Math.Max(1, CInt(Math.Floor((bottom - top - If(mInfo.ShowColumnHeaders, rowH, 0)) / rowH)))
                mPageCount = Math.Max(1, CInt(Math.Ceiling(mSheet.RowCount / perPage)))
                mPage += 1
                DrawHeader(g, hfont, bfont, headerY, left, right)

                ' columns: row numbers when asked, then the shown columns (pixels at 96 dpi -> 1/100 inch)
                Dim cols As New List(Of Integer), widths As New List(Of Single)
                If mInfo.ShowRowHeaders Then cols.Add(-1) : widths.Add(40 * Zoom)
                For c = 0 To mSheet.ColumnCount - 1
                    If mSheet.ColList(c).Visible Then cols.Add(c) : widths.Add(mSheet.ColList(c).Width * 100 / 96 * Zoom)
                Next
                Dim y = top
                If mInfo.ShowColumnHeaders Then
                    DrawLine(g, font, fmt, left, y, rowH, cols, widths, Function(c) If(c < 0, "", mSheet.ColList(c).Label), Nothing, True)
                    y += rowH
                End If
                Dim n = 0
                While mRow < mSheet.RowCount AndAlso n < perPage
                    Dim r = mRow
                    DrawLine(g, font, fmt, left, y, rowH, cols, widths, Function(c) CellText(r, c),
                             Function(c) If(c < 0, Nothing, mSheet.Data(r, c, False)), False)
                    y += rowH
                    mRow += 1
                    n += 1
                End While
            End Using
            e.HasMorePages = mRow < mSheet.RowCount
        End Sub

        ''' <summary>Row number, check mark, or the cell's text.</summary>
        Private Function CellText(ByVal r As Integer, ByVal c As Integer) As String
            If c < 0 Then Return (r + 1).ToString()
            If TypeOf mSheet.EffectiveType(r, c) Is CellType.CheckBoxCellType Then
                Dim d = mSheet.Data(r, c, False)
                Return If(d IsNot Nothing AndAlso TypeOf d.Value Is Boolean AndAlso CBool(d.Value), "✓", "")
            End If
            Return mSheet.GetText(r, c)
        End Function

        Private Sub DrawLine(ByVal g As Graphics, ByVal font As Font, ByVal fmt As StringFormat, ByVal x As Single, ByVal y As Single, ByVal h As Single,
                             ByVal cols As List(Of Integer), ByVal widths As List(Of Single), ByVal text As Func(Of Integer, String),
                             ByVal data As Func(Of Integer, CellData), ByVal header As Boolean)
            For i = 0 To cols.Count - 1
                Dim rc As New RectangleF(x, y, widths(i), h)
                Dim d = If(data Is Nothing, Nothing, data(cols(i)))
                If header OrElse cols(i) < 0 Then
                    g.FillRectangle(Brushes.Gainsboro, rc)
                ElseIf d IsNot Nothing AndAlso Not d.BackColor.IsEmpty AndAlso d.BackColor.ToArgb() <> SystemColors.Window.ToArgb() Then
                    Using b As New SolidBrush(d.BackColor)
                        g.FillRectangle(b, rc)
                    End Using
                End If
                g.DrawRectangle(Pens.Gray, rc.X, rc.Y, rc.Width, rc.Height)
                fmt.Alignment = If(header OrElse cols(i) < 0, StringAlignment.Center,
                                If(d IsNot Nothing AndAlso d.Align = CellHorizontalAlignment.Right, StringAlignment.Far,
                                If(d IsNot Nothing AndAlso d.Align = CellHorizontalAlignment.Center, StringAlignment.Center, StringAlignment.Near)))
                Using b As New SolidBrush(If(d IsNot Nothing AndAlso Not d.ForeColor.IsEmpty, d.ForeColor, Color.Black))
                    g.DrawString(text(cols(i)), font, b, RectangleF.Inflate(rc, -2, 0), fmt)
                End Using
                x += widths(i)
            Next
        End Sub

        ''' <summary>Splits the header into left, centre and right runs of (text, bold) and draws them.</summary>
        Private Sub DrawHeader(ByVal g As Graphics, ByVal font As Font, ByVal bold As Font, ByVal y As Single, ByVal left As Single, ByVal right As Single)
            Dim parts(2) As List(Of KeyValuePair(Of String, Boolean))
            For i = 0 To 2
                parts(i) = New List(Of KeyValuePair(Of String, Boolean))
            Next
            Dim section = 0, isBold = False, s = If(mInfo.Header, ""), sb As New System.Text.StringBuilder
            Dim flush = Sub()
                            If sb.Length > 0 Then parts(section).Add(New KeyValuePair(Of String, Boolean)(sb.ToString(), isBold))
                            sb.Clear()
                        End Sub
            Dim pos = 0
            While pos < s.Length
                Dim rest = s.Substring(pos)
                If rest.StartsWith("/fb1") OrElse rest.StartsWith("/fb0") Then
                    flush() : isBold = rest(3) = "1"c : pos += 4
                ElseIf rest.StartsWith("/pc") Then
                    sb.Append(mPageCount) : pos += 3
                ElseIf rest.StartsWith("/p") Then
                    sb.Append(mPage) : pos += 2
                ElseIf rest.StartsWith("/l") OrElse rest.StartsWith("/c") OrElse rest.StartsWith("/r") Then
                    flush() : section = "lcr".IndexOf(rest(1)) : pos += 2
                Else
                    sb.Append(s(pos)) : pos += 1
                End If
            End While
            flush()
            Dim fmt = StringFormat.GenericTypographic
            For sec = 0 To 2
                Dim widths = parts(sec).Select(Function(p) g.MeasureString(p.Key, If(p.Value, bold, font), PointF.Empty, fmt).Width).ToList()
                Dim x = If(sec = 0, left, If(sec = 1, (left + right - widths.Sum()) / 2, right - widths.Sum()))
                For k = 0 To parts(sec).Count - 1
                    g.DrawString(parts(sec)(k).Key, If(parts(sec)(k).Value, bold, font), Brushes.Black, x, y, fmt)
                    x += widths(k)
                Next
            Next
        End Sub
    End Class
End Namespace
