Imports System.Drawing
Imports System.Windows.Forms

Public Class DataGridViewColoredCheckBoxCell
    Inherits DataGridViewCheckBoxCell

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' If the `cell value` (i.e. the Boolean value) is `true`, this override changes the background color of the checkbox (as specified by
    ''' the user) before <b>painting</b> the cell.
    ''' </summary>
    ''' <param name="graphics">Graphics with painting UI (see <see cref="System.Windows.Forms.DataGridViewCell.Paint(System.Drawing.Graphics,System.Drawing.Rectangle,System.Drawing.Rectangle,Integer,System.Windows.Forms.DataGridViewElementStates,System.Object,System.Object,System.String,System.Windows.Forms.DataGridViewCellStyle,System.Windows.Forms.DataGridViewAdvancedBorderStyle,System.Windows.Forms.DataGridViewPaintParts)" />).</param>
    ''' <param name="clipBounds">Gets a <see cref="T:System.Drawing.Rectangle" /> that represents the area of the control that needs to be repainted.
    '''  (see <see cref="System.Windows.Forms.DataGridViewCell.Paint(System.Drawing.Graphics,System.Drawing.Rectangle,System.Drawing.Rectangle,Integer,System.Windows.Forms.DataGridViewElementStates,System.Object,System.Object,System.String,System.Windows.Forms.DataGridViewCellStyle,System.Windows.Forms.DataGridViewAdvancedBorderStyle,System.Windows.Forms.DataGridViewPaintParts)" />).</param>
    ''' <param name="cellBounds">Gets the boundaries for this cell in the grid </param>
    ''' <param name="rowIndex">Row containing this cell</param>
    ''' <param name="elementState">Gets an enumerated value that specifies the state of the current cell.</param>
    ''' <param name="value">Value to be painted (see <see cref="System.Windows.Forms.DataGridViewCell.Paint(System.Drawing.Graphics,System.Drawing.Rectangle,System.Drawing.Rectangle,Integer,System.Windows.Forms.DataGridViewElementStates,System.Object,System.Object,System.String,System.Windows.Forms.DataGridViewCellStyle,System.Windows.Forms.DataGridViewAdvancedBorderStyle,System.Windows.Forms.DataGridViewPaintParts)" />).</param>
    ''' <param name="formattedValue">Formatted value of the cell.</param>
    ''' <param name="errorText">Error text associated with this cell.</param>
    ''' <param name="cellStyle">Style in which the cells will be painted</param>
    ''' <param name="advancedBorderStyle">The style of advanced borders for the specifiec cell (see <see cref="System.Windows.Forms.DataGridViewCell.Paint(System.Drawing.Graphics,System.Drawing.Rectangle,System.Drawing.Rectangle,Integer,System.Windows.Forms.DataGridViewElementStates,System.Object,System.Object,System.String,System.Windows.Forms.DataGridViewCellStyle,System.Windows.Forms.DataGridViewAdvancedBorderStyle,System.Windows.Forms.DataGridViewPaintParts)" />).</param>
    ''' <param name="paintParts">One of the <see cref="T:System.Windows.Forms.DataGridViewPaintParts" /> values that specifies the parts of the cell to paint. </param>
    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, elementState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        ' A null formatted value gives False, so nothing is recoloured. A formatted value of any
        ' type other than Boolean makes DirectCast throw.
        If DirectCast(formattedValue, Boolean) Then
            ' CType throws if the cell sits in a column of another type.
            Dim coloredColumn As DataGridViewColoredCheckBoxColumn = CType(OwningColumn, DataGridViewColoredCheckBoxColumn)
            If Not coloredColumn Is Nothing Then
                ' An empty colour leaves the grid's own back colour.
                If Not coloredColumn.BackgroundColorOnCheck.IsEmpty Then
                    'set the background color of the cell
                    cellStyle.BackColor = coloredColumn.BackgroundColorOnCheck
                End If
                ' Set separately, so a checked cell that is also selected shows this colour.
                If Not coloredColumn.SelectionBackgroundColorOnCheck.IsEmpty Then
                    'set the background color of the selected cell
                    cellStyle.SelectionBackColor = coloredColumn.SelectionBackgroundColorOnCheck
                End If
            End If
        End If
        'call the base paint
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
    End Sub
End Class
