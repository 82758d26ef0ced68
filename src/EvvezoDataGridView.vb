Imports System.ComponentModel
Imports System.Collections.Specialized

''' <summary>
''' The program's grid: a DataGridView with clipboard copy and paste (raising paste events cell by
''' cell, so forms can validate pasted values), fill-down, enabling and disabling of cells and rows,
''' row filters, column groups painted above the column headers, and a built-in context menu
''' (copy, paste, insert and delete rows) used when no other ContextMenuStrip is set.
''' </summary>
Public Class EvvezoDataGridView
    Inherits DataGridView

    ''' <summary>
    ''' What a column carries for the approval tables: its filter and the scenario it shows.
    ''' </summary>
    Public Class FilterAndScenario
        Public Property Filter As FilterForDgvOnColumn
        Public Property Scenario As Scenario
    End Class

    Public Event CellPasteValidating(sender As Object, e As CellPasteValidatingEventArgs)
    Public Event CellsPasted(sender As Object, e As Global.FUTURE.Controls.CellsPastedEventArgs)
    Public Event CellBeginPaste As DataGridViewCellCancelEventHandler
    Public Event CellEndPaste As DataGridViewCellEventHandler
    Public Event RowInsertThroughContextMenuClicked(sender As Object, e As HandledEventArgs)
    Public Event RowsDeleteThroughContextMenuClicked(sender As Object, e As HandledEventArgs)

    Private ReadOnly m_Filters As New List(Of FilterForDgv)
    Private ReadOnly m_ColumnGroups As New List(Of DataGridViewColumnGroup)
    Private m_BuiltInMenu As ContextMenuStrip
    Private m_SavedSelection As New List(Of Point)
    Private m_SavedCurrentCell As Point = New Point(-1, -1)

    Public Property IsBuiltInContextMenuEnabled As Boolean = True
    Public Property AllowPasteToAddNewRows As Boolean
    Public Property AutoCommitBrowseDialogOnChange As Boolean
    Public Property AutoCommitCheckBoxOnChange As Boolean
    Public Property AutoCommitComboBoxOnChange As Boolean
    Public Property AutoDropDownComboBoxOnBeginEdit As Boolean
    Public Property AutoSizeColumnOnEndEdit As Boolean
    ''' <summary>Copies never carry the header row, whatever ClipboardCopyMode says.</summary>
    Public Property NeverIncludeHeaderText_Evvezo As Boolean
    ''' <summary>Lets the tables accept the "#NA" invalid-parameter marker without an error.</summary>
    Public Property IgnoreErrorOnInvalidParameter As Boolean

    Public Property SubmittedCellStyle As New DataGridViewCellStyle With {.BackColor = Color.LightYellow, .ForeColor = SystemColors.GrayText}
    Public Property ApprovedCellStyle As New DataGridViewCellStyle With {.BackColor = Color.Honeydew, .ForeColor = SystemColors.GrayText}
    Public Property EndorsedCellStyle As New DataGridViewCellStyle With {.BackColor = Color.AliceBlue, .ForeColor = SystemColors.GrayText}
    Public Property DisabledEntityCellStyle As New DataGridViewCellStyle With {.ForeColor = SystemColors.GrayText}
    Protected Property DisabledCellStyle As New DataGridViewCellStyle With {.BackColor = SystemColors.Control, .ForeColor = SystemColors.GrayText}

    ''' <summary>Turns double buffering on or off (the base property is not public).</summary>
    Public Shadows Sub DoubleBuffered(enable As Boolean)
        MyBase.DoubleBuffered = enable
    End Sub

