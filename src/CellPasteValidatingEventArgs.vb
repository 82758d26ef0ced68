''' <summary>
''' Raised for each cell before a pasted value is put in it; setting Cancel leaves the cell unchanged.
''' </summary>
Public Class CellPasteValidatingEventArgs
    Inherits System.ComponentModel.CancelEventArgs

    Public ReadOnly Property ColumnIndex As Integer
    Public ReadOnly Property RowIndex As Integer
    ''' <summary>The text being pasted into the cell.</summary>
    Public ReadOnly Property ValueForPasting As String

    Public Sub New(columnIndex As Integer, rowIndex As Integer, valueForPasting As String)
        Me.ColumnIndex = columnIndex
        Me.RowIndex = rowIndex
        Me.ValueForPasting = valueForPasting
    End Sub
End Class
