''' <summary>
''' Lets the user choose a Model's active scenario, either by picking a name in a combo box or by
''' pressing a button that steps through the editable scenarios. The control listens to the model's
''' ActiveScenarioChanged and ScenariosEdited events, through the WithEvents field, to keep its
''' display in step with the model. Assigning ParentModel rebuilds the controls at once. The combo
''' box lists only editable scenarios.
''' </summary>
Public Class ScenarioSelectionControl
    Private WithEvents m_ParentModel As Model
    Private m_initialising As Boolean


    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.


    End Sub
    Public Property ParentModel() As Model
        Get
            Return m_ParentModel
        End Get
        Set(ByVal value As Model)
            ' Because the field is declared WithEvents, assigning it moves the event handlers
            ' below to the new model.
            m_ParentModel = value
            UpdateScenarioControls()
        End Set
    End Property
    Private Sub UpdateScenarioControls()
        ' When there is no model, or the model is closing, both controls are disabled and the list
        ' holds a single blank item.
        If (ParentModel Is Nothing) OrElse (ParentModel.IsClosing) Then
            ScenariosButton.Enabled = False
            ScenariosComboBox.Enabled = False
            ScenariosComboBox.Items.Clear()
            ScenariosComboBox.Items.Add("")
            ScenariosComboBox.Text = ""
        Else
            ScenariosButton.Enabled = True
            ScenariosComboBox.Enabled = True
            ScenariosComboBox.Items.Clear()
            ScenariosComboBox.Items.AddRange((From s As Scenario In ParentModel.Scenarios Where s.IsEditable Select s.ScenarioName).ToArray)
            ScenariosComboBox.Text = ParentModel.ActiveScenario.ScenarioName
        End If
    End Sub

    Private Sub ScenariosButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ScenariosButton.Click
        Try
            If m_initialising Then Exit Sub

            If ParentModel IsNot Nothing Then
                With ParentModel
                    Dim Scenarios As List(Of Scenario) = .GetEditableScenarios
                    ' The button cycles forward through the list. With editable scenarios A, B and
                    ' C and B active, B's index 1 is below 2, so C becomes active. With C active,
                    ' the selection wraps to A. If the active scenario is not in the list, IndexOf
                    ' returns -1, so the first scenario becomes active.
                    If Scenarios.Count > 1 Then
                        Dim cIndex As Integer = Scenarios.IndexOf(.ActiveScenario)
                        If cIndex < Scenarios.Count - 1 Then
                            .ActiveScenario = Scenarios(cIndex + 1)
                        Else
                            .ActiveScenario = Scenarios(0)
                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            If fMainForm IsNot Nothing Then ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub ScenariosComboBox_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ScenariosComboBox.SelectedValueChanged
        Try
            If m_initialising Then Exit Sub

            If ParentModel IsNot Nothing Then
                With ParentModel
                    .ActiveScenario = .ScenarioFoundFromName(ScenariosComboBox.Text)
                End With
            End If
        Catch ex As Exception
            If fMainForm IsNot Nothing Then ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub m_ParentModel_ActiveScenarioChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ParentModel.ActiveScenarioChanged
        Try
            ' Nothing is shown when there is no active scenario or when the model is closing or
            ' deleted.
            If (m_ParentModel.ActiveScenario Is Nothing) OrElse (m_ParentModel.IsClosing) OrElse (m_ParentModel.IsDeleted) Then Exit Sub

            ' The text is written only when it differs, which avoids a redundant write that could
            ' feed back into the combo box's change handler.
            If ScenariosComboBox.Text <> m_ParentModel.ActiveScenario.ScenarioName Then ScenariosComboBox.Text = m_ParentModel.ActiveScenario.ScenarioName
        Catch ex As Exception
            If fMainForm IsNot Nothing Then ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub m_ParentModel_ScenariosEdited(ByVal e As FutureEventArgs) Handles m_ParentModel.ScenariosEdited
        Try
            UpdateScenarioControls()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
End Class
