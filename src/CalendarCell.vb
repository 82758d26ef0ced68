''' <summary>
''' A date cell for DataGridViewCalendarColumn, edited with a date picker and shown in the column's
''' CustomFormatString.
''' </summary>
Public Class CalendarCell
    Inherits DataGridViewTextBoxCell

    Public Sub New()
        MyBase.New()
        ' This short-date pattern is also the picker's format when the owning column is not a
        ' DataGridViewCalendarColumn.
        Style.Format = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
    End Sub

    Public Overrides Sub InitializeEditingControl(rowIndex As Integer, initialFormattedValue As Object, dataGridViewCellStyle As DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        ' The cast holds because EditType names CalendarEditingControl, so the grid creates that
        ' control for this cell.
        Dim picker = CType(DataGridView.EditingControl, CalendarEditingControl)
        Dim column = TryCast(OwningColumn, DataGridViewCalendarColumn)
        picker.Format = DateTimePickerFormat.Custom
        picker.CustomFormat = If(column IsNot Nothing, column.CustomFormatString, Style.Format)
        Dim current As Object = GetValue(rowIndex)
        ' A Date is used as it is, text that reads as a date is converted, and anything else, such
        ' as an empty cell, opens the picker on today.
        picker.Value = If(TypeOf current Is Date, CDate(current), If(IsDate(current), CDate(current), Date.Today))
    End Sub

    Public Overrides ReadOnly Property EditType As Type
        Get
            Return GetType(CalendarEditingControl)
        End Get
    End Property

    Public Overrides ReadOnly Property ValueType As Type
        Get
            Return GetType(Date)
        End Get
    End Property

    ''' <summary>
    ''' New rows start with today's date.
    ''' </summary>
    Public Overrides ReadOnly Property DefaultNewRowValue As Object
        Get
            Return Date.Today
        End Get
    End Property

End Class
