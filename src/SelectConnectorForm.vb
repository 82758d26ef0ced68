''' <summary>
''' Captions the selection form and returns a new list of the parent run's connectors.
''' </summary>
Friend Class SelectConnectorForm
    Inherits SelectEntityForm

    Public Sub New()
        Me.Text = "Select Connectors To Edit"
    End Sub

    Protected Overrides Function GetEntityList() As List(Of EntityInModel)
        Return New List(Of EntityInModel)(Me.ParentRun.Connectors)
    End Function
End Class
