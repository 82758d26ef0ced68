''' <summary>
''' Captions the selection form and returns a new list of the parent run's recurrent payments.
''' </summary>
Friend Class SelectRecurrentPaymentForm
    Inherits SelectEntityForm

    Public Sub New()
        Me.Text = "Select Recurrent Payments To Edit"
    End Sub

    Protected Overrides Function GetEntityList() As List(Of EntityInModel)
        Return New List(Of EntityInModel)(Me.ParentRun.RecurrentPayments)
    End Function
End Class
