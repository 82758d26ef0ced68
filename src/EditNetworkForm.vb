''' <summary>
''' Edits a network through its presentation model: name, type, boundary pressure, map line style
''' and remarks. Every committed change raises user-action completion events on the model entity.
''' </summary>
Friend Class EditNetworkForm
    Inherits EditRunEntityForm

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        FormTools.ApplyOSFontFiltered(Me, NextEntityButton, PreviousEntityButton)

        ' The name is committed by the base-class handler, which also checks it; remarks likewise.
        AddHandler NetworkNameTextBox.Validating, AddressOf EntityName_Validating
        m_RemarksTextBox_EditRunEntityFormPointerToDerivedFormObject = RemarksTextBox

    End Sub

    Private ReadOnly Property NetworkPM() As NetworkPresentationModel
        Get
            Return (CType(MyScenarioPM, NetworkPresentationModel))
        End Get
    End Property

    Friend Overrides Sub SetModelEntity_EntitySpecificPortion()
        NetworkNameTextBox.BackColor = commonPropertiesColor
        NetworkTypeComboBox.BackColor = commonPropertiesColor
        LineDisplayComboBox.BackColor = commonPropertiesColor
    End Sub

    Protected Overrides Sub ReadFormDataFromEntity_EntitySpecificPortion()
        With NetworkPM
            NetworkNameTextBox.Text = .Name
            NetworkTypeComboBox.SelectedItem = .NetworkType
            BoundaryPressureTextBox.Text = .BoundaryPressure
            PressureUnitsLabel.Text = UnitsLabel.Pressure
            LineDisplayComboBox.SelectedItem = .LineDisplayOption
        End With
    End Sub

    ''' <summary>
    ''' Only the sender's own value is written, so one change never rewrites the others.
    ''' </summary>
    Private Sub ControlValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NetworkTypeComboBox.SelectionChangeCommitted, BoundaryPressureTextBox.Validating, LineDisplayComboBox.SelectionChangeCommitted
        Try
            If m_ReadingFormDataFromEntity OrElse MyModelEntity Is Nothing Then Exit Sub

            With NetworkPM
                If sender Is NetworkTypeComboBox Then
                    .NetworkType = CStr(NetworkTypeComboBox.SelectedItem)
                ElseIf sender Is BoundaryPressureTextBox Then
                    .BoundaryPressure = BoundaryPressureTextBox.Text
                ElseIf sender Is LineDisplayComboBox Then
                    .LineDisplayOption = CStr(LineDisplayComboBox.SelectedItem)
                End If
            End With

            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

End Class
