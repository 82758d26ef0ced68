''' <summary>
''' Captions the selection form and returns a new list of the parent run's inter-tank flows.
''' </summary>
Friend Class SelectInterTankFlowForm
    Inherits SelectEntityForm

    Public Sub New()
        Me.Text = "Select Inter-Tank Flows To Edit"
    End Sub

    Protected Overrides Function GetEntityList() As List(Of EntityInModel)
        Return New List(Of EntityInModel)(Me.ParentRun.InterTankFlows)
    End Function
End Class
