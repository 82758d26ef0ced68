' Copies the user's edits on the node form's pressure, constraint, supply, allocation, sales and
' pressure-calculation controls into the node's data objects (DataNode, GUINode and
' DataNode.TopChoke), then raises the model entity's user-action-completion events so the rest of
' the program reacts. Most change handlers return early while m_Initialising or
' m_ReadingFormDataFromEntity is set, so filling the form from the entity is not echoed back as
' user edits. Radio-button groups act only on the button that became checked. Failures go to
' ErrorsFromGUI, and most handlers then raise the exception-handling variant of the completion
' events. The pressure-calculation grids are filled by the Read...FromEntity methods and written
' back through WritePressureTableToEntity on cell edit, paste and leave; leaving a grid also
' regularises the node's lists.
Option Strict On

Partial Class EditNodeForm
    Inherits EditRunEntityForm

    ''' <summary>
    ''' Maps the three pipe-end pressure options onto ThpLimitType: the max option gives
    ''' LessThanOrEquals, equality gives Equality, and the remaining (min) option gives
    ''' MoreThanOrEquals.
    ''' </summary>
    Private Sub PipeEndPressureRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles PipeEndPressureIsMaxRadioButton.CheckedChanged, PipeEndPressureIsEqualityRadioButton.CheckedChanged, PipeEndPressureIsMinRadioButton.CheckedChanged

        Try
            ' While the form is being set up or loaded from the entity, control changes are
            ' programmatic, so nothing is written back to the node.
            If (Me.m_Initialising) Or (Me.m_ReadingFormDataFromEntity) Then
                Exit Sub
            End If

            Dim senderRadioButton As RadioButton = CType(sender, RadioButton)
            ' Moving the check between buttons fires CheckedChanged on both, once for the button
            ' losing its check and once for the one gaining it; only the gaining call goes on, so
            ' the node is set and the events are raised once.
            If Not senderRadioButton.Checked Then Exit Sub

            If PipeEndPressureIsMaxRadioButton.Checked Then
                Me.DataNode.ThpLimitType = Constraint.ConstraintTypes.LessThanOrEquals
            ElseIf PipeEndPressureIsEqualityRadioButton.Checked Then
                Me.DataNode.ThpLimitType = Constraint.ConstraintTypes.Equality
            Else
                Me.DataNode.ThpLimitType = Constraint.ConstraintTypes.MoreThanOrEquals
            End If
            Me.MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ' The error is reported first, then the exception-handling variant of the completion
            ' event is raised so listeners are still told that the action ended.
            ErrorsFromGUI(True, ex)
            Me.MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try


    End Sub

    ''' <summary>
    ''' Any non-numeric text, including an empty box, stores Double.NaN as the limit rather than
    ''' keeping the previous value.
    ''' </summary>
    Private Sub PipeEndPressureTextBox_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles PipeEndPressureTextBox.Validating
        Try
            If IsNumeric(PipeEndPressureTextBox.Text) Then
                ' The text is in display units, so it is converted to field units as a pressure
                ' before it is stored.
                Me.DataNode.ThpLimit = Me.ConvertFromGuiStringToFieldUnits(PipeEndPressureTextBox.Text, Module1.PhysicalQuantityList.ftPressure)
            Else
                Me.DataNode.ThpLimit = Double.NaN
            End If

            Me.MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
            Me.MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

    ''' <summary>
    ''' This flag lives on GUINode, not on DataNode like most settings in this file.
    ''' </summary>
    Private Sub FprDataCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles FprDataCheckBox.CheckedChanged
        Try
            If (Me.m_Initialising) Or (Me.m_ReadingFormDataFromEntity) Then
                Exit Sub
            End If
            Me.GUINode.ReportFlowPressureRelationFlag = Me.FprDataCheckBox.Checked
            Me.MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
            Me.MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

    ''' <summary>
    ''' The dialog is handed the text box to fill, and the pipeline is then built from whatever text
    ''' the box holds once the dialog returns, whether or not that text changed.
    ''' </summary>
    Private Sub tubingNameBrowseButton_Click(sender As Object, e As EventArgs) Handles tubingNameBrowseButton.Click

        Try
            Utilities.ShowOpenRunDialog(
                Me.tubingNameTextBox,
                Me.MyModelEntity.ParentModel.Database.Address,
                FUTUREDatabase.RecentFolderTypes.OpenPipeline,
                EvvezoBrowser.TypesToOpen.Pipelines
                )
            Me.DataNode.CreatePipelineFromLongName(Me.tubingNameTextBox.Text)
            Me.MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
            Me.MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

    ''' <summary>
    ''' Typed names take the same path as browsed ones: the pipeline is rebuilt from the box's full
    ''' text each time it is validated.
    ''' </summary>
    Private Sub tubingNameTextBox_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles tubingNameTextBox.Validating
        Try
            Me.DataNode.CreatePipelineFromLongName(Me.tubingNameTextBox.Text)
            Me.MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
            Me.MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the curbs table as a modal dialog, preloaded with only this node's curbs. Any curb
    ''' added there gets its initial parameters from SetNodeToModifyToThisNode, and the entity
    ''' column is locked so every row stays bound to this node. Errors are reported only, with no
    ''' completion event.
    ''' </summary>
    Private Sub ShowCurbsButton_Click(sender As Object, e As EventArgs) Handles ShowCurbsButton.Click
        Try
            Dim f As New TableEditCurbForm(Me.MyModelEntity.ParentModel)
            f.SetInitialParametersForAddedEntity = AddressOf SetNodeToModifyToThisNode

            ' Clearing first means the table shows this node's curbs and nothing else.
            f.EntitiesCollection.Clear()
            f.EntitiesCollection.AddRange(Me.GUINode.GetAllCurbs)


            ' Don't allow user to change which model entity is being modified
            f.DGVEditTable.Columns("EntityForModificationName").ReadOnly = True

            ' ShowDialog blocks until the user closes the table, and the main form is its owner.
            f.ShowDialog(Module1.fMainForm)
            f.Close()
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
            ' explicitly.
            f.Dispose()

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Two independent check boxes share this handler, and the sender's reference picks which node
    ''' flag receives its state.
    ''' </summary>
    Private Sub supplyCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles LiftGasSupplyCheckBox.CheckedChanged, GHGSourceCheckBox.CheckedChanged
        Try
            If (Me.m_Initialising) Or (Me.m_ReadingFormDataFromEntity) Then
                Exit Sub
            End If

            Dim SenderCheckBox As CheckBox = CType(sender, CheckBox)
            If SenderCheckBox Is LiftGasSupplyCheckBox Then
                Me.DataNode.IsLiftGasSupply = SenderCheckBox.Checked
            ElseIf SenderCheckBox Is GHGSourceCheckBox Then
                Me.DataNode.IsGhgSource = SenderCheckBox.Checked
            End If
            Me.MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
            Me.MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub CalendarOrOperatingDayConstraints_CheckedChanged(sender As Object, e As EventArgs) Handles CalendarDayConstraintsRadioButton.CheckedChanged, OperatingDayConstraintsRadioButton.CheckedChanged
        Try
            If (Me.m_Initialising) Or (Me.m_ReadingFormDataFromEntity) Then
                Exit Sub
            End If

            Dim checkedRadioButton As RadioButton = CType(sender, RadioButton)
            If Not checkedRadioButton.Checked Then Exit Sub

            ' Only a checked sender reaches this point, so the flag is true for the calendar-day
            ' button and false when the operating-day button is the one checked.
            If Me.CalendarDayConstraintsRadioButton.Checked Then
                Me.DataNode.IsCalendarDayConstraint = True
            Else
                Me.DataNode.IsCalendarDayConstraint = False
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub


    Private Sub UptimeCalculationsRadioButton_CheckedChanged(sender As Object, e As EventArgs) _
        Handles IndependentUptimeRadioButton.CheckedChanged, DependentUptimeRadioButton.CheckedChanged

        Try
            If (Me.m_Initialising) Or (Me.m_ReadingFormDataFromEntity) Then
                Exit Sub
            End If

            Dim checkedRadioButton As RadioButton = CType(sender, RadioButton)
            If Not checkedRadioButton.Checked Then Exit Sub

            ' The sender is compared by reference, so only the independent-uptime button sets
            ' true; the dependent button sets false.
            If sender Is Me.IndependentUptimeRadioButton Then
                Me.DataNode.IsIndependentUptime = True
            Else
                Me.DataNode.IsIndependentUptime = False
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try

    End Sub

    Private Sub ConstraintScalingCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ConstraintScalingCheckBox.CheckedChanged
        Try
            If (Me.m_Initialising) Or (Me.m_ReadingFormDataFromEntity) Then
                Exit Sub
            End If

            ' Sets the flag on the node's TopChoke object, not on the node itself.
            Me.DataNode.TopChoke.IsProportionalToPressure = Me.ConstraintScalingCheckBox.Checked

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Non-numeric text (for example an empty box) falls back to a reference pressure of 1,
    ''' assigned directly as a field-unit value without conversion.
    ''' </summary>
    Private Sub ReferencePressureTextBox_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ReferencePressureTextBox.Validating
        Try
            If IsNumeric(Me.ReferencePressureTextBox.Text) Then
                Me.DataNode.TopChoke.ReferencePressure = Me.ConvertFromGuiStringToFieldUnits(Me.ReferencePressureTextBox.Text, _
                                                                                Module1.PhysicalQuantityList.ftPressure)
            Else
                Me.DataNode.TopChoke.ReferencePressure = 1
            End If

            Me.MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
            Me.MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

    ''' <summary>
    ''' Non-numeric text falls back to 50, stored as a field-unit value; for example, clearing the
    ''' box stores 50, while typing 20 stores 20 converted from display units.
    ''' </summary>
    Private Sub PressureResidualTextBox_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles PressureResidualTextBox.Validating
        Try
            If IsNumeric(Me.PressureResidualTextBox.Text) Then
                Me.DataNode.MaxPressureResidual = Me.ConvertFromGuiStringToFieldUnits(Me.PressureResidualTextBox.Text,
                                                                                Module1.PhysicalQuantityList.ftPressure)
            Else
                Me.DataNode.MaxPressureResidual = 50
            End If

            Me.MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
            Me.MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

    ''' <summary>
    ''' This box has no IsNumeric guard, so its text goes straight to the conversion, and any
    ''' exception that raises is handled by the catch block.
    ''' </summary>
    Private Sub FractionAtZeroPressureTextBox_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles FractionAtZeroPressureTextBox.Validating
        Try
            Me.DataNode.TopChoke.FractionAtZeroPressure =
                Me.ConvertFromGuiStringToFieldUnits(Me.FractionAtZeroPressureTextBox.Text, Module1.PhysicalQuantityList.ftOther)
            Me.MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
            Me.MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub


    ''' <summary>
    ''' Serves three constraint boxes. Numeric text below zero is clamped to 0 (typing -5 stores 0),
    ''' and the sender's control Name picks both the node property and the physical quantity
    ''' (ftOther for water cut, ftGOR for the two GOR values).
    ''' </summary>
    Private Sub WaterCutAndGorConstraintTextBoxes_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles WaterCutConstraintTextBox.Validating, PgorConstraintTextBox.Validating, TgorConstraintTextBox.Validating
        Try
            ' Stays Nothing for blank or non-numeric text, so the conversion then receives Nothing
            ' instead of the user's text.
            Dim constraintText As String = Nothing
            Dim senderTextBox = CType(sender, TextBox)
            If IsNumeric(senderTextBox.Text) Then
                constraintText = senderTextBox.Text
                ' The clamp rewrites the text as "0" rather than changing a number, so the value
                ' still goes through the same unit conversion as valid input.
                If CDbl(constraintText) < 0 Then
                    constraintText = CDbl(0).ToString
                End If
            End If
            With Me.DataNode
                ' The match is on the control Name strings, so each of the three boxes needs a
                ' distinct Name for its case to be chosen.
                Select Case senderTextBox.Name
                    Case Me.WaterCutConstraintTextBox.Name
                        .WaterCutConstraint = Me.ConvertFromGuiStringToFieldUnits(constraintText, Module1.PhysicalQuantityList.ftOther)
                    Case Me.TgorConstraintTextBox.Name
                        .TGORConstraint = Me.ConvertFromGuiStringToFieldUnits(constraintText, Module1.PhysicalQuantityList.ftGOR)
                    Case Me.PgorConstraintTextBox.Name
                        .PGORConstraint = Me.ConvertFromGuiStringToFieldUnits(constraintText, Module1.PhysicalQuantityList.ftGOR)
                End Select
            End With
            Me.MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
            Me.MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

    Private Sub LiftGasRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles LiftGasFromWellsRadioButton.CheckedChanged, LiftGasCompressorRadioButton.CheckedChanged

        Try
            If (Me.m_Initialising) Or (Me.m_ReadingFormDataFromEntity) Then
                Exit Sub
            End If

            Dim SenderRadioButton As RadioButton = CType(sender, RadioButton)
            If Not SenderRadioButton.Checked Then Exit Sub

            ' Only the compressor button sets true; the from-wells button, once checked, sets
            ' false.
            If SenderRadioButton Is LiftGasCompressorRadioButton Then
                Me.DataNode.IsLiftGasCompressor = True
            Else
                Me.DataNode.IsLiftGasCompressor = False
            End If

            Me.MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
            Me.MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

    Private Sub SalesAllocationMethodRadioButtons_CheckedChanged(sender As Object, e As EventArgs) Handles SalesAllocationByWellHeadRatesRadioButton.CheckedChanged, SalesAllocationByFlowFromWellToNodeRadioButton.CheckedChanged

        Try
            If (Me.m_Initialising) Or (Me.m_ReadingFormDataFromEntity) Then
                Exit Sub
            End If

            Dim senderRadioButton As RadioButton = CType(sender, RadioButton)
            If Not senderRadioButton.Checked Then Exit Sub

            If senderRadioButton Is Me.SalesAllocationByWellHeadRatesRadioButton Then
                ' The allocation method is stored on GUINode; the well-head-rates button chooses
                ' WellHeadRates and the other button chooses FlowFromWellToNode.
                Me.GUINode.SalesAllocationMethod = Node.SalesAllocationMethods.WellHeadRates
            Else
                Me.GUINode.SalesAllocationMethod = Node.SalesAllocationMethods.FlowFromWellToNode
            End If

            Me.MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
            Me.MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

    Private Sub AllocationCategoryComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AllocationCategoryComboBox.SelectedIndexChanged
        Try
            If (Me.m_Initialising) OrElse (Me.m_ReadingFormDataFromEntity) Then
                Exit Sub
            End If

            ' The category is looked up by the combo box's display text, and whatever the lookup
            ' returns is stored as-is, with no check here.
            Dim foundCategory As Category = ParentModel.CategoryFoundFromName(Me.AllocationCategoryComboBox.Text, False)
            Me.GUINode.CategoryForSalesAllocation = foundCategory
            Me.MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
            Me.MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the pressure-calculation type for the option button checked in the selection panel.
    ''' </summary>
    Private Function GetSelectedPCalcType() As NodeProperties.PressureCalcTypes
        ' FirstOrDefault yields Nothing when no button is checked; Nothing matches none of the Is
        ' tests below and so gives None.
        Dim checkedRadioButton = PCalcSelectionFlowLayoutPanel.Controls.OfType(Of RadioButton).FirstOrDefault(Function(rb) rb.Checked)
        If checkedRadioButton Is PCalcVFPTableOption Then
            Return NodeProperties.PressureCalcTypes.VfpTable
        ElseIf checkedRadioButton Is PCalcLinearOption Then
            Return NodeProperties.PressureCalcTypes.Linear
        ElseIf checkedRadioButton Is PCalcHeadTableOption Then
            Return NodeProperties.PressureCalcTypes.HeadVsLiquidRateTable
        ElseIf checkedRadioButton Is PCalcRatioTableOption Then
            Return NodeProperties.PressureCalcTypes.CompressionRatioVsGasRateTable
        Else
            Return NodeProperties.PressureCalcTypes.None
        End If
    End Function

    Private Sub CalculatePressuresCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles CalculatePressuresCheckBox.CheckedChanged
        Try
            If Me.m_Initialising Or Me.m_ReadingFormDataFromEntity Then Exit Sub

            Dim isChecked As Boolean = CType(sender, CheckBox).Checked

            ' With the box ticked, the type comes from the option buttons; unticking stores None
            ' but leaves the buttons as they are, so ticking again restores the type of whichever
            ' option is still selected.
            If isChecked Then
                DataNode.PressureCalcType = GetSelectedPCalcType()
            Else
                DataNode.PressureCalcType = NodeProperties.PressureCalcTypes.None
            End If

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub PCalcOption_CheckedChanged(sender As Object, e As EventArgs) Handles PCalcVFPTableOption.CheckedChanged, PCalcLinearOption.CheckedChanged, PCalcHeadTableOption.CheckedChanged, PCalcRatioTableOption.CheckedChanged
        Try
            If Me.m_Initialising Or Me.m_ReadingFormDataFromEntity Then Exit Sub

            ' Only the option becoming checked writes the type and raises events, so switching
            ' options updates the node once.
            If CType(sender, RadioButton).Checked Then
                DataNode.PressureCalcType = GetSelectedPCalcType()
                MyModelEntity.RaiseUserActionCompletionEvents(Me)
            End If

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Each of the four input controls is visible only when it is the one passed in; passing
    ''' Nothing or any other control hides all four.
    ''' </summary>
    Private Sub HideAllPressureCalcInputGroupsExcept(controlToShow As Control)
        Dim allPCalcInputs As Control() = {
            VFPInputGroupBox,
            PipelineLinearCoefficentsGroupBox,
            LiquidHeadDGV,
            GasCompressionDGV
        }

        For Each pCalcInput In allPCalcInputs
            pCalcInput.Visible = (controlToShow Is pCalcInput) 'show the selected control, hide all others
        Next
    End Sub

    ''' <summary>
    ''' Fills the liquid-head grid from the node: liquid rates in column 0 and heads in column 1,
    ''' both converted from field units to display strings.
    ''' </summary>
    Private Sub ReadLiquidHeadTableFromEntity()
        Dim guiStrings As String()

        'get liquid rates list
        guiStrings = ParentModel.ConvertListOfFieldUnitDoublesToGUIStringArray(DataNode.PressureCalcLiquidRates, Module1.PhysicalQuantityList.ftLiquidRate)
        LiquidHeadDGV.SetColumnDataFromArray(0, guiStrings)

        ' Holds the liquid-rate count plus one, despite its name. For example, 3 rates cap the
        ' grid at 4 rows, which allows one row beyond the data.
        Dim gasRatesLength As Integer = guiStrings.Count + 1

        'get head pressures list
        guiStrings = ParentModel.ConvertListOfFieldUnitDoublesToGUIStringArray(DataNode.PressureCalcHeads, Module1.PhysicalQuantityList.ftPressure)
        LiquidHeadDGV.SetColumnDataFromArray(1, guiStrings)

        'remove any excess rows
        If LiquidHeadDGV.RowCount > gasRatesLength Then
            ' This only trims rows left over from a longer table; it never adds rows, and the
            ' heads column does not affect the limit.
            LiquidHeadDGV.RowCount = gasRatesLength
        End If
    End Sub

    ''' <summary>
    ''' Same steps as the liquid-head read, using gas rates for column 0 and compression ratios, a
    ''' ftOther quantity, for column 1.
    ''' </summary>
    Private Sub ReadGasCompressionRatioTableFromEntity()
        Dim guiStrings As String()

        guiStrings = ParentModel.ConvertListOfFieldUnitDoublesToGUIStringArray(DataNode.PressureCalcGasRates, Module1.PhysicalQuantityList.ftGasRate)
        GasCompressionDGV.SetColumnDataFromArray(0, guiStrings)

        'remember length of Gas rates
        Dim gasRatesLength As Integer = guiStrings.Count + 1

        guiStrings = ParentModel.ConvertListOfFieldUnitDoublesToGUIStringArray(DataNode.PressureCalcCompressionRatios, Module1.PhysicalQuantityList.ftOther)
        GasCompressionDGV.SetColumnDataFromArray(1, guiStrings)

        'remove any excess rows
        If GasCompressionDGV.RowCount > gasRatesLength Then
            GasCompressionDGV.RowCount = gasRatesLength
        End If
    End Sub

    ''' <summary>
    ''' Picks which table to save from the grid's reference; a grid that matches neither writes
    ''' nothing, but the completion event is still raised.
    ''' </summary>
    Private Sub WritePressureTableToEntity(senderDGV As DataGridView)
        If senderDGV Is LiquidHeadDGV Then
            WriteLiquidHeadTableToEntity()
        ElseIf senderDGV Is GasCompressionDGV Then
            WriteGasCompressionRatioTableToEntity()
        End If
        MyModelEntity.RaiseUserActionCompletionEvents(Me)
    End Sub


    ''' <summary>
    ''' Each column is converted and stored as its own list, so the rates and heads lists can differ
    ''' in length until RegularisePressureCalcLists runs when the grid is left.
    ''' </summary>
    Private Sub WriteLiquidHeadTableToEntity()
        Dim guiStrings As String() = LiquidHeadDGV.GetColumnDataAsStringArray(0)

        DataNode.PressureCalcLiquidRates = ParentModel.ConvertGUIStringArrayToListOfFieldUnitDoubles(guiStrings, Module1.PhysicalQuantityList.ftLiquidRate)

        guiStrings = LiquidHeadDGV.GetColumnDataAsStringArray(1)
        DataNode.PressureCalcHeads = ParentModel.ConvertGUIStringArrayToListOfFieldUnitDoubles(guiStrings, Module1.PhysicalQuantityList.ftPressure)
    End Sub

    ''' <summary>
    ''' Mirrors the liquid-head write: column 0 becomes the gas rates and column 1 the compression
    ''' ratios.
    ''' </summary>
    Private Sub WriteGasCompressionRatioTableToEntity()
        Dim dgv = GasCompressionDGV
        Dim guiStrings As String() = GasCompressionDGV.GetColumnDataAsStringArray(0)

        DataNode.PressureCalcGasRates = ParentModel.ConvertGUIStringArrayToListOfFieldUnitDoubles(guiStrings, Module1.PhysicalQuantityList.ftGasRate)

        guiStrings = GasCompressionDGV.GetColumnDataAsStringArray(1)
        DataNode.PressureCalcCompressionRatios = ParentModel.ConvertGUIStringArrayToListOfFieldUnitDoubles(guiStrings, Module1.PhysicalQuantityList.ftOther)
    End Sub

    ''' <summary>
    ''' This handler has no Handles clause, so it runs only for grids it is attached to with
    ''' AddHandler. A sender that is not an EvvezoDataGridView makes DirectCast throw, which lands
    ''' in the catch block.
    ''' </summary>
    Private Sub RatePressureTable_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs)

        Try
            WritePressureTableToEntity(DirectCast(sender, EvvezoDataGridView))

        Catch Ex As Exception
            ErrorsFromGUI(True, Ex)
            Me.MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)

        End Try

    End Sub

    Private Sub RatePressureTable_CellsPasted(sender As Object, e As Controls.CellsPastedEventArgs)

        Try
            ' A paste that attempted no cells changes nothing, so it returns without writing to
            ' the node or raising events.
            If e.CellsAttempted.Count = 0 Then Exit Sub

            WritePressureTableToEntity(DirectCast(sender, EvvezoDataGridView))


        Catch Ex As Exception
            ErrorsFromGUI(True, Ex)
            Me.MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)

        End Try

    End Sub

    ''' <summary>
    ''' On leaving either grid, the table is written first so that RegularisePressureCalcLists works
    ''' on the user's latest entries; the events are then raised on GUINode rather than on
    ''' MyModelEntity.
    ''' </summary>
    Private Sub RatePressureTable_Leave(sender As Object, e As EventArgs) Handles LiquidHeadDGV.Leave, GasCompressionDGV.Leave

        Try
            WritePressureTableToEntity(DirectCast(sender, EvvezoDataGridView))
            Me.DataNode.RegularisePressureCalcLists()
            Me.GUINode.RaiseUserActionCompletionEvents(Me)

        Catch Ex As Exception
            ErrorsFromGUI(True, Ex)
            Me.MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)

        End Try
    End Sub

    ''' <summary>
    ''' Six sales text boxes share this handler; each one's Name selects both the node property and
    ''' the quantity used to convert its text, and the UDF value uses the model's
    ''' UdfInverseRatePhysicalQuantity rather than a fixed list entry.
    ''' </summary>
    Private Sub salesObjectiveTextBox_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles salesOilValueTextBox.Validating, salesGasValueTextBox.Validating, salesWaterValueTextBox.Validating, salesUDFValueTextBox.Validating, salesPowerCostTextBox.Validating, salesGHGCostTextBox.Validating
        Try
            With DirectCast(sender, TextBox)
                Select Case .Name
                    Case salesOilValueTextBox.Name
                        Me.DataNode.OilValue = Me.ConvertFromGuiStringToFieldUnits(.Text, Module1.PhysicalQuantityList.ftCostPerVolume)
                    Case salesGasValueTextBox.Name
                        Me.DataNode.GasValue = Me.ConvertFromGuiStringToFieldUnits(.Text, Module1.PhysicalQuantityList.ftCostPer3Volume)
                    Case salesWaterValueTextBox.Name
                        Me.DataNode.WaterValue = Me.ConvertFromGuiStringToFieldUnits(.Text, Module1.PhysicalQuantityList.ftCostPerVolume)
                    Case salesUDFValueTextBox.Name
                        Me.DataNode.UdfValue = Me.ConvertFromGuiStringToFieldUnits(.Text, Me.DataNode.ParentModel.UdfInverseRatePhysicalQuantity)
                    Case salesPowerCostTextBox.Name
                        Me.DataNode.PowerCost = Me.ConvertFromGuiStringToFieldUnits(.Text, Module1.PhysicalQuantityList.ftOther)
                    Case salesGHGCostTextBox.Name
                        Me.DataNode.GhgCost = Me.ConvertFromGuiStringToFieldUnits(.Text, Module1.PhysicalQuantityList.ftOther)
                End Select
            End With

            Me.MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
            Me.MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Each time the grid's visibility changes, the grid is resized to fit its contents exactly, so
    ''' it needs no scroll bars.
    ''' </summary>
    Private Sub gridConversionFactors_VisibleChanged(sender As Object, e As EventArgs) Handles gridConversionFactors.VisibleChanged
        Dim dgv = gridConversionFactors
        'autosize the grid to fit its data

        dgv.AutoResizeColumns()
        dgv.AutoResizeColumnHeadersHeight()
        dgv.AutoResizeRows()
        ' Mono sizes the row headers from the rows only and throws when there are none
        If dgv.RowCount > 0 Then dgv.AutoResizeRowHeadersWidth(DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders)

        ' The width is the row-header width plus the widths of the visible columns; for example, a
        ' 40-pixel header with 200 pixels of columns gives 240.
        Dim totalWidth As Integer = gridConversionFactors.RowHeadersWidth +
            gridConversionFactors.Columns.GetColumnsWidth(DataGridViewElementStates.Visible)

        Dim totalHeight As Integer = gridConversionFactors.ColumnHeadersHeight +
            gridConversionFactors.Rows.GetRowsHeight(DataGridViewElementStates.Visible)

        ' Two extra pixels are added in each direction, so the example above becomes 242 wide.
        Dim dgvSize As Size = New Size(totalWidth + 2, totalHeight + 2)
        gridConversionFactors.Size = dgvSize
        ' A disabled grid has its selection and current cell cleared, so no cell appears
        ' highlighted.
        If Not gridConversionFactors.Enabled Then
            gridConversionFactors.ClearSelection()
            gridConversionFactors.CurrentCell = Nothing
        End If
    End Sub

    ''' <summary>
    ''' There is no m_Initialising or m_ReadingFormDataFromEntity check here, so any change that
    ''' checks one of these buttons writes the flag and raises events, including changes made by
    ''' code.
    ''' </summary>
    Private Sub GHGEmissionsRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles SpecifyGHGValuesRadioButton.CheckedChanged, CalculateGHGFromCompositionRadioButton.CheckedChanged
        Try

            Dim checkedRadioButton As RadioButton = CType(sender, RadioButton)
            If Not checkedRadioButton.Checked Then Exit Sub
            ' The flag is true only when calculate-from-composition is the checked button;
            ' checking the specify-values button stores false.
            DataNode.CalculateGhgFromCompositionFlag = Me.CalculateGHGFromCompositionRadioButton.Checked
            MyModelEntity.RaiseUserActionCompletionEvents(Me)


        Catch ex As Exception
            ErrorsFromGUI(True, ex)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

End Class
