' Stand-in for the FarPoint Spread sheet model (FarPoint.Win.Spread.SheetView and its cells, rows, columns,
' column header, print settings, sort keys and cell types), written from the way InterLock's code uses them.
' A sheet holds its own data; the FpSpread control (FpSpread.vb) shows it and is told of every change.
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

Namespace Global.FarPoint.Win.Spread.Model
    Public Enum SortIndicator
        None = 0
        Ascending = 1
        Descending = 2
    End Enum

    Public Enum IncludeHeaders
        None = 0
        ColumnHeadersCustomOnly = 1
    End Enum
End Namespace

Namespace Global.FarPoint.Win.Spread.CellType
    ''' <summary>
    ''' This interface is an empty marker in this stub. Spread's ICellType declares members for
    ''' editing and drawing cells, and none of the cell types here provide them.
    ''' </summary>
    Public Interface ICellType
    End Interface

    Public Enum EditorValue
        [String] = 0
        Index = 1
    End Enum

    Public Class ComboBoxCellType
        Implements ICellType
        Public Property Items As String() = New String() {}
        Public Property EditorValue As EditorValue = EditorValue.String
    End Class

    Public Class CheckBoxCellType
        Implements ICellType
    End Class

    ' A number cell: the user can type digits only.
    Public Class NumberCellType
        Implements ICellType
    End Class
End Namespace