#Region "Selection"

    ''' <summary>The selected cells whose row and column are both visible.</summary>
    Public ReadOnly Property SelectedVisibleCells As List(Of DataGridViewCell)
        Get
            Return SelectedCells.Cast(Of DataGridViewCell).Where(Function(c) c.OwningRow.Visible AndAlso c.OwningColumn.Visible).ToList
        End Get
    End Property

    Public Function GetSelectedVisibleCellCount() As Integer
        Return SelectedVisibleCells.Count
    End Function

    Public ReadOnly Property IsSelectionSingleColumn As Boolean
        Get
            Dim cells = SelectedVisibleCells
            Return cells.Count > 0 AndAlso cells.All(Function(c) c.ColumnIndex = cells(0).ColumnIndex)
        End Get
    End Property

    Public ReadOnly Property IsSelectionSingleRow As Boolean
        Get
            Dim cells = SelectedVisibleCells
            Return cells.Count > 0 AndAlso cells.All(Function(c) c.RowIndex = cells(0).RowIndex)
        End Get
    End Property

    ''' <summary>The rows holding a selected cell, the new-row placeholder excepted.</summary>
    Public Function GetRowsWithSelectedCells() As List(Of DataGridViewRow)
        Return SelectedCells.Cast(Of DataGridViewCell).Select(Function(c) c.OwningRow).Where(Function(r) Not r.IsNewRow).Distinct.ToList
    End Function

    ''' <summary>Remembers the selected cells (and the current cell) by position, for RestoreSavedSelection.</summary>
    Public Sub StoreSelection(Optional includeCurrentCell As Boolean = False)
        m_SavedSelection = SelectedCells.Cast(Of DataGridViewCell).Select(Function(c) New Point(c.ColumnIndex, c.RowIndex)).ToList
        m_SavedCurrentCell = If(includeCurrentCell AndAlso CurrentCell IsNot Nothing, New Point(CurrentCell.ColumnIndex, CurrentCell.RowIndex), New Point(-1, -1))
    End Sub

    ''' <summary>Selects again the cells stored by StoreSelection that still exist.</summary>
    Public Sub RestoreSavedSelection(Optional restoreCurrentCell As Boolean = False)
        If restoreCurrentCell AndAlso IsCellOnGrid(m_SavedCurrentCell) AndAlso Rows(m_SavedCurrentCell.Y).Visible Then
            CurrentCell = Item(m_SavedCurrentCell.X, m_SavedCurrentCell.Y)
        End If
        ClearSelection()
        For Each p In m_SavedSelection
            If IsCellOnGrid(p) Then Item(p.X, p.Y).Selected = True
        Next
    End Sub

    Private Function IsCellOnGrid(p As Point) As Boolean
        Return p.X >= 0 AndAlso p.Y >= 0 AndAlso p.X < ColumnCount AndAlso p.Y < RowCount
    End Function

#End Region

