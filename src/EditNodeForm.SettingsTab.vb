' Settings-tab logic for the node edit form: it decides which controls are usable and reacts to
' edits of the node's status, parents, uptime and planned changes. UpdateFormEnabledControls works
' top-down: the entity's approval state comes first, then whether the node is disabled, then node
' flags and pressure-calculation type. Each edit handler returns early while m_Initialising is
' set, and most also while m_ReadingFormDataFromEntity is set. They then write to DataNode or
' GUINode and call RaiseUserActionCompletionEvents. On any exception they report through
' Utilities.ErrorsFromGUI and call the exception-handling variant of that event.
Imports System.ComponentModel
Imports FutureUtilities.Utilities.GraphicsUtilities
Imports FUTURE.Utilities
Imports SpreadsheetGear

Partial Friend Class EditNodeForm
    Inherits EditRunEntityForm

    ''' <summary>
    ''' These four power-generator controls are switched on and off together with fuelOilTextBox and
    ''' fuelOilLabel, according to DataNode.IsPowerGenerator.
    ''' </summary>
    Public WithEvents powerInfoLabel As System.Windows.Forms.Label
    Public WithEvents fuelGasUnitsLabel As System.Windows.Forms.Label
    Public WithEvents fuelGasTextBox As System.Windows.Forms.TextBox
    Public WithEvents fuelOilUnitsLabel As System.Windows.Forms.Label


#Region "*** Control Property Routines ***"

