''' <summary>
''' Lines up the names of the open model's wells against the entity names held in its historical
''' data run, and lets the user rename model wells to match. The constructor builds two tables keyed
''' on MergedNames and merges them into one table, which the grid shows through a BindingSource; it
''' also records how many user edits exist. A rename goes through validation, then a UserEdit, then
''' a deferred rebuild of the merged rows. OK marks the model changed and raises its completion
''' event, while Cancel undoes every edit added since the form opened, newest first.
''' </summary>
Public Class CheckAgainstHistoricals

#Region "variables declaration"

    Private m_parentModel As Model
    Private m_UserEdit As UserEdit
    ''' <summary>
    ''' Position in the model's UserEdits list of the first edit made by this form. The constructor
    ''' sets it to the count of edits that already exist.
    ''' </summary>
    Private m_lastUserEditIndexToUndo As Integer

    ''' <summary>
    ''' After the constructor this is the same DataTable object as m_DTfromModel, because Merge
    ''' changes that table in place.
    ''' </summary>
    Private m_DTMerged As DataTable
    Private m_DTfromModel As DataTable
    Private m_DTfromHistorical As DataTable
    Private m_BSforDataTable As New BindingSource

    Friend Sub UndoAllUserEdits()
        ' Walks backwards so later edits are undone before earlier ones. For example, with 5 edits
        ' at opening and 8 now, it undoes indexes 7, 6 and then 5.
        For UEIndex As Integer = m_parentModel.UserEdits.Count - 1 To m_lastUserEditIndexToUndo Step -1
            m_parentModel.UserEdits(UEIndex).Undo()
        Next
    End Sub

#End Region

#Region "GUI events and subs"
    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Try
            If m_parentModel IsNot Nothing Then
                ' Cancel reverts every rename made in this form.
                UndoAllUserEdits()
            End If
            Me.Close()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        Try
            If m_parentModel IsNot Nothing Then
                ' OK keeps the edits and only flags the model as unsaved.
                m_parentModel.ChangesMadeButNotSaved = True
                m_parentModel.RaiseUserActionCompletedEvent(Me)
            End If
            Me.Close()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    Private Sub UpdateCellDisplay(xCell As DataGridViewCell, Enabled As Boolean)

        ' A cell in a read-only column stays locked even when Enabled is True; only the background
        ' colour changes for it.
        If Not xCell.OwningColumn.ReadOnly Then
            xCell.ReadOnly = Not (Enabled)
        End If
        If Enabled Then
            xCell.Style.BackColor = Color.FromKnownColor(KnownColor.Window)
        Else
            xCell.Style.BackColor = Color.LightGray
        End If
    End Sub

    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        Try
            sdgvMergedData.CopySelectedCellsToClipboard()

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    Private Sub PasteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteToolStripMenuItem.Click
        Try
            sdgvMergedData.PasteFromClipBoard(True)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    Private Sub ContextMenuStrip1_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' Errors raised by the checks below are skipped rather than reported, so the menu still
        ' opens.
        On Error Resume Next
        If m_parentModel Is Nothing Then
            Exit Sub
        End If

        CopyToolStripMenuItem.Enabled = True

        ' Paste is offered only for one selected cell that is in the model-name column and not
        ' empty, and only while the clipboard holds text.
        If sdgvMergedData.SelectedCells.Count = 1 And Clipboard.ContainsText Then

            Dim xcell As DataGridViewCell = sdgvMergedData.SelectedCells.Item(0)
            If Len(xcell.Value.ToString) > 0 AndAlso xcell.OwningColumn.Name = ColNames.ModelNames Then
                PasteToolStripMenuItem.Enabled = True
            Else
                PasteToolStripMenuItem.Enabled = False
            End If

        Else
            PasteToolStripMenuItem.Enabled = False
        End If

    End Sub

#End Region


