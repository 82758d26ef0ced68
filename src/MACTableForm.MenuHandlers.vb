' Handles the context menu, check box and grid events of the form's wells, nodes and modifications
' grids. Most actions go through GetActiveDGV, so they act on whichever grid is showing. Filter
' commands empty filter text and then call ApplyFilters. Assignment submenus are rebuilt from
' ParentModel each time they open, and clicks are mapped back to model objects by menu text;
' project and reporting-group changes are recorded as UserEdit groups submitted for undo.
' Selections can be saved to XML as the displayed text of one column's cells and restored later,
' and each event handler passes its exceptions to ErrorsFromGUI.
Imports System.Data.Common
Imports FUTURE.EvvezoCollapsibleSplitContainer
Imports FUTURE.EvvezoDataGridView
Imports FUTURE.EvvezoTaskDialog
Imports MathNet.Numerics.LinearAlgebra.Factorization


Partial Friend Class MACTableForm
    Inherits ModelViewControl

#Region "Members"

#End Region


#Region "Context menu handlers"
    ''' <summary>
    ''' Clears only the filter attached to the column of the current cell, leaving filters on other
    ''' columns in force.
    ''' </summary>
    Private Sub ClearFilterOnColumnToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClearFilterOnColumnToolStripMenuItem.Click
        Try
            ' FilterAndScenarioForThisColumn is called on the EvvezoDataGridView type itself; a
            ' column with no filter gives Nothing, and the handler then does nothing.
            Dim targetFilter As FilterForDgvOnColumn = EvvezoDataGridView.FilterAndScenarioForThisColumn(GetActiveDGV.CurrentCell.OwningColumn).Filter
            If targetFilter IsNot Nothing Then
                targetFilter.ClearText()
                ' ApplyFilters follows ClearText so the rows are re-filtered with the emptied
                ' text.
                GetActiveDGV.ApplyFilters()
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub



    Private Sub ClearFilterOnApprovalToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClearFilterOnApprovalToolStripMenuItem.Click
        Try
            Dim theDgv As EvvezoDataGridView = GetActiveDGV()
            ' ApprovalFilterForMainDgv gives the approval filter of the grid passed in, or Nothing
            ' when that grid has none, in which case nothing is cleared.
            Dim f As FilterForDgvOnProperty = ApprovalFilterForMainDgv(theDgv)

            If f IsNot Nothing Then
                f.ClearText()
                theDgv.ApplyFilters()
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub ClearFilterOnEnabledToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClearFilterOnEnabledToolStripMenuItem.Click
        Try
            ' Always targets the wells grid and its enabled filter, whichever grid is active.
            WellEnabledFilter.ClearText()
            WellsDGV.ApplyFilters()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub ClearAllFiltersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClearAllFiltersToolStripMenuItem.Click
        Try
            ' Every filter's text is emptied first, and the grid is then re-filtered once after
            ' the loop rather than once per filter.
            For Each f In GetActiveDGV.Filters
                f.ClearText()
            Next
            GetActiveDGV.ApplyFilters()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub dgvMACTable_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) _
        Handles WellsDGV.ColumnWidthChanged,
        NodesDGV.ColumnWidthChanged,
        ModificationsDGV.ColumnWidthChanged

        Try
            ' Width changes raised while the form is still initializing are ignored; afterwards
            ' the header grid paired with the resized grid has its columns realigned.
            If m_initializing Then Return
            AdjustHeaderColumns(CType(sender, EvvezoDataGridView))
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub AssignToReportingGroupToolStripMenuItem_DropDownOpening(sender As Object, e As EventArgs) Handles AssignToReportingGroupToolStripMenuItem.DropDownOpening
        Try
            Dim mnu As ToolStripMenuItem
            Dim mnuItems As ToolStripItemCollection = AssignToReportingGroupToolStripMenuItem.DropDownItems

            ' The submenu is emptied and rebuilt on every opening, so it lists the model's current
            ' reporting groups and earlier entries are not duplicated.
            mnuItems.Clear()
            For Each g In ParentModel.ReportingGroups
                mnu = New ToolStripMenuItem()
                mnu.Text = g.Name
                ' Each group item shares the ApplyReportingGroup handler, which identifies the
                ' group only by the item's Text.
                AddHandler mnu.Click, AddressOf ApplyReportingGroup
                mnuItems.Add(mnu)
            Next
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Handler for context menu item "Assign to Reporting Group", resulting from menu from <see cref="AssignToReportingGroupToolStripMenuItem_DropDownOpening"
    ''' </summary>
    Private Sub ApplyReportingGroup(sender As Object, e As EventArgs)
        Try
            ' Selections in the modifications grid are ignored; the wells and nodes grids proceed.
            If GetActiveDGV Is ModificationsDGV Then Return
            Dim mnu As ToolStripMenuItem = sender
            Dim rg As ReportingGroup = ParentModel.ReportingGroupFoundFromName(mnu.Text, False)
            If rg IsNot Nothing Then
                ' One UserEdit on the group collects the whole assignment, and it is submitted
                ' once after the loop.
                Dim editForGroup As New UserEdit(CType(rg, EntityInModel))
                editForGroup.Description = "Wells assigned to Reporting Group '" & rg.Name & "'"
                For Each entity As EntityInModel In GetSelectedRowEntities()
                    ' Each selected row entity is passed with the value 1.0, whether or not it
                    ' already belongs to the group.
                    rg.AddOrUpdateEntity(entity, 1.0)
                Next
                editForGroup.SubmitGroupToDbForUndoChanges()
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub ApplyCategory(sender As Object, e As EventArgs)
        Try
            Dim currentDGV = GetActiveDGV()
            If currentDGV Is ModificationsDGV Then Return
            ' Nothing is changed when the active grid has no selected visible cells.
            If currentDGV.GetSelectedVisibleCellCount = 0 Then Return
            Dim tsmi As ToolStripMenuItem = sender
            ' The test compares exact runtime types, so a tag whose type derives from
            ' Categorisation goes to the Category branch instead.
            If tsmi.Tag.GetType Is GetType(Categorisation) Then
                Dim categ As Categorisation = CType(tsmi.Tag, Categorisation)
                For Each wm As EntityInModelWithForecastProfile In SelectedEntitiesInColumn
                    ' A Categorisation tag removes that categorisation's category from each
                    ' selected entity; a Category tag, below, sets that category on each one.
                    wm.SetCategoryToNothing(categ)
                Next

            Else
                Dim cat As Category = CType(tsmi.Tag, Category)

                If cat IsNot Nothing Then
                    For Each wm As EntityInModelWithForecastProfile In SelectedEntitiesInColumn
                        wm.SetCategory(cat)
                    Next
                End If
            End If
            ' Rows are refreshed after either branch so the grid shows the changed categories.
            RefreshTableRows()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub AssignToProjectToolStripMenuItem_DropDownOpening(sender As Object, e As EventArgs) Handles AssignToProjectToolStripMenuItem.DropDownOpening
        Try
            Dim myMenuItem As ToolStripMenuItem
            Dim mainMenuItems As ToolStripItemCollection = AssignToProjectToolStripMenuItem.DropDownItems
            ' Rebuilt on each opening, like the reporting-group submenu, so the lists follow the
            ' model's current projects.
            mainMenuItems.Clear()
            Dim projectGroupDropItems As ToolStripItemCollection   'Drop-down items for a project group

            'only include Project Groups, or individual projects, depending on what is specified in this model.
            If ParentModel.UseProjectGroups Then
                For Each PG In ParentModel.ProjectGroups

                    ' When the model uses project groups, each group becomes a submenu holding its
                    ' own projects.
                    myMenuItem = New ToolStripMenuItem With {.Text = PG.Name}
                    mainMenuItems.Add(myMenuItem)
                    projectGroupDropItems = myMenuItem.DropDownItems
                    For Each P In PG.Projects
                        AddProjectToDropDownItems(P, projectGroupDropItems)
                    Next
                    ' A group with no projects is still listed, but disabled.
                    If projectGroupDropItems.Count = 0 Then myMenuItem.Enabled = False
                Next
                ' Projects outside every group get their own "Ungrouped Projects" submenu, added
                ' only when at least one exists.
                Dim ungrouped As List(Of Project) = ParentModel.UngroupedProjects
                If ungrouped.Count > 0 Then
                    myMenuItem = New ToolStripMenuItem With {.Text = "Ungrouped Projects"}
                    mainMenuItems.Add(myMenuItem)
                    projectGroupDropItems = myMenuItem.DropDownItems
                    For Each P In ungrouped
                        AddProjectToDropDownItems(P, projectGroupDropItems)
                    Next
                End If
            Else
                ' Without project groups, the projects are listed directly in the top-level
                ' submenu.
                For Each p In ParentModel.Projects
                    AddProjectToDropDownItems(p, mainMenuItems)
                Next

            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Every project item, at any menu depth, gets the same ApplyProject handler, which looks the
    ''' project up again from the item's Text.
    ''' </summary>
    Private Sub AddProjectToDropDownItems(ProjToAdd As Project, MyDropDownItems As ToolStripItemCollection)
        Dim PItem As New ToolStripMenuItem With {.Text = ProjToAdd.Name}
        AddHandler PItem.Click, AddressOf ApplyProject
        MyDropDownItems.Add(PItem)
    End Sub


    Private Sub ApplyProject(sender As Object, e As EventArgs)
        Try
            Dim currentDGV As EvvezoDataGridView = GetActiveDGV()
            ' Unlike reporting groups, project assignment is refused for the nodes grid rather
            ' than the modifications grid.
            If currentDGV Is NodesDGV Then Return
            If currentDGV.GetSelectedVisibleCellCount() = 0 Then Return
            Dim tsmi As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            Dim p As Project = ParentModel.ProjectFoundFromName(tsmi.Text, False)
            If p Is Nothing Then Return
            ' Parent edit for the whole command; a child edit is attached to it for each activity
            ' that actually changes.
            Dim editForProject As New UserEdit(ParentModel, "Wells etc assigned to Project '" & p.Name & "'")
            Dim activity As ActivityBase
            For Each WOapp As EntityInModel In Me.GetSelectedEntities
                activity = WOapp
                ' Only activities not already in p get a child edit. For example, with 5 selected
                ' entities of which 2 are already in p, 3 child edits are created and 3 projects
                ' change.
                If activity.Project IsNot p Then
                    Dim editForWell As New UserEdit(CType(activity, EntityInModel), editForProject)
                    activity.Project = p
                End If
            Next
            ' LowerEdits counts the child edits, so zero means every selected activity was already
            ' in p.
            If editForProject.LowerEdits.Count > 0 Then
                ' If any actual changes have been made, then the MainEdit will be adopted by the Undo List
                editForProject.SubmitGroupToDbForUndoChanges()
                ' Only the selected rows of the active grid are refreshed, not the whole table.
                For Each activity In GetSelectedRowEntities()
                    RefreshRowDetails(activity, GetActiveDGV())
                Next
            Else
                'nothing has changed, so discard the UserEdit
                editForProject.Delete()
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 'Cells with qualifying tags on selected rows of the CurrentDGV.
    ''' </summary>
    ''' <returns> A list containing each selected instance of a class.</returns>
    Public ReadOnly Property SelectedEntitiesInColumn() As HashSet(Of EntityInModel)
        Get
            ' Collects the distinct entities behind a single-column selection; a selection
            ' spanning several columns gives an empty set.
            Dim thisEntity As EntityInModel
            Dim SelectedEntities As New HashSet(Of EntityInModel)
            Dim MyCurrentDGV As EvvezoDataGridView = GetActiveDGV()
            If MyCurrentDGV.IsSelectionSingleColumn Then
                For Each c In MyCurrentDGV.SelectedVisibleCells
                    ' Entity tags on the selected cells themselves are tried first.
                    thisEntity = CType(c.Tag, EntityInModel)
                    If thisEntity IsNot Nothing Then SelectedEntities.Add(thisEntity)
                Next

                'Enable selecting a whole column for applying a category to
                If SelectedEntities.Count = 0 Then
                    For Each c In MyCurrentDGV.SelectedVisibleCells
                        thisEntity = CType(c.OwningRow.Tag, EntityInModel)
                        If thisEntity IsNot Nothing Then SelectedEntities.Add(thisEntity)
                    Next
                End If
            End If
            ' The HashSet keeps each entity once, even when several selected cells point to it.
            Return SelectedEntities
        End Get
    End Property

    ''' <summary>
    ''' Saves current selection of cells to a file in XML format in the CurrentDGV
    ''' </summary>
    Private Sub SaveCurrentSelectionToFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveCurrentSelectionToFileToolStripMenuItem.Click
        Try
            Dim MyDGV As EvvezoDataGridView = GetActiveDGV()
            ' The saved file records one column header as its origin, so a multi-column selection
            ' is refused.
            If MyDGV.IsSelectionSingleColumn = False Then
                EvvezoMessageBox.Show("You can save only a selection from a single column. ",
                                    "Selection from multiple columns",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                Return
            End If

            ' A single selected cell or none is refused, so at least two cells must be selected.
            If MyDGV.GetSelectedVisibleCellCount <= 1 Then
                EvvezoMessageBox.Show("First, use left-hand mouse button to select multiple items in a single column.",
                                                   "No selection currently made",
                                                   MessageBoxButtons.OK,
                                                   MessageBoxIcon.Information)
                Return
            End If

            Dim fDialog As New SaveFileDialog()
            With fDialog
                .FileName = ""
                .Title = "Save Current Selection of Cells as"
                .OverwritePrompt = False
                .InitialDirectory = MyFutureUserSettings.SelectionXmlDirectory
                .Filter = "XML files (*.xml)|*.xml*|Text files (*.txt)|*.txt*|All files (*.*)|*.*"
                ' Cancelling the dialog or leaving the name empty returns the cursor to default
                ' and stops without writing.
                If Not .ShowDialog(fMainForm) = DialogResult.OK Or .FileName.Length = 0 Then
                    SetMicePointers(Cursors.Default)
                    Exit Sub
                End If
                ' The chosen folder is stored in user settings before any extension is added, so
                ' the next save starts there.
                MyFutureUserSettings.SelectionXmlDirectory = My.Computer.FileSystem.GetParentPath(.FileName)
                ' Only the file name part of the full path is checked for an extension. For
                ' example, "C:\data.v2\wells" becomes "C:\data.v2\wells.xml", while
                ' "C:\data\wells.txt" is kept.
                If Not System.IO.Path.HasExtension(.FileName) Then .FileName = Trim(.FileName) & ".xml"
            End With 'fDialog

            Dim fName As String = fDialog.FileName
            ' Only the path is needed after this point, so the dialog is disposed before the file
            ' is written.
            fDialog.Dispose()
            fDialog = Nothing

            Dim SelectionforFile As New SerializableSelectionOfNames()
            ' The header text of the current cell's column is stored so that reading can find the
            ' same column by name.
            SelectionforFile.Origin = MyDGV.Columns(MyDGV.CurrentCell.ColumnIndex).HeaderText

            For Each Cell In MyDGV.SelectedVisibleCells
                ' The displayed text of each cell is saved, not its tag, so reading matches cells
                ' by that same text.
                SelectionforFile.Names.Add(Cell.FormattedValue.ToString)
            Next
            SelectionforFile.WriteToFile(fName)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Reads selection of cells in the CurrentDGV from a file in XML format.
    ''' </summary>
    Private Sub ReadSelectionFromFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReadSelectionFromFileToolStripMenuItem.Click
        Try
            GetActiveDGV() 'This dgv must be active when selection is restored to column.
            ' The dialog is given the name of the user setting that holds its starting folder; the
            ' Finally block disposes it even when reading the file fails.
            Dim ofd As New FutureOpenFileDialog("SelectionXmlDirectory")
            Try
                With ofd.OFD
                    .FileName = ""
                    .Title = "Select XML File Containing Saved Selection"
                    If .ShowDialog(fMainForm) = DialogResult.OK Then
                        ' A file chosen in the dialog is read fully before any cell is selected.
                        Dim restoredSelection As SerializableSelectionOfNames = SerializableSelectionOfNames.GetFromFile(.FileName)
                        SelectCellsFromSerializableSelection(restoredSelection)
                    End If
                End With
            Finally
                ofd.Dispose()
            End Try
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Makes selection of column cells for each name stored in the <see cref="SerializableSelectionOfNames">.
    ''' So that the selection can include cells that are currently filtered out,
    ''' any existing filters on the relevant column must therefore be cleared first.
    '''  Note that CurrentDGV is assumed to have the same number of rows, in the same order of RowIDs, as when the selection was made 
    ''' </summary>
    ''' <param name="Selection"></param>
    Private Sub SelectCellsFromSerializableSelection(Selection As SerializableSelectionOfNames)

        Dim MyCurrentDGV As EvvezoDataGridView = GetActiveDGV() 'This dgv must be active when selection is restored to column.
        ' Looks for the column whose header matches the saved origin; with no match, the current
        ' cell's column is used instead.
        Dim OriginIndex As Integer = -1
        For Each Col As DataGridViewColumn In MyCurrentDGV.Columns
            If Col.HeaderText = Selection.Origin Then
                OriginIndex = Col.Index
                Exit For
            End If
        Next
        If OriginIndex = -1 Then
            OriginIndex = MyCurrentDGV.CurrentCell.ColumnIndex
        End If
        'First clear any Filters on the appropriate column: otherwise filtered cells cannot be selected.
        If MyCurrentDGV.ActiveFilters.Count > 0 Then
            Dim myCell As DataGridViewCell
            Dim IsFiltered As Boolean = False
            ' Filters are cleared only when a saved name is actually hidden in the origin column;
            ' if every matching cell is already visible, the filters stay as they are.
            For ir As Integer = 0 To MyCurrentDGV.Rows.Count - 1
                myCell = MyCurrentDGV.Rows(ir).Cells(OriginIndex)
                If Not myCell.Visible Then
                    If Selection.Names.Contains(myCell.FormattedValue.ToString) Then
                        IsFiltered = True
                        Exit For
                    End If
                End If
            Next
            If IsFiltered Then
                ' Every filter of the grid is cleared, not just the one on the origin column.
                For Each filter As FilterForDgv In MyCurrentDGV.Filters
                    filter.ClearText()
                Next
                MyCurrentDGV.ApplyFilters()
            End If
        End If

        'Then make the selections;
        Dim FoundNames As New HashSet(Of String)
        ' The previous selection is dropped so that only the restored names end up selected.
        MyCurrentDGV.ClearSelection()
        For ir As Integer = 0 To MyCurrentDGV.Rows.Count - 1
            Dim myCell As DataGridViewCell = MyCurrentDGV.Rows(ir).Cells(OriginIndex)
            Dim thisFormattedValue As String = myCell.FormattedValue.ToString
            ' Each row whose displayed text matches a saved name is selected; FoundNames records
            ' distinct matches, so a name repeated across rows counts once.
            If Selection.Names.Contains(thisFormattedValue) Then
                myCell.Selected = True
                FoundNames.Add(thisFormattedValue)
            End If
        Next

        ' For example, with 10 saved names and 8 distinct matches, namesNotFound is 2, which gives
        ' the plural message listing the 2 missing names in alphabetical order.
        Dim namesNotFound As Integer = Selection.Names.Count - FoundNames.Count
        If namesNotFound > 0 Then
            Dim MsgDetail As New System.Text.StringBuilder
            Dim MsgAbstract As String
            ' Names not found are sorted so the warning lists them in a stable order.
            Dim orderedNamesNotFound As List(Of String) = Selection.Names.Except(FoundNames).OrderBy(Function(n) n).ToList
            If namesNotFound = 1 Then
                MsgAbstract = FoundNames.Count.ToString & " names successfully found, but one name was not found."
                MsgDetail.AppendLine("The following item was not found:")
                MsgDetail.AppendLine(orderedNamesNotFound.First)
            Else
                MsgAbstract = FoundNames.Count.ToString & " names successfully found, but " & namesNotFound.ToString & " names were not found. "
                MsgDetail.AppendLine("The following items were not found:")
                MsgDetail.AppendGroupedList(", ", orderedNamesNotFound, 0, 0, "") 'Group names not found
            End If
            ShowWarningMessage(FUTURE.fMainForm, MsgAbstract, "Some names not found", "Read Selection from File", MsgDetail.ToString)
        End If
    End Sub


    Private Sub dgvMACTable_Paint(sender As Object, e As PaintEventArgs) _
        Handles WellsDGV.Paint,
        NodesDGV.Paint,
        ModificationsDGV.Paint

        Try
            If m_initializing Then Return
            Dim MyDGV As EvvezoDataGridView = CType(sender, EvvezoDataGridView)
            ' Each paint copies the grid's horizontal scroll offset to its paired header grid, so
            ' the header scrolls in step with the rows.
            GetDGVInfo(MyDGV).HeaderDGV.HorizontalScrollingOffset = MyDGV.HorizontalScrollingOffset
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub ViewParentNetworkToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewParentNetworkToolStripMenuItem.Click
        Try
            ' Only the row of the first selected visible cell is used; its tag is cast to Node,
            ' and a row with no tag shows nothing.
            Dim MyNode = CType(GetActiveDGV.SelectedVisibleCells(0).OwningRow.Tag, Node)
            If MyNode IsNot Nothing Then ParentModelGUI.DisplayMapView(MyNode.ParentEntity)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub ShowHideSummaryAndApprovalPDetailsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowHideSummaryAndApprovalPDetailsToolStripMenuItem.Click
        Try
            ' Toggles the bottom summary and approval panel that belongs to whichever grid is
            ' active.
            Dim myActiveSplitPanel As EvvezoCollapsibleSplitContainer = GetDGVInfo(GetActiveDGV()).SplitPanel
            SetSplitPanelCollapsedState(myActiveSplitPanel, Not myActiveSplitPanel.IsCollapsed)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub SetSplitPanelCollapsedState(activeSplitPanel As EvvezoCollapsibleSplitContainer, shouldBeCollapsed As Boolean)
        ' A collapsed panel gets a 1-pixel splitter and an expanded one a 5-pixel splitter.
        activeSplitPanel.IsCollapsed = shouldBeCollapsed
        If activeSplitPanel.IsCollapsed Then
            activeSplitPanel.SplitterWidth = 1
        Else
            activeSplitPanel.SplitterWidth = 5
        End If


        ' The state is saved to the user setting of the matching panel; a panel other than these
        ' three changes state without being saved.
        If activeSplitPanel Is WellSplitPanel Then
            MyFutureUserSettings.HideWellApprovalsBottomPanel = activeSplitPanel.IsCollapsed
        ElseIf activeSplitPanel Is NodesSplitPanel Then
            MyFutureUserSettings.HideNodeApprovalsBottomPanel = activeSplitPanel.IsCollapsed
        ElseIf activeSplitPanel Is ModificationsSplitPanel Then
            MyFutureUserSettings.HideModificationsApprovalsBottomPanel = activeSplitPanel.IsCollapsed
        End If

    End Sub

    Private Sub CheckHistoricalsButton_Click(sender As Object, e As EventArgs) Handles CheckHistoricalsButton.Click

        Try
            ' The wait cursor covers only construction of the dialog and is reset before the
            ' dialog is shown modally.
            SetMicePointers(Cursors.WaitCursor)
            Dim theDatabasePeek = New CheckAgainstHistoricals
            SetMicePointers(Cursors.Default)
            theDatabasePeek.ShowDialog(fMainForm)
            ' After the modal dialog returns it is closed and then disposed.
            theDatabasePeek.Close()
            theDatabasePeek.Dispose()

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub
    Private Sub DisplayOptionCheckBoxCheckedChanged _
        (sender As Object, e As EventArgs) Handles DisplayWellsItalicsCheckBox.CheckedChanged, DisplayWellsStrikeOutCheckBox.CheckedChanged, DisplayNodesStrikeOutCheckBox.CheckedChanged, DisplayNodesItalicsCheckBox.CheckedChanged

        Try
            If m_initializing Then Return
            ' While the modifications grid is active, the check box change is neither applied nor
            ' saved.
            If GetActiveDGV() Is ModificationsDGV Then Return
            ' Rows of the active grid are redrawn first, then the option belonging to the check
            ' box that raised the event is stored in user settings.
            RefreshTableRows(GetActiveDGV())
            If sender Is DisplayWellsItalicsCheckBox Then
                MyFutureUserSettings.ItalicizeInjectionWells = DisplayWellsItalicsCheckBox.Checked
            ElseIf sender Is DisplayWellsStrikeOutCheckBox Then
                MyFutureUserSettings.StrikeoutDisabledWells = DisplayWellsStrikeOutCheckBox.Checked
            ElseIf sender Is DisplayNodesItalicsCheckBox Then
                MyFutureUserSettings.ItalicizeInjectionNodes = DisplayNodesItalicsCheckBox.Checked
            ElseIf sender Is DisplayNodesStrikeOutCheckBox Then
                MyFutureUserSettings.StrikeoutDisabledNodes = DisplayNodesStrikeOutCheckBox.Checked
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub UpdateSummaryAndApprovalTables(mainDGV As EvvezoDataGridView)
        If m_initializing Then Return 'This seems necessary because control may be enabled when tabPage becomes active.

        'Update the info in the two bottom panels
        UpdateSummaryTable(mainDGV)
        ' The summary table is updated before the approval table, both from the same grid.
        UpdateApprovalTable(mainDGV)
    End Sub

    Private Sub dgvMACTable_KeyUp(sender As Object, e As KeyEventArgs) _
        Handles WellsDGV.KeyUp, NodesDGV.KeyUp,
        ModificationsDGV.KeyUp

        Try
            ' Runs after keyboard and mouse actions, so the bottom panels follow selection changes
            ' made either way.
            UpdateSummaryAndApprovalTables(GetActiveDGV)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub dgvMACTable_MouseUp(sender As Object, e As MouseEventArgs) _
        Handles WellsDGV.MouseUp, NodesDGV.MouseUp,
        ModificationsDGV.MouseUp

        Try
            UpdateSummaryAndApprovalTables(GetActiveDGV())
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Friend Overrides Function IsCutAllowed() As Boolean
        ' Cutting needs the base check to pass and a selection from one column in which every
        ' selected visible cell carries a tag.
        If MyBase.IsCutAllowed Then
            Dim myDgv As EvvezoDataGridView = GetActiveDGV()
            If myDgv.IsSelectionSingleColumn Then
                For Each c As DataGridViewCell In myDgv.SelectedVisibleCells
                    ' A single untagged cell blocks the whole cut, with a warning.
                    If c.Tag Is Nothing Then
                        EvvezoMessageBox.Show("The selection contains items that cannot be sent To the clipboard.",
                                               "Cut Operation Failed",
                                               MessageBoxButtons.OK,
                                               MessageBoxIcon.Warning)
                        Return False
                    End If
                Next
                Return True
            Else
                ' A selection spanning several columns is refused with a warning, and the function
                ' then returns False.
                EvvezoMessageBox.Show("Please select items of the same type.",
                                       "Cut Operation Failed",
                                       MessageBoxButtons.OK,
                                       MessageBoxIcon.Warning)
            End If
        End If
        Return False
    End Function

    Friend Overrides Function GetDataForWindowsClipboard() As DataObject
        ' Clipboard content comes from the active grid's own selected cells.
        Return GetActiveDGV().GetClipboardContent()
    End Function


    Private Sub IncludeDisabledWellsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles IncludeDisabledWellsCheckBox.CheckedChanged
        Try
            ' Both reservoir summary check boxes trigger the same full rebuild of the reservoir
            ' summary table.
            UpdateReservoirSummaryTable()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub DisplayFieldCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles DisplayFieldCheckBox.CheckedChanged
        Try
            UpdateReservoirSummaryTable()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
#End Region

#Region "Payload Events functions"
    Private Sub m_Model_ModelPropertiesEdited(e As FutureEventArgs) Handles m_Model.ModelPropertiesEdited
        Try
            ' Model property and scenario edits both call SetFullRefreshRequired instead of
            ' refreshing rows here.
            SetFullRefreshRequired()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Overloads Sub m_Model_ScenariosEdited(e As FutureEventArgs) Handles m_Model.ScenariosEdited
        Try
            SetFullRefreshRequired()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub


#End Region '#Region "Payload Events functions"

End Class 'MACtable
