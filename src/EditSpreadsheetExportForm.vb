''' <summary>
''' Edits the model's list of spreadsheet exports in a grid, one row per export, with eight columns.
''' On load it builds the columns and fills the combo lists from the model's forecasts, its entities
''' with forecast profiles and the input-type enum. It then adds one row per existing export, copies
''' that export's fields into the row and keeps the export in the row's Tag. Edits stay in the grid
''' until OK, which deletes exports whose rows are gone and then writes every row back, reusing the
''' tagged export or creating a new one. Typed and pasted cell values pass through IsEntryValid
''' before they are accepted.
''' </summary>
Public Class EditSpreadsheetExportForm
    Private m_Run As Model
    ''' <summary>
    ''' Filled once in the constructor and read by SetUpComboBoxes and DefaultValues; DefaultValues
    ''' reads element 0, so adding rows expects this list to be non-empty.
    ''' </summary>
    Private m_EntitiesWithProfiles As List(Of EntityInModelWithForecastProfile) 'cached for speed

    Public Sub New(ParentRun As Model)
        InitializeComponent()
        ApplyOSFont(Me)
        With SdgvSpreadsheetExports
            .DoubleBuffered(True)
            .AllowPasteToAddNewRows = True
            .IsBuiltInContextMenuEnabled = True
            .AutoCommitBrowseDialogOnChange = True
            .AutoCommitCheckBoxOnChange = True
            .AutoCommitComboBoxOnChange = True
            .AutoDropDownComboBoxOnBeginEdit = True
        End With
        m_Run = ParentRun
        m_EntitiesWithProfiles = m_Run.GetAllEntityInModelWithForecastProfile 'cached for speed
    End Sub

    Private Sub EditSpreadsheetExportForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Call SetUpColumns()
            Call SetUpComboBoxes()
            ' Rows.Add and AddCopies each raise RowsAdded, which fills the new rows with
            ' DefaultValues. With 3 exports, one Add plus 2 copies of row 0 gives rows 0–2, and
            ' the loop below then overwrites them with each export's real values.
            If m_Run.SpreadsheetExports.Count > 0 Then
                SdgvSpreadsheetExports.Rows.Add()
                If m_Run.SpreadsheetExports.Count > 1 Then SdgvSpreadsheetExports.Rows.AddCopies(0, m_Run.SpreadsheetExports.Count - 1)
                ' Mono's copies keep row 0's selected cell (painted blank); only the current cell stays selected.
                SdgvSpreadsheetExports.ClearSelection()
                SdgvSpreadsheetExports.CurrentCell.Selected = True
                For NewRowIndex As Integer = 0 To m_Run.SpreadsheetExports.Count - 1
                    ' Each row has its own Try, so an export that fails to load is reported and
                    ' the remaining exports still load.
                    Try
                        Call ReadRowDataFromEntity(SdgvSpreadsheetExports.Rows(NewRowIndex), m_Run.SpreadsheetExports(NewRowIndex))
                    Catch ex As Exception
                        Call ErrorsFromGUI(False, ex)
                    End Try
                Next
            End If
            ' Runs after the rows exist so the buttons match the current cell.
            Call RefreshSSEButtons()
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Column order is fixed by this loop. IsNameOk reads names from column 0, and DefaultValues
    ''' fills positions 0–4 through SetValues, so Name, Enabled, Forecast, Entity and Data Type must
    ''' stay first and in this order.
    ''' </summary>
    Private Sub SetUpColumns()

        Dim NewColumn As DataGridViewColumn = Nothing
        Dim NewBrowseBoxColumn As DataGridViewColumn = Nothing

        For i = 1 To 8
            Select Case i
                Case 1
                    NewColumn = New DataGridViewTextBoxColumn
                    NewColumn.Name = "SSENameColumn"
                    NewColumn.HeaderText = "Name"
                Case 2
                    NewColumn = New DataGridViewCheckBoxColumn
                    NewColumn.Name = "SSEEnabledColumn"
                    NewColumn.HeaderText = "Enabled"
                Case 3
                    NewColumn = New DataGridViewComboBoxColumn
                    NewColumn.Name = "SSEForecastColumn"
                    NewColumn.HeaderText = "Forecast"
                    DirectCast(NewColumn, DataGridViewComboBoxColumn).DisplayStyle = DataGridViewComboBoxDisplayStyle.[Nothing]  'Only set up once at the begining.
                Case 4
                    NewColumn = New DataGridViewComboBoxColumn
                    NewColumn.Name = "SSEEntityColumn"
                    NewColumn.HeaderText = "Entity"
                    DirectCast(NewColumn, DataGridViewComboBoxColumn).DisplayStyle = DataGridViewComboBoxDisplayStyle.[Nothing]  'Only set up once at the begining.
                Case 5
                    NewColumn = New DataGridViewComboBoxColumn
                    NewColumn.Name = "SSEDataTypeColumn"
                    NewColumn.HeaderText = "Data Type"
                    DirectCast(NewColumn, DataGridViewComboBoxColumn).DisplayStyle = DataGridViewComboBoxDisplayStyle.[Nothing]  'Only set up once at the begining.
                Case 6
                    NewColumn = New DataGridViewTextBoxBrowseColumn(DataGridViewTextBoxBrowseColumn.BrowseButtonTypes.BrowseFile)
                    NewColumn.Name = "SSEExcelFileColumn"
                    NewColumn.HeaderText = "Excel File"
                    ' The file column is kept so that columns 7 and 8 can be linked to it for
                    ' range browsing; it must be created before them.
                    NewBrowseBoxColumn = NewColumn
                Case 7
                    NewColumn = New DataGridViewTextBoxBrowseColumn(DataGridViewTextBoxBrowseColumn.BrowseButtonTypes.BrowseExcelRange)
                    DirectCast(NewColumn, DataGridViewTextBoxBrowseColumn).SetColumnWithExcelFileAddresses(NewBrowseBoxColumn)
                    NewColumn.Name = "SSEDateRangeColumn"
                    NewColumn.HeaderText = "Date Range"
                Case 8
                    NewColumn = New DataGridViewTextBoxBrowseColumn(DataGridViewTextBoxBrowseColumn.BrowseButtonTypes.BrowseExcelRange)
                    DirectCast(NewColumn, DataGridViewTextBoxBrowseColumn).SetColumnWithExcelFileAddresses(NewBrowseBoxColumn)
                    NewColumn.Name = "SSEDestinationRangeColumn"
                    NewColumn.HeaderText = "Destination Range"
            End Select
            NewColumn.Resizable = DataGridViewTriState.True
            NewColumn.SortMode = DataGridViewColumnSortMode.Automatic
            SdgvSpreadsheetExports.Columns.Add(NewColumn)
            ' Cleared so each pass of the loop creates and adds a new column object.
            NewColumn = Nothing
        Next

    End Sub

    ''' <summary>
    ''' Must run after SetUpColumns, since it finds the combo columns by name. These item lists are
    ''' also what IsEntryValid checks combo entries against.
    ''' </summary>
    Private Sub SetUpComboBoxes()
        Dim SSEComboBoxColumn As DataGridViewComboBoxColumn 'temporary used for each column
        Dim i As Integer

        SSEComboBoxColumn = SdgvSpreadsheetExports.Columns("SSEForecastColumn")
        With SSEComboBoxColumn
            .Sorted = True
            .Items.Clear()
        End With
        Dim CurrentForecast As ForecastDefinition
        ' Forecast names are kept sorted in the drop-down.
        For Each CurrentForecast In m_Run.ForecastDefinitions
            SSEComboBoxColumn.Items.Add(CurrentForecast.Name)
        Next
        SSEComboBoxColumn.Sorted = True

        SSEComboBoxColumn = SdgvSpreadsheetExports.Columns("SSEEntityColumn")
        SSEComboBoxColumn.Sorted = True
        SSEComboBoxColumn.Items.Clear()
        Dim CurrentEntity As EntityInModelWithForecastProfile
        Dim AllEntityNames As New List(Of String)
        For Each CurrentEntity In m_EntitiesWithProfiles
            AllEntityNames.Add(CurrentEntity.Name)
        Next
        ' Entity names come from the cached list and are added in one call.
        SSEComboBoxColumn.Items.AddRange(AllEntityNames.ToArray())

        'Drop down and autocomplete list of data in the table.
        SSEComboBoxColumn = SdgvSpreadsheetExports.Columns("SSEDataTypeColumn")
        SSEComboBoxColumn.Items.Clear()
        With DirectCast(SSEComboBoxColumn, DataGridViewComboBoxColumn)
            ' Data type items are the enum's names in declaration order, matching the strings
            ' written by ReadRowDataFromEntity and parsed back by WriteRowDataToEntity.
            Dim InputTypeList As String() = [Enum].GetNames(GetType(SpreadsheetInputOrExport.InputTypes))
            For i = 0 To InputTypeList.GetUpperBound(0)
                .Items.Add(InputTypeList(i))
            Next
        End With

    End Sub

    Private Sub ReadRowDataFromEntity(xRow As DataGridViewRow, xEntity As EntityInModel)

        ' The passed entity is converted to a SpreadsheetExport and stored in the Tag so OK can
        ' update the same object and RemoveDeletedEntities can find its row.
        Dim xSSE As SpreadsheetExport = xEntity
        xRow.Tag = xSSE

        With xSSE
            xRow.Cells("SSENameColumn").Value = .Name
            xRow.Cells("SSEEnabledColumn").Value = .Enabled
            xRow.Cells("SSEForecastColumn").Value = .ParentForecastName
            xRow.Cells("SSEEntityColumn").Value = .SourceEntityName
            xRow.Cells("SSEDataTypeColumn").Value = .InputType.ToString
            xRow.Cells("SSEExcelFileColumn").Value = .SpreadsheetAddress
            xRow.Cells("SSEDateRangeColumn").Value = .DateRange
            xRow.Cells("SSEDestinationRangeColumn").Value = .ExcelRange
        End With

    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Try
            Dim currentRow As DataGridViewRow
            IsClosingFromOkOrCancelButton = True
            ' Deletions run first, over the export list as it stood at load, before any new
            ' exports are created by the writes below.
            Call RemoveDeletedEntities()
            For Each currentRow In SdgvSpreadsheetExports.Rows
                Call WriteRowDataToEntity(currentRow)
            Next currentRow
            DialogResult = DialogResult.OK
            ' The model is marked changed and notified only after every row has been written.
            m_Run.ChangesMadeButNotSaved = True
            m_Run.RaiseUserActionCompletedEvent(Me)
            Me.Close()
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Private Sub RemoveDeletedEntities()
        ' The count is taken up front because the list shrinks while the loop runs.
        Dim InitialCount As Integer = m_Run.SpreadsheetExports.Count
        Dim Index As Integer = 0
        For i = 0 To InitialCount - 1
            ' Index moves on only when an export is kept, which relies on Delete removing the
            ' export from the list. With 3 exports where the middle row was removed: i=0 keeps
            ' item 0 (Index 1); i=1 deletes item 1, so the old item 2 moves to 1; i=2 checks Index
            ' 1 again and keeps it.
            Dim xSSE As SpreadsheetExport = m_Run.SpreadsheetExports(Index)
            If SdgvSpreadsheetExports.RowIndexOfEntity(xSSE) = -1 Then
                xSSE.Delete()
            Else
                Index += 1
            End If
        Next
    End Sub

    Private Sub WriteRowDataToEntity(xRow As DataGridViewRow)
        Dim xSSE As SpreadsheetExport = xRow.Tag
        ' A row without a Tag was added in this session and needs a new export. Its forecast is
        ' looked up by name; if none is found the error is reported and the row is skipped.
        If xSSE Is Nothing Then
            Dim ParentForecast As ForecastDefinition = m_Run.ForecastFoundFromName(xRow.Cells("SSEForecastColumn").Value)
            If ParentForecast Is Nothing Then
                Call ErrorsFromGUI(True, Nothing, "Forecast not Found in edit SpreadsheetExport table.")
            Else
                xSSE = New SpreadsheetExport(ParentForecast, xRow.Cells("SSENameColumn").Value)
            End If
        Else
            xSSE.Name = xRow.Cells("SSENameColumn").Value
        End If
        If xSSE IsNot Nothing Then
            With xSSE
                .Enabled = xRow.Cells("SSEEnabledColumn").Value
                ' The forecast is set again from the cell for both new and existing exports, so a
                ' changed forecast choice is applied.
                .ParentForecast = m_Run.ForecastFoundFromName(xRow.Cells("SSEForecastColumn").Value)
                .SourceEntity = m_Run.EntityWithProfileFoundFromName(xRow.Cells("SSEEntityColumn").Value)
                ' The stored enum name is parsed back to the enum value.
                .InputType = [Enum].Parse(GetType(SpreadsheetInputOrExport.InputTypes), xRow.Cells("SSEDataTypeColumn").Value)
                .SpreadsheetAddress = xRow.Cells("SSEExcelFileColumn").Value
                .DateRange = xRow.Cells("SSEDateRangeColumn").Value
                .ExcelRange = xRow.Cells("SSEDestinationRangeColumn").Value
            End With
        End If
    End Sub

    ''' <summary>
    ''' Closes without writing, so grid edits and deletions are discarded.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            IsClosingFromOkOrCancelButton = True
            DialogResult = DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Private Sub SdgvSpreadsheetExports_SelectionChanged(sender As Object, e As EventArgs) Handles SdgvSpreadsheetExports.SelectionChanged
        Try
            Call RefreshSSEButtons()
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Private Sub RefreshSSEButtons()
        ' Everything is enabled first and then switched off case by case. With 3 rows and the
        ' current cell in row 2, Up stays enabled and Down is disabled; Add is never disabled.
        AddSSEButton.Enabled = True
        DeleteSSEButton.Enabled = True
        MoveSSEUpButton.Enabled = True
        MoveSSEDownButton.Enabled = True
        If SdgvSpreadsheetExports.CurrentCell Is Nothing Then
            DeleteSSEButton.Enabled = False
            MoveSSEUpButton.Enabled = False
            MoveSSEDownButton.Enabled = False
            Exit Sub
        End If
        If SdgvSpreadsheetExports.CurrentCell.RowIndex = 0 Then MoveSSEUpButton.Enabled = False
        If SdgvSpreadsheetExports.CurrentCell.RowIndex = SdgvSpreadsheetExports.RowCount - 1 Then MoveSSEDownButton.Enabled = False
    End Sub

    Private Sub AddSSEButton_Click(sender As Object, e As EventArgs) Handles AddSSEButton.Click
        Try
            Call AddNewSSE()
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Private Sub AddNewSSE()
        SdgvSpreadsheetExports.AddNewRow()
    End Sub

    Private ReadOnly Property DefaultValues As Object()
        Get
            ' Five values fill Name through Data Type. SetValues leaves the file and range cells
            ' empty.
            Dim NewDefaultValues(4) As Object
            Dim Name As String = "Export_1"
            ' Name is passed ByRef with incrementing on, so it can come back changed when
            ' "Export_1" is already taken. With no cell passed, IsNameOk compares it against the
            ' names in every row.
            Call IsNameOk(Name, Nothing, True)
            NewDefaultValues(0) = Name
            NewDefaultValues(1) = True
            NewDefaultValues(2) = m_Run.ForecastDefinitions(0).Name
            NewDefaultValues(3) = m_EntitiesWithProfiles(0).Name
            ' Uses the enum's name for value 0, the same form as the Data Type combo items.
            NewDefaultValues(4) = [Enum].GetName(GetType(SpreadsheetInputOrExport.InputTypes), 0)
            Return NewDefaultValues
        End Get
    End Property

    ''' <summary>
    ''' Runs for each kind of row addition (load, copies, pasted rows, Add button). Rows from load
    ''' are then overwritten with the export's own values.
    ''' </summary>
    Private Sub SdgvSpreadsheetExports_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles SdgvSpreadsheetExports.RowsAdded
        For i = 0 To e.RowCount - 1
            SdgvSpreadsheetExports.Rows(e.RowIndex + i).SetValues(DefaultValues)
        Next
    End Sub

    Private Sub DeleteSSEButton_Click(sender As Object, e As EventArgs) Handles DeleteSSEButton.Click
        Try
            ' Removed rows take their Tag with them, so their exports are deleted only when OK
            ' runs RemoveDeletedEntities.
            SdgvSpreadsheetExports.DeleteAllRowsInSelection()
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Private Sub MoveUpSSEButton_Click(sender As Object, e As EventArgs) Handles MoveSSEUpButton.Click
        Try
            SdgvSpreadsheetExports.MoveUpAllRowsInSelection()
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Private Sub MoveDownSSEButton_Click(sender As Object, e As EventArgs) Handles MoveSSEDownButton.Click
        Try
            SdgvSpreadsheetExports.MoveDownAllRowsInSelection()
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Private Function IsNameOk(ByRef NameToCheck As String, CellToCheck As DataGridViewCell, Optional IncrementNameIfNotUnique As Boolean = False) As Boolean
        ' Re-entering a cell's current value is accepted at once, so an unchanged name never
        ' clashes with itself.
        If CellToCheck IsNot Nothing AndAlso NameToCheck = CStr(CellToCheck.Value) Then
            Return True
        Else
            'Need to find all existing names of spreadsheet export except self
            Dim AllOtherSpreadsheetExportNames As New Collections.Specialized.StringCollection
            For i As Integer = 0 To SdgvSpreadsheetExports.RowCount - 1
                ' When a cell of this grid is checked, its own row is left out so the name is
                ' compared only with the other rows.
                If CellToCheck Is Nothing OrElse CellToCheck.DataGridView IsNot SdgvSpreadsheetExports OrElse i <> CellToCheck.OwningRow.Index Then
                    AllOtherSpreadsheetExportNames.Add(SdgvSpreadsheetExports(0, i).Value)
                End If
            Next
            ' TableNameCheck also receives the model and the SpreadsheetExport type. With
            ' incrementing on, it can rewrite NameToCheck through ByRef.
            Return SdgvSpreadsheetExports.TableNameCheck(NameToCheck, m_Run, GetType(SpreadsheetExport), AllOtherSpreadsheetExportNames, IncrementNameIfNotUnique)
        End If
    End Function

    Protected Sub sDGVTable_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles SdgvSpreadsheetExports.CellValidating
        'Handles control when cell loses focus.
        Dim DataGridViewTable As EvvezoDataGridView
        Dim CurrentColumn As DataGridViewColumn
        Try
            ' GetType compares the exact type, so senders of any other type, including derived
            ' grids, are ignored.
            If sender.GetType Is GetType(EvvezoDataGridView) Then
                DataGridViewTable = sender
                CurrentColumn = DataGridViewTable.Columns(e.ColumnIndex)
            Else
                Exit Sub
            End If
            ' Blank entries skip validation and are accepted.
            If Trim(e.FormattedValue) = "" Then Exit Sub
            If Not IsEntryValid(e.FormattedValue, DataGridViewTable, e.ColumnIndex, e.RowIndex) Then
                ' Cancelling keeps the cell in edit mode until a valid value is entered or the
                ' edit is undone.
                e.Cancel = True 'sets cell back in edit mode
            End If
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex)
        End Try
    End Sub


    Protected Overridable Sub sDGVTable_CellPasteValidating(sender As Object, e As CellPasteValidatingEventArgs) Handles SdgvSpreadsheetExports.CellPasteValidating
        Try
            Dim DataGridViewTable As EvvezoDataGridView
            Dim DataGridViewCell As DataGridViewCell
            If sender.GetType Is GetType(EvvezoDataGridView) Then
                DataGridViewTable = sender
                DataGridViewCell = DataGridViewTable(e.ColumnIndex, e.RowIndex)
            End If

            If Not IsEntryValid(e.ValueForPasting, DataGridViewTable, e.ColumnIndex, e.RowIndex) Then
                e.Cancel = True 'sets cell back in edit mode
                ' The error text marks the cell so the user can see that the paste was refused; it
                ' is cleared again when a later paste passes.
                DataGridViewCell.ErrorText = "Pasted value is invalid and has been ignored."
            Else
                DataGridViewCell.ErrorText = ""
            End If
        Catch ex As Exception
            Call ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Friend Function IsEntryValid(ByVal ValueToCheck As String, ByVal DataGridViewTable As DataGridView, ByVal ColumnIndex As Integer, ByVal RowIndex As Integer) As Boolean

        Dim ColumnName As String
        ColumnName = DataGridViewTable.Columns(ColumnIndex).Name

        Select Case ColumnName
            Case "SSEEnabledColumn"
                ' Boolean.TryParse accepts only "True" or "False", ignoring case and surrounding
                ' spaces.
                If Not Boolean.TryParse(ValueToCheck, Nothing) Then Return False
            Case "SSENameColumn"
                ' Passes the edited cell so the row's own current name is not treated as a
                ' duplicate.
                Return IsNameOk(ValueToCheck, SdgvSpreadsheetExports(ColumnIndex, RowIndex))
            Case "SSEEntityColumn", "SSEForecastColumn", "SSEDataTypeColumn"
                ' Items.Contains compares strings exactly, so a value must match a combo item,
                ' including case, to be accepted.
                If Not CType(DataGridViewTable(ColumnIndex, RowIndex), DataGridViewComboBoxCell).Items.Contains(ValueToCheck) Then Return False
            ' The file and range columns accept any text here, so they are not checked before they
            ' are written back to the export.
            Case "SSEExcelFileColumn"
            Case "SSEDateRangeColumn"
            Case "SSEDestinationRangeColumn"

        End Select
        Return True
    End Function
End Class
