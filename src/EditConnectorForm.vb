''' <summary>
''' Edits a connector by showing values from its scenario presentation model in the controls and
''' writing each user change back to that model. The entity-specific setup fills the source list
''' with node names from production networks and the destination list with node names from every
''' other network. Check box and combo box changes are written as soon as they happen, and text box
''' values are written on validation. The m_Initialising flag and the inherited
''' m_ReadingFormDataFromEntity flag stop handlers from writing back while the controls are being
''' filled.
''' </summary>
Friend Class EditConnectorForm
    Inherits EditRunEntityForm

    ''' <summary>
    ''' True only inside the constructor, so control events raised by designer property assignments
    ''' leave the presentation model alone.
    ''' </summary>
    Private m_Initialising As Boolean = False

    Public Sub New()

        m_Initialising = True ' To disable Control_CheckChanged event procedure firing while the form is being initialised (but note that component CreateControls takes place when Me.Visible = True, which occurs during Me.ShowDialog call)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

        SetBackColorForGUIEntityLevelProperties()

        m_Initialising = False

    End Sub

    ''' <summary>
    ''' The three properties below are typed views over the base class's entity references. CType
    ''' throws InvalidCastException if the entity is of another type.
    ''' </summary>
    Private ReadOnly Property GUIConnector() As Connector
        Get
            Return (CType(MyModelEntity, Connector))
        End Get
    End Property

    Private ReadOnly Property DataConnector() As ConnectorProperties
        Get
            Return (CType(MyScenarioEntity, ConnectorProperties))
        End Get
    End Property

    Private ReadOnly Property ConnectorPM() As ConnectorPresentationModel
        Get
            Return (CType(MyScenarioPM, ConnectorPresentationModel))
        End Get
    End Property


#Region "Form initialisation code"

    Private Sub SetBackColorForGUIEntityLevelProperties()

        LinkNameTextBox.BackColor = commonPropertiesColor
        SourceNodeComboBox.BackColor = commonPropertiesColor
        DestinationNodeComboBox.BackColor = commonPropertiesColor

    End Sub


    Friend Overrides Sub SetModelEntity_EntitySpecificPortion()

        SetupComboBoxes()

    End Sub

    Private Sub SetupComboBoxes()

        ' Source and destination nodes

        Dim NodeNames As New List(Of String)
        Dim BaseNodeNames As New List(Of String)

        ' Base nodes are left out of both lists. For example, a production network with nodes A
        ' and B plus one other network with node C gives sources A, B and destination C.
        For Each net As Network In ParentModel.Networks
            If net.NetworkType = Network.NetworkTypeList.ftProduction Then
                NodeNames.AddRange(From x In net.NonBaseNodes Select x.Name)
            Else
                BaseNodeNames.AddRange(From x In net.NonBaseNodes Select x.Name)
            End If
        Next

        SourceNodeComboBox.AddItems(NodeNames, True, False, True)
        DestinationNodeComboBox.AddItems(BaseNodeNames, True, False, True)

    End Sub

    Protected Overrides Sub ReadFormDataFromEntity_EntitySpecificPortion()

        With ConnectorPM ' Just use the operational model PM and assume that the primary PM corresponds to the same entity

            LinkNameTextBox.Text = .Name
            SourceNodeComboBox.SelectedItem = .SourceNodeName
            DestinationNodeComboBox.SelectedItem = .EndNodeName

            ' The injection fluid type is display-only, since no handler writes it back.
            TransfersPowerCheckBox.Checked = .IsPowerSupply
            TransfersInjectionCheckBox.Checked = .IsInjectionSupply
            InjectionTypeLabel.Text = .InjectionFluidType

            RemarksTextBox.Text = .Remarks

        End With

    End Sub

#End Region

#Region "TextBox and ComboBox and Misc event procedures"

    Private Sub ControlValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TransfersPowerCheckBox.CheckedChanged, TransfersInjectionCheckBox.CheckedChanged, SourceNodeComboBox.SelectedIndexChanged, DestinationNodeComboBox.SelectedIndexChanged

        Try

            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub ' To disable Control_CheckChanged executable statements when form data is being read from entity

            With ConnectorPM

                ' One handler serves four controls, and the sender decides which presentation
                ' model property is set.
                If sender Is SourceNodeComboBox Then
                    ' If nothing is selected, SelectedItem is Nothing, and CType passes Nothing
                    ' through as the node name.
                    .SourceNodeName = CType(SourceNodeComboBox.SelectedItem, String)
                ElseIf sender Is DestinationNodeComboBox Then
                    .EndNodeName = CType(DestinationNodeComboBox.SelectedItem, String)
                ElseIf sender Is TransfersPowerCheckBox Then
                    .IsPowerSupply = TransfersPowerCheckBox.Checked
                ElseIf sender Is TransfersInjectionCheckBox Then
                    .IsInjectionSupply = TransfersInjectionCheckBox.Checked
                End If

            End With

            ' Completion events are raised only after the assignment succeeds. On an exception,
            ' the catch block reports the error and raises the exception-handling variant, so
            ' listeners are still notified.
            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception

            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)

        End Try

    End Sub

    Private Sub TextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles LinkNameTextBox.Validating, SourceNodeComboBox.Validating, DestinationNodeComboBox.Validating, RemarksTextBox.Validating

        Try

            If m_Initialising Or m_ReadingFormDataFromEntity Then Exit Sub ' To disable Control_CheckChanged executable statements when form data is being read from entity

            With ConnectorPM

                ' Combo boxes also reach this handler through Validating but match no branch, so
                ' for them only the completion events are raised.
                If sender Is LinkNameTextBox Then
                    .Name = LinkNameTextBox.Text
                ElseIf sender Is RemarksTextBox Then
                    .Remarks = RemarksTextBox.Text
                End If

            End With

            MyModelEntity.RaiseUserActionCompletionEvents(Me)

        Catch ex As Exception

            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)

        End Try

    End Sub

#End Region

End Class
