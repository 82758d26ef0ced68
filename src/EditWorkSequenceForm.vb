''' <summary>
''' Edits one work sequence: sequence-level fields (name, currency, cash flow, keep-schedule flag)
''' are read from and written to the model-level WorkSequence, while the start date, costs per day
''' and the ordered list of WorkItems live on the scenario-level WorkSequenceProperties.
''' ReadFormDataFromEntity_EntitySpecificPortion fills the controls and rebuilds the grid through
''' RefreshTable, and each grid row keeps its WorkItem in the Tag of its clmID cell, so edits, moves
''' and deletes reach the model through that Tag or through the row index. Every user edit changes
''' the model directly, then calls NotifyPropertyChanged and, for most edits,
''' RaiseUserActionCompletionEvents. The m_initialising, m_ReadingFormDataFromEntity and
''' IsTableReady flags stop change events fired by the form's own filling from being written back.
''' Costs are shown scaled by RunToGuiCostFactor and divided by it again when stored.
''' </summary>
Friend Class EditWorkSequenceForm
    Inherits EditRunEntityForm
    ''' <summary>
    ''' True only while the constructor runs InitializeComponent and applies fonts, so change
    ''' handlers fired by designer setup are ignored.
    ''' </summary>
    Private m_initialising As Boolean
    ''' <summary>
    ''' False while RefreshTable fills the grid, so CellValueChanged does not treat its own cell
    ''' writes as user edits.
    ''' </summary>
    Private IsTableReady As Boolean = False
    Private ProjectID As Integer
    Private ProjectStartDate As Date
    Private ProjectMinutesPerDay As Double
    ''' <summary>
    ''' Model costs are multiplied by this for display and divided by it on input, e.g. a stored
    ''' cost of 2,500,000 shows as 2.5 and typing 3 stores 3,000,000.
    ''' </summary>
    Public RunToGuiCostFactor As Double = 0.000001

#Region "Properties of the class accessing model objects"
    ''' <summary>
    ''' Model-level view of the edited entity, used for name, currency, cash flow and the
    ''' keep-schedule flag.
    ''' </summary>
    Public ReadOnly Property GUIWorkSequence() As WorkSequence
        Get
            Return CType(MyModelEntity, WorkSequence)
        End Get
    End Property

    ''' <summary>
    ''' Scenario-level view of the entity, holding the start date, costs per day and the work items
    ''' shown in the grid.
    ''' </summary>
    Public ReadOnly Property DataWorkSequence() As WorkSequenceProperties
        Get
            Return CType(MyScenarioEntity, WorkSequenceProperties)
        End Get
    End Property
#End Region

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        m_initialising = True

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' NextEntityButton and PreviousEntityButton are passed to the font helper separately from
        ' the rest of the form.
        Call FormTools.ApplyOSFontFiltered(Me, NextEntityButton, PreviousEntityButton)
        m_initialising = False
        dgvWorkSequenceTable.DoubleBuffered(True)
        ' Colour cells get a colour-picker browse button; their value is kept as an HTML colour
        ' string (see RefreshTable).
        ColorColumn.BrowseButtonType = DataGridViewTextBoxBrowseColumn.BrowseButtonTypes.BrowseColor
        ' The picker and the start and finish columns share one stored date format, so dates read
        ' the same in both places.
        StartDateBox.Format = DateTimePickerFormat.Custom
        StartDateBox.CustomFormat = FutureApp.StoredDateFormat
        clmStart.DefaultCellStyle.Format = FutureApp.StoredDateFormat
        clmFinish.DefaultCellStyle.Format = FutureApp.StoredDateFormat
        Call SetCommonPropertiesControlColor()
        ' Name edits are checked by the base form's EntityName_Validating handler.
        AddHandler seqNameBox.Validating, AddressOf EntityName_Validating
        fMainForm.SetHelpTopicID(Me, 1059)
    End Sub
#End Region