#Region "Copy and paste"

    Public Sub CopySelectedCellsToClipboard()
        If GetCellCount(DataGridViewElementStates.Selected) = 0 Then Exit Sub
        Dim oldMode = ClipboardCopyMode
        If NeverIncludeHeaderText_Evvezo OrElse oldMode = DataGridViewClipboardCopyMode.Disable Then ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        Try
            Dim content As DataObject = GetClipboardContent()
            If content IsNot Nothing Then Clipboard.SetDataObject(content, True)
        Finally
            ClipboardCopyMode = oldMode
        End Try
    End Sub

    ''' <summary>
    ''' Pastes tab-separated text from the clipboard at the top-left selected cell. One value pasted
    ''' on a selection of several cells fills them all.
    ''' </summary>
    Public Sub PasteFromClipBoard(Optional addRowsWhereNeeded As Boolean = False)
        If Not Clipboard.ContainsText Then Exit Sub
        Dim text As String = Clipboard.GetText.TrimEnd(ControlChars.Cr, ControlChars.Lf)
        Dim table As String()() = text.Replace(vbCrLf, vbLf).Split(ControlChars.Lf).Select(Function(line) line.TrimEnd(ControlChars.Cr).Split(ControlChars.Tab)).ToArray
        Dim cells = SelectedVisibleCells
        If cells.Count = 0 AndAlso CurrentCell IsNot Nothing Then cells.Add(CurrentCell)
        If cells.Count = 0 Then Exit Sub
        If table.Length = 1 AndAlso table(0).Length = 1 AndAlso cells.Count > 1 Then
            PasteIntoCells(cells, table(0)(0))
        Else
            PasteTable(table, cells.Min(Function(c) c.RowIndex), cells.Min(Function(c) c.ColumnIndex), addRowsWhereNeeded)
        End If
    End Sub

    ''' <summary>
    ''' Pastes the values down the column of startCell, one a row. Returns False when some value was
    ''' refused by validation or could not be placed.
    ''' </summary>
    Public Function PasteFromStringArray(values As String(), startCell As DataGridViewCell, Optional addRowsWhereNeeded As Boolean = False) As Boolean
        If values Is Nothing OrElse startCell Is Nothing Then Return True
        Return PasteTable(values.Select(Function(v) New String() {v}).ToArray, startCell.RowIndex, startCell.ColumnIndex, addRowsWhereNeeded)
    End Function

    ''' <summary>
    ''' Pastes a block of text values with its top-left at (startRow, startColumn), skipping hidden
    ''' rows and columns. Returns False when a value was refused or fell outside the grid.
    ''' </summary>
    Protected Function PasteTable(table As String()(), startRow As Integer, startColumn As Integer, addRowsWhereNeeded As Boolean) As Boolean
        EndEdit()
        Dim allAccepted As Boolean = True
        Dim attempted As New List(Of DataGridViewCell)
        Dim canAddRows As Boolean = (addRowsWhereNeeded OrElse AllowPasteToAddNewRows) AndAlso DataSource Is Nothing
        Dim rowIndex As Integer = startRow
        For Each line In table
            Do While rowIndex < RowCount AndAlso Not Rows(rowIndex).Visible
                rowIndex += 1
            Loop
            If rowIndex >= RowCount OrElse Rows(rowIndex).IsNewRow Then
                If Not canAddRows Then
                    allAccepted = False
                    Exit For
                End If
                rowIndex = Rows.Add()
            End If
            Dim columnIndex As Integer = startColumn
            For Each value In line
                Do While columnIndex < ColumnCount AndAlso Not Columns(columnIndex).Visible
                    columnIndex += 1
                Loop
                If columnIndex >= ColumnCount Then
                    allAccepted = False
                    Exit For
                End If
                Dim cell As DataGridViewCell = Item(columnIndex, rowIndex)
                attempted.Add(cell)
                If Not PasteValue(cell, value) Then allAccepted = False
                columnIndex += 1
            Next
            rowIndex += 1
        Next
        RaiseEvent CellsPasted(Me, New Global.FUTURE.Controls.CellsPastedEventArgs(attempted))
        Return allAccepted
    End Function

    ''' <summary>Pastes one value into every given cell.</summary>
    Protected Sub PasteIntoCells(cells As IEnumerable(Of DataGridViewCell), value As String)
        EndEdit()
        Dim attempted As New List(Of DataGridViewCell)
        For Each cell In cells.OrderBy(Function(c) c.RowIndex).ThenBy(Function(c) c.ColumnIndex).ToList
            If cell.OwningRow.IsNewRow Then Continue For
            attempted.Add(cell)
            PasteValue(cell, value)
        Next
        RaiseEvent CellsPasted(Me, New Global.FUTURE.Controls.CellsPastedEventArgs(attempted))
    End Sub

    ''' <summary>
    ''' Pastes one value into a cell through CellBeginPaste, CellPasteValidating and CellEndPaste.
    ''' Returns False when the cell is read-only or a handler refused the value.
    ''' </summary>
    Private Function PasteValue(cell As DataGridViewCell, value As String) As Boolean
        If cell.ReadOnly Then Return False
        Dim beginArgs As New DataGridViewCellCancelEventArgs(cell.ColumnIndex, cell.RowIndex)
        RaiseEvent CellBeginPaste(Me, beginArgs)
        If beginArgs.Cancel Then Return False
        Dim validating As New CellPasteValidatingEventArgs(cell.ColumnIndex, cell.RowIndex, value)
        RaiseEvent CellPasteValidating(Me, validating)
        If validating.Cancel Then Return False
        Try
            cell.Value = cell.ParseFormattedValue(value, cell.InheritedStyle, Nothing, Nothing)
        Catch ex As Exception
            cell.Value = value
        End Try
        RaiseEvent CellEndPaste(Me, New DataGridViewCellEventArgs(cell.ColumnIndex, cell.RowIndex))
        Return True
    End Function

    Public Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Try
            CopySelectedCellsToClipboard()
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Public Sub PasteToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Try
            PasteFromClipBoard()
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>In each column of the selection, the top selected value is copied to the selected cells below it.</summary>
    Public Sub FillDownToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Try
            For Each column In SelectedVisibleCells.GroupBy(Function(c) c.ColumnIndex)
                Dim ordered = column.OrderBy(Function(c) c.RowIndex).ToList
                If ordered.Count < 2 Then Continue For
                PasteIntoCells(ordered.Skip(1), CStr(ordered(0).FormattedValue))
            Next
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>Asks for a value and puts it into every selected cell.</summary>
    Public Sub FillMultipleCellsWithValueToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Try
            Dim cells = SelectedVisibleCells
            If cells.Count = 0 Then Exit Sub
            Dim value As String = InputBox("Value to enter in the " & cells.Count & " selected cells:", "Enter Value", CStr(cells(0).FormattedValue))
            If value = "" Then Exit Sub
            PasteIntoCells(cells, value)
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

#End Region

#Region "Rows"

    ''' <summary>Adds a row (with the given values, if any) and returns its index.</summary>
    Public Function AddNewRow(ParamArray values As Object()) As Integer
        If values Is Nothing OrElse values.Length = 0 Then Return Rows.Add()
        Return Rows.Add(values)
    End Function

    ''' <summary>The index of the row whose Tag is the entity, or -1.</summary>
    Public Function RowIndexOfEntity(entity As Object) As Integer
        If entity Is Nothing Then Return -1
        For Each row As DataGridViewRow In Rows
            If row.Tag Is entity Then Return row.Index
        Next
        Return -1
    End Function

    Public Sub DeleteAllRowsInSelection()
        For Each row As DataGridViewRow In GetRowsWithSelectedCells()
            Rows.Remove(row)
        Next
    End Sub

    Public Sub DeleteAllSelectedRows()
        DeleteAllRowsInSelection()
    End Sub

    Public Sub DeleteCurrentRow()
        If CurrentRow IsNot Nothing AndAlso Not CurrentRow.IsNewRow Then Rows.Remove(CurrentRow)
    End Sub

    Public Sub MoveUpAllRowsInSelection()
        MoveRowsInSelection(-1)
    End Sub

    Public Sub MoveDownAllRowsInSelection()
        MoveRowsInSelection(1)
    End Sub

    ''' <summary>Moves each row holding a selected cell one place up (-1) or down (+1), keeping the selection.</summary>
    Private Sub MoveRowsInSelection(direction As Integer)
        Dim selected = SelectedCells.Cast(Of DataGridViewCell).Where(Function(c) Not c.OwningRow.IsNewRow).Select(Function(c) New Point(c.ColumnIndex, c.RowIndex)).ToList
        Dim rowIndices = selected.Select(Function(p) p.Y).Distinct.OrderBy(Function(i) i * direction).Reverse.ToList
        Dim lastRow As Integer = RowCount - 1 - If(AllowUserToAddRows, 1, 0)
        If rowIndices.Count = 0 OrElse rowIndices.Min + direction < 0 OrElse rowIndices.Max + direction > lastRow Then Exit Sub
        Dim currentColumn As Integer = If(CurrentCell IsNot Nothing, CurrentCell.ColumnIndex, 0)
        For Each i In rowIndices
            Dim row As DataGridViewRow = Rows(i)
            Dim values = row.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value).ToArray
            Rows.RemoveAt(i)
            Rows.Insert(i + direction, row)
            ' A grid that fills its added rows (RowsAdded) gets the moved row's own values back.
            row.SetValues(values)
        Next
        ClearSelection()
        CurrentCell = Item(currentColumn, selected(0).Y + direction)
        For Each p In selected
            Item(p.X, p.Y + direction).Selected = True
        Next
    End Sub

