' Event handlers for a node-editing form copy what the user types, picks or edits into the node's
' model objects: DataNode, its TopChoke, and GUINode. Text fields mostly go through
' ConvertFromGuiStringToFieldUnits, which is given a PhysicalQuantityList entry and two numeric
' arguments. After each write the handler calls MyModelEntity.RaiseUserActionCompletionEvents(Me).
' If any step throws, the Catch reports the exception through ErrorsFromGUI and calls
' RaiseUserActionCompletionEvents_WithExceptionHandling instead. Every CheckedChanged handler
' returns at once while m_Initialising or m_ReadingFormDataFromEntity is set, so loading the form
' from the entity does not write back into it.
Option Strict On
Imports System.ComponentModel
Imports FUTURE.Utilities
Imports FutureUtilities.Utilities

Partial Friend Class EditNodeForm
    Inherits EditRunEntityForm

    ''' <summary>
    ''' One handler serves every listed constraint text box and routes by the sender's Name, so each
    ''' of these controls needs a distinct Name. A box added to the Handles list without a matching
    ''' Case writes nothing, yet it still raises the completion events.
    ''' </summary>
    Private Sub Constraints_Validating(sender As Object, e As CancelEventArgs) Handles H2SFractionTextBox.Validating, LiftGasUsedTextBox.Validating, CO2FractionTextBox.Validating, MaxWellCountTextBox.Validating, GasLiftTargetTGLRbox.Validating,
        _pf1_maxrates_1.Validating, _pf1_maxrates_2.Validating, _pf1_maxrates_3.Validating, _pf1_maxrates_4.Validating, _pf1_maxrates_5.Validating, _pf1_maxrates_6.Validating, UdfConstraintTextBox.Validating,
        BHPconstantTextBox.Validating, dBHP_dTHPTextBox.Validating, dBHP_dOilRateTextBox.Validating, dBHP_dWaterRateTextBox.Validating, dBHP_dGasRateTextBox.Validating,
        injWaterConstraintTextBox.Validating, injGasConstraintTextBox.Validating, powerConstraintTextBox.Validating, GHGConstraintTextBox.Validating, GHGfromOilTextBox.Validating, GHGfromGasTextBox.Validating,
        powerBaseLoadTextBox.Validating, powerForOilTextBox.Validating, PowerForWaterTextBox.Validating, powerForTotalGasTextBox.Validating, powerForLiftGasTextBox.Validating, powerForInjWaterTextBox.Validating, powerForInjGasTextBox.Validating
        ' Text that IsNumeric rejects, including an empty box, is passed on as Nothing rather than
        ' as the raw text. Such input therefore reaches the converter as Nothing instead of being
        ' parsed here.
        Try 'constraint fields can accept only numerical data. 
            Dim valueAsString As String
            ' The cast assumes every handled sender is a TextBox; any other control type would
            ' throw and be reported through the Catch.
            With CType(sender, TextBox)
                If IsNumeric(.Text) Then
                    valueAsString = .Text
                Else
                    valueAsString = Nothing
                End If
            End With
            With DataNode
                Select Case CType(sender, Control).Name
                    Case _pf1_maxrates_1.Name
                        .OilConstraint = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.VolumeFlowRateLiquid_OilEquiv, 1, 1)
                    Case _pf1_maxrates_2.Name
                        .WaterConstraint = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.VolumeFlowRateLiquid_OilEquiv, 1, 1)
                    Case _pf1_maxrates_3.Name
                        .LiquidConstraint = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.VolumeFlowRateLiquid_OilEquiv, 1, 1)
                    Case _pf1_maxrates_4.Name
                        ' Gas-rate cases pass 1000 as the third argument, where liquid-rate and
                        ' dimensionless cases pass 1. AbandonmentGasRateTextBox_Validating uses
                        ' the same 1000, so a new gas-rate field should follow this pattern.
                        .TotalGasConstraint = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.VolumeFlowRateGas_ReservoirConditions, 1000, 1)
                    Case _pf1_maxrates_5.Name
                        .LiftGasConstraint = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.VolumeFlowRateGas_ReservoirConditions, 1000, 1)
                    Case LiftGasUsedTextBox.Name
                        .LiftGasUsedConstraint = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.VolumeFlowRateGas_ReservoirConditions, 1000, 1)
                    Case GasLiftTargetTGLRbox.Name
                        .TGLRConstraint = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.GasOilRatio, 1, 1)
                    Case _pf1_maxrates_6.Name
                        .ProdGasConstraint = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.VolumeFlowRateGas_ReservoirConditions, 1000, 1)
                    Case UdfConstraintTextBox.Name
                        ' The UDF quantity and scale come from the parent model, not from a fixed
                        ' list entry. The third argument is the reciprocal of the model's
                        ' multiplier: a multiplier of 4 passes 0.25, so the converter receives a
                        ' different factor whenever the model's UDF settings change.
                        .UdfConstraint = ConvertFromGuiStringToFieldUnits(valueAsString, GUINode.ParentModel.UdfRatePhysicalQuantity, 1 / GUINode.ParentModel.UdfRateFieldToMetricConversionMultiplier, 1)

                    Case BHPconstantTextBox.Name
                        .BhpConstant_Fixed = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.Pressure, 1, 1)
                    Case dBHP_dTHPTextBox.Name
                        ' The BHP-model coefficients are stored in the _Fixed properties. The oil
                        ' and water slopes use Stiffness_Inverse_Rate, while the gas slope uses
                        ' Stiffness_Inverse_Pressure.
                        .dBhp_dThp_Fixed = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.Dimensionless, 1, 1)
                    Case dBHP_dOilRateTextBox.Name
                        .dBhp_dOil_Fixed = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.Stiffness_Inverse_Rate, 1, 1)
                    Case dBHP_dWaterRateTextBox.Name
                        .dBhp_dWater_Fixed = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.Stiffness_Inverse_Rate, 1, 1)

                    Case dBHP_dGasRateTextBox.Name
                        .dBhp_dGas_Fixed = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.Stiffness_Inverse_Pressure, 1, 1)

                    Case CO2FractionTextBox.Name
                        .CO2FractionConstraint = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.Dimensionless, 1, 1)
                    Case H2SFractionTextBox.Name
                        .H2SFractionConstraint = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.Dimensionless, 1, 1)
                    Case injWaterConstraintTextBox.Name
                        .InjectionWaterConstraint = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.VolumeFlowRateLiquid_OilEquiv, 1, 1)
                    Case injGasConstraintTextBox.Name
                        .InjectionGasConstraint = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.VolumeFlowRateGas_ReservoirConditions, 1000, 1)
                    Case powerConstraintTextBox.Name
                        ' Power supplied and the GHG limit are both converted as Dimensionless, so
                        ' they are stored with the same conversion as the CO2 and H2S fractions.
                        .PowerSuppliedConstraint = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.Dimensionless, 1, 1) 'power supplied to node
                    Case GHGConstraintTextBox.Name
                        .GhgConstraint = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.Dimensionless, 1, 1)
                    Case GHGfromOilTextBox.Name
                        ' The GHG factors reuse the power-per-rate quantities, per oil rate for
                        ' CO2_Per_Stb and per gas rate for CO2_Per_Kscf. Both pass 1 as the third
                        ' argument, unlike the gas-rate constraints above.
                        .CO2_Per_Stb = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.PowerPerOilrateOrEquivalent, 1, 1)
                    Case GHGfromGasTextBox.Name
                        .CO2_Per_Kscf = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.PowerPerGasRate_ReservoirConditions, 1, 1)
                    Case powerBaseLoadTextBox.Name
                        .PowerUsedConstant = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.Dimensionless, 1, 1)
                    Case powerForOilTextBox.Name
                        ' The per-fluid power coefficients are written into the PowerUsedPerFluid
                        ' sub-object. The oil, water and injection-water fields use the oil-rate
                        ' quantity, and the three gas fields use the gas-rate quantity.
                        .PowerUsedPerFluid.Oil = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.PowerPerOilrateOrEquivalent, 1, 1)
                    Case PowerForWaterTextBox.Name
                        .PowerUsedPerFluid.Water = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.PowerPerOilrateOrEquivalent, 1, 1)
                    Case powerForTotalGasTextBox.Name
                        .PowerUsedPerFluid.TotalGas = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.PowerPerGasRate_ReservoirConditions, 1, 1)
                    Case powerForLiftGasTextBox.Name
                        .PowerUsedPerFluid.LiftGas = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.PowerPerGasRate_ReservoirConditions, 1, 1)
                    Case powerForInjWaterTextBox.Name
                        .PowerUsedPerFluid.InjectionWater = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.PowerPerOilrateOrEquivalent, 1, 1)
                    Case powerForInjGasTextBox.Name
                        .PowerUsedPerFluid.InjectionGas = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.PowerPerGasRate_ReservoirConditions, 1, 1)

                    Case MaxWellCountTextBox.Name
                        ' MaxWellCount takes the converted Dimensionless result directly, so the
                        ' box is read through the same path as any other number.
                        .MaxWellCount = ConvertFromGuiStringToFieldUnits(valueAsString, PhysicalQuantityList.Dimensionless, 1, 1)
                End Select
            End With
            ' This is reached even when no Case matched, so listeners are notified after every
            ' validation of these boxes.
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ' The property keeps its previous value because the assignment did not complete. The
            ' error is shown, and listeners still get the exception-handling form of the
            ' completion event.
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    ''' <summary>
    ''' What this handler writes depends on TopChoke.FractionToStepParent, which
    ''' FractionsRadioButton_CheckedChanged sets. When the option is not zero, the text is converted
    ''' into the ValueOf...ToStepParent properties. When it is zero, the text is read as a plain
    ''' fraction in [0, 1] and stored as a carry-through factor.
    ''' </summary>
    Private Sub CarryThrough_Validating(sender As Object, e As CancelEventArgs) Handles OilCarryThroughTextBox.Validating, WaterCarryThroughTextBox.Validating, GasCarryThroughTextBox.Validating, UdfCarryThroughTextBox.Validating
        Try 'carry-through fields can accept only numerical data between 0 and 1 
            With CType(sender, TextBox)
                ' Only the enum's zero value selects the plain-fraction branch; every other option
                ' goes to the conversion branch.
                If DataNode.TopChoke.FractionToStepParent <> 0 Then
                    'variable fractions
                    With DataNode
                        ' This branch has no case for UdfCarryThroughTextBox, so the UDF box
                        ' writes nothing while a non-zero option is selected.
                        If sender Is OilCarryThroughTextBox Then
                            ' The raw text goes to the converter with no IsNumeric check, so
                            ' non-numeric input is handled by the converter or ends up in the
                            ' Catch.
                            .ValueOfOilToStepParent = ConvertFromGuiStringToFieldUnits(CType(sender, TextBox).Text, PhysicalQuantityList.PowerPerOilrateOrEquivalent, 1, 1)
                        ElseIf sender Is WaterCarryThroughTextBox Then
                            .ValueOfWaterToStepParent = ConvertFromGuiStringToFieldUnits(CType(sender, TextBox).Text, PhysicalQuantityList.PowerPerOilrateOrEquivalent, 1, 1)
                        ElseIf sender Is GasCarryThroughTextBox Then
                            .ValueOfGasToStepParent = ConvertFromGuiStringToFieldUnits(CType(sender, TextBox).Text, PhysicalQuantityList.PowerPerGasRate_ReservoirConditions, 1, 1)
                        End If
                    End With
                Else
                    'fractions
                    Dim value As Double
                    ' Double.TryParse parses with the current culture, and both bounds are
                    ' inclusive. For example, 0 and 1 are accepted, while 1.5, -0.1 and text that
                    ' does not parse all fall through to the Throw.
                    If Double.TryParse(.Text, value) AndAlso (value >= 0 AndAlso value <= 1) Then 'validate text input
                        With DataNode.TopChoke
                            If sender Is OilCarryThroughTextBox Then
                                ' The box shows the fraction sent to the step-parent, and the
                                ' model stores what carries through, which is its complement.
                                ' Typing 0.3 stores 0.7, and typing 1 stores 0.
                                .OilCarryThroughFactor = 1 - value
                            ElseIf sender Is WaterCarryThroughTextBox Then
                                .WaterCarryThroughFactor = 1 - value
                            ElseIf sender Is GasCarryThroughTextBox Then
                                .GasCarryThroughFactor = 1 - value
                            ElseIf sender Is UdfCarryThroughTextBox Then
                                .UdfCarryThroughFactor = 1 - value
                            End If
                        End With
                    Else
                        ' The exception is caught by this method's own Catch. The factor keeps its
                        ' old value and the message reaches the user through ErrorsFromGUI.
                        Throw New ApplicationException("Fraction sent to Step-Parent must be between 0 and 1.")
                    End If
                End If
            End With
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Coordinates go to GUINode, not DataNode, and are read with TextToNumericVar. No physical
    ''' quantity is passed, unlike the constraint fields.
    ''' </summary>
    Private Sub xCoordinateBox_Validating(sender As Object, e As CancelEventArgs) Handles xCoordinateBox.Validating
        Try
            GUINode.XCoordinate = TextToNumericVar(xCoordinateBox.Text, 1, Double.NaN)
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Same as the X coordinate, but writes GUINode.YCoordinate.
    ''' </summary>
    Private Sub yCoordinateBox_Validating(sender As Object, e As CancelEventArgs) Handles yCoordinateBox.Validating
        Try
            GUINode.YCoordinate = TextToNumericVar(yCoordinateBox.Text, 1, Double.NaN)
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' When the selection moves, CheckedChanged fires for both the button being cleared and the
    ''' button being set. The Not .Checked return lets only the newly checked button write, so the
    ''' model is updated once per switch.
    ''' </summary>
    Private Sub FractionsRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles VariableFractionsRadioButton.CheckedChanged, SingleVariableFractionRadioButton.CheckedChanged, FixedFractionsRadioButton.CheckedChanged
        Try
            ' This guard stops the form's own population of the buttons from being echoed back
            ' into TopChoke.
            If m_Initialising Or m_ReadingFormDataFromEntity Then Return
            With CType(sender, RadioButton)
                If Not .Checked Then Return
            End With
            If sender Is FixedFractionsRadioButton Then
                DataNode.TopChoke.FractionToStepParent = Choke.FractionToStepParentOptions.Fixed
            ElseIf sender Is VariableFractionsRadioButton Then
                DataNode.TopChoke.FractionToStepParent = Choke.FractionToStepParentOptions.VariableFractions
            Else
                ' Any sender other than the fixed or variable buttons can only be
                ' SingleVariableFractionRadioButton, given the Handles list.
                DataNode.TopChoke.FractionToStepParent = Choke.FractionToStepParentOptions.SingleVariableFraction
            End If
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    ''' <summary>
    ''' The constraint type is taken from the buttons' current Checked states rather than from the
    ''' sender. The Else branch stands for the minimum button and maps to MoreThanOrEquals.
    ''' </summary>
    Private Sub MaximumConstraintsRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles MaximumConstraintsRadioButton.CheckedChanged, EqualitiesConstraintsRadioButton.CheckedChanged, MinimumConstraintsRadioButton.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Return
            With CType(sender, RadioButton)
                If Not .Checked Then Return
            End With
            If MaximumConstraintsRadioButton.Checked Then
                DataNode.TopChoke.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
            ElseIf EqualitiesConstraintsRadioButton.Checked Then
                DataNode.TopChoke.ConstraintType = Constraint.ConstraintTypes.Equality
            Else
                DataNode.TopChoke.ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
            End If
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    ''' <summary>
    ''' Cells left empty after editing are skipped. Otherwise the cell's column and row are passed
    ''' to UpdateDataNodeFromGridCell, which writes the matching value into DataNode. Completion
    ''' events are raised in both cases.
    ''' </summary>
    Private Sub gridConversionFactors_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles gridConversionFactors.CellEndEdit
        Try
            If gridConversionFactors(e.ColumnIndex, e.RowIndex).Value IsNot Nothing Then
                UpdateDataNodeFromGridCell(DataNode, gridConversionFactors, e.ColumnIndex, e.RowIndex)
            End If
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    ''' <summary>
    ''' The sales-point flag lives on GUINode and mirrors the check box directly.
    ''' </summary>
    Private Sub IsSalesPointCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles IsSalesPointCheckBox.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Return
            GUINode.IsSalesPoint = IsSalesPointCheckBox.Checked
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    ''' <summary>
    ''' The key-node flag is also stored on GUINode.
    ''' </summary>
    Private Sub KeyNodeCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles KeyNodeCheckBox.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Return
            GUINode.KeyNode = KeyNodeCheckBox.Checked
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    ''' <summary>
    ''' This toggles whether DataNode uses transformation factors, which is the setting the
    ''' conversion-factor grid edits.
    ''' </summary>
    Private Sub ConversionCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ConversionCheckBox.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Return
            DataNode.UseTransformationFactors = ConversionCheckBox.Checked
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    ''' <summary>
    ''' The four abandonment limits belong to TopChoke. Their text goes to the converter with no
    ''' IsNumeric check, so invalid input is handled by the converter or reported by the Catch.
    ''' </summary>
    Private Sub AbandonmentOilRateTextBox_Validating(sender As Object, e As CancelEventArgs) Handles AbandonmentOilRateTextBox.Validating
        Try
            DataNode.TopChoke.AbandonmentOilRate = ConvertFromGuiStringToFieldUnits(AbandonmentOilRateTextBox.Text, PhysicalQuantityList.VolumeFlowRateLiquid_OilEquiv, 1, 1)
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    Private Sub AbandonmentGasRateTextBox_Validating(sender As Object, e As CancelEventArgs) Handles AbandonmentGasRateTextBox.Validating
        Try
            ' Passes 1000 as the third argument, matching the other gas-rate fields in
            ' Constraints_Validating.
            DataNode.TopChoke.AbandonmentGasRate = ConvertFromGuiStringToFieldUnits(AbandonmentGasRateTextBox.Text, PhysicalQuantityList.VolumeFlowRateGas_ReservoirConditions, 1000, 1)
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    Private Sub AbandonmentGorTextBox_Validating(sender As Object, e As CancelEventArgs) Handles AbandonmentGorTextBox.Validating
        Try
            ' The abandonment GOR uses the same GasOilRatio quantity as the TGLR constraint.
            DataNode.TopChoke.AbandonmentPGOR = ConvertFromGuiStringToFieldUnits(AbandonmentGorTextBox.Text, PhysicalQuantityList.GasOilRatio, 1, 1)
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    Private Sub AbandonmentWaterCutTextBox_Validating(sender As Object, e As CancelEventArgs) Handles AbandonmentWaterCutTextBox.Validating
        Try
            ' Water cut is converted as Dimensionless, like the CO2 and H2S fractions.
            DataNode.TopChoke.AbandonmentWaterCut = ConvertFromGuiStringToFieldUnits(AbandonmentWaterCutTextBox.Text, PhysicalQuantityList.Dimensionless, 1, 1)
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    Private Sub ControllablePressureDropCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ControllablePressureDropCheckBox.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Return
            ' This sets whether the choke's pressure drop is controllable, directly from the check
            ' box.
            DataNode.TopChoke.ControllablePressureDrop = ControllablePressureDropCheckBox.Checked
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    ''' <summary>
    ''' This follows the pattern of MaximumConstraintsRadioButton_CheckedChanged. The difference is
    ''' that it writes DataNode.ManifoldPressureConstraintType instead of the choke's
    ''' ConstraintType.
    ''' </summary>
    Private Sub ManifoldPressureRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ManifoldPressureIsMaxRadioButton.CheckedChanged, ManifoldPressureIsEqualityRadioButton.CheckedChanged, ManifoldPressureIsMinRadioButton.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Return
            With CType(sender, RadioButton)
                If Not .Checked Then Return
            End With
            If ManifoldPressureIsMaxRadioButton.Checked Then
                DataNode.ManifoldPressureConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
            ElseIf ManifoldPressureIsEqualityRadioButton.Checked Then
                DataNode.ManifoldPressureConstraintType = Constraint.ConstraintTypes.Equality
            Else
                DataNode.ManifoldPressureConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
            End If
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub
    Private Sub ManifoldPressureTextBox_Validating(sender As Object, e As CancelEventArgs) Handles ManifoldPressureTextBox.Validating
        Try 'constraint fields can accept only numerical data. 
            ' Unlike Constraints_Validating, which passes Nothing to the converter, non-numeric or
            ' empty text here stores Double.NaN directly. The converter is called only for numeric
            ' text.
            If IsNumeric(ManifoldPressureTextBox.Text) Then
                DataNode.ManifoldPressureLimit = ConvertFromGuiStringToFieldUnits(ManifoldPressureTextBox.Text, PhysicalQuantityList.Pressure, 1, 1)
            Else
                DataNode.ManifoldPressureLimit = Double.NaN
            End If
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

End Class
