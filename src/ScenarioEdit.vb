''' <summary>
''' Saves the property values of an entity in a scenario to the undo database when it is
''' constructed, tagged with a new GUID, and adds itself to its parent UserEdit's ScenarioEdits.
''' Undo later reads those rows back into the matching scenario entity of the model entity it is
''' given. Delete clears both parent references.
''' </summary>
Friend Class ScenarioEdit

    Private m_ParentUserEdit As UserEdit, m_ParentScenario As Scenario
    Private m_GUID As String

    Friend Sub Delete()
        m_ParentUserEdit = Nothing
        m_ParentScenario = Nothing

    End Sub
    Friend Sub New(ByVal ScenarioEntityToBeEdited As EntityInScenario, ByVal Parent_UserEdit As UserEdit)
        m_ParentScenario = ScenarioEntityToBeEdited.ParentScenario
        m_ParentUserEdit = Parent_UserEdit
        m_GUID = System.Guid.NewGuid.ToString()

        m_ParentUserEdit.ScenarioEdits.Add(Me)

        ScenarioEntityToBeEdited.WritePropertiesToDatabase(FutureApp.DBForUndoChanges, m_GUID)
    End Sub
    Friend ReadOnly Property ParentUserEdit() As UserEdit
        Get
            Return m_ParentUserEdit
        End Get
    End Property
    Friend ReadOnly Property ParentScenario() As Scenario
        Get
            Return m_ParentScenario
        End Get
    End Property
    Friend Sub Undo(ByVal MsEntityAfterUndo As EntityInModel)

        ' If the scenario has been removed from the model since the edit, Undo does nothing for
        ' this edit.
        If MsEntityAfterUndo.ParentModel.Scenarios.Contains(ParentScenario) Then
            Dim MsScenarioToBeRolledBack As EntityInScenario = MsEntityAfterUndo.EntityInSpecifiedScenario(ParentScenario)
            ' Selecting on the Run column with m_GUID returns only the rows this edit's
            ' constructor wrote.
            Dim SQLString As String = "SELECT * FROM " & MsScenarioToBeRolledBack.DatabaseTableName & " WHERE Run = '" & m_GUID & "'"
            Dim RS As FutureRecordSet = FutureApp.DBForUndoChanges.OpenReadOnlyRecordSet(SQLString)
            MsScenarioToBeRolledBack.ReadPropertiesFromRecordSet(RS, m_GUID, FutureApp.DBForUndoChanges)
            RS.Close()
        End If

    End Sub

End Class
