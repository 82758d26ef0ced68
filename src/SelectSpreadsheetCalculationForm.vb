''' <summary>
''' Captions the selection form and returns a new list of the parent run's spreadsheet calculations,
''' for editing.
''' </summary>
Friend Class SelectSpreadsheetCalculationForm
    Inherits SelectEntityForm

    Public Sub New()
        Me.Text = "Select Spreadsheet Calculations To Edit"
    End Sub

    Protected Overrides Function GetEntityList() As List(Of EntityInModel)
        Return New List(Of EntityInModel)(Me.ParentRun.SpreadsheetCalculations)
    End Function
End Class
