''' <summary>
''' Sets the selection form's caption and returns a new list of the parent run's categorisations.
''' </summary>
Friend Class SelectCategorisationsForm
    Inherits SelectEntityForm

    Public Sub New()
        Me.Text = "Select Categorisations To Edit"
    End Sub

    Protected Overrides Function GetEntityList() As List(Of EntityInModel)
        Return New List(Of EntityInModel)(Me.ParentRun.Categorisations)
    End Function
End Class
