''' <summary>
''' Edits a planned change or a curb. Their presentation models hold many flat properties, so the
''' form shows the active scenario's presentation model in a property grid; each committed value
''' raises user-action completion events on the model entity.
''' </summary>
Friend Class EditModificationForm
    Inherits EditRunEntityForm

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        FormTools.ApplyOSFontFiltered(Me, NextEntityButton, PreviousEntityButton)

    End Sub

    Friend Overrides Sub SetModelEntity_EntitySpecificPortion()
    End Sub

    ''' <summary>
    ''' A new scenario gives a new presentation model, so the grid is re-pointed on every read.
    ''' </summary>
    Protected Overrides Sub ReadFormDataFromEntity_EntitySpecificPortion()
        ModificationPropertyGrid.SelectedObject = MyScenarioPM
    End Sub

    Private Sub ModificationPropertyGrid_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles ModificationPropertyGrid.PropertyValueChanged
        Try
            If m_ReadingFormDataFromEntity OrElse MyModelEntity Is Nothing Then Exit Sub
            MyModelEntity.RaiseUserActionCompletionEvents(Me)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            MyModelEntity.RaiseUserActionCompletionEvents_WithExceptionHandling(Me)
        End Try
    End Sub

End Class
