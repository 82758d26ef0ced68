''' <summary>
''' Sets the selection form's caption and returns a new list of the parent run's activity groups.
''' </summary>
Friend Class SelectActivityGroupForm
    Inherits SelectEntityForm

    Public Sub New()
        Me.Text = "Select Activity Groups To Edit"
    End Sub

    Protected Overrides Function GetEntityList() As List(Of EntityInModel)
        Return New List(Of EntityInModel)(Me.ParentRun.ActivityGroups)
    End Function
End Class
