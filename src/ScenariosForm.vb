''' <summary>
''' Lists the scenarios of a model and lets the user add (copying the selected one), rename,
''' delete and activate them.
''' </summary>
Public Class ScenariosForm

    ''' <summary>
    ''' Set once; every button acts on this model's Scenarios list.
    ''' </summary>
    Private ReadOnly m_Model As Model

    Public Sub New(ByVal ForModel As Model)
        InitializeComponent()
        m_Model = ForModel
        Me.Text = "Scenarios - " & ForModel.Name
        ' The form opens with the active scenario selected, which also fills the name box.
        RefreshList(ForModel.ActiveScenario)
    End Sub

    Private Sub RefreshList(ByVal ToSelect As Scenario)
        ' The list is rebuilt from scratch and shows each scenario through its ToString, so a
        ' rename shows only after this refresh.
        ScenariosListBox.Items.Clear()
        For Each xScenario As Scenario In m_Model.Scenarios
            ScenariosListBox.Items.Add(xScenario)
        Next
        ' Setting the selection raises SelectedIndexChanged, which copies the selected name into
        ' the text box.
        If ToSelect IsNot Nothing Then ScenariosListBox.SelectedItem = ToSelect
    End Sub

    Private ReadOnly Property SelectedScenario As Scenario
        Get
            Return TryCast(ScenariosListBox.SelectedItem, Scenario)
        End Get
    End Property

    Private Sub ScenariosListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ScenariosListBox.SelectedIndexChanged
        If SelectedScenario IsNot Nothing Then NameTextBox.Text = SelectedScenario.ScenarioName
    End Sub

    Private Sub AddButton_Click(sender As Object, e As EventArgs) Handles AddButton.Click
        Try
            ' If the box still shows the selected scenario's name unchanged, an empty name is
            ' passed; otherwise the typed text is used. With "Base" selected, the text "Base"
            ' gives "" and "High" gives "High".
            Dim Name As String = If(SelectedScenario IsNot Nothing AndAlso Trim(NameTextBox.Text) = SelectedScenario.ScenarioName, "", NameTextBox.Text)
            RefreshList(m_Model.AddNewScenario(Name, SelectedScenario))
            m_Model.RaiseScenariosEdited(New FutureEventArgs)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub RenameButton_Click(sender As Object, e As EventArgs) Handles RenameButton.Click
        Try
            If SelectedScenario Is Nothing Then Exit Sub
            ' The setter trims the text and throws on a blank or duplicate name; the Catch then
            ' reports it and the list is not refreshed.
            SelectedScenario.ScenarioName = NameTextBox.Text
            RefreshList(SelectedScenario)
            m_Model.RaiseScenariosEdited(New FutureEventArgs)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub DeleteButton_Click(sender As Object, e As EventArgs) Handles DeleteButton.Click
        Try
            If SelectedScenario Is Nothing Then Exit Sub
            ' A model always keeps at least one scenario.
            If m_Model.Scenarios.Count = 1 Then Throw New ApplicationException("A Model must have at least one scenario.")
            If EvvezoTaskDialog.EvvezoMsgBox("Delete scenario '" & SelectedScenario.ScenarioName & "' and all its settings?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Scenarios") <> MsgBoxResult.Yes Then Exit Sub
            ' The model's active scenario moves off the one being deleted first, so views follow.
            If SelectedScenario Is m_Model.ActiveScenario Then m_Model.ActiveScenario = m_Model.GetEditableScenarios.FirstOrDefault(Function(s) s IsNot SelectedScenario)
            SelectedScenario.Delete()
            ' After deleting, the list is rebuilt with the model's active scenario selected.
            RefreshList(m_Model.ActiveScenario)
            m_Model.RaiseScenariosEdited(New FutureEventArgs)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub ActivateButton_Click(sender As Object, e As EventArgs) Handles ActivateButton.Click
        Try
            ' Activating raises no ScenariosEdited event, unlike adding, renaming and deleting.
            If SelectedScenario IsNot Nothing Then m_Model.ActiveScenario = SelectedScenario
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

End Class
