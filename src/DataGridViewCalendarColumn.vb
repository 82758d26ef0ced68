' Defines a DataGridView column whose cells are built from a CalendarCell template. The column
' keeps its date display pattern in a field and copies it into the column's default cell style.
Imports System.Globalization
Imports System.Windows.Forms


Public Class DataGridViewCalendarColumn
    Inherits DataGridViewColumn
    ''' <summary>
    ''' The field starts as the current culture's short date pattern. DefaultCellStyle.Format only
    ''' changes when CustomFormatString is set.
    ''' </summary>
    Private m_customFormatString As String = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern

    Public Sub New()
        MyBase.New(New CalendarCell())
    End Sub

    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(value As DataGridViewCell)
            ' A null template is let through. Any other template passes only if its runtime type
            ' can accept a CalendarCell; otherwise setting it throws.
            If value IsNot Nothing AndAlso Not value.[GetType]().IsAssignableFrom(GetType(CalendarCell)) Then
                Throw New InvalidCastException("Must be a CalendarCell")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property

    Public Property CustomFormatString() As String
        Get
            Return m_customFormatString
        End Get
        Set(value As String)
            m_customFormatString = value
            ' Cells that inherit the column's default style format their dates with this string.
            Me.DefaultCellStyle.Format = m_customFormatString
        End Set
    End Property
End Class
