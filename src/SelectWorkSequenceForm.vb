''' <summary>
''' Captions the selection form and returns a new list of the parent run's work sequences.
''' </summary>
Friend Class SelectWorkSequenceForm
    Inherits SelectEntityForm

    Public Sub New()
        Me.Text = "Select Work Sequences To Edit"
    End Sub

    Protected Overrides Function GetEntityList() As List(Of EntityInModel)
        Return New List(Of EntityInModel)(Me.ParentRun.WorkSequences)
    End Function
End Class