#Region "Working with the Table"
    Private Sub addItemButton_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles addItemButton.Click
        Try
            ' Errors are reported to the user and the completion events are still raised, so the
            ' rest of the GUI is told the action ended.
            InsertWorkItemsAtCurrentRow()
        Catch ex As Exception
            Call Utilities.ErrorsFromGUI(True, ex)
            Call MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)

        End Try
    End Sub

    Private Sub RowInsertClicked(ByVal sender As Object, ByVal e As System.ComponentModel.HandledEventArgs) Handles dgvWorkSequenceTable.RowInsertThroughContextMenuClicked
        Try
            InsertWorkItemsAtCurrentRow()
            ' Marks the context-menu insert as done here, so the grid does not add a row of its
            ' own.
            e.Handled = True
        Catch ex As Exception
            Call Utilities.ErrorsFromGUI(True, ex)
            Call MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one new WorkItem for each row that has a selected cell, placing each at that row's
    ''' index; with nothing selected a grid row is appended and selected first, so the single new
    ''' item lands at the end. Rows are taken in ascending index order before inserting.
    ''' </summary>
    Private Sub InsertWorkItemsAtCurrentRow()
        Dim selectedRows = dgvWorkSequenceTable.GetRowsWithSelectedCells.OrderBy(Function(x) x.Index).ToList
        If Not selectedRows.Any Then
            Dim RowIndex As Integer = dgvWorkSequenceTable.Rows.Add
            dgvWorkSequenceTable.Rows(RowIndex).Selected = True
            selectedRows.Add(dgvWorkSequenceTable.Rows(RowIndex))
        End If
        Dim WorkItems = DataWorkSequence
        For Each row As DataGridViewRow In selectedRows
            ' The new item is named from the sequence's current count, e.g. with 3 items it is
            ' called "WorkItem 4".
            Dim newItem As New WorkItem(WorkItems, "WorkItem " & WorkItems.Count + 1)
            newItem.MoveTo(row.Index, newItem.ParentSequenceProperties)
        Next
        ' The selection is saved before the completion events cause the table to be rebuilt, and
        ' RestoreSavedSelection puts it back after.
        dgvWorkSequenceTable.StoreSelection(True)
        MyModelEntity.NotifyPropertyChanged("InsertWorkItemsAtCurrentRow")
        MyModelEntity.RaiseUserActionCompletionEvents(Me)
    End Sub

    Private Sub deleteItemButton_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles deleteItemButton.Click
        Try
            DeleteSelectedWorkItems()
        Catch ex As Exception
            Call Utilities.ErrorsFromGUI(True, ex)
            Call MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub RowsDeleteClicked(ByVal sender As Object, ByVal e As System.ComponentModel.HandledEventArgs) Handles dgvWorkSequenceTable.RowsDeleteThroughContextMenuClicked
        Try
            DeleteSelectedWorkItems()
            e.Handled = True
        Catch ex As Exception
            Call Utilities.ErrorsFromGUI(True, ex)
            Call MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the WorkItem held in the Tag of each selected row. It stops with a warning when
    ''' every row is selected, so a sequence always keeps at least one item; a selection of nothing
    ''' does nothing.
    ''' </summary>
    Private Sub DeleteSelectedWorkItems()
        Dim Rows = dgvWorkSequenceTable.GetRowsWithSelectedCells()
        If Not Rows.Any Then
            Exit Sub
        End If
        If Rows.Count >= dgvWorkSequenceTable.RowCount Then
            Call MsgBox("You cannot have a work sequence with nothing in it. Click on 'Type' if you need to change to another type of work item.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' The selection is stored both before and after the deletes; the second call records
        ' whatever selection the grid has once the items are gone.
        dgvWorkSequenceTable.StoreSelection(True)
        For Each row As DataGridViewRow In Rows
            CType(row.Cells("clmID").Tag, WorkItem).Delete()
        Next
        dgvWorkSequenceTable.StoreSelection(True)
        MyModelEntity.NotifyPropertyChanged("DeleteSelectedWorkItems")
        MyModelEntity.RaiseUserActionCompletionEvents(Me)

    End Sub


#End Region

    Private Sub SetCommonPropertiesControlColor()
        seqNameBox.BackColor = commonPropertiesColor
        CashFlowComboBox.BackColor = commonPropertiesColor
        CurrencyComboBox.BackColor = commonPropertiesColor
    End Sub


    ''' <summary>
    ''' Nothing entity-specific is needed here; every control writes its value to the model in its
    ''' own change handler.
    ''' </summary>
    Friend Overrides Sub SetModelEntity_EntitySpecificPortion()
    End Sub

    ''' <summary>
    ''' Fills the currency and cash-flow drop-downs from the parent model's lists; Clear avoids
    ''' duplicates if the form loads again.
    ''' </summary>
    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        Me.CurrencyComboBox.Items.Clear()
        For Each ValidValue As String In MyModelEntity.ParentModel.Currencies
            Me.CurrencyComboBox.Items.Add(ValidValue)
        Next
        Me.CashFlowComboBox.Items.Clear()
        For Each ValidValue As String In MyModelEntity.ParentModel.CashFlows
            Me.CashFlowComboBox.Items.Add(ValidValue)
        Next
    End Sub
    ''' <summary>
    ''' Empty because each control already writes its value to the model when it changes.
    ''' </summary>
    Friend Overrides Sub WriteFormDataToEntity()
    End Sub

    ''' <summary>
    ''' Fills the controls while the base class's reading flag is set, so the change handlers skip
    ''' them; costs per day is scaled for display. The grid is rebuilt and its saved selection
    ''' restored last.
    ''' </summary>
    Protected Overrides Sub ReadFormDataFromEntity_EntitySpecificPortion()
        With GUIWorkSequence
            Me.CurrencyComboBox.Text = .CurrencyUnit
            Me.CashFlowComboBox.Text = .CashFlowName
            Me.seqNameBox.Text = .Name
            Me.KeepSkedCheckBox.Checked = .KeepScheduleDuringCalculation
        End With
        With DataWorkSequence
            Me.StartDateBox.Value = .StartDate
            Me.CostsPerDayTextBox.Text = CStr(.CostsPerDay * RunToGuiCostFactor)
        End With
        Call RefreshTable()
        Call dgvWorkSequenceTable.RestoreSavedSelection(True)
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from the scenario's work items, one row per item in sequence order, so a
    ''' row index equals the item's index in DataWorkSequence, as moveRowItems expects. The total
    ''' cost box is updated at the same time.
    ''' </summary>
    Private Sub RefreshTable()
        Dim WorkSeqProps = DataWorkSequence
        Me.CostTextBox.Text = CStr(WorkSeqProps.GetTotalCost * RunToGuiCostFactor)
        IsTableReady = False
        ' Setting RowCount adds or removes rows to match the item count; the cells of each
        ' remaining row are then overwritten.
        Me.dgvWorkSequenceTable.RowCount = WorkSeqProps.WorkItems.Count
        For i As Integer = 0 To WorkSeqProps.WorkItems.Count - 1
            Dim WorkItemProps = WorkSeqProps.WorkItems(i)
            Dim Row = Me.dgvWorkSequenceTable.Rows(i)
            With WorkItemProps
                Row.Cells("clmID").Value = .CurrentPlaceInSequence
                ' The Tag is the link from a grid row back to its WorkItem, used by every edit,
                ' delete and validation handler.
                Row.Cells("clmID").Tag = WorkItemProps
                Row.Cells("clmType").Value = .WorkItemType.ToString

                Dim NameCell = CType(Row.Cells("clmName"), DataGridViewComboBoxCell)
                ' A combo-box cell only accepts a value that is in its Items list, so the name is
                ' added there before it is set as the value.
                NameCell.Items.Add(.Name)
                NameCell.Value = .Name
                Row.Cells("clmCost").Value = .FixedCostElement * RunToGuiCostFactor
                Row.Cells("clmTotalCost").Value = .TotalCost * RunToGuiCostFactor
                Row.Cells("clmDuration").Value = .Duration
                Row.Cells("clmStart").Value = .StartDate
                Row.Cells("clmFinish").Value = .FinishDate
                ' Stored as an HTML string such as "#FF0000"; CellValueChanged turns it back into
                ' a Color with DiagramUtilities.TryGetColor.
                Row.Cells("ColorColumn").Value = ColorTranslator.ToHtml(.ItemColor)
                Row.Cells("clmRemarks").Value = .Remarks
            End With
        Next

        IsTableReady = True
    End Sub

    Private Sub moveButton_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles moveUpButton.Click, moveDownButton.Click
        Try
            ' One handler serves both buttons; the sender decides the direction.
            If eventSender Is moveUpButton Then
                Call moveRowItems(True)
            Else
                Call moveRowItems(False)
            End If
        Catch ex As Exception
            Call Utilities.ErrorsFromGUI(True, ex)
            Call MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    ''' <summary>
    ''' Moves every row with a selected cell one step up or down, moving the same WorkItem in the
    ''' model and shifting the selection with it. Rows are handled nearest the moving edge first,
    ''' ascending for up and descending for down, so a row never moves into the place of a selected
    ''' row that has not moved yet.
    ''' </summary>
    Private Sub moveRowItems(ByVal isMoveUp As Boolean)
        Dim rowCount As Integer
        Dim RowsToMove As List(Of DataGridViewRow)
        If isMoveUp Then
            rowCount = -1
            RowsToMove = dgvWorkSequenceTable.GetRowsWithSelectedCells.OrderBy(Function(x) x.Index).ToList
        Else
            rowCount = 1
            RowsToMove = dgvWorkSequenceTable.GetRowsWithSelectedCells.OrderByDescending(Function(x) x.Index).ToList
        End If
        If RowsToMove.Any Then
            ' After sorting, the first row is the one nearest the edge; if it is already at the
            ' top or bottom the whole move is skipped, so the block of selected rows keeps its
            ' shape.
            If isMoveUp AndAlso RowsToMove.First.Index = 0 Then
                Exit Sub
            End If
            If Not isMoveUp AndAlso RowsToMove.First.Index = dgvWorkSequenceTable.RowCount - 1 Then
                Exit Sub
            End If

            dgvWorkSequenceTable.ClearSelection()
            Dim WorkItems = DataWorkSequence
            For Each row As DataGridViewRow In RowsToMove
                ' Relies on grid rows matching the model order; e.g. moving rows 2 and 3 up moves
                ' item 2 to 1 and then item 3 to 2, and rows 1 and 2 become selected.
                WorkItems(row.Index).Move(rowCount)
                dgvWorkSequenceTable.Rows(row.Index + rowCount).Selected = True
            Next
            dgvWorkSequenceTable.StoreSelection(True)
            MyModelEntity.NotifyPropertyChanged("moveRowItems")
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        End If
    End Sub
    ''' <summary>
    ''' Stores the new start date and recalculates the item dates from it. This also runs when
    ''' ImportExcel sets the picker, so the sequence start is updated before imported items are
    ''' added.
    ''' </summary>
    Private Sub StartDateBox_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles StartDateBox.ValueChanged
        Try
            If m_initialising OrElse m_ReadingFormDataFromEntity Then Exit Sub
            Dim WorkSeqProps = DataWorkSequence
            WorkSeqProps.StartDate = StartDateBox.Value
            WorkSeqProps.CalculateDates()
            MyModelEntity.NotifyPropertyChanged("StartDateBox_ValueChanged")
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Call Utilities.ErrorsFromGUI(True, ex)
            Call MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

#Region " Table Interaction"
    ''' <summary>
    ''' Rebuilds the name editor's list each time it opens. An "Other" item gets a free-text box;
    ''' any other type gets a sorted drop-down of the activities eligible for that type, which is
    ''' opened at once with the current name selected.
    ''' </summary>
    Private Sub dgvWorkSequenceTable_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgvWorkSequenceTable.EditingControlShowing
        Try
            If Me.dgvWorkSequenceTable.CurrentCellAddress.X = Me.clmName.Index Then
                Dim Box As ComboBox = CType(e.Control, ComboBox)
                Box.Items.Clear()
                Dim item As WorkItem = CType(dgvWorkSequenceTable("clmID", dgvWorkSequenceTable.CurrentCellAddress.Y).Tag, WorkItem)
                If item.WorkItemType = WorkItem.WorkItemTypes.Other Then
                    Box.DropDownStyle = ComboBoxStyle.Simple
                    Box.Text = item.Name
                Else
                    Box.DropDownStyle = ComboBoxStyle.DropDownList
                    Box.Sorted = True
                    For Each abp In Me.DataWorkSequence.ParentScenario.GetAllActivityBasePropertiesEligibleForWorkSequence(item.WorkItemType)
                        Box.Items.Add(abp.Name)
                    Next abp
                    ' The item's own activity is added too, so its current name is present in the
                    ' list and can be selected.
                    If item.ActivityBaseProps IsNot Nothing Then
                        Box.Items.Add(item.ActivityBaseProps.Name)
                    End If
                    Box.DroppedDown = True
                    Box.SelectedItem = item.Name
                End If


            End If
        Catch ex As Exception
            Call Utilities.ErrorsFromGUI(True, ex)
        End Try
    End Sub
    ''' <summary>
    ''' For the name column, an empty entry is replaced by a type-specific placeholder such as
    ''' "&lt;Choose well&gt;", and any name is added to the cell's Items so the combo cell accepts
    ''' it. Duration and cost must be non-negative numbers; setting e.Cancel keeps the editor open
    ''' until they are.
    ''' </summary>
    Private Sub dgvWorkSequenceTable_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvWorkSequenceTable.CellValidating
        Try
            With CType(sender, DataGridView)
                Dim NameCell = CType(.Item(clmName.Name, e.RowIndex), DataGridViewComboBoxCell)

                Dim ColIndex As Integer = e.ColumnIndex
                If ColIndex = clmName.Index Then
                    If CStr(e.FormattedValue) = "" Then
                        Dim NewString As String
                        Select Case CStr(.Item(clmType.Name, e.RowIndex).Value)
                            Case "Well"
                                NewString = "<Choose well>"
                            Case "Change"
                                NewString = "<Choose change>"
                            Case "Curb"
                                NewString = "<Choose Curb>"
                            Case "ActivityGroup"
                                NewString = "<Choose Activity Group>"
                            Case Else
                                NewString = "<Enter item name>"
                        End Select
                        NameCell.Items.Add(NewString)
                        NameCell.Value = NewString
                    Else
                        NameCell.Items.Add(e.FormattedValue)
                        NameCell.Value = e.FormattedValue
                    End If
                ElseIf ColIndex = clmDuration.Index OrElse ColIndex = clmCost.Index Then
                    ' IsNumeric rejects text such as "abc"; the Val check then rejects values such
                    ' as "-2".
                    If Not IsNumeric(e.FormattedValue) Then
                        EvvezoTaskDialog.EvvezoMsgBox("Please enter a non-negative number.", MsgBoxStyle.Information, "Evvezo FUTURES")
                        e.Cancel = True
                    ElseIf Val(e.FormattedValue) < 0 Then
                        EvvezoTaskDialog.EvvezoMsgBox("Please enter a non-negative number.", MsgBoxStyle.Information, "Evvezo FUTURES")
                        e.Cancel = True
                    End If
                End If
            End With
        Catch ex As Exception
            Call Utilities.ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends a user edit of one cell to the matching WorkItem setter. Edits of header cells,
    ''' changes made while the table is being filled and changes made while reading from the entity
    ''' are all ignored.
    ''' </summary>
    Private Sub dgvWorkSequenceTable_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvWorkSequenceTable.CellValueChanged
        Try
            If e.RowIndex < 0 Then Exit Sub
            If Not IsTableReady Then Exit Sub
            If m_ReadingFormDataFromEntity OrElse m_initialising Then Return
            ' The WorkItem comes from the row's Tag, which RefreshTable set.
            Dim itemProps As WorkItem = CType(dgvWorkSequenceTable("clmID", e.RowIndex).Tag, WorkItem)
            Dim CellValue = dgvWorkSequenceTable.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
            With Me.dgvWorkSequenceTable
                Select Case e.ColumnIndex
                    Case clmType.Index
                        Call WorkItemTypeChanged(e.RowIndex)
                    Case clmName.Index
                        Call WorkItemNameChanged(e.RowIndex)
                    Case clmCost.Index
                        Call CostChanged(e.RowIndex)
                    Case clmDuration.Index
                        Call DurationChanged(e.RowIndex)
                    Case ColorColumn.Index
                        itemProps.ItemColor = DiagramUtilities.TryGetColor(CellValue?.ToString)
                    Case clmRemarks.Index
                        Call RemarksChanged(e.RowIndex)
                End Select
            End With
            MyModelEntity.NotifyPropertyChanged("dgvWorkSequenceTable_CellValueChanged")
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Call Utilities.ErrorsFromGUI(True, ex)
            Call MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Applies a new type chosen in the type column by assigning the first activity eligible for
    ''' that type. When none is found, the item is renamed "WorkItem_1" and, unless the type is
    ''' Other, the user is told no such activity exists. Choosing the type the item already has
    ''' changes nothing.
    ''' </summary>
    Private Sub WorkItemTypeChanged(ByVal RowIndex As Integer)
        With Me.dgvWorkSequenceTable
            Dim NameCell = CType(.Item(clmName.Name, RowIndex), DataGridViewComboBoxCell)
            Dim WorkItemProperty As WorkItem = CType(.Item("clmID", RowIndex).Tag, WorkItem)
            ' The cell text must match a WorkItemTypes member name; otherwise Enum.Parse throws
            ' and the caller's handler reports the error.
            Dim NewItemType As WorkItem.WorkItemTypes = CType([Enum].Parse(GetType(WorkItem.WorkItemTypes), CStr(.Item(clmType.Name, RowIndex).Value)), WorkItem.WorkItemTypes)
            If NewItemType <> WorkItemProperty.WorkItemType Then
                WorkItemProperty.ActivityBaseProps = DataWorkSequence.ParentScenario.GetSingleActivityPropertiesEligibleForWorkSequence(NewItemType)
                If WorkItemProperty.ActivityBaseProps Is Nothing Then
                    WorkItemProperty.Name = "WorkItem_1"
                    If NewItemType <> WorkItem.WorkItemTypes.Other Then
                        EvvezoTaskDialog.ShowInformationMessage(Me, "There are no available " & NewItemType.ToString & "s to assign to this workitem.", "")
                    End If
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Links the item to whatever its chosen name refers to. The old link is cleared first, so a
    ''' name that matches nothing leaves the item without an activity.
    ''' </summary>
    Private Sub WorkItemNameChanged(ByVal RowIndex As Integer)
        With Me.dgvWorkSequenceTable
            Dim WorkItemProperty As WorkItem = CType(.Item("clmID", RowIndex).Tag, WorkItem)
            WorkItemProperty.ActivityBaseProps = Nothing
            Select Case CStr(.Item(clmType.Name, RowIndex).Value)
                Case "Well", "Change", "ActivityGroup"
                    WorkItemProperty.ActivityBaseProps = WorkItemProperty.ParentSequenceProperties.ParentScenario.ActivityBasePropertiesFoundFromName(CStr(.Item(clmName.Name, RowIndex).Value))
                Case "Curb"
                    Dim CurbProps = WorkItemProperty.ParentSequenceProperties.ParentScenario.CurbPropsFoundFromName(CStr(.Item(clmName.Name, RowIndex).Value))
                    If CurbProps IsNot Nothing Then
                        ' A curb's duration is its span in days, e.g. implementation on 1 March
                        ' and termination on 31 March give 30.
                        Dim Duration = (CurbProps.TerminationDate - CurbProps.ImplementationDate).TotalDays
                        WorkItemProperty.ActivityBaseProps = CurbProps
                        WorkItemProperty.Duration = Duration
                    End If
                Case Else  ' in this case the name is everything.
                    WorkItemProperty.Name = CStr(.Item(clmName.Name, RowIndex).Value)
            End Select
        End With
    End Sub

    Private Sub DurationChanged(ByVal RowIndex As Integer)
        With Me.dgvWorkSequenceTable
            ' Val turns the text into a number; CellValidating has already rejected non-numeric
            ' and negative entries.
            CType(.Item("clmID", RowIndex).Tag, WorkItem).Duration = Val((.Item(clmDuration.Name, RowIndex).Value))
        End With

    End Sub
    Private Sub CostChanged(ByVal RowIndex As Integer)
        With Me.dgvWorkSequenceTable
            ' Divides by the display factor, so 2.5 typed in the grid is stored as 2,500,000.
            CType(.Item("clmID", RowIndex).Tag, WorkItem).FixedCostElement = Val((.Item(clmCost.Name, RowIndex).Value)) / RunToGuiCostFactor
        End With
    End Sub
    Private Sub RemarksChanged(ByVal RowIndex As Integer)
        With Me.dgvWorkSequenceTable
            CType(.Item("clmID", RowIndex).Tag, WorkItem).Remarks = CStr(.Item(clmRemarks.Name, RowIndex).Value)
        End With
    End Sub

    Private Sub AutoSortCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If Not IsTableReady Then Exit Sub
            If m_initialising OrElse m_ReadingFormDataFromEntity Then Exit Sub
            MyModelEntity.NotifyPropertyChanged("AutoSortCheckBox_CheckedChanged")
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Call Utilities.ErrorsFromGUI(True, ex)
            Call MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
#End Region

#Region "Importing stuff"
    ''' <summary>
    ''' Runs the Excel import only when scenario-level data exists, then notifies the model once for
    ''' the whole import.
    ''' </summary>
    Private Sub ImportButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ImportButton.Click
        Try
            Dim SeqProps = DataWorkSequence
            If SeqProps Is Nothing Then Exit Sub
            Call ImportExcel()
            MyModelEntity.NotifyPropertyChanged("ImportButton_Click")
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Call Utilities.ErrorsFromGUI(True, ex)
            Call MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the import dialog with its anchor date set to the current start date. After a
    ''' successful load the sequence start becomes the first imported start date (in "Start Dates"
    ''' mode) or the chosen anchor date, and only then are the rows turned into work items.
    ''' </summary>
    Private Sub ImportExcel()
        Using LoadFromExcelForm As New LoadWorkSequenceFromExcel
            With LoadFromExcelForm
                .SequenceAnchorDate.Value = Me.StartDateBox.Value
                .ShowDialog(fMainForm)
                If .DataLoaded Then
                    If CStr(.ScheduleTypeComboBox.SelectedItem) = "Start Dates" Then
                        Me.StartDateBox.Value = CDate(.ScheduleArray(0, 0))
                    Else
                        Me.StartDateBox.Value = .SequenceAnchorDate.Value
                    End If
                    Call TransferExcelArrayToSequence(LoadFromExcelForm)
                End If
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Turns each imported row with a non-blank name into a WorkItem, taking its duration from the
    ''' schedule column according to the chosen type ("Durations", "Finish Dates" or "Start Dates")
    ''' and, if the sheet has a second column, a fixed cost. CurrentDate carries the date reached so
    ''' far from row to row.
    ''' </summary>
    Private Sub TransferExcelArrayToSequence(ByVal LoadFromExcelForm As LoadWorkSequenceFromExcel)
        Dim WorkSeqProps = DataWorkSequence
        Dim CurrentDate As DateTime
        With LoadFromExcelForm
            ' "Delete all" empties the sequence and counts from the start date; otherwise new
            ' items follow the finish date of the last existing item, or the start date if there
            ' are none.
            If .optionDeleteAll.Checked Then
                CurrentDate = StartDateBox.Value
                WorkSeqProps.ClearWorkItems()
            Else
                If WorkSeqProps.Count > 0 Then
                    CurrentDate = WorkSeqProps.Item(WorkSeqProps.Count - 1).FinishDate
                Else
                    CurrentDate = StartDateBox.Value
                End If
            End If
            If CStr(.ScheduleTypeComboBox.SelectedItem) = "Start Dates" Then
                ' In "Start Dates" mode this date marks that no start date has been read yet; the
                ' first date found replaces it.
                CurrentDate = #1/1/1900#
            End If
            Dim addedcosts As Boolean
            ' An upper bound of 1 in the second dimension means two columns, name and cost, so
            ' costs are imported as well.
            If .WorkItemArray.GetUpperBound(1) = 1 Then
                addedcosts = True
            Else
                addedcosts = False
            End If
            For RowIndex As Integer = 0 To .RowCount - 1
                Dim DeltaTime As Double
                Dim NameString As String
                Dim aItem As WorkItem = Nothing
                Dim aAbp As ActivityBaseProperties
                NameString = Trim(CStr(.WorkItemArray(RowIndex, 0)))

                If NameString <> Nothing Then
                    DeltaTime = 0
                    If CStr(.ScheduleTypeComboBox.SelectedItem) = "Durations" Then
                        If IsDate(.ScheduleArray(RowIndex, 0)) Then
                            ' A date in a durations column stops the whole import;
                            ' ImportButton_Click catches the exception and reports it.
                            Throw New ApplicationException("There is a date in the Excel column specified as containing durations. Re-import And specify the column as 'Start Dates' or 'Finish Dates'")
                        Else
                            DeltaTime = CDbl(.ScheduleArray(RowIndex, 0))
                        End If
                    ElseIf CStr(.ScheduleTypeComboBox.SelectedItem) = "Finish Dates" Then
                        If IsDate(.ScheduleArray(RowIndex, 0)) Then
                            Dim FinishDate As Date = CDate(.ScheduleArray(RowIndex, 0))
                            ' The duration is the gap from the date reached so far, e.g. a row
                            ' finishing on 15 Jan after 10 Jan gives 5 days.
                            DeltaTime = FinishDate.ToOADate - CurrentDate.ToOADate
                            CurrentDate = FinishDate
                        Else
                            DeltaTime = 0
                        End If
                    Else
                        If IsDate(.ScheduleArray(RowIndex, 0)) Then
                            If CurrentDate = #1/1/1900# Then
                                CurrentDate = CDate(.ScheduleArray(RowIndex, 0))
                            Else
                                Dim FinishDate As Date = CDate(.ScheduleArray(RowIndex, 0))
                                ' In "Start Dates" mode each later start date sets the duration of
                                ' the sequence's ActiveItem to the gap since the previous start
                                ' date; this row's own item is created only after this step.
                                WorkSeqProps.ActiveItem.Duration = FinishDate.ToOADate - CurrentDate.ToOADate
                                CurrentDate = FinishDate
                            End If
                        End If
                    End If
                    aAbp = WorkSeqProps.ParentScenario.ActivityBasePropertiesFoundFromName(NameString)
                    If aAbp IsNot Nothing Then
                        ' An activity not yet in any sequence gets a new item. One already in this
                        ' sequence is moved by Count - 1 minus its current place (e.g. 5 items and
                        ' place 1 give a move of 3) and reused. One in another sequence is
                        ' reported and skipped.
                        If aAbp.ImplementationWork Is Nothing Then
                            aItem = New WorkItem(WorkSeqProps, NameString)
                            aItem.ActivityBaseProps = aAbp
                        ElseIf aAbp.ImplementationWork.ParentSequenceProperties Is WorkSeqProps Then
                            aAbp.ImplementationWork.Move(WorkSeqProps.Count - 1 - aAbp.ImplementationWork.CurrentPlaceInSequence)
                            aItem = aAbp.ImplementationWork
                        Else
                            EvvezoTaskDialog.EvvezoMsgBox("The Activity '" & aAbp.ActivityBase.Name & "' cannot be added, since it is already in the work sequence '" _
                                                            & aAbp.ImplementationWork.ParentSequenceProperties.WorkSequence.Name & "'", MsgBoxStyle.Exclamation, "Problem - unable to add activity")
                        End If
                    Else
                        aItem = New WorkItem(WorkSeqProps, NameString)
                    End If
                    If aItem IsNot Nothing Then
                        aItem.Duration = DeltaTime
                        If addedcosts Then
                            If IsNumeric(.WorkItemArray(RowIndex, 1)) Then
                                ' The spreadsheet cost is in display units, so it is divided by
                                ' the factor like a grid entry; a non-numeric cost becomes 0.
                                aItem.FixedCostElement = CDbl(.WorkItemArray(RowIndex, 1)) / RunToGuiCostFactor
                            Else
                                aItem.FixedCostElement = 0
                            End If
                        End If
                    End If
                End If
            Next
            If CStr(.ScheduleTypeComboBox.SelectedItem) = "Start Dates" Then
                ' The last item in "Start Dates" mode has no following start date, so its duration
                ' is measured from its start to the anchor date.
                WorkSeqProps.ActiveItem.Duration = LoadFromExcelForm.SequenceAnchorDate.Value.ToOADate - CurrentDate.ToOADate
            End If
        End With

    End Sub

#End Region

    ''' <summary>
    ''' Writes the checkbox state to the model flag; skipped while the form is filling its controls.
    ''' </summary>
    Private Sub KeepSkedCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KeepSkedCheckBox.CheckedChanged
        Try
            If m_initialising OrElse m_ReadingFormDataFromEntity Then Exit Sub
            Me.GUIWorkSequence.KeepScheduleDuringCalculation = Me.KeepSkedCheckBox.Checked
            MyModelEntity.NotifyPropertyChanged("KeepSkedCheckBox_CheckedChanged")
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Call Utilities.ErrorsFromGUI(True, ex)
            Call MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

