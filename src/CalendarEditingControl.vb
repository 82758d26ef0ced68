''' <summary>The date picker that edits a CalendarCell.</summary>
Public Class CalendarEditingControl
    Inherits DateTimePicker
    Implements IDataGridViewEditingControl

    ''' <summary>
    ''' Set on every change of the picker's date and reset through EditingControlValueChanged by the
    ''' grid.
    ''' </summary>
    Private m_ValueChanged As Boolean

    Public Property EditingControlDataGridView As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
    Public Property EditingControlRowIndex As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex

    Public Property EditingControlFormattedValue As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            ' Uses the CustomFormat that CalendarCell sets before editing, so the grid receives
            ' text in the column's format.
            Return Value.ToString(CustomFormat)
        End Get
        Set(newValue As Object)
            ' A value that is not a date is ignored and the picker keeps its current date.
            If IsDate(newValue) Then Value = CDate(newValue)
        End Set
    End Property

    Public Property EditingControlValueChanged As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return m_ValueChanged
        End Get
        Set(changed As Boolean)
            m_ValueChanged = changed
        End Set
    End Property

    Public ReadOnly Property EditingPanelCursor As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return MyBase.Cursor
        End Get
    End Property

    Public ReadOnly Property RepositionEditingControlOnValueChange As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            ' The grid does not move or resize the picker when the date changes.
            Return False
        End Get
    End Property

    Public Function GetEditingControlFormattedValue(context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return EditingControlFormattedValue
    End Function

    Public Sub ApplyCellStyleToEditingControl(style As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Font = style.Font
        CalendarForeColor = style.ForeColor
        CalendarMonthBackground = style.BackColor
    End Sub

    ''' <summary>The picker keeps the keys it uses to move between and change the date parts.</summary>
    Public Function EditingControlWantsInputKey(key As Keys, dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
        ' Masking with KeyCode drops modifier bits, so Shift+Left or Ctrl+Home are kept by the
        ' picker as well.
        Select Case key And Keys.KeyCode
            Case Keys.Left, Keys.Up, Keys.Down, Keys.Right, Keys.Home, Keys.End, Keys.PageDown, Keys.PageUp
                Return True
            Case Else
                ' Any other key goes to the grid when the grid wants it; otherwise the picker
                ' handles it.
                Return Not dataGridViewWantsInputKey
        End Select
    End Function

    ''' <summary>
    ''' Nothing to prepare: the picker has no text selection to set.
    ''' </summary>
    Public Sub PrepareEditingControlForEdit(selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
    End Sub

    Protected Overrides Sub OnValueChanged(e As EventArgs)
        m_ValueChanged = True
        ' Marks the grid's current cell dirty so the new date is committed when editing ends; the
        ' null check skips this when the picker is not hosted in a grid.
        EditingControlDataGridView?.NotifyCurrentCellDirty(True)
        MyBase.OnValueChanged(e)
    End Sub

End Class
