''' <summary>
''' Captions the selection form and returns a new list of the parent run's reporting groups.
''' </summary>
Friend Class SelectReportingGroupsForm
    Inherits SelectEntityForm

    Public Sub New()
        Me.Text = "Select Reporting Groups To Edit"
    End Sub

    Protected Overrides Function GetEntityList() As List(Of EntityInModel)
        Return New List(Of EntityInModel)(Me.ParentRun.ReportingGroups)
    End Function
End Class