#End Region

#Region "Enabling"

    Public Sub EnableCell(columnIndex As Integer, rowIndex As Integer)
        SetCellEnabling(columnIndex, rowIndex, True)
    End Sub

    Public Sub DisableCell(columnIndex As Integer, rowIndex As Integer)
        SetCellEnabling(columnIndex, rowIndex, False)
    End Sub

    ''' <summary>A disabled cell is read-only and greyed; an enabled one takes the row and column styles again.</summary>
    Public Sub SetCellEnabling(columnIndex As Integer, rowIndex As Integer, enabled As Boolean, Optional disabledStyle As DataGridViewCellStyle = Nothing)
        Dim cell As DataGridViewCell = Item(columnIndex, rowIndex)
        cell.ReadOnly = Not enabled
        cell.Style = If(enabled, Nothing, If(disabledStyle, DisabledCellStyle))
    End Sub

    Public Sub EnableRow(rowIndex As Integer, Optional skipColumnIndex As Integer = -1)
        For c As Integer = 0 To ColumnCount - 1
            If c <> skipColumnIndex Then SetCellEnabling(c, rowIndex, True)
        Next
    End Sub

    Public Sub DisableRow(rowIndex As Integer, Optional skipColumnIndex As Integer = -1, Optional style As DataGridViewCellStyle = Nothing)
        For c As Integer = 0 To ColumnCount - 1
            If c <> skipColumnIndex Then SetCellEnabling(c, rowIndex, False, style)
        Next
    End Sub

#End Region

#Region "Column data"

    ''' <summary>Writes the values down the column from the top row, adding rows as needed and clearing the cells below.</summary>
    Public Sub SetColumnDataFromArray(columnIndex As Integer, values As String())
        Dim needed As Integer = values.Length + If(AllowUserToAddRows, 1, 0)
        If RowCount < needed Then RowCount = needed
        For r As Integer = 0 To RowCount - 1
            If Rows(r).IsNewRow Then Continue For
            Item(columnIndex, r).Value = If(r < values.Length, values(r), Nothing)
        Next
    End Sub

    ''' <summary>The column's values as text, down to the last non-empty one.</summary>
    Public Function GetColumnDataAsStringArray(columnIndex As Integer) As String()
        Dim values As New List(Of String)
        For r As Integer = 0 To RowCount - 1
            If Rows(r).IsNewRow Then Continue For
            Dim v As Object = Item(columnIndex, r).Value
            values.Add(If(v Is Nothing OrElse IsDBNull(v), "", CStr(v)))
        Next
        Do While values.Count > 0 AndAlso values(values.Count - 1).Trim = ""
            values.RemoveAt(values.Count - 1)
        Loop
        Return values.ToArray
    End Function

    ''' <summary>
    ''' Checks a name typed into the table against the other names in it: blank names, names with a
    ''' quote and repeats are refused with a message, unless a repeat may be renamed with a copy suffix.
    ''' </summary>
    Public Function TableNameCheck(ByRef nameToCheck As String, parentModel As Model, itemType As Type, otherNames As StringCollection, Optional incrementNameIfNotUnique As Boolean = False) As Boolean
        nameToCheck = Trim(nameToCheck)
        Dim message As String = ""
        If nameToCheck = "" Then
            message = "A name is needed."
        ElseIf nameToCheck.Contains("'") Then
            message = "The name " & nameToCheck & " should not contain a single quote, ', since this has a special meaning in SQL."
        Else
            Dim others = otherNames.Cast(Of String).Where(Function(n) n IsNot Nothing).Select(Function(n) n.Trim.ToLower).ToList
            Do While others.Contains(nameToCheck.ToLower)
                If Not incrementNameIfNotUnique Then
                    message = "The name '" & nameToCheck & "' is already used by another " & itemType.Name & "."
                    Exit Do
                End If
                nameToCheck = NameWithCopySuffix(nameToCheck)
            Loop
        End If
        If message = "" Then Return True
        EvvezoTaskDialog.ShowWarningMessage(Me.FindForm, message, "", "Evvezo FUTURES")
        Return False
    End Function

    ''' <summary>The width of the vertical scroll bar, or 0 when only a shown one counts and it is hidden.</summary>
    Public Function VerticalScrollBarWidth(onlyIfShown As Boolean) As Integer
        If onlyIfShown AndAlso Not VerticalScrollBar.Visible Then Return 0
        Return SystemInformation.VerticalScrollBarWidth
    End Function

