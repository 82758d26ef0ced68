''' <summary>
''' A filter on the text a column shows. Made when the column is set up: it registers itself as the
''' column's filter and with the column's grid.
''' </summary>
Public Class FilterForDgvOnColumn
    Inherits FilterForDgv

    Public ReadOnly Property Column As DataGridViewColumn

    Public Sub New(column As DataGridViewColumn)
        MyBase.New(TryCast(column.DataGridView, EvvezoDataGridView))
        Me.Column = column
        EvvezoDataGridView.FilterAndScenarioForThisColumn(column).Filter = Me
    End Sub

    Protected Overrides Function TextOfRow(row As DataGridViewRow) As String
        Return CStr(row.Cells(Column.Index).FormattedValue)
    End Function

    Protected Overrides ReadOnly Property IndicatorColumn As DataGridViewColumn
        Get
            Return Column
        End Get
    End Property

End Class
