''' <summary>
''' Pairs the scenarios of a model being copied from with those of the model being pasted into:
''' each target scenario takes its settings from the source scenario chosen in its row.
''' </summary>
Public Class MapScenarioNames

    Private ReadOnly m_SourceModel As Model
    Private ReadOnly m_TargetModel As Model

    Public Sub New(ByVal SourceModel As Model, ByVal TargetModel As Model)
        InitializeComponent()
        m_SourceModel = SourceModel
        m_TargetModel = TargetModel
        For Each Source As Scenario In SourceModel.Scenarios
            SourceColumn.Items.Add(Source.ScenarioName)
        Next
        ' A target scenario defaults to the source scenario of the same name, else the first one.
        For Each Target As Scenario In TargetModel.Scenarios
            Dim SameName As Scenario = SourceModel.ScenarioFoundFromName(Target.ScenarioName)
            MappingGrid.Rows.Add(Target.ScenarioName, If(SameName, SourceModel.Scenarios.First).ScenarioName)
        Next
    End Sub

    ''' <summary>
    ''' Writes the pairs into the source scenarios' ScenariosToMapTo and switches the source model to
    ''' mapped copying (reset by the caller once the paste is done).
    ''' </summary>
    Friend Sub StoreScenarioMapping()
        MappingGrid.EndEdit()
        For Each Source As Scenario In m_SourceModel.Scenarios
            Source.ScenariosToMapTo.Clear()
        Next
        For Each Row As DataGridViewRow In MappingGrid.Rows
            Dim Source As Scenario = m_SourceModel.ScenarioFoundFromName(CStr(Row.Cells(1).Value))
            If Source IsNot Nothing Then Source.ScenariosToMapTo.Add(CStr(Row.Cells(0).Value))
        Next
        m_SourceModel.UseScenarioMappingForGUICopy = True
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        StoreScenarioMapping()
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
