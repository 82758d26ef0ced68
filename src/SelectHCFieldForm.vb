''' <summary>
''' Captions the selection form for fields and returns a new list of ParentRun.HCFields.
''' </summary>
Friend Class SelectHCFieldForm
    Inherits SelectEntityForm

    Public Sub New()
        Me.Text = "Select Fields To Edit"
    End Sub

    Protected Overrides Function GetEntityList() As List(Of EntityInModel)
        Return New List(Of EntityInModel)(Me.ParentRun.HCFields)
    End Function
End Class