#Region "various background methods"

    Private Sub ShowOption_CheckedChanged(sender As Object, e As EventArgs) Handles ShowDiffOption.CheckedChanged, ShowAllOption.CheckedChanged, ShowSameOption.CheckedChanged
        Try

        If ShowDiffOption.Checked Then
            ' After the merge, a name present on only one side has a null in the other column, so
            ' this keeps just the unmatched rows.
            m_BSforDataTable.Filter = "([NamesFromModel] IS NULL) OR ([NamesFromHist] IS NULL)"
        ElseIf ShowSameOption.Checked Then
            ' Rows whose name exists both in the model and in the historical data.
            m_BSforDataTable.Filter = "([NamesFromModel] IS NOT NULL) AND ([NamesFromHist] IS NOT NULL)"
        Else
            m_BSforDataTable.RemoveFilter()
        End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Function GetHistoricDataTable(dbHistoricalData As DatabaseRun) As DataTable

        GetHistoricDataTable = New DataTable

        With GetHistoricDataTable
            With .Columns
                .Add(ColNames.MergedNames, GetType(String))
                .Add(ColNames.HistNames, GetType(String))
            End With

            ' The key on MergedNames lets Merge pair rows by name. A duplicate key would make
            ' Rows.Add throw a ConstraintException.
            .PrimaryKey = {.Columns.Item(ColNames.MergedNames)}

            If dbHistoricalData IsNot Nothing Then
                For Each ent As KeyValuePair(Of String, String) In dbHistoricalData.EntitiesWithProfiles
                    ' The name goes both into the key column used for matching and into the
                    ' displayed historical column.
                    .Rows.Add(ent.Key, ent.Key)
                Next
            End If
        End With

    End Function
    Private Function GetNamesInModelDataTable() As DataTable

        GetNamesInModelDataTable = New DataTable

        With GetNamesInModelDataTable
            With .Columns
                .Add(ColNames.ModelNames, GetType(String))
                .Add(ColNames.MergedNames, GetType(String))
            End With

            .PrimaryKey = {.Columns.Item(ColNames.MergedNames)}

            ' Each well name fills both the displayed model column and the key column.
            For Each w As Well In m_parentModel.WellElements()
                Dim modelName As String = w.Name
                .Rows.Add(modelName, modelName)
            Next

        End With

    End Function

    Private Sub FormatTheDataGridView()
        Dim cellStyle As DataGridViewCellStyle = New DataGridViewCellStyle(sdgvMergedData.DefaultCellStyle)
        ' Matching the text colour to the background hides the key values, so this column shows
        ' only as a narrow spacer.
        cellStyle.ForeColor = cellStyle.BackColor
        cellStyle.SelectionForeColor = cellStyle.SelectionBackColor

        With sdgvMergedData
            With .Columns("MergedNames")
                .DefaultCellStyle = cellStyle
                .ReadOnly = True
                .HeaderText = ""
                .Width = 30
                .Resizable = DataGridViewTriState.False

            End With

            With .Columns("NamesFromHist")
                .ReadOnly = True
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End With

            With .Columns("NamesFromModel")
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End With

        End With
    End Sub

#End Region

#Region "Initialization Sub"

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Call FormTools.ApplyOSFont(Me)


        With sdgvMergedData
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False
            .AllowUserToOrderColumns = False
            .RowHeadersVisible = False

        End With

        m_parentModel = FutureApp.ActiveModel

        If m_parentModel IsNot Nothing Then

            Dim dbHistor As DatabaseRun
            dbHistor = m_parentModel.HistoricalSpectre
            m_DTfromHistorical = GetHistoricDataTable(dbHistor)
            m_DTfromModel = GetNamesInModelDataTable()
            m_DTMerged = m_DTfromModel
            ' Rows with equal MergedNames combine into one row, and AddWithKey adds NamesFromHist
            ' to this table. For example, model wells A and B against historical B and C give
            ' three rows: A (model A, historical null), B (B, B) and C (null, C).
            m_DTMerged.Merge(m_DTfromHistorical, preserveChanges:=False, missingSchemaAction:=MissingSchemaAction.AddWithKey)
            m_BSforDataTable = New BindingSource
            m_BSforDataTable.DataSource = m_DTMerged
            ' Mono's grid binds again when its handle is made, with new columns that lack the set-up
            ' below: the handle is made before the grid is bound.
            sdgvMergedData.Handle.ToString()
            sdgvMergedData.DataSource = m_BSforDataTable

            ' Sorting on the key keeps matched and unmatched names in one alphabetical list.
            m_BSforDataTable.Sort = ColNames.MergedNames
            FormatTheDataGridView()

            If dbHistor IsNot Nothing Then
                sdgvMergedData.Columns(ColNames.HistNames).HeaderText = dbHistor.Name + Environment.NewLine + "(loaded on " + ToFUTUREStoredDateFormat(dbHistor.DateLastModified) + ")"
            Else
                sdgvMergedData.Columns(ColNames.HistNames).HeaderText = "Historical Data Not Found"
            End If

            sdgvMergedData.Columns(ColNames.ModelNames).HeaderText = m_parentModel.Name

            ' Starts with every row shown.
            ShowAllOption.Checked = True

            'remember the last current index so that all user edits from the last have to undone if the user cancels the changes
            m_lastUserEditIndexToUndo = m_parentModel.UserEdits.Count

        Else

            ' With no model, an empty grid gets the same three column names so
            ' FormatTheDataGridView can find them.
            With sdgvMergedData
                .ColumnCount = 3
                .Columns(0).Name = ColNames.ModelNames
                .Columns(1).Name = ColNames.MergedNames
                .Columns(2).Name = ColNames.HistNames
                FormatTheDataGridView()
                .Columns(0).HeaderText = "Open Run Not Found"
                .Columns(2).HeaderText = "Historical Data Not Found"
            End With

        End If


    End Sub
