''' <summary>
''' A grid whose rows are master, parent or child rows (MasterParentChildDataGridViewRow): a child
''' row belongs to the nearest parent row above it. Each kind of row takes its own default style.
''' </summary>
Public Class ParentChildDataGridView
    Inherits EvvezoDataGridView

    Public Property MasterRowDefaultCellStyle As New DataGridViewCellStyle
    Public Property ParentRowDefaultCellStyle As New DataGridViewCellStyle
    Public Property ChildRowDefaultCellStyle As New DataGridViewCellStyle
    ''' <summary>When True, the text of the current row is underlined.</summary>
    Public Property ShouldCurrentRowBeUnderlined As Boolean

    Public Sub New()
        MyBase.New()
        RowTemplate = New MasterParentChildDataGridViewRow
    End Sub

    Public Function ParentChildRow(rowIndex As Integer) As MasterParentChildDataGridViewRow
        Return CType(Rows(rowIndex), MasterParentChildDataGridViewRow)
    End Function

    ''' <summary>Moves the row to the given index.</summary>
    Public Sub SetRowIndex(row As DataGridViewRow, newIndex As Integer)
        If row.Index = newIndex Then Exit Sub
        If newIndex > row.Index Then newIndex -= 1
        Rows.Remove(row)
        Rows.Insert(Math.Min(newIndex, Rows.Count - If(AllowUserToAddRows, 1, 0)), row)
    End Sub

    ''' <summary>Makes the column read-only in the given style (greyed when Nothing).</summary>
    Public Sub DisableColumn(columnIndex As Integer, style As DataGridViewCellStyle)
        With Columns(columnIndex)
            .ReadOnly = True
            .DefaultCellStyle = If(style, DisabledCellStyle)
        End With
    End Sub

    Public Function MinColumnOfSelection(visibleOnly As Boolean) As Integer
        Dim cells = If(visibleOnly, SelectedVisibleCells, SelectedCells.Cast(Of DataGridViewCell).ToList)
        Return If(cells.Count = 0, -1, cells.Min(Function(c) c.ColumnIndex))
    End Function

    Public Function MaxColumnOfSelection(visibleOnly As Boolean) As Integer
        Dim cells = If(visibleOnly, SelectedVisibleCells, SelectedCells.Cast(Of DataGridViewCell).ToList)
        Return If(cells.Count = 0, -1, cells.Max(Function(c) c.ColumnIndex))
    End Function

    Protected Overrides Sub OnCellFormatting(e As DataGridViewCellFormattingEventArgs)
        MyBase.OnCellFormatting(e)
        If ShouldCurrentRowBeUnderlined AndAlso e.RowIndex >= 0 AndAlso e.RowIndex = CurrentCellAddress.Y AndAlso e.CellStyle.Font IsNot Nothing Then
            e.CellStyle.Font = New Font(e.CellStyle.Font, e.CellStyle.Font.Style Or FontStyle.Underline)
        End If
    End Sub

    Protected Overrides Sub OnCurrentCellChanged(e As EventArgs)
        MyBase.OnCurrentCellChanged(e)
        If ShouldCurrentRowBeUnderlined Then Invalidate()
    End Sub

End Class
