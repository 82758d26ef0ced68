''' <summary>
'''     Partial class holding radiobutton/textbox/... properties of class EditNodeForm.
'''     Contains definitions for all GUI fields displaying or setting NodeProperties.
''' </summary>
Partial Friend Class EditNodeForm

    Inherits EditRunEntityForm

#Region "INITIALISATION"

    ''' <summary>
    ''' Declared WithEvents so that fuelOilTextBox_Validating can attach to it through its Handles
    ''' clause.
    ''' </summary>
    Public WithEvents fuelOilTextBox As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Its Checked state is copied to DataNode.IsPowerGenerator by
    ''' GeneratesPowerCheckBox_CheckedChanged.
    ''' </summary>
    Friend WithEvents GeneratesPowerCheckBox As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' One of three uptime radio buttons that share one CheckedChanged handler; the one that
    ''' becomes checked picks DataNode.TwoParentUptimeOption.
    ''' </summary>
    Friend WithEvents UptimeFromSplitRadioButton As System.Windows.Forms.RadioButton

#End Region

    ''' <summary>
    ''' Converts the box text to field units as a Power quantity, using the factors 1000 and 1, and
    ''' stores it in FuelGas_Per_kW. On any exception the error is reported and the
    ''' exception-handling form of the completion events is raised instead. e.Cancel is never set,
    ''' so focus leaves the box either way.
    ''' </summary>
    Private Sub fuelGasTextBox_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles fuelGasTextBox.Validating
        Try
            DataNode.FuelGas_Per_kW = ConvertFromGuiStringToFieldUnits(fuelGasTextBox.Text, PhysicalQuantityList.Power, 1000, 1)
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the fuel gas handler, but it converts with its own quantity type and factors
    ''' 1 and 1 and writes FuelOil_Per_kW.
    ''' </summary>
    Private Sub fuelOilTextBox_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles fuelOilTextBox.Validating
        Try
            DataNode.FuelOil_Per_kW = ConvertFromGuiStringToFieldUnits(fuelOilTextBox.Text, PhysicalQuantityList.fuel_l__kWm_0_2, 1, 1)
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

    Private Sub GeneratesPowerCheckBox_CheckedChanged(sender As Object, e As System.EventArgs) Handles GeneratesPowerCheckBox.CheckedChanged
        Try
            ' Skips changes made by code while the form is initialising or loading from the
            ' entity, so filling the form neither writes back to DataNode nor raises user-action
            ' events.
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub

            DataNode.IsPowerGenerator = GeneratesPowerCheckBox.Checked()
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try

    End Sub

    ''' <summary>
    ''' Opens a modal table editor of this node's connectors. Rows added there are bound to this
    ''' node through SetConnectorToThisNode. The completion events are raised once the dialog
    ''' closes, whatever the user did in it.
    ''' </summary>
    Private Sub ShowOtherLinksButton_Click(sender As Object, e As EventArgs) Handles ShowOtherLinksButton.Click
        Try
            Using frm = New TableEditConnectorForm(MyModelEntity.ParentModel)
                With frm
                    ' Clear before AddRange so the table lists exactly GUINode.Connectors and
                    ' nothing left from the editor's own setup.
                    .EntitiesCollection.Clear()
                    .EntitiesCollection.AddRange(GUINode.Connectors)
                    .SetInitialParametersForAddedEntity = New Action(Of EntityInModel)(AddressOf SetConnectorToThisNode)

                    ' Locks the column for the end that SetConnectorToThisNode fills, the source
                    ' in production networks and the end node otherwise, so the user cannot move a
                    ' connector off this node.
                    If GUINode.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                        .DGVEditTable.Columns("SourceNodeName").ReadOnly = True
                    Else
                        .DGVEditTable.Columns("EndNodeName").ReadOnly = True
                    End If

                    .ShowDialog(Module1.fMainForm)
                End With
            End Using
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Private Sub SetConnectorToThisNode(newEntity As EntityInModel)
        ' The editor only passes Connector entities here. Any other type would make CType throw
        ' InvalidCastException.
        Dim newConnector = CType(newEntity, Connector)
        If GUINode.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
            newConnector.SourceNode = GUINode
        Else
            newConnector.EndNode = GUINode
        End If
    End Sub

    ''' <summary>
    ''' Handles both reversible-flow boxes. Checking a box may show an information message when
    ''' reversible flow is not valid, but the value is still stored. Unchecking skips all checks.
    ''' </summary>
    Private Sub ReversibleFlowCheckBox_CheckedChanged(sender As Object, e As EventArgs) _
      Handles ReversibleParentFlowCheckBox.CheckedChanged,
              ReversibleStepParentFlowCheckBox.CheckedChanged
        Try
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub

            Dim cb = CType(sender, CheckBox)

            ' Note that validation cannot be done until both parent and step-parent have been linked to nodes
            ' So do not use EmptyParentnode property
            If cb.Checked Then
                '   Reversibility option not available for pressure calcualtion 
                '   (Otherwise the "effective" parent/inlet alternates between pressure 
                '    connected parent, and the two flow connected parents.)
                If DataNode.PressureCalcType <> NodeProperties.PressureCalcTypes.None Then
                    ShowInformationMessage(Me, "Reversible flow is not valid when the pressure calculation option is active.")
                Else
                    ' The step-parent checks apply only to the step-parent box. It needs a linked
                    ' step-parent node and the variable split fraction option.
                    If cb Is ReversibleStepParentFlowCheckBox Then

                        If GUINode.StepParentNode Is Nothing Then
                            ShowInformationMessage(Me, "Please specify a step-parent node.")
                        Else
                            If DataNode.TopChoke.FractionToStepParent <> Choke.FractionToStepParentOptions.VariableFractions Then
                                ShowInformationMessage(Me, "Reversible flow is only valid when the 'variable split fraction' option to step-parent is selected.")
                            End If
                        End If
                    End If
                End If
            End If

            ' The sender decides which property gets the new Checked value.
            If cb Is ReversibleParentFlowCheckBox Then
                DataNode.ReversibleParentFlow = cb.Checked
            ElseIf cb Is ReversibleStepParentFlowCheckBox Then
                DataNode.ReversibleStepParentFlow = cb.Checked
            End If

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>
    '''     Sub "Handles" radio buttons marked as "UptimeFromSplitRadioButton" but  NOT "UptimeWeightedRadioButton".
    ''' </summary>
    Private Sub UptimeFromSplitRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles UptimeFromSplitRadioButton.CheckedChanged,
                UptimeMaximumRadioButton.CheckedChanged,
                UptimeMinimumRadioButton.CheckedChanged
        Try
            ' The same guard as the other handlers: values set by code during loading are ignored.
            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub

            ' Following line is to capture only the "goes checked" event, rather than both "checked" AND "unchecking"
            If Not CType(sender, System.Windows.Forms.RadioButton).Checked Then Exit Sub

            ' Because the unchecking event was filtered out, sender is the newly selected button.
            If sender Is UptimeFromSplitRadioButton Then
                DataNode.TwoParentUptimeOption = NodeProperties.TwoParentUptimeOptions.FromSplit
            ElseIf sender Is UptimeMinimumRadioButton Then
                DataNode.TwoParentUptimeOption = NodeProperties.TwoParentUptimeOptions.MinimumOfParentAndStepParent
            Else
                ' Only the three listed buttons reach this handler, so this branch means
                ' UptimeMaximumRadioButton.
                DataNode.TwoParentUptimeOption = NodeProperties.TwoParentUptimeOptions.MaximumOfParentAndStepParent
            End If
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub
End Class
