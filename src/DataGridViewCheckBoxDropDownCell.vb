Imports System.Drawing
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles

''' <summary>
''' Represents a cell of a <see cref="DataGridViewCheckBoxDropDownColumn" />. A checked or unchecked value
''' is painted as a checkbox, any other value as a drop down item.
''' </summary>
''' <remarks></remarks>
Public Class DataGridViewCheckBoxDropDownCell
    Inherits DataGridViewComboBoxCell

    Public Sub New()
        MyBase.New()
    End Sub

    Private ReadOnly Property OwningCheckboxDropDownColumn As DataGridViewCheckBoxDropDownColumn
        Get
            ' CType throws if the cell sits in a column of another type, so this cell belongs only
            ' in a DataGridViewCheckBoxDropDownColumn.
            Return CType(OwningColumn, DataGridViewCheckBoxDropDownColumn)
        End Get
    End Property

    ''' <summary>
    ''' True when the cell holds the checked value of its column.
    ''' </summary>
    Public Property IsChecked As Boolean
        Get
            ' Object.Equals requires the same type and value as CheckedValue, e.g. the string
            ' "<Default>".
            Return Object.Equals(Me.GetValue(RowIndex), OwningCheckboxDropDownColumn.CheckedValue)
        End Get
        Set(value As Boolean)
            ' SetValue below turns the Boolean into the column's checked or unchecked value.
            SetValue(RowIndex, value)
        End Set
    End Property

    ''' <summary>
    ''' True when the cell is empty or holds the unchecked value of its column.
    ''' </summary>
    Public Property IsUnchecked As Boolean
        Get
            Dim result As Boolean
            ' A null value counts as unchecked, so an empty cell shows an empty check box.
            If Me.GetValue(RowIndex) Is Nothing Then
                result = True
            Else
                result = Object.Equals(Me.GetValue(RowIndex), OwningCheckboxDropDownColumn.UncheckedValue)
            End If
            Return result
        End Get
        Set(value As Boolean)
            ' Setting True stores False, which SetValue maps to the unchecked value.
            SetValue(RowIndex, Not value)
        End Set
    End Property

    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, elementState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
        Dim drawCheckBox As Boolean
        Dim applyCheckColors As Boolean
        Dim state As CheckBoxState

        ' Unchecked is tested first, so if both column values are equal the cell paints as
        ' unchecked.
        If Me.GetValue(rowIndex) Is Nothing OrElse Object.Equals(Me.GetValue(rowIndex), OwningCheckboxDropDownColumn.UncheckedValue) Then
            applyCheckColors = False
            drawCheckBox = True
            state = CheckBoxState.UncheckedNormal
            'do not paint the text of the value
            paintParts = paintParts And Not DataGridViewPaintParts.ContentForeground
        ElseIf Object.Equals(Me.GetValue(rowIndex), OwningCheckboxDropDownColumn.CheckedValue) Then
            applyCheckColors = True
            drawCheckBox = True
            state = CheckBoxState.CheckedNormal
            ' The value text is hidden so only the glyph shows.
            paintParts = paintParts And Not DataGridViewPaintParts.ContentForeground
        Else
            ' Any other value is painted as drop-down text, still with the check colours.
            applyCheckColors = True
            drawCheckBox = False
        End If

        If applyCheckColors Then
            Dim checkColumn As DataGridViewCheckBoxDropDownColumn = CType(OwningColumn, DataGridViewCheckBoxDropDownColumn)
            If Not checkColumn Is Nothing Then
                If Not checkColumn.BackgroundColorOnCheck.IsEmpty Then
                    'set the background color of the cell
                    cellStyle.BackColor = checkColumn.BackgroundColorOnCheck
                End If
                If Not checkColumn.SelectionBackgroundColorOnCheck.IsEmpty Then
                    'set the background color of the selected cell
                    cellStyle.SelectionBackColor = checkColumn.SelectionBackgroundColorOnCheck
                End If
            End If
        End If

        'call the base paint
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)

        If drawCheckBox Then
            Dim drawLocation As New Point()
            Dim drawSize As New Size()

            ' Center the checkbox in the cell's bounds.
            drawSize = CheckBoxRenderer.GetGlyphSize(graphics, state)
            ' Centres the glyph, e.g. width 100 and glyph 13 gives CInt(43.5) = 44, so X =
            ' cellBounds.X + 44.
            drawLocation.X = cellBounds.X + CInt((cellBounds.Width - drawSize.Width) / 2)
            drawLocation.Y = cellBounds.Y + CInt((cellBounds.Height - drawSize.Height) / 2)
            CheckBoxRenderer.DrawCheckBox(graphics, drawLocation, state)
        End If
    End Sub

    Protected Overrides Function GetContentBounds(graphics As Graphics, cellStyle As DataGridViewCellStyle, rowIndex As Integer) As Rectangle
        Dim bounds As Rectangle
        ' These bounds are relative to the cell, unlike Paint, which adds cellBounds. The
        ' CheckedNormal glyph size is used for both states.
        If Me.GetValue(rowIndex) Is Nothing OrElse Object.Equals(Me.GetValue(rowIndex), OwningCheckboxDropDownColumn.CheckedValue) OrElse Object.Equals(Me.GetValue(rowIndex), OwningCheckboxDropDownColumn.UncheckedValue) Then
            'the content is the checkbox centered in the cell
            Dim cellSize As Size = Me.GetSize(rowIndex)
            Dim glyphLocation As New Point()
            Dim glyphSize As New Size()
            glyphSize = CheckBoxRenderer.GetGlyphSize(graphics, CheckBoxState.CheckedNormal)
            glyphLocation.X = CInt((cellSize.Width - glyphSize.Width) / 2)
            glyphLocation.Y = CInt((cellSize.Height - glyphSize.Height) / 2)
            bounds = New Rectangle(glyphLocation, glyphSize)
        Else
            bounds = MyBase.GetContentBounds(graphics, cellStyle, rowIndex)
        End If
        Return bounds
    End Function

    Protected Overrides Sub OnContentClick(e As DataGridViewCellEventArgs)
        'toggle the checkbox
        If IsUnchecked Then
            ' EndEdit commits the toggle at once, so the click does not leave the cell in edit
            ' mode.
            SetValue(e.RowIndex, OwningCheckboxDropDownColumn.CheckedValue)
            DataGridView.EndEdit()
        ElseIf IsChecked Then
            SetValue(e.RowIndex, OwningCheckboxDropDownColumn.UncheckedValue)
            DataGridView.EndEdit()
        End If
        ' The base handler runs after the value has already changed.
        MyBase.OnContentClick(e)
    End Sub

    Protected Overrides Function SetValue(rowIndex As Integer, value As Object) As Boolean
        'translate Boolean values into the checked and unchecked values of the column
        If Object.Equals(value, True) Then
            value = OwningCheckboxDropDownColumn.CheckedValue
        End If
        If Object.Equals(value, False) Then
            value = OwningCheckboxDropDownColumn.UncheckedValue
        End If
        Return MyBase.SetValue(rowIndex, value)
    End Function

End Class