#End Region

#Region "Filters"

    Public ReadOnly Property Filters As List(Of FilterForDgv)
        Get
            Return m_Filters
        End Get
    End Property

    Public ReadOnly Property ActiveFilters As List(Of FilterForDgv)
        Get
            Return m_Filters.Where(Function(f) f.IsActive).ToList
        End Get
    End Property

    ''' <summary>The filter and scenario of a column, kept in its Tag (made there when the Tag is empty).</summary>
    Public Shared Function FilterAndScenarioForThisColumn(column As DataGridViewColumn) As FilterAndScenario
        Dim held = TryCast(column.Tag, FilterAndScenario)
        If held Is Nothing Then
            held = New FilterAndScenario
            If column.Tag Is Nothing Then column.Tag = held
        End If
        Return held
    End Function

    ''' <summary>Drops the column filters (made again with the columns); filters on entity properties stay.</summary>
    Public Sub DeleteColumnFilters()
        m_Filters.RemoveAll(Function(f) TypeOf f Is FilterForDgvOnColumn)
    End Sub

    ''' <summary>Shows only the rows that pass every active filter.</summary>
    Public Sub ApplyFilters()
        Dim active = ActiveFilters
        If CurrentCell IsNot Nothing AndAlso Not active.All(Function(f) f.Passes(CurrentCell.OwningRow)) Then CurrentCell = Nothing
        For Each row As DataGridViewRow In Rows
            If row.IsNewRow Then Continue For
            Dim show As Boolean = active.All(Function(f) f.Passes(row))
            If row.Visible <> show Then row.Visible = show
        Next
        For Each f In m_Filters
            f.UpdateIndicator()
        Next
    End Sub

#End Region

#Region "Column groups"

    Public ReadOnly Property ColumnGroups As List(Of DataGridViewColumnGroup)
        Get
            Return m_ColumnGroups
        End Get
    End Property

    ''' <summary>Makes a column group (it adds itself to ColumnGroups) with the given name as name and caption.</summary>
    Public Function AddColumnGroup(Optional groupName As String = "") As DataGridViewColumnGroup
        Return New DataGridViewColumnGroup(Me) With {.Name = groupName, .HeaderText = groupName}
    End Function

    Public Function ColumnGroupByName(groupName As String) As DataGridViewColumnGroup
        Return m_ColumnGroups.FirstOrDefault(Function(g) g.Name = groupName)
    End Function

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        For Each g In m_ColumnGroups
            g.paintGroupHeader(e)
        Next
    End Sub

    Protected Overrides Sub OnScroll(e As ScrollEventArgs)
        MyBase.OnScroll(e)
        If m_ColumnGroups.Count > 0 AndAlso e.ScrollOrientation = ScrollOrientation.HorizontalScroll Then Invalidate()
    End Sub

    ''' <summary>
    ''' Mono's grid keeps this value without scrolling: there the horizontal scroll bar is moved past
    ''' the columns before this one and the grid lays itself out from the bar, as on a resize.
    ''' </summary>
    Public Shadows Property FirstDisplayedScrollingColumnIndex As Integer
        Get
            Return MyBase.FirstDisplayedScrollingColumnIndex
        End Get
        Set(value As Integer)
            MyBase.FirstDisplayedScrollingColumnIndex = value
            If Type.GetType("Mono.Runtime") Is Nothing Then Return
            HorizontalScrollBar.Value = Math.Min(Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Index < value).Sum(Function(c) c.Width), HorizontalScrollBar.Maximum)
            OnResize(EventArgs.Empty)
        End Set
    End Property

    ''' <summary>
    ''' Mono's grid never marks its current cell dirty: there an edit whose control's value changed is.
    ''' </summary>
    Public Shadows ReadOnly Property IsCurrentCellDirty As Boolean
        Get
            Return MyBase.IsCurrentCellDirty OrElse (IsCurrentCellInEditMode AndAlso TypeOf EditingControl Is IDataGridViewEditingControl AndAlso DirectCast(EditingControl, IDataGridViewEditingControl).EditingControlValueChanged)
        End Get
    End Property

    ''' <summary>
    ''' Mono parses an edited value before it raises CellValidating, so a value that does not parse
    ''' (text in a number column) came here unchecked: it is validated now, as Windows does first.
    ''' </summary>
    Protected Overrides Sub OnDataError(displayErrorDialogIfNoHandler As Boolean, e As DataGridViewDataErrorEventArgs)
        If e.Context = DataGridViewDataErrorContexts.Commit AndAlso IsCurrentCellInEditMode AndAlso Type.GetType("Mono.Runtime") IsNot Nothing Then
            OnCellValidating(CType(Activator.CreateInstance(GetType(DataGridViewCellValidatingEventArgs), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {e.ColumnIndex, e.RowIndex, CurrentCell.EditedFormattedValue}, Nothing), DataGridViewCellValidatingEventArgs))
        End If
        MyBase.OnDataError(displayErrorDialogIfNoHandler, e)
    End Sub

    Protected Overrides Sub OnColumnWidthChanged(e As DataGridViewColumnEventArgs)
        MyBase.OnColumnWidthChanged(e)
        If m_ColumnGroups.Count > 0 Then Invalidate()
    End Sub

#End Region

#Region "Editing behaviour"

    Protected Overrides Sub OnCurrentCellDirtyStateChanged(e As EventArgs)
        MyBase.OnCurrentCellDirtyStateChanged(e)
        If Not IsCurrentCellDirty OrElse CurrentCell Is Nothing Then Exit Sub
        If (AutoCommitCheckBoxOnChange AndAlso TypeOf CurrentCell Is DataGridViewCheckBoxCell) OrElse
           (AutoCommitComboBoxOnChange AndAlso TypeOf CurrentCell Is DataGridViewComboBoxCell) Then
            CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Protected Overrides Sub OnEditingControlShowing(e As DataGridViewEditingControlShowingEventArgs)
        MyBase.OnEditingControlShowing(e)
        Dim combo = TryCast(e.Control, ComboBox)
        If AutoDropDownComboBoxOnBeginEdit AndAlso combo IsNot Nothing Then BeginInvoke(New Action(Sub() If Not combo.IsDisposed Then combo.DroppedDown = True))
    End Sub

    Protected Overrides Sub OnCellEndEdit(e As DataGridViewCellEventArgs)
        MyBase.OnCellEndEdit(e)
        If AutoSizeColumnOnEndEdit AndAlso e.ColumnIndex >= 0 AndAlso Columns(e.ColumnIndex).AutoSizeMode <> DataGridViewAutoSizeColumnMode.Fill Then
            AutoResizeColumn(e.ColumnIndex)
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        If Not IsCurrentCellInEditMode AndAlso e.Control AndAlso e.KeyCode = Keys.V Then
            PasteFromClipBoard()
            e.Handled = True
        ElseIf Not IsCurrentCellInEditMode AndAlso e.Control AndAlso e.KeyCode = Keys.C Then
            CopySelectedCellsToClipboard()
            e.Handled = True
        Else
            MyBase.OnKeyDown(e)
        End If
    End Sub

#End Region

#Region "Built-in context menu"

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        If e.Button <> MouseButtons.Right OrElse Not IsBuiltInContextMenuEnabled OrElse ContextMenuStrip IsNot Nothing Then Exit Sub
        Dim hit = HitTest(e.X, e.Y)
        If hit.RowIndex >= 0 AndAlso hit.ColumnIndex >= 0 AndAlso Not Item(hit.ColumnIndex, hit.RowIndex).Selected Then
            CurrentCell = Item(hit.ColumnIndex, hit.RowIndex)
        End If
        If m_BuiltInMenu Is Nothing Then
            m_BuiltInMenu = New ContextMenuStrip
            m_BuiltInMenu.Items.Add("Copy", Nothing, AddressOf CopyToolStripMenuItem_Click)
            m_BuiltInMenu.Items.Add("Paste", Nothing, AddressOf PasteToolStripMenuItem_Click)
            m_BuiltInMenu.Items.Add(New ToolStripSeparator)
            m_BuiltInMenu.Items.Add("Insert Row", Nothing, AddressOf InsertRowMenuItem_Click)
            m_BuiltInMenu.Items.Add("Delete Rows", Nothing, AddressOf DeleteRowsMenuItem_Click)
        End If
        m_BuiltInMenu.Items(1).Enabled = Not Me.ReadOnly
        m_BuiltInMenu.Items(3).Enabled = Not Me.ReadOnly AndAlso (DataSource Is Nothing OrElse AllowUserToAddRows)
        m_BuiltInMenu.Items(4).Enabled = Not Me.ReadOnly AndAlso AllowUserToDeleteRows
        m_BuiltInMenu.Show(Me, e.Location)
    End Sub

    ''' <summary>A handler may do the insert itself and set Handled; otherwise a blank row goes in above the current one.</summary>
    Private Sub InsertRowMenuItem_Click(sender As Object, e As EventArgs)
        Try
            Dim args As New HandledEventArgs(False)
            RaiseEvent RowInsertThroughContextMenuClicked(Me, args)
            If args.Handled OrElse DataSource IsNot Nothing Then Exit Sub
            If CurrentRow Is Nothing OrElse CurrentRow.IsNewRow Then
                Rows.Add()
            Else
                Rows.Insert(CurrentRow.Index, 1)
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Private Sub DeleteRowsMenuItem_Click(sender As Object, e As EventArgs)
        Try
            Dim args As New HandledEventArgs(False)
            RaiseEvent RowsDeleteThroughContextMenuClicked(Me, args)
            If Not args.Handled Then DeleteAllRowsInSelection()
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso m_BuiltInMenu IsNot Nothing Then m_BuiltInMenu.Dispose()
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class
