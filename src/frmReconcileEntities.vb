' Shows a grid that lines up same-named entities across every loaded run and lets the user delete,
' rename and copy them between runs. Load adds one checkbox column per model in FutureApp.Models,
' tags each column with its Model and then calls the overridable PopulateRows. In each run cell
' the Tag holds that run's entity for the row's name, or Nothing when the run lacks it. The
' context-menu handlers change those tags through the overridable DeleteEntity, RenameEntity,
' CopyEntity and GetEntityName, then call RefreshTable, which turns tags into checkbox values and
' hides or drops rows so the grid stays in step. OK marks every run as changed and raises its
' user-action event before closing.
Imports FUTURE.FutureFactory

Public Class frmReconcileEntities

    ''' <summary>
    ''' Set to True by each edit handler whenever it passes a cell to DeleteEntity, RenameEntity or
    ''' CopyEntity.
    ''' </summary>
    Private TableChanged As Boolean = False
    ''' <summary>
    ''' Time of day captured once in Load, after the rows are populated; it is also used to word the
    ''' per-run log text.
    ''' </summary>
    Private UndoTimeStamp As String
    ''' <summary>
    ''' Plural noun for the kind of entity being reconciled; Load splices it into the form caption
    ''' and menu captions, so it must be set before the form loads.
    ''' </summary>
    Protected EntityTypeName As String

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Call FormTools.ApplyOSFont(Me)

    End Sub

    Private Sub frmReconcileEntities_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        '>Local variables
        Dim Run As Model
        ' Each loaded run gets one of these columns, whose Tag keeps the Model so later handlers
        ' can reach the run from any cell.
        Dim NewColumn As DataGridViewCheckBoxColumn
        ' A matching "copy from" menu item is built for each run and wired to CopyFrom.
        Dim NewMenuItem As ToolStripMenuItem

        '>Local shortcuts
        With dgvReconcileEntities

            '>Modify wording
            Me.Text = "Reconcile " & EntityTypeName
            ' Only the captions change here; the menu items keep their designer names and
            ' handlers.
            Me.HideCommonEntitiesCheckBox.Text = "Hide " & EntityTypeName & " that exist in all runs"
            Me.CopyToEmptyRunsToolStripMenuItem.Text = "Runs with missing " & EntityTypeName
            Me.CopyToAllRunsToolStripMenuItem.Text = "All Runs (overwrite existing " & EntityTypeName & ")"

            '>Add model columns
            If Not FutureApp Is Nothing Then
                If Not FutureApp.Models Is Nothing Then
                    For Each Run In FutureApp.Models
                        NewColumn = New DataGridViewCheckBoxColumn
                        With NewColumn
                            ' The "clm" prefix plus the run name is the key CopyFrom uses to find
                            ' a run's column again from the menu item text.
                            .Name = "clm" & Run.Name
                            .HeaderText = Run.Name
                            .Tag = Run
                            ' Automatic sorting lets the user group rows by whether a run has the
                            ' entity; the grid's checkbox values come from RefreshTable.
                            .SortMode = DataGridViewColumnSortMode.Automatic
                        End With
                        ' Run columns are appended after the designer columns, which is why the
                        ' handlers loop from column index 1 and treat index 0 as the name column.
                        .Columns.Add(NewColumn)
                        '>Update menu items
                        NewMenuItem = New ToolStripMenuItem
                        With NewMenuItem
                            .Tag = Run
                            .Text = Run.Name
                            .Name = "mnu" & Run.Name
                            ' All run items share one handler, and CopyFrom tells them apart by
                            ' the clicked item's Text, which equals the run name and the column
                            ' header.
                            AddHandler .Click, AddressOf CopyFrom
                        End With
                        ' ContextMenuStrip1_Opening later disables the item whose text matches the
                        ' column of the first selected cell.
                        Me.CopyFromToolStripMenuItem.DropDownItems.Add(NewMenuItem)
                    Next
                End If
            End If

            '>Add a row for each similar cost
            Call PopulateRows()

            '>Resize columns
            .AutoResizeColumns()

            '>Set undo timestamp
            UndoTimeStamp = TimeOfDay

            '>Launch change
            If Not FutureApp Is Nothing Then
                ' Same null guards as above, so the loop only runs when models exist.
                If Not FutureApp.Models Is Nothing Then
                    For Each Run In FutureApp.Models
                        Dim LogEntry As String = Run.Name & ": " & EntityTypeName & " reconciled at " & UndoTimeStamp
                    Next
                End If
            End If

        End With

    End Sub

    ''' <summary>
    ''' Closes the form after showing a notice; no entity change is reversed here.
    ''' </summary>
    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click

        '>Local shortcuts
        With dgvReconcileEntities

            '>Message discontinued undo
            EvvezoTaskDialog.EvvezoMsgBox("To update to new undo functionality", MsgBoxStyle.ApplicationModal, "Evvezo FUTURES")

        End With

        '>Close the form
        Me.Close()

    End Sub


    ''' <summary>
    ''' Commits the session by flagging each run that has a column as changed and raising its
    ''' user-action event with this form as the source.
    ''' </summary>
    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click

        Try

            '>Local shortcuts
            With dgvReconcileEntities

                '>Update undo list
                Dim SelectedModel As Model
                ' Index 0 is skipped because it holds names, not runs; with no run columns the
                ' loop body never runs.
                For iColumn As Int32 = 1 To .ColumnCount - 1
                    ' The column Tag was set to the Model in Load, so every run column maps back
                    ' to its model.
                    SelectedModel = .Columns(iColumn).Tag
                    SelectedModel.ChangesMadeButNotSaved = True
                    SelectedModel.RaiseUserActionCompletedEvent(Me)
                Next

            End With

            '>Close the form
            Me.Close()

        Catch ex As Exception

            ' Any failure while flagging runs is routed to the shared GUI error handler and the
            ' form stays open.
            Call ErrorsFromGUI(True, ex, "", Nothing)

        End Try


    End Sub

    ''' <summary>
    ''' Rerunning RefreshTable is enough to apply the filter, because it sets each row's visibility
    ''' from the checkbox on every pass.
    ''' </summary>
    Private Sub HideCommonEntitiesCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles HideCommonEntitiesCheckBox.CheckedChanged

        '>Filter table
        Call RefreshTable()

    End Sub

    ''' <summary>
    ''' Makes a right-click act on the cell under the pointer, so the context menu works on what the
    ''' user clicked rather than on an older selection.
    ''' </summary>
    Private Sub dgvReconcileEntities_MouseDown(sender As Object, e As MouseEventArgs) Handles dgvReconcileEntities.MouseDown

        ' Errors are ignored so that a click that fails to resolve never disturbs the grid.
        On Error Resume Next

        '>Local variables
        Dim dgv As DataGridView = CType(sender, DataGridView)

        '>Right mouse button
        If e.Button = Windows.Forms.MouseButtons.Right Then

            '>Locate selected constraints
            Dim HTI As DataGridView.HitTestInfo = dgv.HitTest(e.X, e.Y)

            '>Check that valid cell
            If HTI.ColumnIndex >= 0 And HTI.RowIndex >= 0 Then

                '>Check if selected. If not:
                If Not dgv(HTI.ColumnIndex, HTI.RowIndex).Selected Then

                    '>Reset selection, make keystack select anything but Description
                    dgv.ClearSelection()
                    ' Setting CurrentCell first moves the focus cell, then the clicked cell is
                    ' marked selected so SelectedCells holds exactly that one cell.
                    dgv.CurrentCell = dgv(HTI.ColumnIndex, HTI.RowIndex)
                    ' If the clicked cell was already selected, the branch is skipped and a
                    ' multi-cell selection survives for the menu.
                    dgv(HTI.ColumnIndex, HTI.RowIndex).Selected = True

                End If

            End If


        End If

    End Sub

    ''' <summary>
    ''' Enables every menu item, then switches items off rule by rule based on the current
    ''' selection; later rules can only disable, never re-enable.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening

        ' With Resume Next, a statement that throws, such as reading SelectedCells(0) with nothing
        ' selected, is skipped and the remaining checks still run.
        On Error Resume Next

        '>Local shortcuts
        With dgvReconcileEntities

            '>All options on first
            Me.RenameAllToolStripMenuItem.Enabled = True
            ' Each item starts enabled so a previous opening's state does not carry over.
            Me.RenameToolStripMenuItem.Enabled = True
            Me.DeleteToolStripMenuItem.Enabled = True
            Me.DeleteFromAllRunsToolStripMenuItem.Enabled = True
            Me.CopyToToolStripMenuItem.Enabled = True
            Me.CopyFromToolStripMenuItem.Enabled = True

            '>Check if multiple rows are selected
            Dim CellRow As Int32 = .SelectedCells(0).RowIndex
            ' Renaming needs a single row because both rename handlers read the old name from the
            ' first selected cell's row.
            For Each Cell As DataGridViewCell In .SelectedCells
                If Not CellRow = Cell.RowIndex Then
                    Me.RenameAllToolStripMenuItem.Enabled = False
                    Me.RenameToolStripMenuItem.Enabled = False
                    Exit For
                End If
            Next

            '>Check if constraint column is selected
            For Each SelectedCell As DataGridViewCell In .SelectedCells
                ' Selecting a name cell blocks the per-cell actions, which expect run cells
                ' holding entity tags; Rename All stays available when only one row is involved.
                If SelectedCell.ColumnIndex = .Columns("clmEntityName").Index Then
                    Me.DeleteToolStripMenuItem.Enabled = False
                    Me.CopyToToolStripMenuItem.Enabled = False
                    Me.CopyFromToolStripMenuItem.Enabled = False
                    Me.RenameToolStripMenuItem.Enabled = False
                    Exit For
                End If
            Next

            '>Check if multiple models are selected
            Dim CellColumn As Int32 = .SelectedCells(0).ColumnIndex
            ' Copy actions need one run column, since the source or target run is taken from a
            ' single column; selecting cells in runs 1 and 2 disables both copy menus.
            For Each Cell As DataGridViewCell In .SelectedCells
                If Not CellColumn = Cell.ColumnIndex Then
                    Me.CopyToToolStripMenuItem.Enabled = False
                    Me.CopyFromToolStripMenuItem.Enabled = False
                    Exit For
                End If
            Next

            '>Check if blank constraints in selected cells
            If Me.CopyToToolStripMenuItem.Enabled Then
                ' A cell value of Nothing or blank text disables Copy To; RefreshTable sets values
                ' to True or False, so this mostly catches cells not yet refreshed.
                For Each Cell As DataGridViewCell In .SelectedCells
                    If Cell.Value Is Nothing Then
                        Me.CopyToToolStripMenuItem.Enabled = False
                        Exit For
                    ElseIf String.IsNullOrWhiteSpace(Cell.Value.ToString) Then
                        Me.CopyToToolStripMenuItem.Enabled = False
                        Exit For
                    End If
                Next
            End If

            '>Check if copying from the same model
            If Me.CopyFromToolStripMenuItem.Enabled Then
                Dim AllModels As New Collection
                For Each copyFromRun As ToolStripMenuItem In Me.CopyFromToolStripMenuItem.DropDownItems
                    ' All run items are re-enabled first so only the current source column ends up
                    ' disabled.
                    copyFromRun.Enabled = True
                Next
                For Each copyFromRun As ToolStripMenuItem In Me.CopyFromToolStripMenuItem.DropDownItems
                    ' Header text and menu text both come from Run.Name in Load, so this finds the
                    ' run the selection already belongs to and stops the user copying a run onto
                    ' itself.
                    If copyFromRun.Text = .Columns(.SelectedCells(0).ColumnIndex).HeaderText Then
                        copyFromRun.Enabled = False
                        Exit For
                    End If
                Next
            End If

        End With

    End Sub

    ''' <summary>
    ''' For every selected cell, deletes the entity from every run in that cell's row, then
    ''' refreshes so fully emptied rows disappear.
    ''' </summary>
    Private Sub DeleteFromAllRunsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteFromAllRunsToolStripMenuItem.Click

        On Error GoTo ErrorHandler

        '>Local variables
        Dim SelectedCell As DataGridViewCell
        Dim CellRow As Int32

        '>Local shortcuts
        With dgvReconcileEntities

            '>Ask if deleting from all runs is ok
            EvvezoTaskDialog.EvvezoMsgBox("do confirmation", MsgBoxStyle.ApplicationModal, "Evvezo FUTURES")
            ' With no selection there is nothing to delete, so the handler stops before touching
            ' any row.
            If .SelectedCells.Count = 0 Then Exit Sub

            '>Delete for all
            For Each SelectedCellX As DataGridViewCell In .SelectedCells
                ' Only the row matters here; selecting two cells in the same row repeats the sweep
                ' over that row.
                CellRow = SelectedCellX.RowIndex
                For iColumn As Int32 = 1 To .ColumnCount - 1
                    SelectedCell = .Item(iColumn, CellRow)
                    ' Cells without a Tag have no entity in that run and are skipped.
                    If Not SelectedCell.Tag Is Nothing Then
                        Call DeleteEntity(SelectedCell)
                        TableChanged = True
                    End If
                Next
            Next

        End With

        '>Refresh table view and status
        Call RefreshTable()

        '>Exit sub
        Exit Sub