#Region "TAB 1 (SETTINGS) CONTROL PROPERTY ROUTINES"

    ''' <summary>
    ''' Sets Enabled on controls in three stages. A non-Working approval state greys out every tab's
    ''' controls and stops there. A Disabled node leaves only the name, the active checkbox and the
    ''' Remarks tab usable. Otherwise controls follow the node's flags, pressure-calculation type
    ''' and parent relationships.
    ''' </summary>
    Private Sub UpdateFormEnabledControls()

        'If entity read-only, disable everything. Otherwise enable what's sensible according to Node state etc.
        If MyModelEntity.ApprovalStatus = EntityInModel.ApprovalStates.Working Then
            ' The name box colour signals approval state: commonPropertiesColor while Working, the
            ' entity's own ApprovalColor otherwise.
            pf1_name.BackColor = commonPropertiesColor
            For Each tabPage As TabPage In TabControl1.TabPages
                For Each ctrl As Control In tabPage.Controls
                    ctrl.Enabled = True
                Next
            Next
        Else
            pf1_name.BackColor = MyModelEntity.ApprovalColor
            'If entity read-only, set all to greyed out and exit function.
            For Each tabPage As TabPage In TabControl1.TabPages
                For Each ctrl As Control In tabPage.Controls
                    ctrl.Enabled = False
                Next
            Next
            ' Clears any highlighted cells so the greyed-out grid shows no selection.
            gridConversionFactors.ClearSelection()
            ' Leaving here keeps the later branches from re-enabling anything on a read-only
            ' entity.
            Exit Sub
        End If

        If DataNode.Status = NodeStates.Disabled Then

            'Disable everything except the enable/disable checkbox and name on the basic data tab.

            For Each tabPage As TabPage In TabControl1.TabPages
                ' Disabling a tab page also disables every control on it, so only the pages
                ' re-enabled below stay usable.
                tabPage.Enabled = False
            Next
            gridConversionFactors.ClearSelection()

            SettingsTab.Enabled = True
            RemarksTab.Enabled = True

            ' Inside the re-enabled Settings tab, the constraints group and all basic-data
            ' controls except the active checkbox and name are still switched off one by one.
            ConstraintsGroupBox.Enabled = False

            For Each ctrl As Control In BasicDataGroupBox.Controls
                If ctrl Is pf1_activecheck Or ctrl Is pf1_name Then
                    ctrl.Enabled = True
                Else
                    ctrl.Enabled = False
                End If
            Next

        Else

            ' Re-enabling the pages does not undo the per-control disabling above, so the
            ' constraints group and basic-data controls are switched back on explicitly next.
            For Each tabPage As TabPage In TabControl1.TabPages
                tabPage.Enabled = True
            Next

            ConstraintsGroupBox.Enabled = True
            For Each ctrl As Control In BasicDataGroupBox.Controls
                ctrl.Enabled = True
            Next
            IsSalesPointCheckBox.Enabled = True

            ' The Sales tab is usable only when the node is a sales point, and the lift-gas method
            ' group only when the node supplies lift gas.
            SalesTabPage.Enabled = GUINode.IsSalesPoint

            LiftGasMethodGroupBox.Enabled = DataNode.IsLiftGasSupply

            If DataNode.IsPowerGenerator Then
                fuelOilTextBox.Enabled = True
                fuelGasTextBox.Enabled = True
                fuelOilLabel.Enabled = True
                fuelGasLabel.Enabled = True
                powerInfoLabel.Enabled = True
                fuelGasUnitsLabel.Enabled = True
                fuelOilUnitsLabel.Enabled = True
            Else
                fuelOilTextBox.Enabled = False
                fuelGasTextBox.Enabled = False
                fuelOilLabel.Enabled = False
                fuelGasLabel.Enabled = False
                powerInfoLabel.Enabled = False
                fuelGasUnitsLabel.Enabled = False
                fuelOilUnitsLabel.Enabled = False
            End If

            If DataNode.IsGhgSource Then
                CalculateGHGFromCompositionRadioButton.Enabled = True
                SpecifyGHGValuesRadioButton.Enabled = True
            Else
                CalculateGHGFromCompositionRadioButton.Enabled = True
                SpecifyGHGValuesRadioButton.Enabled = True
            End If

            GHGEmissionValuesPanel.Enabled = Not DataNode.CalculateGhgFromCompositionFlag

            ' With PressureCalcType None, the pressure parameter groups are disabled. Any other
            ' type enables them.
            Dim pressureCalcParametersEnabled As Boolean
            If DataNode.PressureCalcType = NodeProperties.PressureCalcTypes.None Then
                pressureCalcParametersEnabled = False
            Else
                pressureCalcParametersEnabled = True
            End If

            FprDataCheckBox.Enabled = pressureCalcParametersEnabled
            PCalcGroupBox.Enabled = pressureCalcParametersEnabled
            PressureLimitGroupBox.Enabled = pressureCalcParametersEnabled
            ConstraintScalingGroupBox.Enabled = pressureCalcParametersEnabled

            ' Exactly one pressure input group stays visible per calculation type. For None,
            ' Nothing is passed so every group is hidden.
            Select Case DataNode.PressureCalcType
                Case NodeProperties.PressureCalcTypes.None
                    HideAllPressureCalcInputGroupsExcept(Nothing)
                Case NodeProperties.PressureCalcTypes.VfpTable
                    HideAllPressureCalcInputGroupsExcept(VFPInputGroupBox)
                Case NodeProperties.PressureCalcTypes.Linear
                    HideAllPressureCalcInputGroupsExcept(PipelineLinearCoefficentsGroupBox)
                Case NodeProperties.PressureCalcTypes.HeadVsLiquidRateTable
                    HideAllPressureCalcInputGroupsExcept(LiquidHeadDGV)
                Case NodeProperties.PressureCalcTypes.CompressionRatioVsGasRateTable
                    HideAllPressureCalcInputGroupsExcept(GasCompressionDGV)
            End Select

            ' The conversion-factor grid is editable only when the node uses transformation
            ' factors. Otherwise its selection is cleared before it is disabled.
            If DataNode.UseTransformationFactors Then
                gridConversionFactors.Enabled = True
            Else
                gridConversionFactors.ClearSelection()
                gridConversionFactors.Enabled = False
            End If


            ' Step-parent settings apply only to non-head nodes. The carry-through group caption
            ' names the current step-parent, and the group stays disabled until one is set.
            If Not GUINode.IsHeadNode Then
                If GUINode.StepParentNode IsNot Nothing Then
                    CarryThroughGroupBox.Text = "Fraction Diverted to Step-Parent Node (" & GUINode.StepParentNode.Name & ")"
                    CarryThroughGroupBox.Enabled = True
                    TwoParentUptimeGroupBox.Enabled = True
                Else
                    CarryThroughGroupBox.Text = "Fraction Diverted to Step-Parent Node (not specified)"
                    CarryThroughGroupBox.Enabled = False
                    TwoParentUptimeGroupBox.Enabled = False
                End If
                StepParentComboBox.Enabled = True
                StepParentLabel.Enabled = True
                ' The user-defined fraction box is enabled only when the top choke's
                ' FractionToStepParent equals Choke.FractionToStepParentUdfs.
                If DataNode.TopChoke.FractionToStepParent = Choke.FractionToStepParentUdfs Then
                    UdfCarryThroughTextBox.Enabled = True
                    UdfFractionLabel.Enabled = True
                Else
                    UdfCarryThroughTextBox.Enabled = False
                    UdfFractionLabel.Enabled = False
                End If

                ' The single-variable and fixed-fraction options are available only inside a
                ' conversion network.
                If GUINode.ParentNetwork.NetworkType = Network.NetworkTypeList.ConversionNetwork Then

                    SingleVariableFractionRadioButton.Enabled = True
                    FixedFractionsRadioButton.Enabled = True


                Else

                    SingleVariableFractionRadioButton.Enabled = False
                    FixedFractionsRadioButton.Enabled = False

                End If

            Else
                CarryThroughGroupBox.Enabled = False


                CarryThroughGroupBox.Text = "Fraction to Step-Parent (not applicable to Head Nodes)"
                StepParentComboBox.Enabled = False
                StepParentLabel.Enabled = False
            End If



            pf1_name.Enabled = True
            pf1_name.ReadOnly = False
            pf1_uptime.Enabled = True
            pf1_uptime.ReadOnly = False

            pf1_uptime.BackColor = System.Drawing.SystemColors.Window
            ParentNodeComboBox.BackColor = commonPropertiesColor


            ' A head node cannot change its parent or be deleted. For other nodes, Delete stays
            ' off while NewEntityFlag is set.
            If GUINode.IsHeadNode Then
                ParentNodeComboBox.Enabled = False
                otherNetworkCheck.Enabled = False
                DeleteButton.Enabled = False
                DependentUptimeRadioButton.Enabled = False

            Else
                ParentNodeComboBox.Enabled = True
                otherNetworkCheck.Enabled = True
                DeleteButton.Enabled = Not NewEntityFlag
                DependentUptimeRadioButton.Enabled = True
            End If

            ' These lines run after the earlier GHG settings and override them. The GHG radio
            ' buttons follow the GHG source checkbox, and the values panel follows the "specify
            ' values" option.
            CalculateGHGFromCompositionRadioButton.Enabled = GHGSourceCheckBox.Checked
            SpecifyGHGValuesRadioButton.Enabled = GHGSourceCheckBox.Checked
            GHGEmissionValuesPanel.Enabled = SpecifyGHGValuesRadioButton.Checked

            'control is always disabled - editing not allowed on this form
            CoordinatesGroupBox.Enabled = False

        End If

    End Sub

