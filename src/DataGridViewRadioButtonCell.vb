Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles
Imports System.Windows.Forms.VisualStyles.CheckBoxState


Public Class DataGridViewRadioButtonCell
    Inherits DataGridViewCheckBoxCell


    Public Sub New()
        MyBase.New()
    End Sub
    ' Allow the user to change the value of the cell by clicking on it. 
    Public Overrides Property [ReadOnly]() As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(value As Boolean)
            MyBase.ReadOnly = value
        End Set
    End Property


    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, elementState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)

        ' Clear the content parts so that the base class does not draw 
        ' its check box glyph. 
        paintParts = paintParts And Not DataGridViewPaintParts.ContentBackground
        paintParts = paintParts And Not DataGridViewPaintParts.ContentForeground
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)

        Dim drawLocation As New Point()
        Dim drawSize As New Size()
        Dim state As RadioButtonState

        ' Draw a normal radio button if its value is false and a selected
        ' radio button if its value is true. 
        If CBool(formattedValue) Then
            state = RadioButtonState.CheckedNormal
        Else
            state = RadioButtonState.UncheckedNormal
        End If

        ' Center the radio button in the cell's bounds. 
        drawSize = RadioButtonRenderer.GetGlyphSize(graphics, state)
        ' Centres the glyph, e.g. height 20 and glyph 13 gives CInt(3.5) = 4.
        drawLocation.X = cellBounds.X + CInt((cellBounds.Width - drawSize.Width) / 2)
        drawLocation.Y = cellBounds.Y + CInt((cellBounds.Height - drawSize.Height) / 2)
        RadioButtonRenderer.DrawRadioButton(graphics, drawLocation, state)
        formattedValue = state
    End Sub

    Protected Overrides Function SetValue(rowIndex As Integer, value As Object) As Boolean

        ' When this cell is checked, the cells of the other radio button 
        ' columns of the same row that share its GroupIndex are unchecked.
        If CBool(value) AndAlso Me.DataGridView IsNot Nothing Then
            Dim column As DataGridViewColumn

            ' Loop through the other columns and, if the GroupIndex matches,
            ' uncheck this row's cell in them. 
            For Each column In Me.DataGridView.Columns
                ' The match is on the exact type, so subclasses of DataGridViewRadioButtonColumn
                ' are not treated as group members.
                If column.[GetType]() Is GetType(DataGridViewRadioButtonColumn) AndAlso _
                    column IsNot Me.OwningColumn AndAlso _
                    CType(column, DataGridViewRadioButtonColumn).GroupIndex = CType(Me.OwningColumn, DataGridViewRadioButtonColumn).GroupIndex Then
                    ' This is a cell in another DataGridViewRadioButtonColumn 
                    ' with the same GroupIndex. It needs to be unchecked. 
                    Me.OwningRow.Cells(column.Index).Value = False
                    ' Unlocks the cleared button so it can be selected again.
                    Me.OwningRow.Cells(column.Index).ReadOnly = False
                End If
            Next
        End If
        Return MyBase.SetValue(rowIndex, value)

    End Function

    Public Overrides Sub PrepareEditingCellForEdit(selectAll As Boolean)

        ' A checked button is locked when editing starts, so clicking it again cannot uncheck it.
        ' Selecting another button in the group unlocks it.
        If CBool(Me.Value) AndAlso Not [ReadOnly] Then
            [ReadOnly] = True
        End If

        MyBase.PrepareEditingCellForEdit(selectAll)
    End Sub


End Class