' Any error during the sweep jumps here; the Exit Sub above keeps the normal path from reaching
' this label.
ErrorHandler:
        Call ErrorsFromGUI(True, Nothing, "", Nothing)

    End Sub

    ''' <summary>
    ''' Deletes only the entities in the selected cells, leaving the other runs in the same rows
    ''' untouched.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteToolStripMenuItem.Click

        On Error GoTo ErrorHandler

        '>Local variables
        Dim SelectedCell As DataGridViewCell

        '>Delete for all
        For Each SelectedCell In dgvReconcileEntities.SelectedCells
            ' Empty selected cells are skipped silently rather than counted.
            If Not SelectedCell.Tag Is Nothing Then
                Call DeleteEntity(SelectedCell)
                TableChanged = True
            End If
        Next

        '>Refresh table view and status
        Call RefreshTable()

        '>Exit sub
        Exit Sub

ErrorHandler:
        Call ErrorsFromGUI(True, Nothing, "", Nothing)

    End Sub

    ''' <summary>
    ''' Renames the entity in every run that has it in the selected row, then moves each renamed
    ''' entity to the row matching its new name.
    ''' </summary>
    Private Sub RenameAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RenameAllToolStripMenuItem.Click

        On Error GoTo ErrorHandler

        '>Local variables
        Dim iCell As DataGridViewCell
        Dim NewName As String
        Dim OldName As String
        Dim dgv As DataGridView = Me.dgvReconcileEntities

        '>Get row to rename
        Dim CellRow As Int32 = dgv.SelectedCells(0).RowIndex
        ' The row's name cell supplies the default for the input box and the value to compare
        ' against.
        OldName = dgv("clmEntityName", CellRow).Value

        '>Get name
        NewName = InputBox("Enter new name:", "Rename", OldName)
        ' An unchanged or blank answer, including cancelling the input box, ends the handler with
        ' no change.
        If NewName = OldName Or NewName = "" Then Exit Sub

        '>Rename same entity in all models
        For iColumn As Int32 = 1 To dgv.ColumnCount - 1
            ' Only run columns are visited; the name column at index 0 is never passed to the
            ' overridable entity methods.
            iCell = dgv.Item(iColumn, CellRow)
            If Not iCell.Tag Is Nothing Then
                Call RenameEntity(iCell, NewName)
                ' For example, renaming "Alpha" to "Beta" with no "Beta" row: the first cell
                ' inserts a "Beta" row below and moves its tag there, and later cells find that
                ' row by name; the emptied "Alpha" row is then removed by RefreshTable.
                Call MoveEntityOnTable(iCell)
                TableChanged = True
            End If
        Next

        '>Refresh table view
        Call RefreshTable()

        '>Exit sub
        Exit Sub

ErrorHandler:
        Call ErrorsFromGUI(True, Nothing, "", Nothing)

    End Sub

    ''' <summary>
    ''' Same flow as Rename All, but only the selected cells are renamed, so other runs keep the old
    ''' name in the original row.
    ''' </summary>
    Private Sub RenameToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RenameToolStripMenuItem.Click

        On Error GoTo ErrorHandler

        '>Local variables
        Dim iCell As DataGridViewCell
        Dim NewName As String
        Dim OldName As String
        Dim dgv As DataGridView = Me.dgvReconcileEntities

        '>Get row to rename
        Dim CellRow As Int32 = dgv.SelectedCells(0).RowIndex
        ' Opening the menu disables this item when cells span several rows, so the first selected
        ' cell's row stands for the whole selection.
        OldName = dgv("clmEntityName", CellRow).Value

        '>Get name
        NewName = InputBox("Enter new name:", "Rename", OldName)
        If NewName = OldName Or NewName = "" Then Exit Sub

        '>Rename selected entities
        For Each iCell In dgv.SelectedCells
            ' Name cells have no Tag and are skipped, as are runs without the entity.
            If Not iCell.Tag Is Nothing Then
                Call RenameEntity(iCell, NewName)
                ' If the rename was rejected and GetEntityName still returns the old name,
                ' FindNameInTable finds the cell's own row and nothing moves.
                Call MoveEntityOnTable(iCell)
                TableChanged = True
            End If
        Next

        '>Refresh table view
        Call RefreshTable()

        '>Exit sub
        Exit Sub

ErrorHandler:
        Call ErrorsFromGUI(True, Nothing, "", Nothing)

    End Sub

    ''' <summary>
    ''' Fills the gaps: each selected cell holding an entity is copied into every run in its row
    ''' that lacks one, and existing entities are left alone.
    ''' </summary>
    Private Sub CopyToEmptyRunsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToEmptyRunsToolStripMenuItem.Click

        On Error GoTo ErrorHandler

        '>Local variables
        Dim dgv As DataGridView = Me.dgvReconcileEntities
        Dim SourceCell As DataGridViewCell
        Dim TargetCell As DataGridViewCell
        Dim EmptyCounter As Int32 = 0
        Dim CellRow As Int32

        '>Locate and populate empty cells
        For Each SourceCell In dgv.SelectedCells
            ' Selected cells without an entity cannot act as a source and are only counted for the
            ' closing message.
            If SourceCell.Tag Is Nothing Then
                EmptyCounter += 1
            Else
                CellRow = SourceCell.RowIndex
                ' For example, with three runs and an entity only in run 1, selecting that cell
                ' copies it into runs 2 and 3.
                For iColumn As Int32 = 1 To dgv.ColumnCount - 1
                    TargetCell = dgv.Item(iColumn, CellRow)
                    ' Only empty targets are filled, so the source cell itself is never passed to
                    ' CopyEntity.
                    If TargetCell.Tag Is Nothing Then
                        Call CopyEntity(SourceCell, TargetCell)
                        TableChanged = True
                    End If
                Next
            End If
        Next

        '>Refresh table view
        Call RefreshTable()

        '>Check if cells were ignored
        If EmptyCounter > 0 Then
            ' The message appears after the refresh so the grid already shows the copies.
            EvvezoTaskDialog.EvvezoMsgBox(CStr(EmptyCounter) & "empty cell(s) were ignored.", MsgBoxStyle.ApplicationModal, "Evvezo FUTURES")
        End If

        '>Exit sub
        Exit Sub

ErrorHandler:
        Call ErrorsFromGUI(True, Nothing, "", Nothing)

    End Sub

    ''' <summary>
    ''' Copies each selected entity over every other run in its row, replacing what they hold, after
    ''' the user confirms.
    ''' </summary>
    Private Sub CopyToAllRunsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToAllRunsToolStripMenuItem.Click

        On Error GoTo ErrorHandler

        '>Local variables
        Dim dgv As DataGridView = Me.dgvReconcileEntities
        Dim SourceCell As DataGridViewCell
        Dim TargetCell As DataGridViewCell
        Dim EmptyCounter As Int32 = 0
        Dim CellRow As Int32

        '>Check if want to overwrite existing items in the other lists
        If EvvezoTaskDialog.EvvezoMsgBox("This will overwrite any existing items in the other Runs. Do you wish to continue", MsgBoxStyle.YesNo, "Copy to other Runs") = MsgBoxResult.No Then Exit Sub

        '>Locate and populate empty cells
        For Each SourceCell In dgv.SelectedCells
            ' Empty selected cells are counted here and handled by the optional delete step below.
            If SourceCell.Tag Is Nothing Then
                EmptyCounter += 1
            Else
                CellRow = SourceCell.RowIndex
                For iColumn As Int32 = 1 To dgv.ColumnCount - 1
                    TargetCell = dgv.Item(iColumn, CellRow)
                    ' Compares cell references so that only the source cell itself is excluded
                    ' from its own row.
                    If Not TargetCell Is SourceCell Then
                        Call CopyEntity(SourceCell, TargetCell)
                        TableChanged = True
                    End If
                Next
            End If
        Next

        '>Check if user wants to delete empty cells
        If EmptyCounter > 0 Then

            '>Check if want to delete the items in the other lists
            Dim Ans As MsgBoxResult
            ' An empty selected cell means that row has nothing to copy, so the user may instead
            ' remove the entity from every run in that row.
            Ans = EvvezoTaskDialog.EvvezoMsgBox(CStr(EmptyCounter) & "empty cell(s) selected. Do you wish to delete these items?", MsgBoxStyle.YesNo, "Evvezo FUTURES")
            If Ans = MsgBoxResult.Yes Then
                For Each SourceCell In dgv.SelectedCells
                    If SourceCell.Tag Is Nothing Then
                        CellRow = SourceCell.RowIndex
                        ' Each run cell of the row is passed to DeleteEntity, whether or not it
                        ' holds an entity.
                        For iColumn As Int32 = 1 To dgv.ColumnCount - 1
                            TargetCell = dgv.Item(iColumn, CellRow)
                            Call DeleteEntity(TargetCell)
                            TableChanged = True
                        Next
                    End If
                Next
            End If

        End If

        '>Refresh table view
        Call RefreshTable()

        '>Exit sub
        Exit Sub

ErrorHandler:
        Call ErrorsFromGUI(True, Nothing, "", Nothing)

    End Sub

    ''' <summary>
    ''' Runs when one of the run items built in Load is clicked, and copies that run's entity in
    ''' each selected cell's row into the selected cell.
    ''' </summary>
    Private Sub CopyFrom(sender As Object, e As EventArgs)

        On Error GoTo ErrorHandler

        '>Local variables
        Dim dgv As DataGridView = Me.dgvReconcileEntities
        ' The menu text equals the run name, which together with the "clm" prefix rebuilds the
        ' source column's Name.
        Dim FromColumn As String = CType(sender, ToolStripMenuItem).Text
        Dim SourceCell As DataGridViewCell
        Dim TargetCell As DataGridViewCell
        Dim EmptyCounter As Int32 = 0
        Dim CellRow As Int32

        '>Check if want to overwrite existing items in the other lists
        If EvvezoTaskDialog.EvvezoMsgBox("This will overwrite any existing items in the selected Run. Do you wish to continue", MsgBoxStyle.YesNo, "Copy to other Runs") = MsgBoxResult.No Then Exit Sub

        '>Locate and populate empty cells
        For Each TargetCell In dgv.SelectedCells
            CellRow = TargetCell.RowIndex
            SourceCell = dgv.Item("clm" & FromColumn, CellRow)
            ' A row where the source run has no entity cannot be copied, so it is counted instead.
            If SourceCell.Tag Is Nothing Then
                EmptyCounter += 1
            Else
                Call CopyEntity(SourceCell, TargetCell)
                TableChanged = True
            End If
        Next

        '>Check if user wants to delete empty cells
        If EmptyCounter > 0 Then
            Dim Ans As MsgBoxResult
            ' Declining leaves the targets in those rows as they were.
            Ans = EvvezoTaskDialog.EvvezoMsgBox(CStr(EmptyCounter) & "cell(s) in the source Run were empty. Do you wish to delete the corresponding items?", MsgBoxStyle.YesNo, "Evvezo FUTURES")
            If Ans = MsgBoxResult.Yes Then
                For Each TargetCell In dgv.SelectedCells
                    CellRow = TargetCell.RowIndex
                    SourceCell = dgv.Item("clm" & FromColumn, CellRow)
                    ' The source cell is looked up again so that only rows where the source run is
                    ' empty lose their target entity.
                    If SourceCell.Tag Is Nothing Then
                        Call DeleteEntity(TargetCell)
                        TableChanged = True
                    End If
                Next
            End If
        End If

        '>Refresh table view
        Call RefreshTable()

        '>Exit sub
        Exit Sub

ErrorHandler:
        Call ErrorsFromGUI(True, Nothing, "", Nothing)

    End Sub

    ''' <summary>
    ''' Syncs the grid with the cell tags: each run cell's checkbox shows whether it holds an
    ''' entity, rows that every run has are hidden when the filter is on, and rows no run has are
    ''' removed.
    ''' </summary>
    Protected Sub RefreshTable()

        '>Local shortcuts
        Dim dgv As DataGridView = dgvReconcileEntities
        With dgv

            '>Local variables
            Dim iCell As DataGridViewCell
            Dim RowEmpty As Boolean
            Dim RowFull As Boolean

            '>Loop over rows
            Dim RowIndex As Int32 = 0
            ' A Do loop is used because removing a row shifts the next row into the same index, so
            ' the index advances only when a row is kept.
            Do While Not RowIndex = dgv.RowCount

                '>Initialise
                RowEmpty = True
                RowFull = True

                '>Loop over columns
                For columnIndex As Int32 = 1 To dgv.ColumnCount - 1

                    '>Locate cell
                    iCell = dgv(columnIndex, RowIndex)
                    If iCell.Tag Is Nothing Then
                        iCell.Value = False
                        RowFull = False
                    Else
                        iCell.Value = True
                        RowEmpty = False
                    End If

                Next

                '>Hide row if common, remove row if empty
                If RowFull And HideCommonEntitiesCheckBox.Checked Then
                    ' Full rows are hidden, not removed, so clearing the filter brings them back
                    ' on the next refresh.
                    dgv.Rows(RowIndex).Visible = False
                Else
                    dgv.Rows(RowIndex).Visible = True
                End If
                If RowEmpty Then
                    ' For example, a row whose only entity was just deleted or moved away has no
                    ' tagged cells and is dropped here, leaving RowIndex pointing at the row that
                    ' followed.
                    dgv.Rows.RemoveAt(RowIndex)
                Else
                    RowIndex += 1
                End If

            Loop

        End With


    End Sub

    ''' <summary>
    ''' Moves the entity in xCell to the row whose name matches GetEntityName, leaving xCell empty
    ''' unless that row is xCell's own row, in which case the entity stays where it is.
    ''' If no row has that name, a new row is inserted just below xCell's row, so xCell's own row
    ''' index does not change.
    ''' </summary>
    Protected Sub MoveEntityOnTable(ByRef xCell As DataGridViewCell)

        '>local shortcuts
        With dgvReconcileEntities
            ' A cell without an entity is left as it is.
            If Not xCell.Tag Is Nothing Then

                '>Find name on reconciliation table
                Dim EntityName As String = GetEntityName(xCell)
                ' A row whose name matches is reused, so several renamed cells end up together in
                ' one row.
                Dim RowIndex As Int32 = FindNameInTable(EntityName)
                If RowIndex = -1 Then
                    RowIndex = xCell.RowIndex + 1
                    ' Inserting below, not above, keeps xCell.RowIndex valid for the move that
                    ' follows.
                    .Rows.Insert(RowIndex)
                    .Item("clmEntityName", RowIndex).Value = EntityName
                End If

                '>Move entity
                If RowIndex <> xCell.RowIndex Then
                    ' Only the Tag moves; checkbox values are brought up to date by the
                    ' RefreshTable call the rename handlers make afterwards.
                    .Item(xCell.ColumnIndex, RowIndex).Tag = xCell.Tag
                    xCell.Tag = Nothing
                End If

            End If
        End With

    End Sub

    ''' <summary>
    ''' Returns the index of the first row whose name cell, read as a string, equals EntityName
    ''' exactly, or -1 when none does.
    ''' </summary>
    Protected Function FindNameInTable(ByVal EntityName As String) As Int32

        '>Not Found
        FindNameInTable = -1

        '>Loop over rows
        For Each Row As DataGridViewRow In dgvReconcileEntities.Rows
            ' Hidden rows are still searched, so a rename can land in a row the filter currently
            ' hides.
            If CStr(Row.Cells("clmEntityName").Value) = EntityName Then
                FindNameInTable = Row.Index
                Exit Function
            End If
        Next

    End Function

    ''' <summary>
    ''' Clears all rows; Load calls this after the run columns exist, so an override can clear and
    ''' then add one row per entity name with tagged run cells.
    ''' </summary>
    Protected Overridable Sub PopulateRows()

        '>Clear rows
        dgvReconcileEntities.Rows.Clear()

    End Sub

    ''' <summary>
    ''' Empty here, so deleting does nothing in this class; the delete and copy handlers still set
    ''' TableChanged and refresh.
    ''' </summary>
    Protected Overridable Sub DeleteEntity(ByRef xCell As DataGridViewCell)


    End Sub

    ''' <summary>
    ''' Asks the run that owns the cell's column to accept the new name for the cell's entity, and
    ''' reports a clash if that call fails.
    ''' </summary>
    Protected Overridable Sub RenameEntity(ByRef xCell As DataGridViewCell, ByRef newName As String)

        '>Local variables
        Dim Run As Model = xCell.OwningColumn.Tag
        ' A copy of the requested name is passed to NameCheck, so newName itself is kept for the
        ' message below.
        Dim AcceptedName As String = newName

        ' Cells without an entity are left alone before error trapping starts.
        If xCell.Tag Is Nothing Then Exit Sub

        ' Resume Next makes a failing NameCheck set Err instead of jumping to the caller's error
        ' handler.
        On Error Resume Next

        '>Rename object
        Call Run.NameCheck(AcceptedName, xCell.Tag, False)

        '>Check if name accepted
        If Err.Number <> 0 Then
            ' Any error from NameCheck is reported as the name being in use, with the run name as
            ' the title.
            EvvezoTaskDialog.EvvezoMsgBox("The name " & newName & " is already in use.", MsgBoxStyle.Exclamation, Run.Name)
        End If

        ' Error trapping is reset so later failures are not swallowed by Resume Next.
        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Empty here, so copying changes no tags in this class; the copy handlers still refresh the
    ''' grid.
    ''' </summary>
    Protected Overridable Sub CopyEntity(ByRef SourceCell As DataGridViewCell, ByRef TargetCell As DataGridViewCell)


    End Sub

    ''' <summary>
    ''' Returns an empty name here; MoveEntityOnTable uses this result to find or create the row for
    ''' a renamed entity.
    ''' </summary>
    Protected Overridable Function GetEntityName(ByRef xCell As DataGridViewCell) As String

        Return ""

    End Function

End Class