#End Region


#End Region 'Control Property Routines

#Region "EventHandlers"


    ''' <summary>
    ''' Opens a modal planned-change table holding only this node's planned changes. Any row added
    ''' there is pointed at this node through the callback, and its target-name column is locked.
    ''' The dialog is closed and disposed once ShowDialog returns.
    ''' </summary>
    Private Sub ShowPlannedChangesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowPlannedChangesButton.Click
        Try
            Dim plannedChangeForm = New TableEditPlannedChangeForm(MyModelEntity.ParentModel)
            plannedChangeForm.SetInitialParametersForAddedEntity = AddressOf SetNodeToModifyToThisNode
            plannedChangeForm.EntitiesCollection.Clear()
            plannedChangeForm.EntitiesCollection.AddRange(MyModelEntity.AsNode.PlannedChanges)
            plannedChangeForm.DGVEditTable.Columns("EntityForModificationName").ReadOnly = True
            plannedChangeForm.ShowDialog(fMainForm)
            plannedChangeForm.Close()
            plannedChangeForm.Dispose()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Used as the planned-change form's initialiser for new rows. The cast throws if the new
    ''' entity is not a Modification, and that exception would surface inside the planned-change
    ''' form.
    ''' </summary>
    Private Sub SetNodeToModifyToThisNode(ByVal newEntity As EntityInModel)
        CType(newEntity, Modification).EntityForModification = GUINode
    End Sub

    ''' <summary>
    ''' Checking the box enables the node only if it is a head node, or its parent's status ranks
    ''' above AncestorDisabled. Otherwise the node becomes AncestorDisabled. Unchecking always sets
    ''' Disabled.
    ''' </summary>
    Private Sub pf1_activecheck_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles pf1_activecheck.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub


            With DataNode

                If pf1_activecheck.Checked Then
                    If Not .Node.IsHeadNode Then
                        If .ParentNodeProperties.Status > NodeStates.AncestorDisabled Then
                            .Status = NodeStates.Enabled
                        Else
                            .Status = NodeStates.AncestorDisabled
                        End If
                    Else
                        .Status = NodeStates.Enabled
                    End If
                Else
                    .Status = NodeStates.Disabled
                End If

            End With
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub


    ''' <summary>
    ''' Only refreshes the parent and step-parent lists, so it changes no entity data and raises no
    ''' completion events.
    ''' </summary>
    Private Sub otherNetworkCheck_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles otherNetworkCheck.CheckedChanged
        Try
            If m_Initialising Then Exit Sub
            UpdateParentAndStepParentComboBoxes()

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub


    Private Sub ParentNodeComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ParentNodeComboBox.SelectedIndexChanged
        Try
            If m_Initialising OrElse m_ReadingFormDataFromEntity Then Exit Sub

            ' If no node matches the typed name, no relationship changes, but completion events
            ' are still raised.
            Dim newParentNode As Node = GUINode.ParentModel.NodeFoundFromName(ParentNodeComboBox.Text, False, False)
            If newParentNode IsNot Nothing Then
                ' Choosing the current step-parent as parent swaps the two roles instead of
                ' assigning, so the old parent becomes the step-parent.
                If newParentNode Is GUINode.StepParentNode Then
                    GUINode.SwopParentAndStepParent()
                Else
                    GUINode.ParentNode = newParentNode
                End If
            End If

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub StepParentComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles StepParentComboBox.SelectedIndexChanged
        Try
            If m_Initialising OrElse m_ReadingFormDataFromEntity Then Exit Sub

            Dim newStepParentNode As Node
            ' An empty step-parent box clears the step-parent by setting it to Nothing.
            If StepParentComboBox.Text <> "" Then
                newStepParentNode = GUINode.ParentModel.NodeFoundFromName(StepParentComboBox.Text, False, True)
            Else
                newStepParentNode = Nothing
            End If
            ' Choosing the current parent as step-parent swaps the roles, mirroring the parent
            ' combo's handler.
            If newStepParentNode Is GUINode.ParentNode Then
                GUINode.SwopParentAndStepParent()
            Else
                GUINode.StepParentNode = newStepParentNode
            End If

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Uptime must parse as a number from 0 to 1 inclusive. For example, "0.95" is stored, while
    ''' "1.2" or "abc" throws. The exception is caught below and reported, and the stored uptime
    ''' keeps its previous value.
    ''' </summary>
    Private Sub pf1_uptime_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles pf1_uptime.Validating
        Try
            'check for numeric user entry--show user error message if non-numeric input
            If IsNumeric(pf1_uptime.Text) Then
                Dim dbl As Double
                If Double.TryParse(pf1_uptime.Text, dbl) AndAlso dbl >= 0.0 AndAlso dbl <= 1.0 Then
                    DataNode.UptimeFactor = dbl
                Else
                    Throw New ApplicationException("Uptime must be between 0 and 1.")
                End If
            Else
                Throw New ApplicationException("Uptime must be between 0 and 1.")
            End If

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

#End Region

End Class
