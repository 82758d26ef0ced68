''' <summary>
''' Captions the selection form and returns a new list of the parent run's reservoirs.
''' </summary>
Friend Class SelectReservoirForm
    Inherits SelectEntityForm

    Public Sub New()
        Me.Text = "Select Reservoirs To Edit"
    End Sub

    Protected Overrides Function GetEntityList() As List(Of EntityInModel)
        Return New List(Of EntityInModel)(Me.ParentRun.Reservoirs)
    End Function
End Class
