' Stands in for Infragistics.Win.UltraWinGrid.UltraGrid: shows band 0 of the bound data in a WinForms
' DataGridView and passes the user's clicks, keys and mouse moves on as the grid's events.
Namespace Infragistics.Win.UltraWinGrid

    Public Class UltraGrid
        Inherits Control
        Implements ISupportInitialize

        Private WithEvents view As New GridView
        Private WithEvents filterMenu As New ContextMenuStrip
        Private source As Object
        Private act As UltraGridRow
        Private busy As Boolean
        Private filterColumn As UltraGridColumn
        Private columnState As String
        Private downColumn As Integer
        Friend Shown As New List(Of UltraGridRow)
        Public ReadOnly Property DisplayLayout As UltraGridLayout
        Public ReadOnly Property Rows As New RowsCollection
        Public ReadOnly Property Selected As Selected
        Public Property UpdateMode As UpdateMode

        Public Event InitializeLayout As EventHandler(Of InitializeLayoutEventArgs)
        Public Event AfterColPosChanged As EventHandler(Of AfterColPosChangedEventArgs)
        Public Event AfterColRegionSize As EventHandler(Of ColScrollRegionEventArgs)
        Public Event BeforeRowFilterChanged As EventHandler(Of BeforeRowFilterChangedEventArgs)
        Public Event AfterRowFilterChanged As EventHandler(Of AfterRowFilterChangedEventArgs)
        Public Event AfterSortChange As EventHandler(Of BandEventArgs)
        Public Event BeforeRowDeactivate As CancelEventHandler
        Public Event AfterRowActivate As EventHandler
        Public Event DoubleClickRow As EventHandler(Of DoubleClickRowEventArgs)
        Public Event DoubleClickCell As EventHandler(Of DoubleClickCellEventArgs)
        Public Event BeforeRowsDeleted As EventHandler(Of BeforeRowsDeletedEventArgs)
        Public Event AfterRowsDeleted As EventHandler
        Public Event MouseEnterElement As EventHandler(Of UIElementEventArgs)
        Public Event MouseLeaveElement As EventHandler(Of UIElementEventArgs)

        Public Sub New()
            DisplayLayout = New UltraGridLayout(Me)
            Selected = New Selected(Me)
            Controls.Add(view)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ' Takes a DataTable, a DataSet (its first table) or a BindingSource over either. A rebind (not one after
        ' Nothing) keeps the column settings of the columns whose keys are still there.
        Public Property DataSource As Object
            Get
                Return source
            End Get
            Set(value As Object)
                Dim kept As New MemoryStream
                If source IsNot Nothing Then DisplayLayout.Save(kept)
                source = value
                Dim data = If(TypeOf value Is BindingSource, CType(value, BindingSource).DataSource, value)
                ' Any other source, such as a plain list of objects, gives no table and so an
                ' empty grid here, whereas UltraGrid binds any IList or IBindingList.
                Dim table = If(TypeOf data Is DataSet, CType(data, DataSet).Tables.Cast(Of DataTable).FirstOrDefault(), TryCast(data, DataTable))
                busy = True
                act = Nothing
                view.RowCount = 0
                view.Columns.Clear()
                DisplayLayout.Bands.Clear()
                Rows.Clear()
                Shown.Clear()
                If table IsNot Nothing Then
                    AddBand(table, Nothing, Nothing)
                    AddRows(DisplayLayout.Bands(0), table.Rows.Cast(Of DataRow).Where(Function(r) r.RowState <> DataRowState.Deleted), Rows)
                    ' Only band 0 gets columns in the view, so the rows of child bands are built
                    ' but never shown, whereas UltraGrid shows them under expandable parent rows.
                    view.Columns.AddRange(DisplayLayout.Bands(0).Columns.Select(Function(c) c.View).ToArray())
                    kept.Position = 0
                    If kept.Length > 0 Then DisplayLayout.Load(kept)
                    RaiseEvent InitializeLayout(Me, New InitializeLayoutEventArgs(DisplayLayout))
                End If
                ShowRows()
            End Set
        End Property

        Public Property ActiveRow As UltraGridRow
            Get
                Return act
            End Get
            Set(value As UltraGridRow)
                If value Is act Then Return
                If act IsNot Nothing Then
                    Dim e As New CancelEventArgs
                    RaiseEvent BeforeRowDeactivate(Me, e)
                    If e.Cancel Then Return
                End If
                act = value
                ShowActive()
                If act IsNot Nothing Then RaiseEvent AfterRowActivate(Me, EventArgs.Empty)
                view.Invalidate()
            End Set
        End Property

        Public Function GetRow(which As ChildRow) As UltraGridRow
            Return If(which = ChildRow.First, Rows.FirstOrDefault(), Rows.LastOrDefault())
        End Function

        Private Sub AddBand(table As DataTable, relation As DataRelation, parent As UltraGridBand)
            Dim band As New UltraGridBand(DisplayLayout, table, relation, parent)
            DisplayLayout.Bands.Add(band)
            For Each rel As DataRelation In table.ChildRelations
                AddBand(rel.ChildTable, rel, band)
            Next
        End Sub

        Private Sub AddRows(band As UltraGridBand, data As IEnumerable(Of DataRow), list As RowsCollection)
            For Each dr In data
                Dim row As New UltraGridRow(band, dr, list.Count, list)
                list.Add(row)
                For Each child In DisplayLayout.Bands.Where(Function(b) b.ParentBand Is band)
                    AddRows(child, dr.GetChildRows(child.Relation), row.Children)
                Next
            Next
        End Sub

        Friend Sub SortRows(list As RowsCollection)
            list.Sort(AddressOf CompareRows)
            For Each r In list
                SortRows(r.Children)
            Next
        End Sub

        Private Function CompareRows(a As UltraGridRow, b As UltraGridRow) As Integer
            If a.Band IsNot b.Band Then Return a.Band.Index - b.Band.Index
            For Each c In a.Band.SortedColumns
                Dim x = a.Cells(c.Index).Value, y = b.Cells(c.Index).Value
                Dim n = Comparer.Default.Compare(If(IsDBNull(x), Nothing, x), If(IsDBNull(y), Nothing, y))
                If n <> 0 Then Return If(c.Descending, -n, n)
            Next
            Return a.Order - b.Order
        End Function

        ' Shows the rows of band 0 that the filters let through, in their sorted order.
        Friend Sub ShowRows()
            Dim marked = Selected.Rows
            busy = True
            Shown = Rows.Where(Function(r) Not r.IsFilteredOut).ToList()
            view.RowCount = 0
            view.RowCount = Shown.Count
            view.RowHeadersVisible = DisplayLayout.Override.RowSelectors <> DefaultableBoolean.False
            For Each b In DisplayLayout.Bands.Take(1)
                For Each c In b.Columns
                    c.View.HeaderCell.SortGlyphDirection = If(Not b.SortedColumns.Contains(c), SortOrder.None, If(c.Descending, SortOrder.Descending, SortOrder.Ascending))
                Next
            Next
            ShowActive()
            marked.ForEach(Sub(r) SetSelected(r, True))
            busy = False
            view.Invalidate()
        End Sub

        Private Sub ShowActive()
            Dim i = Shown.IndexOf(act)
            Dim col = view.Columns.Cast(Of DataGridViewColumn).FirstOrDefault(Function(c) c.Visible)
            If i >= 0 AndAlso col IsNot Nothing Then
                If view.CurrentCellAddress.Y <> i Then view.CurrentCell = view(col.Index, i)
            Else
                view.CurrentCell = Nothing
                view.ClearSelection()
            End If
        End Sub

        Friend Function SelectedList() As IEnumerable(Of UltraGridRow)
            Return From r In view.SelectedRows.Cast(Of DataGridViewRow)() Where r.Index < Shown.Count Order By r.Index Select Shown(r.Index)
        End Function

        Friend Function IsSelected(row As UltraGridRow) As Boolean
            Dim i = Shown.IndexOf(row)
            Return i >= 0 AndAlso view.Rows(i).Selected
        End Function

        Friend Sub SetSelected(row As UltraGridRow, value As Boolean)
            Dim i = Shown.IndexOf(row)
            If i >= 0 Then view.Rows(i).Selected = value
        End Sub

        Private Sub DeleteRows(list As IEnumerable(Of UltraGridRow))
            list = list.Where(Function(r) DisplayLayout.Bands.Contains(r.Band)).ToList()
            If DisplayLayout.Override.AllowDelete = DefaultableBoolean.False OrElse Not list.Any() Then Return
            ' Deletion goes ahead without asking and the event arguments cannot cancel it, whereas
            ' UltraGrid by default asks the user to confirm and lets a handler cancel.
            RaiseEvent BeforeRowsDeleted(Me, New BeforeRowsDeletedEventArgs)
            For Each r In list
                r.Siblings.Remove(r)
                r.Data.Delete()
                If r Is act Then act = Nothing
            Next
            ShowRows()
            RaiseEvent AfterRowsDeleted(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            view.Focus()
        End Sub

        Private Function CellAt(row As Integer, col As Integer) As UltraGridCell
            Return Shown(row).Cells(CType(view.Columns(col).Tag, UltraGridColumn).Index)
        End Function

        Private Sub view_CellValueNeeded(sender As Object, e As DataGridViewCellValueEventArgs) Handles view.CellValueNeeded
            If e.RowIndex < Shown.Count Then e.Value = CellAt(e.RowIndex, e.ColumnIndex).Text
        End Sub

        ' Colours each row from its own appearance, then the active-row, alternate-row and row appearances.
        Private Sub view_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles view.CellFormatting
            If e.RowIndex < 0 OrElse e.RowIndex >= Shown.Count Then Return
            Dim r = Shown(e.RowIndex), o = DisplayLayout.Override, active = r Is act
            Dim back = {r.Appearance.BackColor, If(active, o.ActiveRowAppearance.BackColor, Nothing),
                        If(e.RowIndex Mod 2 = 1, o.RowAlternateAppearance.BackColor, Nothing), o.RowAppearance.BackColor}.FirstOrDefault(Function(c) Not c.IsEmpty)
            Dim fore = {r.Appearance.ForeColor, If(active, o.ActiveRowAppearance.ForeColor, Nothing), o.RowAppearance.ForeColor}.FirstOrDefault(Function(c) Not c.IsEmpty)
            If Not back.IsEmpty Then e.CellStyle.BackColor = back
            If Not fore.IsEmpty Then e.CellStyle.ForeColor = fore
            If active AndAlso Not back.IsEmpty Then e.CellStyle.SelectionBackColor = back
            If active AndAlso Not fore.IsEmpty Then e.CellStyle.SelectionForeColor = fore
        End Sub

        Private Sub view_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles view.CellPainting
            Dim back As Color
            If e.RowIndex = -1 AndAlso e.ColumnIndex >= 0 Then back = CType(view.Columns(e.ColumnIndex).Tag, UltraGridColumn).Header.Appearance.BackColor
            If e.ColumnIndex = -1 AndAlso e.RowIndex >= 0 AndAlso e.RowIndex < Shown.Count Then back = Shown(e.RowIndex).RowSelectorAppearance.BackColor
            If back.IsEmpty Then Return
            e.CellStyle.BackColor = back
            e.CellStyle.SelectionBackColor = back
        End Sub

        Private Sub view_CurrentCellChanged(sender As Object, e As EventArgs) Handles view.CurrentCellChanged
            If Not busy AndAlso view.CurrentCell IsNot Nothing AndAlso view.CurrentCell.RowIndex < Shown.Count Then ActiveRow = Shown(view.CurrentCell.RowIndex)
        End Sub

        ' A left click on a header sorts (Ctrl adds a column to the sort).
        Private Sub view_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles view.ColumnHeaderMouseClick
            If e.Button <> MouseButtons.Left OrElse e.ColumnIndex <> downColumn OrElse columnState <> ColumnLayout() Then Return
            Dim band = DisplayLayout.Bands(0), c As UltraGridColumn = view.Columns(e.ColumnIndex).Tag
            Dim desc = band.SortedColumns.Contains(c) AndAlso Not c.Descending
            If (ModifierKeys And Keys.Control) = 0 Then band.SortedColumns.Clear()
            band.SortedColumns.Remove(c)
            band.SortedColumns.Add(c)
            c.Descending = desc
            SortRows(Rows)
            ShowRows()
            RaiseEvent AfterSortChange(Me, New BandEventArgs)
        End Sub

        Private Sub filterMenu_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles filterMenu.ItemClicked
            RaiseEvent BeforeRowFilterChanged(Me, New BeforeRowFilterChangedEventArgs)
            Dim f = filterColumn.Band.ColumnFilters(filterColumn.Index)
            f.FilterConditions.Clear()
            If filterMenu.Items.IndexOf(e.ClickedItem) > 0 Then f.FilterConditions.Add(New FilterCondition(e.ClickedItem.Text))
            ShowRows()
            RaiseEvent AfterRowFilterChanged(Me, New AfterRowFilterChangedEventArgs)
        End Sub

        Private Sub view_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles view.CellDoubleClick
            If e.RowIndex < 0 Then Return
            If e.ColumnIndex >= 0 Then RaiseEvent DoubleClickCell(Me, New DoubleClickCellEventArgs)
            RaiseEvent DoubleClickRow(Me, New DoubleClickRowEventArgs)
        End Sub

        Private Sub view_CellMouseEnter(sender As Object, e As DataGridViewCellEventArgs) Handles view.CellMouseEnter
            If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso e.RowIndex < Shown.Count Then
                RaiseEvent MouseEnterElement(Me, New UIElementEventArgs(New CellUIElement(CellAt(e.RowIndex, e.ColumnIndex))))
            End If
        End Sub

        Private Sub view_CellMouseLeave(sender As Object, e As DataGridViewCellEventArgs) Handles view.CellMouseLeave
            If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso e.RowIndex < Shown.Count Then
                RaiseEvent MouseLeaveElement(Me, New UIElementEventArgs(New CellUIElement(CellAt(e.RowIndex, e.ColumnIndex))))
            End If
        End Sub

        Private Sub view_KeyDown(sender As Object, e As KeyEventArgs) Handles view.KeyDown
            Dim marked = Selected.Rows
            OnKeyDown(e)
            If e.KeyCode = Keys.Delete AndAlso Not e.Handled Then DeleteRows(marked)
        End Sub

        Private Sub view_KeyPress(sender As Object, e As KeyPressEventArgs) Handles view.KeyPress
            OnKeyPress(e)
        End Sub

        Private Function ColumnLayout() As String
            Return String.Join(",", From c In view.Columns.Cast(Of DataGridViewColumn) Select c.Name & ":" & c.Width)
        End Function

        ' A right click on a header, when row filtering is allowed, opens a menu of the column's values to filter
        ' by instead of the grid's menu.
        Private Sub view_MouseDown(sender As Object, e As MouseEventArgs) Handles view.MouseDown
            columnState = ColumnLayout()
            Dim hit = view.HitTest(e.X, e.Y)
            downColumn = If(hit.Type = DataGridViewHitTestType.ColumnHeader, hit.ColumnIndex, -1)
            If e.Button <> MouseButtons.Right OrElse downColumn < 0 OrElse DisplayLayout.Override.AllowRowFiltering <> DefaultableBoolean.True Then Return
            filterColumn = view.Columns(downColumn).Tag
            filterMenu.Items.Clear()
            filterMenu.Items.Add("(All)")
            For Each t In Rows.Select(Function(r) r.Cells(filterColumn.Index).Text).Distinct().OrderBy(Function(s) s)
                filterMenu.Items.Add(t)
            Next
            view.ContextMenuStrip = filterMenu
        End Sub

        ' Dragging a header onto another moves the column there. A move or a resize ends as AfterColPosChanged,
        ' checked once the view has finished with the mouse.
        Private Sub view_MouseUp(sender As Object, e As MouseEventArgs) Handles view.MouseUp
            Dim hit = view.HitTest(e.X, e.Y)
            Dim target = If(e.Button = MouseButtons.Left AndAlso hit.Type = DataGridViewHitTestType.ColumnHeader, hit.ColumnIndex, downColumn)
            view.BeginInvoke(New Action(Sub() ColumnsChanged(target)))
            OnMouseUp(e)
        End Sub

        Private Sub ColumnsChanged(target As Integer)
            If columnState Is Nothing Then Return
            If columnState = ColumnLayout() AndAlso downColumn >= 0 AndAlso target <> downColumn Then MoveColumn(view.Columns(downColumn).Tag, target)
            If columnState <> ColumnLayout() Then RaiseEvent AfterColPosChanged(Me, New AfterColPosChangedEventArgs)
            columnState = Nothing
        End Sub

        Friend Sub MoveColumn(c As UltraGridColumn, position As Integer)
            If c.View.DataGridView IsNot view Then Return
            busy = True
            view.Columns.Remove(c.View)
            view.Columns.Insert(Math.Min(position, view.Columns.Count), c.View)
            For Each col As DataGridViewColumn In view.Columns
                col.DisplayIndex = col.Index
            Next
            ShowActive()
            busy = False
            view.Invalidate()
        End Sub

        Private Sub filterMenu_Closed(sender As Object, e As ToolStripDropDownClosedEventArgs) Handles filterMenu.Closed
            view.ContextMenuStrip = Nothing
        End Sub

        Private Class GridView
            Inherits DataGridView

            Public Sub New()
                Dock = DockStyle.Fill
                VirtualMode = True
                ' Cells can never be edited here, whatever Override.AllowUpdate says, whereas
                ' UltraGrid lets the user edit cells when updating is allowed.
                [ReadOnly] = True
                AllowUserToAddRows = False
                AllowUserToDeleteRows = False
                SelectionMode = DataGridViewSelectionMode.FullRowSelect
                EnableHeadersVisualStyles = False
            End Sub

            ' Enter stays on the active row and reaches KeyDown, and Ctrl+A selects nothing by itself, as in the grid.
            Protected Overrides Function ProcessDialogKey(keyData As Keys) As Boolean
                Return (keyData And Keys.KeyCode) <> Keys.Enter AndAlso MyBase.ProcessDialogKey(keyData)
            End Function

            Protected Overrides Function ProcessDataGridViewKey(e As KeyEventArgs) As Boolean
                Return e.KeyCode <> Keys.Enter AndAlso e.KeyData <> (Keys.Control Or Keys.A) AndAlso MyBase.ProcessDataGridViewKey(e)
            End Function
        End Class
    End Class

End Namespace
