''' <summary>A text cell with a browse button drawn at its right edge.</summary>
Public Class DataGridViewTextBoxBrowseCell
    Inherits DataGridViewTextBoxCell

    ''' <summary>
    ''' Pixel width of the button drawn inside the cell's right edge; cells narrower than twice this
    ''' width show no button.
    ''' </summary>
    Private Const BUTTON_WIDTH As Integer = 18

    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, cellState As DataGridViewElementStates,
                                  value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle,
                                  advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        ' The text cell is painted first, so the button is drawn over its right end.
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
        If rowIndex < 0 OrElse cellBounds.Width < 2 * BUTTON_WIDTH Then Exit Sub
        ' The rectangle is relative to the cell and Offset moves it onto the cell's place; a
        ' 100x22 cell at (50,30) gives (81,1,18,19), which becomes (131,31,18,19).
        Dim buttonBounds = ButtonRectangle(cellBounds.Size)
        buttonBounds.Offset(cellBounds.Location)
        ControlPaint.DrawButton(graphics, buttonBounds, If(IsReadOnly(rowIndex), ButtonState.Inactive, ButtonState.Normal))
        TextRenderer.DrawText(graphics, "...", cellStyle.Font, buttonBounds, SystemColors.ControlText, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
    End Sub

    ''' <summary>
    ''' The same rectangle is used for painting and for hit-testing clicks, so the two always agree.
    ''' </summary>
    Private Shared Function ButtonRectangle(cellSize As Size) As Rectangle
        Return New Rectangle(cellSize.Width - BUTTON_WIDTH - 1, 1, BUTTON_WIDTH, cellSize.Height - 3)
    End Function

    Private Function IsReadOnly(rowIndex As Integer) As Boolean
        ' A cell with no grid counts as read-only, as does a read-only grid or an inherited
        ' read-only state; read-only buttons are drawn inactive and ignore clicks.
        Return DataGridView Is Nothing OrElse DataGridView.ReadOnly OrElse (GetInheritedState(rowIndex) And DataGridViewElementStates.ReadOnly) <> 0
    End Function

    ''' <summary>A click on the button browses; the value picked goes into the cell as an edit of it.</summary>
    Protected Overrides Sub OnMouseClick(e As DataGridViewCellMouseEventArgs)
        MyBase.OnMouseClick(e)
        Dim grid = DataGridView
        If grid Is Nothing OrElse e.Button <> MouseButtons.Left OrElse IsReadOnly(e.RowIndex) Then Exit Sub
        Dim cellBounds = grid.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
        ' The click location is relative to the cell, so it is tested against the rectangle
        ' without the offset.
        If Not ButtonRectangle(cellBounds.Size).Contains(e.Location) Then Exit Sub
        Try
            Dim column = TryCast(OwningColumn, DataGridViewTextBoxBrowseColumn)
            If column Is Nothing Then Exit Sub
            Dim picked As String = column.Browse(Me)
            If picked Is Nothing Then Exit Sub
            ' The pick goes in as an edit of the current cell, so the grid's usual edit events
            ' fire; when editing can't begin, the value is set directly.
            grid.CurrentCell = Me
            If grid.BeginEdit(False) Then
                grid.EditingControl.Text = picked
                grid.NotifyCurrentCellDirty(True)
                Dim evvezoGrid = TryCast(grid, EvvezoDataGridView)
                ' The edit is committed at once unless an EvvezoDataGridView has
                ' AutoCommitBrowseDialogOnChange turned off, which leaves the edit open.
                If evvezoGrid Is Nothing OrElse evvezoGrid.AutoCommitBrowseDialogOnChange Then grid.EndEdit()
            Else
                Value = picked
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

End Class
