' Paints the column header of a colored checkbox column. When the owning column has a non-empty
' BackgroundColorOnCheck, the header cell bounds are filled with that color first. The base
' painter then runs with a paint-part set that omits the background. Without an owning column, or
' with an empty color, the base class paints the header as usual with the original paint parts.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles.VisualStyleState


Public Class DataGridViewColoredCheckBoxHeaderCell
    Inherits DataGridViewColumnHeaderCell

    Private _vsRenderer As VisualStyles.VisualStyleRenderer

    Public ReadOnly Property vsRenderer As VisualStyles.VisualStyleRenderer
        Get
            ' The renderer for the normal header element is created lazily once and cached in the
            ' field for later reads.
            If _vsRenderer Is Nothing Then _vsRenderer = New VisualStyles.VisualStyleRenderer(Header.Item.Normal)
            Return _vsRenderer
        End Get
    End Property

    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, dataGridViewElementState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)

        ' If the owning column is not a DataGridViewColoredCheckBoxColumn, the cast throws. A
        ' missing owning column yields Nothing and falls through to the plain base paint.
        Dim coloredColumn As DataGridViewColoredCheckBoxColumn = CType(OwningColumn, DataGridViewColoredCheckBoxColumn)
        If Not coloredColumn Is Nothing Then
            If Not coloredColumn.BackgroundColorOnCheck.IsEmpty Then
                'set background color of entire header
                Using backBrush As New SolidBrush(coloredColumn.BackgroundColorOnCheck)
                    graphics.FillRectangle(backBrush, cellBounds)
                End Using
                'paint everything except the background
                paintParts = DataGridViewPaintParts.Border Or
                             DataGridViewPaintParts.ContentBackground Or
                             DataGridViewPaintParts.ContentForeground Or
                             DataGridViewPaintParts.ErrorIcon Or
                             DataGridViewPaintParts.Focus Or
                             DataGridViewPaintParts.SelectionBackground
                ' Because Background is left out, the base call draws border, content, error icon,
                ' focus and selection on top of the solid fill.
                MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, dataGridViewElementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
                ' Leaving now keeps the base painter from running a second time with the
                ' background part and hiding the fill.
                Return
            End If
        End If
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, dataGridViewElementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)

    End Sub

End Class