#End Region

    ''' <summary>
    ''' Column names shared by the tables, the grid and the filter strings; the literals in
    ''' ShowOption_CheckedChanged must stay equal to these.
    ''' </summary>
    Private Structure ColNames
        Public Const ModelNames As String = "NamesFromModel"
        Public Const HistNames As String = "NamesFromHist"
        Public Const MergedNames As String = "MergedNames"
    End Structure

    Private Sub sdgvMergedData_SelectionChanged(sender As Object, e As EventArgs) Handles sdgvMergedData.SelectionChanged

        ' Clicking the hidden middle column selects the whole row.
        If sdgvMergedData.SelectedCells.Count = 1 AndAlso sdgvMergedData.SelectedCells.Item(0).ColumnIndex = 1 Then
            sdgvMergedData.Rows(sdgvMergedData.SelectedCells.Item(0).RowIndex).Selected = True
        End If


    End Sub

    Private Sub sdgvMergedData_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles sdgvMergedData.CellBeginEdit
        Try
            ' Column 0 is NamesFromModel, because the model table's columns come first. An empty
            ' value there means no model well exists for that row, so there is nothing to rename.
            If e.ColumnIndex = 0 AndAlso String.IsNullOrEmpty(sdgvMergedData.Item(e.ColumnIndex, e.RowIndex).Value.ToString) Then
                e.Cancel = True
            End If

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub


    Private Sub sdgvMergedData_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles sdgvMergedData.CellEndEdit

        Try
            Dim newName As String = sdgvMergedData.Item(e.ColumnIndex, e.RowIndex).Value.ToString()
            ' The key column still holds the well's old name, which is how the well is found.
            Dim existingName As String = sdgvMergedData.Item("MergedNames", e.RowIndex).Value.ToString()
            Dim ent As Well


            If FutureApp.ActiveModel IsNot Nothing Then

                ent = FutureApp.ActiveModel.WellSegmentFoundFromName(existingName, True)
                m_UserEdit = New UserEdit(ent)

                ' The edit is set up and submitted before ent.Name changes, and the new name and
                ' end time are stored on it afterwards. Cancel later undoes it through
                ' UndoAllUserEdits.
                With m_UserEdit
                    .NewlyCreatedEntityFlag = False
                    .SubmitGroupToDbForUndoChanges()
                    ent.Name = newName
                    .NewObjectName = newName
                    .TimeAtEndOfEdit = Now
                End With

            End If

            ' Mono's grid is still leaving the cell here, and fails on a cell of a row that
            ' RebuildRows removed: the rows are rebuilt once it has left it.
            BeginInvoke(New MethodInvoker(Sub() RebuildRows(newName, existingName)))
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the renamed well to its new row. The old row is deleted if it had no historical name;
    ''' otherwise only its model name is cleared, so the historical entry stays as unmatched. The
    ''' new name joins an existing historical row if one has that key, or else gets a new model-only
    ''' row. For example, renaming A to C when the historical data has C deletes row A and sets the
    ''' model name on row C.
    ''' </summary>
    Private Sub RebuildRows(newName As String, existingName As String)
        Try
            'deal with the data source records
            Dim DRoldRecord As DataRow = m_DTMerged.Rows.Find(existingName)

            If String.IsNullOrEmpty(DRoldRecord(ColNames.HistNames).ToString) Then
                DRoldRecord.Delete()
            Else
                DRoldRecord(ColNames.ModelNames) = DBNull.Value
            End If

            Dim DRnewRecord As DataRow = m_DTMerged.Rows.Find(newName)
            If DRnewRecord Is Nothing Then
                DRnewRecord = m_DTMerged.NewRow
                DRnewRecord(ColNames.MergedNames) = newName
                DRnewRecord(ColNames.ModelNames) = newName
                m_DTMerged.Rows.Add(DRnewRecord)
            Else
                DRnewRecord(ColNames.ModelNames) = newName
            End If

            ' Commits the Delete so the old row leaves the table, and clears the row states.
            m_DTMerged.AcceptChanges()

            ' Refreshes the grid's values; False tells the BindingSource that the columns did not
            ' change.
            m_BSforDataTable.ResetBindings(False)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    Private Sub sdgvMergedData_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles sdgvMergedData.CellValidating
        Try
            ' Only the model-name column is editable, so only it is checked.
            If e.ColumnIndex > 0 Then
                Exit Sub
            End If

            Dim existingName As String = sdgvMergedData.Item(e.ColumnIndex, e.RowIndex).Value.ToString()
            Dim newName As String = e.FormattedValue.ToString()

            ' Empty cells and unchanged names skip the name check.
            If String.IsNullOrEmpty(existingName) Then
                Exit Sub
            End If

            ' String.Compare is case-sensitive here, so a change of case alone still goes through
            ' NameCheck.
            If String.Compare(existingName, newName) = 0 Then
                Exit Sub
            End If

            If FutureApp.ActiveModel IsNot Nothing Then
                Try
                    FutureApp.ActiveModel.NameCheck(newName, Nothing, False)
                Catch theException As Exception
                    ' For these two error numbers the message is shown and the cell stays in edit
                    ' mode. Any other error is rethrown to the outer handler.
                    If Err.Number = 7000 OrElse Err.Number = 7020 Then
                        EvvezoTaskDialog.EvvezoMessageBox.Show(Err.Description, "FUTURES Name Check", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        e.Cancel = True
                    Else
                        Throw
                    End If
                End Try
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub


End Class