#Region "Synched Fields"
    ''' <summary>
    ''' Writes the chosen currency to the model-level sequence and notifies the model, without
    ''' raising the completion events.
    ''' </summary>
    Private Sub currencyComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CurrencyComboBox.SelectedIndexChanged
        Try
            If m_initialising OrElse m_ReadingFormDataFromEntity Then Exit Sub
            Me.GUIWorkSequence.CurrencyUnit = Me.CurrencyComboBox.Text
            MyModelEntity.NotifyPropertyChanged("currencyComboBox_SelectedIndexChanged")
        Catch ex As Exception
            Call Utilities.ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the chosen cash flow to the model-level sequence and notifies the model, without
    ''' raising the completion events.
    ''' </summary>
    Private Sub CashFlowComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CashFlowComboBox.SelectedIndexChanged
        Try
            If m_initialising OrElse m_ReadingFormDataFromEntity Then Exit Sub
            Me.GUIWorkSequence.CashFlowName = Me.CashFlowComboBox.Text
            MyModelEntity.NotifyPropertyChanged("CashFlowComboBox_SelectedIndexChanged")
        Catch ex As Exception
            Call Utilities.ErrorsFromGUI(True, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Stores costs per day when the box is left, scaled by the display factor (e.g. 0.5 becomes
    ''' 500,000). Non-numeric text stores 0 and does not cancel validation.
    ''' </summary>
    Private Sub CostsPerDayTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CostsPerDayTextBox.Validating
        Try
            If m_initialising OrElse m_ReadingFormDataFromEntity Then Exit Sub
            If IsNumeric(Me.CostsPerDayTextBox.Text) Then
                DataWorkSequence.CostsPerDay = CDbl(Me.CostsPerDayTextBox.Text) / RunToGuiCostFactor
            Else
                DataWorkSequence.CostsPerDay = 0
            End If
            MyModelEntity.NotifyPropertyChanged("CostsPerDayTextBox_Validating")
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Call Utilities.ErrorsFromGUI(True, ex)
            Call MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
#End Region
End Class
