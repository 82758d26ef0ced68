''' <summary>
''' Edits a spreadsheet calculation: which stored spreadsheet it uses, how dates are laid out and
''' chosen, and two grids listing the values written into the sheet and read back out.
''' ReadFormDataFromEntity_EntitySpecificPortion fills the controls from the entity, and
''' SetUpComboBoxes (run from SetModelEntity_EntitySpecificPortion) supplies the grid combo lists
''' that those cell values must match. Most option controls write straight back to the entity as
''' they change, with m_Initialising and m_ReadingFormDataFromEntity stopping that during setup and
''' loading. The grids are written only in WriteFormDataToEntity, which matches rows to entities
''' through each row's Tag and deletes entities whose rows were removed.
''' </summary>
Friend Class EditSpreadsheetCalculationForm
  Inherits EditRunEntityForm

  ''' <summary>
  ''' True only while InitializeComponent runs, so CheckedChanged events raised by the designer's
  ''' initial settings do not write to an entity that is not yet attached.
  ''' </summary>
  Private m_Initialising As Boolean

  Public Sub New()
    m_Initialising = True
    InitializeComponent()
    FormTools.ApplyOSFontFiltered(Me, NextEntityButton, PreviousEntityButton)
    m_Initialising = False
    ScenarioSelection.Enabled = False
    ScenarioSelection.Visible = False
    CopyToAllScenariosButton.Enabled = False
    CopyToAllScenariosButton.Visible = False
    RestoreFromBackUpButton.Visible = False
    RestoreFromBackupCombo.Visible = False
    ' The calculation name is checked by the shared EntityName_Validating handler rather than a
    ' handler of its own.
    AddHandler CalculationNameTextBox.Validating, AddressOf EntityName_Validating

  End Sub

  ''' <summary>
  ''' A DataGridViewComboBoxColumn raises a data error for a cell value missing from its Items, so
  ''' these lists must hold every enum name and entity name the read method writes into the grids.
  ''' </summary>
  Private Sub SetUpComboBoxes()

    'Initialise the type combobox
    Dim typeOfInputCombo = CType(Me.SdgvWriteInput.Columns("TypeOfInput"), DataGridViewComboBoxColumn)
    typeOfInputCombo.Items.Clear()
    ' The combo items are the enum member names, which is why cells are later written with
    ' InputType.ToString and read back with Enum.Parse.
    Dim inputTypesArray = System.Enum.GetNames(GetType(SpreadsheetInputOrExport.InputTypes))
    Dim index As Integer
    For index = 0 To inputTypesArray.GetUpperBound(0)
      typeOfInputCombo.Items.Add(inputTypesArray(index))
    Next

    'Initialise the well combobox
    Dim wellCombo = CType(Me.SdgvWriteInput.Columns("Entity"), DataGridViewComboBoxColumn)
    wellCombo.Sorted = True
    wellCombo.Items.Clear()
    ' The blank item lets an input name no source entity; as the empty string it sorts to the top
    ' of the sorted list.
    wellCombo.Items.Add("") 'to allow an empty entry
    For Each modelEntity As EntityInModel In GuiSpreadsheetCalculation.ParentModel.GetAllEntityInModelWithForecastProfile
      wellCombo.Items.Add(modelEntity.Name)
    Next
    wellCombo.Sorted = True

    'Initialise the output type combobox
    typeOfInputCombo = CType(Me.SdgvReadOutput.Columns("TypeOfOutput"), DataGridViewComboBoxColumn)
    typeOfInputCombo.Items.Clear()
    Dim outputTypesArray = System.Enum.GetNames(GetType(SpreadsheetOutput.OutputTypes))
    For index = 0 To outputTypesArray.GetUpperBound(0)
      typeOfInputCombo.Items.Add(outputTypesArray(index))
    Next

  End Sub

  ' A simpler way to access the entity being displayed:
  Public ReadOnly Property GuiSpreadsheetCalculation() As SpreadsheetCalculation
    Get
      Return CType(MyModelEntity, SpreadsheetCalculation)
    End Get
  End Property

  Protected Overrides Sub ReadFormDataFromEntity_EntitySpecificPortion()
    Dim calc As SpreadsheetCalculation
    calc = GuiSpreadsheetCalculation
    Me.CalculationNameTextBox.Text = calc.Name
    If calc.DbSpreadsheet IsNot Nothing Then
      Me.DbSpreadsheetTextBox.Text = calc.DbSpreadsheet.LongName

      ' Both range pickers browse the spreadsheet's temporary file copy; if no spreadsheet is set
      ' they keep whatever address they had.
      Me.RangeOfInput.SetExcelFileAddress(calc.DbSpreadsheet.LocationOfTemporaryFile)
      Me.RangeOfOutput.SetExcelFileAddress(calc.DbSpreadsheet.LocationOfTemporaryFile)
    End If

    If calc.UsesSuccessiveRowsOrColumns Then
      Me.SuccessiveRowsRadioButton.Checked = True
    Else
      Me.OriginalCellsRadioButton.Checked = True
    End If
    If calc.Uses_A_RowOfDates Then
      Me.DatesInA_RowRadioBox.Checked = True
    Else
      Me.DatesInA_ColumnRadioButton.Checked = True
    End If

    Me.SaveToFileCheckBox.Checked = calc.SaveAtEndOfCalculationFlag

    ' All three date controls are disabled first and then only those belonging to the saved option
    ' are re-enabled.
    SpreadsheetDatesTextBox.Enabled = False
    DatesRangeBrowseButton.Enabled = False
    UcDateIntervalStep1.Enabled = False
    Select Case calc.DatesForWriteRead
      Case SpreadsheetCalculation.DatesForWriteReadOptions.EveryReportStep
        EveryReportStepOption.Checked = True
      Case SpreadsheetCalculation.DatesForWriteReadOptions.FromExcelRange
        DatesFromSpreadsheetOption.Checked = True
        SpreadsheetDatesTextBox.Enabled = True
        SpreadsheetDatesTextBox.Text = calc.DateRange
        DatesRangeBrowseButton.Enabled = True
      ' Covers SpecifiedDates and any other value, so an unexpected option still leaves one date
      ' radio button checked.
      Case Else
        SpecifyDatesOption.Checked = True
        UcDateIntervalStep1.Enabled = True
    End Select

    'Copy details of all calculation processors(inputs and outputs)
    calc = Nothing

    'Input Variables
    Dim rowIndex As Integer
    Dim input As SpreadsheetInput

    ' rowIndex starts at 0 and the grid is cleared first, so rowIndex always names the row just
    ' added by Rows.Add.
    SdgvWriteInput.Rows.Clear()
    ' The loop variable is typed SpreadsheetInput, so each item of SpreadsheetInputOrExports is
    ' cast to that type as it is read.
    For Each input In GuiSpreadsheetCalculation.SpreadsheetInputOrExports
      SdgvWriteInput.Rows.Add()
      With SdgvWriteInput.Rows(rowIndex)
        .Cells("NameOfInput").Value = input.Name
        .Cells("RangeOfInput").Value = input.ExcelRange
        .Cells("TypeOfInput").Value = input.InputType.ToString
        .Cells("Entity").Value = input.SourceEntityName
        .Cells("Value").Value = input.ValueForConstant
        .Cells("Remarks").Value = input.Remarks.ToString
        ' The Tag links the row to its entity; WriteFormDataToEntity uses it to tell edited rows
        ' from newly added ones.
        .Tag = input
      End With
      rowIndex = rowIndex + 1
    Next

    'Output Variables
    rowIndex = 0
    SdgvReadOutput.Rows.Clear()
    For Each output As SpreadsheetOutput In GuiSpreadsheetCalculation.SpreadsheetOutputs
      SdgvReadOutput.Rows.Add()
      With SdgvReadOutput.Rows(rowIndex)
        .Cells("NameOfOutput").Value = output.Name
        .Cells("RangeOfOutput").Value = output.ExcelRange
        .Cells("TypeOfOutput").Value = output.OutputType.ToString
        .Cells("RemarksForOutput").Value = output.Remarks.ToString
        .Tag = output
      End With
      rowIndex = rowIndex + 1
    Next

  End Sub

  Friend Overrides Sub WriteFormDataToEntity()

    ' Starts as a copy of every existing input; each input still found in a grid row is taken off,
    ' and whatever remains at the end is deleted.
    Dim inputsNoLongerNeeded As New List(Of SpreadsheetInputOrExport)
    Dim outputsNoLongerNeeded As New List(Of SpreadsheetOutput)

    inputsNoLongerNeeded.AddRange(GuiSpreadsheetCalculation.SpreadsheetInputOrExports)
    outputsNoLongerNeeded.AddRange(GuiSpreadsheetCalculation.SpreadsheetOutputs)

    Dim input As SpreadsheetInput
    Dim output As SpreadsheetOutput
    Dim edit As UserEdit

    For Each inputRow As DataGridViewRow In Me.SdgvWriteInput.Rows
      Try
        ' The grid's placeholder row for new entries is skipped so it never becomes an entity.
        If Not inputRow.IsNewRow Then
          If inputRow.Tag Is Nothing Then
            ' A new entity receives its name through the constructor, so only tagged rows get a
            ' rename below.
            input = New SpreadsheetInput(GuiSpreadsheetCalculation, CStr(inputRow.Cells("NameOfInput").EditedFormattedValue))
          Else
            input = CType(inputRow.Tag, SpreadsheetInput)
            inputsNoLongerNeeded.Remove(input)
          End If
          With inputRow
            ' Each change is recorded under m_UserEdit so the whole save can be undone as one
            ' group.
            edit = New UserEdit(input, m_UserEdit)

            If inputRow.Tag Is Nothing Then
              edit.NewlyCreatedEntityFlag = True
            Else
              input.Name = CStr(inputRow.Cells("NameOfInput").EditedFormattedValue)
            End If

            input.ExcelRange = CStr(.Cells("RangeOfInput").EditedFormattedValue)
            ' An empty or unknown type throws here; the Catch reports it and moves on to the next
            ' row, and an existing input whose row failed has already been removed from the delete
            ' list, so it is kept.
            input.InputType = CType([Enum].Parse(GetType(SpreadsheetInputOrExport.InputTypes), CStr(.Cells("TypeOfInput").EditedFormattedValue)), SpreadsheetInputOrExport.InputTypes)
            input.SourceEntityName = CStr(.Cells("Entity").EditedFormattedValue)
            If input.InputType = SpreadsheetInputOrExport.InputTypes.Constant Then
              ' A non-numeric Constant value is stored as 0, e.g. "abc" gives 0 while "2.5" gives
              ' 2.5; for other input types ValueForConstant is left unchanged.
              If IsNumeric(.Cells("Value").EditedFormattedValue) Then
                input.ValueForConstant = CDbl(.Cells("Value").EditedFormattedValue)
              Else
                input.ValueForConstant = 0
              End If
            End If
            ' Setting Length to 0 empties the remarks text so the cell's text replaces it rather
            ' than being appended.
            input.Remarks.Length = 0
            input.Remarks.Append(.Cells("Remarks").EditedFormattedValue)
          End With
        End If
      Catch ex As Exception
        Utilities.ErrorsFromGUI(True, ex, "", Nothing)
      End Try
    Next

    ' Delete all inputs that are no longer in the grid
    For Each inputNoLongerNeeded In inputsNoLongerNeeded
      ' Rows removed from the grid, for example by DeleteAllSelectedRows, leave their entities on
      ' this list, and they are deleted here.
      inputNoLongerNeeded.Delete(m_UserEdit)
    Next
    inputsNoLongerNeeded.Clear()

    For Each outputRow As DataGridViewRow In Me.SdgvReadOutput.Rows
      Try
        ' The output rows follow the same rules as the input rows: untagged rows create entities,
        ' tagged rows update them and are taken off the delete list.
        If Not outputRow.IsNewRow Then
          If outputRow.Tag Is Nothing Then
            output = New SpreadsheetOutput(GuiSpreadsheetCalculation, CStr(outputRow.Cells("NameOfOutput").EditedFormattedValue))
          Else
            output = CType(outputRow.Tag, SpreadsheetOutput)
            outputsNoLongerNeeded.Remove(output)
          End If

          With outputRow
            edit = New UserEdit(output, m_UserEdit)
            If outputRow.Tag Is Nothing Then
              edit.NewlyCreatedEntityFlag = True
            Else
              output.Name = CStr(outputRow.Cells("NameOfOutput").EditedFormattedValue)
            End If
            output.ExcelRange = CStr(.Cells("RangeOfOutput").EditedFormattedValue)
            output.OutputType = CType([Enum].Parse(GetType(SpreadsheetOutput.OutputTypes), CStr(.Cells("TypeOfOutput").EditedFormattedValue)), SpreadsheetOutput.OutputTypes)
            output.Remarks.Length = 0
            output.Remarks.Append(.Cells("RemarksForOutput").EditedFormattedValue)
          End With
        End If
      Catch ex As Exception
        Utilities.ErrorsFromGUI(True, ex, "", Nothing)
      End Try
    Next

    'Delete any remaining objects that are no longer needed.(i.e correspond to objects no longer in grid)
    For Each outputNoLongerNeeded In outputsNoLongerNeeded
      outputNoLongerNeeded.Delete(m_UserEdit)
    Next
    ' submit the user edits as one undo group
    m_UserEdit.SubmitGroupToDbForUndoChanges()
    outputsNoLongerNeeded.Clear()

  End Sub

  Friend Overrides Sub SetModelEntity_EntitySpecificPortion()
    ' The entity combo lists the parent model's entities, so the lists are built once an entity is
    ' set rather than in the constructor.
    SetUpComboBoxes()
  End Sub

  Private Sub ExcelBrowseButton_Click(sender As System.Object, e As System.EventArgs) Handles ExcelBrowseButton.Click
    Try
      ' The dialog is given the text box to fill; setting its text in code raises no Validating
      ' event, hence the direct call below.
      Utilities.ShowOpenRunDialog(Me.DbSpreadsheetTextBox, Me.MyModelEntity.ParentModel.Database.Address _
        , FUTUREDatabase.RecentFolderTypes.OpenTemplate, EvvezoBrowser.TypesToOpen.Spreadsheets, False)
      Me.DbSpreadsheetTextBox_Validating(Nothing, Nothing)
    Catch ex As Exception
      Utilities.ErrorsFromGUI(True, ex, "", Nothing)
    End Try
  End Sub


  Private Sub DbSpreadsheetTextBox_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles DbSpreadsheetTextBox.Validating
    Try
      If Me.GuiSpreadsheetCalculation.DbSpreadsheet IsNot Nothing Then
        ' Leaving the name unchanged skips the lookup and keeps the range pickers as they are.
        If Me.GuiSpreadsheetCalculation.DbSpreadsheet.LongName = Me.DbSpreadsheetTextBox.Text Then
          Exit Sub 'no need to update spreadsheet
        End If
      End If

      Dim dbSpreadsheet As DatabaseSpreadsheet
      ' Clearing the box leaves the current spreadsheet assigned; nothing is changed.
      If Len(Me.DbSpreadsheetTextBox.Text) = 0 Then Exit Sub

      dbSpreadsheet = Me.GuiSpreadsheetCalculation.ParentModel.Database.DatabaseSpreadsheetFromLongName(Me.DbSpreadsheetTextBox.Text)
      If dbSpreadsheet Is Nothing Then
        ' An unknown name is reported through the Catch and DbSpreadsheetId keeps its old value;
        ' e.Cancel is never set, so focus can still leave the box.
        Throw New ApplicationException("Unable to find spreadsheet '" & Me.DbSpreadsheetTextBox.Text & "'. The spreadsheet needs to " _
          & "have been imported into the FUTURES database")
      Else
        Me.GuiSpreadsheetCalculation.DbSpreadsheetId = dbSpreadsheet.ID
      End If

      ' DbSpreadsheet is read back after setting the id, so the pickers follow whichever
      ' spreadsheet that id now resolves to.
      Me.RangeOfInput.SetExcelFileAddress(Me.GuiSpreadsheetCalculation.DbSpreadsheet.LocationOfTemporaryFile)
      Me.RangeOfOutput.SetExcelFileAddress(Me.GuiSpreadsheetCalculation.DbSpreadsheet.LocationOfTemporaryFile)

    Catch ex As Exception
      Utilities.ErrorsFromGUI(True, ex, "", Nothing)
    End Try
  End Sub

  Private Sub OriginalCellsRadioButton_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles OriginalCellsRadioButton.CheckedChanged, _
      SuccessiveRowsRadioButton.CheckedChanged
    Try
      If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
      Dim clickedRadioButton As RadioButton = CType(sender, RadioButton)
      ' Switching options raises CheckedChanged on both buttons; the one being unchecked exits
      ' here, so each switch writes the flag once.
      If clickedRadioButton.Checked = False Then Exit Sub
      If clickedRadioButton Is Me.SuccessiveRowsRadioButton Then
        Me.GuiSpreadsheetCalculation.UsesSuccessiveRowsOrColumns = True
      Else
        Me.GuiSpreadsheetCalculation.UsesSuccessiveRowsOrColumns = False
      End If

    Catch ex As Exception
      Utilities.ErrorsFromGUI(True, ex, "", Nothing)
    End Try
  End Sub

  Private Sub DatesInA_RowRadioBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles DatesInA_RowRadioBox.CheckedChanged
    Try
      If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub

      ' Only the row button is handled; checking the column button unchecks this one, which raises
      ' this event and stores False.
      If Me.DatesInA_RowRadioBox.Checked = True Then
        Me.GuiSpreadsheetCalculation.Uses_A_RowOfDates = True
      Else
        Me.GuiSpreadsheetCalculation.Uses_A_RowOfDates = False
      End If

    Catch ex As Exception
      Utilities.ErrorsFromGUI(True, ex, "", Nothing)
    End Try
  End Sub

  Private Sub SaveToFileCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles SaveToFileCheckBox.CheckedChanged
    Try
      If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub
      Me.GuiSpreadsheetCalculation.SaveAtEndOfCalculationFlag = Me.SaveToFileCheckBox.Checked
    Catch ex As Exception
      Utilities.ErrorsFromGUI(True, ex, "", Nothing)
    End Try
  End Sub

  Private Sub DateOptions_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles EveryReportStepOption.CheckedChanged, DatesFromSpreadsheetOption.CheckedChanged, SpecifyDatesOption.CheckedChanged
    Try
      If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub

      Dim clickedRadioButton As RadioButton = CType(sender, RadioButton)
      ' As above, the unchecked button of the group is ignored so each change is stored once.
      If clickedRadioButton.Checked = False Then Exit Sub

      If clickedRadioButton Is EveryReportStepOption Then
        Me.GuiSpreadsheetCalculation.DatesForWriteRead = SpreadsheetCalculation.DatesForWriteReadOptions.EveryReportStep
      ElseIf clickedRadioButton Is DatesFromSpreadsheetOption Then
        Me.GuiSpreadsheetCalculation.DatesForWriteRead = SpreadsheetCalculation.DatesForWriteReadOptions.FromExcelRange
      Else ' ie must be the specify dates option
        Me.GuiSpreadsheetCalculation.DatesForWriteRead = SpreadsheetCalculation.DatesForWriteReadOptions.SpecifiedDates
      End If
      ' Completion events are raised after the change is stored, and also on failure through the
      ' exception-handling variant.
      MyModelEntity.RaiseUserActionCompletionEvents(Me)

    Catch ex As Exception
      Utilities.ErrorsFromGUI(True, ex, "", Nothing)
      MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
    End Try
  End Sub

  Private Sub SpreadsheetDatesTextBox_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles SpreadsheetDatesTextBox.Validating
    Try
      If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub

      ' The text is stored as typed; no check is made here that it is a valid range.
      Me.GuiSpreadsheetCalculation.DateRange = Me.SpreadsheetDatesTextBox.Text
    Catch ex As Exception
      Utilities.ErrorsFromGUI(True, ex, "", Nothing)
    End Try
  End Sub

  Private Sub DatesRangeBrowseButton_Click(sender As System.Object, e As System.EventArgs) Handles DatesRangeBrowseButton.Click
    Try
      If Me.GuiSpreadsheetCalculation.DbSpreadsheet IsNot Nothing Then
        ExcelUtilities.ShowSelectRangeDialog(Me.GuiSpreadsheetCalculation.DbSpreadsheet.LocationOfTemporaryFile, Me.SpreadsheetDatesTextBox.Text)
        ' Validating is called directly so the chosen range reaches the entity without waiting for
        ' focus to leave the box.
        Me.SpreadsheetDatesTextBox_Validating(Nothing, Nothing)
      Else
        EvvezoTaskDialog.EvvezoMessageBox.Show("Please specify a spreadsheet first.", "Browse for Range Failed", MessageBoxButtons.OK, MessageBoxIcon.Information)
      End If
    Catch ex As Exception
      Utilities.ErrorsFromGUI(True, ex, "", Nothing)
    End Try
  End Sub

  Private Sub DeleteItemsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles _
    DeleteItemsToolStripMenuItem.Click
    Try

      ' Tab index 1 selects the input grid and any other tab acts on the output grid; the related
      ' entities are only deleted when WriteFormDataToEntity runs.
      If Me.TabControl1.SelectedIndex = 1 Then
        Me.SdgvWriteInput.DeleteAllSelectedRows()
      Else
        Me.SdgvReadOutput.DeleteAllSelectedRows()
      End If

    Catch ex As Exception
      Utilities.ErrorsFromGUI(True, ex, "", Nothing)
    End Try
  End Sub

  Private Sub AddItemToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles _
    AddItemToolStripMenuItem.Click
    Try
      If Me.TabControl1.SelectedIndex = 1 Then
        ' The same tab rule applies; rows with no Tag are created as new entities when
        ' WriteFormDataToEntity runs.
        Me.SdgvWriteInput.AddNewRow(Nothing)
      Else
        Me.SdgvReadOutput.AddNewRow(Nothing)
      End If

    Catch ex As Exception
      Utilities.ErrorsFromGUI(True, ex, "", Nothing)
    End Try
  End Sub


End Class
