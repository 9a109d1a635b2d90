' Stand-in for the FarPoint Spread grid control (FarPoint.Win.Spread.FpSpread) and its event arguments.
' The control shows its ActiveSheet (SheetView.vb) in a framework DataGridView, turns what a user does there into
' the Spread events InterLock handles (LeaveCell, CellClick, CellDoubleClick, Change, ComboSelChange,
' SubEditorOpening) and writes the user's edits back into the sheet. It never sorts by itself.
Imports FarPoint.Win.Spread.CellType

Namespace Global.FarPoint.Win.Spread
    Public Class CellClickEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' Unlike Spread's CellClickEventArgs, these carry no mouse button or position, and
        ''' CellClick is raised for any button, so a handler here cannot tell a right click from a
        ''' left one.
        ''' </summary>
        Public Sub New(ByVal row As Integer, ByVal column As Integer, ByVal columnHeader As Boolean, ByVal rowHeader As Boolean)
            Me.Row = row : Me.Column = column : Me.ColumnHeader = columnHeader : Me.RowHeader = rowHeader
        End Sub
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public ReadOnly Property ColumnHeader As Boolean
        Public ReadOnly Property RowHeader As Boolean
    End Class

    Public Class LeaveCellEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' There is no Cancel here, and the active cell moves after LeaveCell whatever the handler
        ''' does, whereas setting Cancel on Spread's LeaveCellEventArgs keeps the active cell where
        ''' it was.
        ''' </summary>
        Public Sub New(ByVal row As Integer, ByVal column As Integer, ByVal newRow As Integer, ByVal newColumn As Integer)
            Me.Row = row : Me.Column = column : Me.NewRow = newRow : Me.NewColumn = newColumn
        End Sub
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public ReadOnly Property NewRow As Integer
        Public ReadOnly Property NewColumn As Integer
    End Class

    Public Class ChangeEventArgs
        Inherits EventArgs
        Public Sub New(ByVal row As Integer, ByVal column As Integer)
            Me.Row = row : Me.Column = column
        End Sub
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
    End Class

    Public Class EditorNotifyEventArgs
        Inherits EventArgs
        Public Sub New(ByVal row As Integer, ByVal column As Integer)
            Me.Row = row : Me.Column = column
        End Sub
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
    End Class

    Public Class SubEditorOpeningEventArgs
        Inherits EventArgs
        Public Sub New(ByVal row As Integer, ByVal column As Integer)
            Me.Row = row : Me.Column = column
        End Sub
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public Property Cancel As Boolean
    End Class

    Public Class FpSpread
        Inherits Control

        Private WithEvents mGrid As New DataGridView
        Private WithEvents mSheet As SheetView
        Private mSyncing, mPending As Boolean

        Public Event LeaveCell As EventHandler(Of LeaveCellEventArgs)
        Public Event CellClick As EventHandler(Of CellClickEventArgs)
        Public Event CellDoubleClick As EventHandler(Of CellClickEventArgs)
        Public Event Change As EventHandler(Of ChangeEventArgs)
        Public Event ComboSelChange As EventHandler(Of EditorNotifyEventArgs)
        Public Event SubEditorOpening As EventHandler(Of SubEditorOpeningEventArgs)

        Public Sub New()
            With mGrid
                .Dock = DockStyle.Fill
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .AllowUserToOrderColumns = False
                .MultiSelect = False
                .SelectionMode = DataGridViewSelectionMode.CellSelect
                .RowHeadersWidth = 44
                .BackgroundColor = SystemColors.Window
            End With
            Controls.Add(mGrid)
            Size = New Size(300, 150)
            ActiveSheet = New SheetView
        End Sub

        Public Property ActiveSheet As SheetView
            Get
                Return mSheet
            End Get
            Set(ByVal value As SheetView)
                mSheet = value
                ScheduleSync()
            End Set
        End Property

        Public Function SaveExcel(ByVal fileName As String) As Boolean
            Return ExcelIO.Save(mSheet, fileName, FarPoint.Excel.ExcelSaveFlags.NoFlagsSet)
        End Function

        Public Function SaveExcel(ByVal fileName As String, ByVal flags As FarPoint.Excel.ExcelSaveFlags) As Boolean
            Return ExcelIO.Save(mSheet, fileName, flags)
        End Function

        ''' <summary>Prints the sheet with its PrintInfo (Print.vb).</summary>
        Public Sub PrintSheet(ByVal sheet As SheetView)
            SheetPrinter.Print(If(sheet, mSheet))
        End Sub

        ' ---- showing the sheet ----
        Private Sub mSheet_Changed() Handles mSheet.Changed
            ScheduleSync()
        End Sub

        Private Sub ScheduleSync()
            If mPending Then Exit Sub
            mPending = True
            If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf SyncGrid))
        End Sub

        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            If mPending Then SyncGrid()
        End Sub

        ''' <summary>Brings the grid in line with the sheet: columns, rows, cell kinds, values, colours.</summary>
        Private Sub SyncGrid()
            mPending = False
            If mSyncing OrElse mSheet Is Nothing Then Exit Sub
            Dim sh = mSheet
            Dim rows = If(sh.ColumnCount = 0, 0, sh.RowCount)
            If mGrid.IsCurrentCellInEditMode AndAlso (mGrid.RowCount <> rows OrElse mGrid.ColumnCount <> sh.ColumnCount) Then mGrid.EndEdit()
            mSyncing = True
            Try
                If sh.ColumnCount = 0 Then mGrid.RowCount = 0
                While mGrid.ColumnCount > sh.ColumnCount
                    mGrid.Columns.RemoveAt(mGrid.ColumnCount - 1)
                End While
                While mGrid.ColumnCount < sh.ColumnCount
                    mGrid.Columns.Add(New DataGridViewTextBoxColumn With {.SortMode = DataGridViewColumnSortMode.NotSortable})
                End While
                For c = 0 To sh.ColumnCount - 1
                    Dim cd = sh.ColList(c), gcol = mGrid.Columns(c)
                    Dim mark = If(cd.SortIndicator = Model.SortIndicator.Ascending, " ▲", If(cd.SortIndicator = Model.SortIndicator.Descending, " ▼", ""))
                    gcol.HeaderText = cd.Label & mark
                    gcol.Width = Math.Max(gcol.MinimumWidth, CInt(cd.Width))
                    gcol.Visible = cd.Visible
                    gcol.Frozen = c < sh.FrozenColumnCount
                Next
                If mGrid.RowCount <> rows Then mGrid.RowCount = rows
                Dim editing = If(mGrid.IsCurrentCellInEditMode, mGrid.CurrentCell, Nothing)
                For r = 0 To rows - 1
                    Dim gr = mGrid.Rows(r), rd = sh.RowList(r)
                    For c = 0 To sh.ColumnCount - 1
                        Dim gc = gr.Cells(c)
                        If gc Is editing Then Continue For
                        Dim t = sh.EffectiveType(r, c), cbo = TryCast(t, ComboBoxCellType)
                        Dim want = If(cbo IsNot Nothing, GetType(DataGridViewComboBoxCell),
                                      If(TypeOf t Is CheckBoxCellType, GetType(DataGridViewCheckBoxCell), GetType(DataGridViewTextBoxCell)))
                        If gc.GetType() IsNot want Then
                            gc = CType(Activator.CreateInstance(want), DataGridViewCell)
                            gr.Cells(c) = gc
                        End If
                        If cbo IsNot Nothing AndAlso gc.Tag IsNot cbo.Items Then
                            Dim cc = CType(gc, DataGridViewComboBoxCell)
                            cc.Items.Clear()
                            If cbo.Items IsNot Nothing Then cc.Items.AddRange(cbo.Items)
                            cc.Tag = cbo.Items
                        End If
                        Dim d = sh.Data(r, c, False)
                        Dim v As Object
                        If want Is GetType(DataGridViewCheckBoxCell) Then
                            v = d IsNot Nothing AndAlso TypeOf d.Value Is Boolean AndAlso CBool(d.Value)
                        Else
                            v = sh.GetText(r, c)
                            If cbo IsNot Nothing AndAlso CStr(v) = "" Then v = Nothing
                        End If
                        If Not Object.Equals(gc.Value, v) Then gc.Value = v
                        Dim back = If(d IsNot Nothing AndAlso Not d.BackColor.IsEmpty, d.BackColor, mGrid.DefaultCellStyle.BackColor)
                        Dim fore = If(d IsNot Nothing AndAlso Not d.ForeColor.IsEmpty, d.ForeColor,
                                      If(rd.ForeColor.IsEmpty, mGrid.DefaultCellStyle.ForeColor, rd.ForeColor))
                        Dim align = If(d Is Nothing, CellHorizontalAlignment.General, d.Align)
                        Dim st = gc.Style
                        If st.BackColor <> back Then st.BackColor = back : st.SelectionBackColor = back
                        If st.ForeColor <> fore Then st.ForeColor = fore : st.SelectionForeColor = fore
                        st.Alignment = If(align = CellHorizontalAlignment.Right, DataGridViewContentAlignment.MiddleRight,
                                       If(align = CellHorizontalAlignment.Center OrElse want Is GetType(DataGridViewCheckBoxCell),
                                          DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleLeft))
                        gc.ReadOnly = sh.ColList(c).Locked OrElse want Is GetType(DataGridViewCheckBoxCell)
                    Next
                Next
                ' the active cell, on a shown column
                If rows > 0 Then
                    Dim col = sh.ActiveColumnIndex
                    If Not mGrid.Columns(col).Visible Then
                        col = Enumerable.Range(0, sh.ColumnCount).Where(Function(i) mGrid.Columns(i).Visible).DefaultIfEmpty(-1).First()
                    End If
                    Dim cur = mGrid.CurrentCell
                    If col >= 0 AndAlso (cur Is Nothing OrElse cur.RowIndex <> sh.ActiveRowIndex OrElse cur.ColumnIndex <> col) Then
                        Try
                            mGrid.CurrentCell = mGrid(col, sh.ActiveRowIndex)
                        Catch ex As InvalidOperationException
                        End Try
                    End If
                End If
            Finally
                mSyncing = False
            End Try
        End Sub

        Private Sub mGrid_RowPostPaint(ByVal sender As Object, ByVal e As DataGridViewRowPostPaintEventArgs) Handles mGrid.RowPostPaint
            TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString(), mGrid.Font,
                                  New Rectangle(e.RowBounds.Left, e.RowBounds.Top, mGrid.RowHeadersWidth - 4, e.RowBounds.Height),
                                  mGrid.RowHeadersDefaultCellStyle.ForeColor, TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
        End Sub

        ' ---- what the user does ----
        Private Sub mGrid_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mGrid.CurrentCellChanged
            Dim cur = mGrid.CurrentCell
            If mSyncing OrElse cur Is Nothing Then Exit Sub
            Dim oldRow = mSheet.ActiveRowIndex, oldCol = mSheet.ActiveColumnIndex
            If cur.RowIndex = oldRow AndAlso cur.ColumnIndex = oldCol Then Exit Sub
            RaiseEvent LeaveCell(Me, New LeaveCellEventArgs(oldRow, oldCol, cur.RowIndex, cur.ColumnIndex))
            mSheet.MoveActive(cur.RowIndex, cur.ColumnIndex)
        End Sub

        ''' <summary>Clicks anywhere in the grid, headers and the corner included, become CellClick.</summary>
        Private Sub mGrid_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles mGrid.MouseClick
            Dim a = HitArgs(e)
            If a Is Nothing Then Exit Sub
            RaiseEvent CellClick(Me, a)
            If a.ColumnHeader Then
                ' a header click ends by leaving the active cell (the handlers skip that one LeaveCell)
                If mSheet.RowCount > 0 Then
                    RaiseEvent LeaveCell(Me, New LeaveCellEventArgs(mSheet.ActiveRowIndex, mSheet.ActiveColumnIndex, mSheet.ActiveRowIndex, mSheet.ActiveColumnIndex))
                End If
            ElseIf Not a.RowHeader AndAlso e.Button = MouseButtons.Left AndAlso a.Row < mSheet.RowCount AndAlso a.Column < mSheet.ColumnCount AndAlso Not mSheet.ColList(a.Column).Locked Then
                Dim t = mSheet.EffectiveType(a.Row, a.Column)
                If TypeOf t Is CheckBoxCellType Then
                    ToggleCheck(a.Row, a.Column)
                ElseIf TypeOf t Is ComboBoxCellType AndAlso mGrid.BeginEdit(False) Then
                    ' a combo opens on one click
                    Dim cb = TryCast(mGrid.EditingControl, ComboBox)
                    If cb IsNot Nothing Then cb.DroppedDown = True
                End If
            End If
        End Sub

        Private Sub mGrid_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles mGrid.MouseDoubleClick
            Dim a = HitArgs(e)
            If a IsNot Nothing Then RaiseEvent CellDoubleClick(Me, a)
        End Sub

        Private Function HitArgs(ByVal e As MouseEventArgs) As CellClickEventArgs
            Dim h = mGrid.HitTest(e.X, e.Y)
            Select Case h.Type
                Case DataGridViewHitTestType.Cell : Return New CellClickEventArgs(h.RowIndex, h.ColumnIndex, False, False)
                Case DataGridViewHitTestType.ColumnHeader : Return New CellClickEventArgs(0, h.ColumnIndex, True, False)
                Case DataGridViewHitTestType.RowHeader : Return New CellClickEventArgs(h.RowIndex, 0, False, True)
                Case DataGridViewHitTestType.TopLeftHeader : Return New CellClickEventArgs(0, 0, True, True)
            End Select
            Return Nothing
        End Function

        ''' <summary>A user ticks or clears a check box (the grid's own check cells are read-only).</summary>
        Private Sub ToggleCheck(ByVal row As Integer, ByVal column As Integer)
            Dim d = mSheet.Data(row, column, True)
            d.Value = Not (TypeOf d.Value Is Boolean AndAlso CBool(d.Value))
            RaiseEvent Change(Me, New ChangeEventArgs(row, column))
            mSheet.Touch()
        End Sub

        Private Sub mGrid_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles mGrid.EditingControlShowing
            If TypeOf e.Control Is TextBox Then
                RemoveHandler e.Control.KeyPress, AddressOf NumberKeyPress
                AddHandler e.Control.KeyPress, AddressOf NumberKeyPress
            End If
            ' the combo's list is drawn here, so Japanese items show under Mono too
            Dim cb = TryCast(e.Control, ComboBox)
            If cb Is Nothing Then Exit Sub
            cb.DropDownWidth = Math.Max(cb.Width, cb.Items.Cast(Of Object)().Select(Function(i) TextRenderer.MeasureText(CStr(i), cb.Font).Width + 8).DefaultIfEmpty(0).Max())
            If cb.DrawMode = DrawMode.OwnerDrawFixed Then Exit Sub
            cb.DrawMode = DrawMode.OwnerDrawFixed
            AddHandler cb.DrawItem, Sub(s, de)
                                        de.DrawBackground()
                                        If de.Index >= 0 Then
                                            Using b As New SolidBrush(de.ForeColor)
                                                de.Graphics.DrawString(CStr(cb.Items(de.Index)), de.Font, b, de.Bounds)
                                            End Using
                                        End If
                                    End Sub
            ' a choice takes effect at once, not when the cell is left
            AddHandler cb.SelectionChangeCommitted, Sub(s, se)
                                                        mGrid.NotifyCurrentCellDirty(True)
                                                        mGrid.CommitEdit(DataGridViewDataErrorContexts.Commit)
                                                    End Sub
        End Sub

        Private Sub NumberKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            Dim cur = mGrid.CurrentCell
            ' Only digits and control keys get through to a NumberCellType cell, so a minus sign
            ' or a decimal separator cannot be typed, although Spread's NumberCellType accepts
            ' both.
            If cur IsNot Nothing AndAlso TypeOf mSheet.EffectiveType(cur.RowIndex, cur.ColumnIndex) Is NumberCellType AndAlso
                Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) Then e.Handled = True
        End Sub

        Private Sub mGrid_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles mGrid.CellValueChanged
            If mSyncing OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse e.RowIndex >= mSheet.RowCount Then Exit Sub
            Dim gc = mGrid(e.ColumnIndex, e.RowIndex)
            Dim d = mSheet.Data(e.RowIndex, e.ColumnIndex, True)
            Dim cbo = TryCast(mSheet.EffectiveType(e.RowIndex, e.ColumnIndex), ComboBoxCellType)
            If cbo IsNot Nothing Then
                d.Value = If(cbo.Items Is Nothing, -1, Array.IndexOf(cbo.Items, CStr(gc.Value)))
                RaiseEvent ComboSelChange(Me, New EditorNotifyEventArgs(e.RowIndex, e.ColumnIndex))
            Else
                mSheet.SetText(e.RowIndex, e.ColumnIndex, CStr(If(gc.Value, "")))
            End If
            RaiseEvent Change(Me, New ChangeEventArgs(e.RowIndex, e.ColumnIndex))
            mSheet.Touch()
        End Sub

        Private Sub mGrid_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles mGrid.KeyDown
            ' F4 asks for a text cell's sub-editor; unless cancelled the cell goes into editing. Space ticks a check box.
            Dim cur = mGrid.CurrentCell
            If e.KeyCode = Keys.Space AndAlso cur IsNot Nothing AndAlso TypeOf cur Is DataGridViewCheckBoxCell AndAlso Not mSheet.ColList(cur.ColumnIndex).Locked Then
                ToggleCheck(cur.RowIndex, cur.ColumnIndex)
                e.Handled = True
            End If
            If e.KeyCode <> Keys.F4 OrElse cur Is Nothing OrElse cur.ReadOnly OrElse Not TypeOf cur Is DataGridViewTextBoxCell Then Exit Sub
            Dim a As New SubEditorOpeningEventArgs(cur.RowIndex, cur.ColumnIndex)
            RaiseEvent SubEditorOpening(Me, a)
            If Not a.Cancel Then mGrid.BeginEdit(True)
            e.Handled = True
        End Sub

        Private Sub mGrid_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles mGrid.DataError
            e.ThrowException = False
        End Sub
    End Class
End Namespace