Namespace Global.FarPoint.Win.Spread

    Public Enum CellHorizontalAlignment
        General = 0
        Left = 1
        Center = 2
        Right = 3
    End Enum

    ''' <summary>Appearance set of a sheet; only carried and given back.</summary>
    Public Class SheetSkin
    End Class

    Public Class SortInfo
        Public Sub New(ByVal index As Integer, ByVal ascending As Boolean)
            Me.Index = index
            Me.Ascending = ascending
        End Sub
        Public Property Index As Integer
        Public Property Ascending As Boolean
    End Class

    ''' <summary>
    ''' Holds only the Header and Left margins. Spread's PrintMargin also has Top, Bottom, Right and
    ''' Footer, and the printer stub uses fixed distances in their place.
    ''' </summary>
    Public Class PrintMargin
        Public Property Header As Integer
        Public Property Left As Integer
    End Class

    ''' <summary>
    ''' Carries only the settings the printer stub reads. Spread's PrintInfo has many more, Footer
    ''' among them, and no footer is ever printed here.
    ''' </summary>
    Public Class PrintInfo
        Public Property Header As String = ""
        Public Property ShowRowHeaders As Boolean = True
        Public Property ShowColumnHeaders As Boolean = True
        Public Property ZoomFactor As Single = 1.0F
        Public Property Margin As New PrintMargin
        Public Property ShowPrintDialog As Boolean
        Public Property Preview As Boolean
    End Class

    ' ---- storage ----
    Friend Class CellData
        Public Value As Object
        Public BackColor As Color = Color.Empty
        Public ForeColor As Color = Color.Empty
        Public Align As CellHorizontalAlignment
        Public CellType As ICellType
    End Class

    Friend Class RowData
        Public Cells As New List(Of CellData)
        Public Tag As Object
        Public ForeColor As Color = Color.Empty
    End Class

    Friend Class ColumnData
        Public Label As String = ""
        Public Width As Single = 60
        Public Visible As Boolean = True
        Public Locked As Boolean
        Public SortIndicator As SortIndicator
        Public CellType As ICellType
    End Class

    Public Class SheetView
        Friend RowList As New List(Of RowData)
        Friend ColList As New List(Of ColumnData)
        Private mActiveRow, mActiveCol, mFrozen As Integer
        ''' <summary>Raised on every change, so the control showing the sheet can redraw it.</summary>
        Friend Event Changed()

        Public Sub New()
            ColumnCount = 5
        End Sub

        Friend Sub Touch()
            RaiseEvent Changed()
        End Sub

        Public Property ActiveSkin As New SheetSkin
        Public Property PrintInfo As New PrintInfo

        Public Property RowCount As Integer
            Get
                Return RowList.Count
            End Get
            Set(ByVal value As Integer)
                value = Math.Max(0, value)
                If value < RowList.Count Then RowList.RemoveRange(value, RowList.Count - value)
                While RowList.Count < value
                    RowList.Add(New RowData)
                End While
                ClampActive()
                Touch()
            End Set
        End Property

        Public Property ColumnCount As Integer
            Get
                Return ColList.Count
            End Get
            Set(ByVal value As Integer)
                value = Math.Max(0, value)
                If value < ColList.Count Then
                    ColList.RemoveRange(value, ColList.Count - value)
                    For Each r In RowList
                        If r.Cells.Count > value Then r.Cells.RemoveRange(value, r.Cells.Count - value)
                    Next
                End If
                While ColList.Count < value
                    ColList.Add(New ColumnData)
                End While
                ClampActive()
                Touch()
            End Set
        End Property

        Public Property FrozenColumnCount As Integer
            Get
                Return mFrozen
            End Get
            Set(ByVal value As Integer)
                mFrozen = value
                Touch()
            End Set
        End Property

        Public ReadOnly Property ActiveRowIndex As Integer
            Get
                Return mActiveRow
            End Get
        End Property

        Public ReadOnly Property ActiveColumnIndex As Integer
            Get
                Return mActiveCol
            End Get
        End Property

        Public Sub SetActiveCell(ByVal row As Integer, ByVal column As Integer)
            mActiveRow = row
            mActiveCol = column
            ClampActive()
            Touch()
        End Sub

        ''' <summary>Moves the active cell as a user does; no event (the control raises LeaveCell).</summary>
        Friend Sub MoveActive(ByVal row As Integer, ByVal column As Integer)
            mActiveRow = row
            mActiveCol = column
        End Sub

        Private Sub ClampActive()
            mActiveRow = Math.Max(0, Math.Min(mActiveRow, RowList.Count - 1))
            mActiveCol = Math.Max(0, Math.Min(mActiveCol, ColList.Count - 1))
        End Sub

        Public ReadOnly Property Cells As Cells
            Get
                Return New Cells(Me, False)
            End Get
        End Property

        Public ReadOnly Property Rows As Rows
            Get
                Return New Rows(Me)
            End Get
        End Property

        Public ReadOnly Property Columns As Columns
            Get
                Return New Columns(Me)
            End Get
        End Property

        Public ReadOnly Property ColumnHeader As ColumnHeader
            Get
                Return New ColumnHeader(Me)
            End Get
        End Property

        Public Function GetCellType(ByVal row As Integer, ByVal column As Integer) As ICellType
            Return EffectiveType(row, column)
        End Function

        ''' <summary>The cell's own type, else its column's; Nothing for a plain text cell.</summary>
        Friend Function EffectiveType(ByVal row As Integer, ByVal column As Integer) As ICellType
            If column < 0 OrElse column >= ColList.Count Then Return Nothing
            Dim d = Data(row, column, False)
            If d IsNot Nothing AndAlso d.CellType IsNot Nothing Then Return d.CellType
            Return ColList(column).CellType
        End Function

        ''' <summary>The stored cell, or Nothing outside the sheet (made on demand when create is set).</summary>
        Friend Function Data(ByVal row As Integer, ByVal column As Integer, ByVal create As Boolean) As CellData
            If row < 0 OrElse row >= RowList.Count OrElse column < 0 OrElse column >= ColList.Count Then Return Nothing
            Dim cl = RowList(row).Cells
            If column >= cl.Count Then
                If Not create Then Return Nothing
                While cl.Count <= column
                    cl.Add(New CellData)
                End While
            End If
            Return cl(column)
        End Function

        Friend Function GetText(ByVal row As Integer, ByVal column As Integer) As String
            Dim d = Data(row, column, False)
            If d Is Nothing OrElse d.Value Is Nothing Then Return ""
            Dim cbo = TryCast(EffectiveType(row, column), ComboBoxCellType)
            If cbo IsNot Nothing AndAlso Not TypeOf d.Value Is String Then
                Dim i = CInt(d.Value)
                If cbo.Items IsNot Nothing AndAlso i >= 0 AndAlso i < cbo.Items.Length Then Return cbo.Items(i)
                Return ""
            End If
            Return CStr(d.Value)
        End Function

        Friend Sub SetText(ByVal row As Integer, ByVal column As Integer, ByVal text As String)
            Dim d = Data(row, column, True)
            If d Is Nothing Then Exit Sub
            Dim t = EffectiveType(row, column)
            If TypeOf t Is ComboBoxCellType AndAlso CType(t, ComboBoxCellType).Items IsNot Nothing AndAlso
               Array.IndexOf(CType(t, ComboBoxCellType).Items, text) >= 0 Then
                d.Value = Array.IndexOf(CType(t, ComboBoxCellType).Items, text)
            ElseIf TypeOf t Is CheckBoxCellType Then
                d.Value = (text = "1" OrElse String.Equals(text, "True", StringComparison.OrdinalIgnoreCase))
            Else
                d.Value = text
            End If
        End Sub

        ' ---- sorting ----
        Public Sub SortRows(ByVal column As Integer, ByVal ascending As Boolean, ByVal showIndicator As Boolean)
            SortRows(0, RowList.Count, New SortInfo() {New SortInfo(column, ascending)})
            If showIndicator Then
                For c = 0 To ColList.Count - 1
                    ColList(c).SortIndicator = If(c <> column, SortIndicator.None, If(ascending, SortIndicator.Ascending, SortIndicator.Descending))
                Next
                Touch()
            End If
        End Sub

        Public Sub SortRows(ByVal row As Integer, ByVal count As Integer, ByVal keys As SortInfo())
            row = Math.Max(0, row)
            count = Math.Min(count, RowList.Count - row)
            If count < 2 OrElse keys Is Nothing Then Exit Sub
            Dim keyed = RowList.GetRange(row, count).Select(Function(r, i) New With {.R = r, .I = i + row}).ToList()
            keyed.Sort(Function(a, b)
                           For Each s In keys
                               Dim k = CompareCells(a.I, b.I, s.Index)
                               If k <> 0 Then Return If(s.Ascending, k, -k)
                           Next
                           Return a.I.CompareTo(b.I)   ' stable
                       End Function)
            For i = 0 To count - 1
                RowList(row + i) = keyed(i).R
            Next
            Touch()
        End Sub

        ''' <summary>Booleans and combo indexes by value, numbers by number, other text ordinally; blanks first.</summary>
        Private Function CompareCells(ByVal r1 As Integer, ByVal r2 As Integer, ByVal column As Integer) As Integer
            Dim a = Data(r1, column, False), b = Data(r2, column, False)
            Dim va = If(a Is Nothing, Nothing, a.Value), vb = If(b Is Nothing, Nothing, b.Value)
            If va Is Nothing OrElse vb Is Nothing Then Return If(va Is Nothing, 0, 1) - If(vb Is Nothing, 0, 1)
            If TypeOf va Is Boolean AndAlso TypeOf vb Is Boolean Then Return CBool(va).CompareTo(CBool(vb))
            Dim ta = GetText(r1, column), tb = GetText(r2, column)
            If ta = "" OrElse tb = "" Then Return If(ta = "", 0, 1) - If(tb = "", 0, 1)
            Dim da, db As Double
            If Not TypeOf va Is String AndAlso Not TypeOf vb Is String AndAlso IsNumeric(va) AndAlso IsNumeric(vb) Then
                Return CDbl(va).CompareTo(CDbl(vb))
            End If
            If Double.TryParse(ta, da) AndAlso Double.TryParse(tb, db) Then Return da.CompareTo(db)
            Return String.CompareOrdinal(ta, tb)
        End Function

        ' ---- files ----
        ''' <summary>Loads a sheet of an Excel workbook in place of this sheet's rows and columns.</summary>
        Public Function OpenExcel(ByVal fileName As String, ByVal sheetName As String) As Boolean
            Return ExcelIO.Load(Me, fileName, sheetName)
        End Function

        ''' <summary>Writes rowCount rows and columnCount columns from (row, column) as delimited text.</summary>
        Public Function SaveTextFileRange(ByVal row As Integer, ByVal column As Integer, ByVal rowCount As Integer,
                                          ByVal columnCount As Integer, ByVal fileName As String, ByVal unformatted As Boolean,
                                          ByVal headers As IncludeHeaders, ByVal rowDelimiter As String,
                                          ByVal columnDelimiter As String, ByVal cellDelimiter As String) As Boolean
            ' The unformatted flag is ignored in this stub. Each cell is written as GetText gives
            ' it, so a combo cell storing an index writes its item text either way. In Spread,
            ' this flag chooses between formatted and unformatted data.
            Dim sb As New System.Text.StringBuilder
            Dim cols = Enumerable.Range(column, Math.Max(0, columnCount)).ToList()
            If headers = IncludeHeaders.ColumnHeadersCustomOnly Then
                sb.Append(String.Join(columnDelimiter, cols.Select(Function(c) cellDelimiter & If(c < ColList.Count, ColList(c).Label, "") & cellDelimiter)))
                sb.Append(rowDelimiter)
            End If
            For r = row To row + rowCount - 1
                Dim rr = r
                sb.Append(String.Join(columnDelimiter, cols.Select(Function(c) cellDelimiter & GetText(rr, c) & cellDelimiter)))
                sb.Append(rowDelimiter)
            Next
            ' A Japanese Windows program writes its text files in the system code page (Shift_JIS).
            IO.File.WriteAllText(fileName, sb.ToString(), System.Text.Encoding.GetEncoding("Shift_JIS"))
            Return True
        End Function
    End Class

    ''' <summary>Indexer over cells: Cells(r, c) or the range Cells(r1, c1, r2, c2); header cells when made by ColumnHeader.</summary>
    Public Class Cells
        Private ReadOnly mSheet As SheetView, mHeader As Boolean
        Friend Sub New(ByVal sheet As SheetView, ByVal header As Boolean)
            mSheet = sheet
            mHeader = header
        End Sub
        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal column As Integer) As Cell
            Get
                Return New Cell(mSheet, mHeader, row, column, row, column)
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal column As Integer, ByVal row2 As Integer, ByVal column2 As Integer) As Cell
            Get
                Return New Cell(mSheet, mHeader, row, column, row2, column2)
            End Get
        End Property
    End Class

    ''' <summary>A cell or a range of cells: reads give the first cell, writes go to every cell of the range.</summary>
    Public Class Cell
        Private ReadOnly mSheet As SheetView, mHeader As Boolean
        Private ReadOnly mR1, mC1, mR2, mC2 As Integer
        Friend Sub New(ByVal sheet As SheetView, ByVal header As Boolean, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer)
            mSheet = sheet : mHeader = header
            mR1 = r1 : mC1 = c1 : mR2 = r2 : mC2 = c2
        End Sub

        Private Sub ForEach(ByVal act As Action(Of CellData, Integer, Integer))
            For r = Math.Max(0, mR1) To Math.Min(mR2, mSheet.RowCount - 1)
                For c = Math.Max(0, mC1) To Math.Min(mC2, mSheet.ColumnCount - 1)
                    act(mSheet.Data(r, c, True), r, c)
                Next
            Next
            mSheet.Touch()
        End Sub

        Private ReadOnly Property First As CellData
            Get
                Return mSheet.Data(mR1, mC1, False)
            End Get
        End Property

        Public Property Text As String
            Get
                If mHeader Then Return If(mC1 >= 0 AndAlso mC1 < mSheet.ColumnCount, mSheet.ColList(mC1).Label, "")
                Return mSheet.GetText(mR1, mC1)
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = ""
                If mHeader Then
                    For c = Math.Max(0, mC1) To Math.Min(mC2, mSheet.ColumnCount - 1)
                        mSheet.ColList(c).Label = value
                    Next
                    mSheet.Touch()
                Else
                    ForEach(Sub(d, r, c) mSheet.SetText(r, c, value))
                End If
            End Set
        End Property

        Public Property Value As Object
            Get
                Dim d = First
                Return If(d Is Nothing, Nothing, d.Value)
            End Get
            Set(ByVal value As Object)
                ForEach(Sub(d, r, c) d.Value = value)
            End Set
        End Property

        Public Property BackColor As Color
            Get
                Dim d = First
                Return If(d Is Nothing, Color.Empty, d.BackColor)
            End Get
            Set(ByVal value As Color)
                ForEach(Sub(d, r, c) d.BackColor = value)
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Dim d = First
                Return If(d Is Nothing, Color.Empty, d.ForeColor)
            End Get
            Set(ByVal value As Color)
                ForEach(Sub(d, r, c) d.ForeColor = value)
            End Set
        End Property

        Public Property HorizontalAlignment As CellHorizontalAlignment
            Get
                Dim d = First
                Return If(d Is Nothing, CellHorizontalAlignment.General, d.Align)
            End Get
            Set(ByVal value As CellHorizontalAlignment)
                ForEach(Sub(d, r, c) d.Align = value)
            End Set
        End Property

        Public Property CellType As ICellType
            Get
                Return mSheet.EffectiveType(mR1, mC1)
            End Get
            Set(ByVal value As ICellType)
                ForEach(Sub(d, r, c) d.CellType = value)
            End Set
        End Property

        Public ReadOnly Property Column As Column
            Get
                Return New Column(mSheet, mC1, mC2)
            End Get
        End Property
    End Class

    Public Class Rows
        Private ReadOnly mSheet As SheetView
        Friend Sub New(ByVal sheet As SheetView)
            mSheet = sheet
        End Sub
        Default Public ReadOnly Property Item(ByVal index As Integer) As Row
            Get
                Return New Row(mSheet, index)
            End Get
        End Property
    End Class

    Public Class Row
        Private ReadOnly mSheet As SheetView, mIndex As Integer
        Friend Sub New(ByVal sheet As SheetView, ByVal index As Integer)
            mSheet = sheet
            mIndex = index
        End Sub
        Private ReadOnly Property Data As RowData
            Get
                If mIndex < 0 OrElse mIndex >= mSheet.RowCount Then Return New RowData
                Return mSheet.RowList(mIndex)
            End Get
        End Property
        Public Property Tag As Object
            Get
                Return Data.Tag
            End Get
            Set(ByVal value As Object)
                Data.Tag = value
            End Set
        End Property
        Public Property ForeColor As Color
            Get
                Return Data.ForeColor
            End Get
            Set(ByVal value As Color)
                Data.ForeColor = value
                mSheet.Touch()
            End Set
        End Property
        Public Sub Remove()
            If mIndex < 0 OrElse mIndex >= mSheet.RowCount Then Exit Sub
            mSheet.RowList.RemoveAt(mIndex)
            mSheet.SetActiveCell(mSheet.ActiveRowIndex, mSheet.ActiveColumnIndex)
        End Sub
    End Class

    Public Class Columns
        Private ReadOnly mSheet As SheetView
        Friend Sub New(ByVal sheet As SheetView)
            mSheet = sheet
        End Sub
        Default Public ReadOnly Property Item(ByVal index As Integer) As Column
            Get
                Return New Column(mSheet, index, index)
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal index As Integer, ByVal index2 As Integer) As Column
            Get
                Return New Column(mSheet, index, index2)
            End Get
        End Property
    End Class

    ''' <summary>A column or a range of columns: reads give the first, writes go to all.</summary>
    Public Class Column
        Private ReadOnly mSheet As SheetView, mC1, mC2 As Integer
        Friend Sub New(ByVal sheet As SheetView, ByVal c1 As Integer, ByVal c2 As Integer)
            mSheet = sheet
            mC1 = c1
            mC2 = c2
        End Sub
        Private ReadOnly Property First As ColumnData
            Get
                Return If(mC1 >= 0 AndAlso mC1 < mSheet.ColumnCount, mSheet.ColList(mC1), New ColumnData)
            End Get
        End Property
        Private Sub ForEach(ByVal act As Action(Of ColumnData))
            For c = Math.Max(0, mC1) To Math.Min(mC2, mSheet.ColumnCount - 1)
                act(mSheet.ColList(c))
            Next
            mSheet.Touch()
        End Sub
        Public Property Visible As Boolean
            Get
                Return First.Visible
            End Get
            Set(ByVal value As Boolean)
                ForEach(Sub(d) d.Visible = value)
            End Set
        End Property
        Public Property Width As Single
            Get
                Return First.Width
            End Get
            Set(ByVal value As Single)
                ForEach(Sub(d) d.Width = value)
            End Set
        End Property
        Public Property Locked As Boolean
            Get
                Return First.Locked
            End Get
            Set(ByVal value As Boolean)
                ForEach(Sub(d) d.Locked = value)
            End Set
        End Property
        Public Property SortIndicator As SortIndicator
            Get
                Return First.SortIndicator
            End Get
            Set(ByVal value As SortIndicator)
                ForEach(Sub(d) d.SortIndicator = value)
            End Set
        End Property
        Public Property CellType As ICellType
            Get
                Return First.CellType
            End Get
            Set(ByVal value As ICellType)
                ForEach(Sub(d) d.CellType = value)
            End Set
        End Property
        Public Sub Remove()
            For c = Math.Min(mC2, mSheet.ColumnCount - 1) To Math.Max(0, mC1) Step -1
                mSheet.ColList.RemoveAt(c)
                For Each r In mSheet.RowList
                    If c < r.Cells.Count Then r.Cells.RemoveAt(c)
                Next
            Next
            mSheet.SetActiveCell(mSheet.ActiveRowIndex, mSheet.ActiveColumnIndex)
        End Sub
    End Class

    Public Class ColumnHeader
        Private ReadOnly mSheet As SheetView
        Friend Sub New(ByVal sheet As SheetView)
            mSheet = sheet
        End Sub
        Public ReadOnly Property Cells As Cells
            Get
                Return New Cells(mSheet, True)
            End Get
        End Property
        Public ReadOnly Property Columns As Columns
            Get
                Return New Columns(mSheet)
            End Get
        End Property
    End Class
End Namespace
