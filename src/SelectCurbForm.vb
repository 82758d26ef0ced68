''' <summary>
''' Captions the selection form and returns a new list of the run's curbs.
''' </summary>
Friend Class SelectCurbForm
    Inherits SelectEntityForm

    Public Sub New()
        Me.Text = "Select Curbs To Edit"
    End Sub

    Protected Overrides Function GetEntityList() As List(Of EntityInModel)
        Return New List(Of EntityInModel)(Me.ParentRun.Curbs)
    End Function
End Class
