''' <summary>
''' Captions the selection form and returns a new list of the parent run's networks.
''' </summary>
Friend Class SelectNetworkForm
    Inherits SelectEntityForm

    Public Sub New()
        Me.Text = "Select Networks To Edit"
    End Sub

    Protected Overrides Function GetEntityList() As List(Of EntityInModel)
        Return New List(Of EntityInModel)(Me.ParentRun.Networks)
    End Function
End Class
