Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Design

''' <summary>
''' Represents a drop down column in a datagridview whose items are checkboxes.
''' </summary>
''' <remarks></remarks>
Public Class DataGridViewCheckBoxDropDownColumn
    Inherits DataGridViewComboBoxColumn

    'private member variable to store the values saved in the datagridview
    Private m_UncheckedValue As Object = "<None>"
    ''' <summary>
    ''' Items always holds the unchecked value at index 0 and the checked value at index 1; both
    ''' setters depend on these slots.
    ''' </summary>
    Private m_CheckedValue As Object = "<Default>"

    ''' <summary>
    ''' Initializes a new instance of the <see cref="DataGridViewCheckBoxDropDownColumn" /> class.
    ''' It sets the cell renderer to a <see cref="DataGridViewCheckBoxDropDownCell" /> instance.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'Set the cell renderer
        HeaderCell = New DataGridViewCheckBoxDropDownHeaderCell
        ' Cells and header cast OwningColumn to this column type to read the values and colours.
        CellTemplate = New DataGridViewCheckBoxDropDownCell

        'by default, the column cells are text-aligned to center-center
        DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        ' Color.Empty means no check colour; painting skips empty colours and keeps the grid's
        ' own.
        _BackgroundColorOnCheck = Color.Empty
        _SelectionBackgroundColorOnCheck = Color.Empty

        ' Fills Items with the two default values, so the setters can index Items(0) and Items(1)
        ' from the start.
        Me.ResetDropDownList()

    End Sub

    ''' <summary>
    ''' Creates an unbound copy of this instance of <see cref="DataGridViewCheckBoxDropDownColumn" />.
    ''' </summary>
    ''' <returns>An <b>unbound</b> copy of this instance of <see cref="DataGridViewCheckBoxDropDownColumn" />.</returns>
    Public Overrides Function Clone() As Object
        ' The base copy does not know the properties added here, so they are copied below.
        Dim dataGridViewColumn As DataGridViewCheckBoxDropDownColumn = MyBase.Clone()
        'call the base implementation and store the result in a local variable typed as this instance's type

        'copy relevant properties
        dataGridViewColumn.m_UncheckedValue = m_UncheckedValue
        dataGridViewColumn.m_CheckedValue = m_CheckedValue
        dataGridViewColumn.BackgroundColorOnCheck = BackgroundColorOnCheck
        dataGridViewColumn.SelectionBackgroundColorOnCheck = SelectionBackgroundColorOnCheck

        Return dataGridViewColumn
    End Function

    ''' <summary>
    ''' Represents the existing values of the combo box items in a datagridview
    ''' checkbox dropdown column.
    ''' </summary>
    Private Sub ResetDropDownList()
        ' Clearing first keeps repeated calls from adding the pair twice.
        Me.Items.Clear()
        Me.Items.AddRange(New Object() {m_UncheckedValue, m_CheckedValue})
    End Sub

    ''' <summary>
    ''' Retrieves/sets the background color of the cells in this column
    ''' when the cell is checked.
    ''' </summary>
    Public Property BackgroundColorOnCheck() As Color
        Get
            Return _BackgroundColorOnCheck
        End Get
        Set(ByVal value As Color)
            _BackgroundColorOnCheck = value
        End Set
    End Property
    Private _BackgroundColorOnCheck As Color

    ''' <summary>
    ''' Retrieves/sets the background color of the cells in this column
    ''' when the cell is selected and is checked.
    ''' </summary>
    Public Property SelectionBackgroundColorOnCheck() As Color
        Get
            Return _SelectionBackgroundColorOnCheck
        End Get
        Set(ByVal value As Color)
            _SelectionBackgroundColorOnCheck = value
        End Set
    End Property
    Private _SelectionBackgroundColorOnCheck As Color

    ''' <summary>
    ''' Represents the Checked state of this column's cells.
    ''' </summary>
    Public Property CheckedValue() As Object
        Get
            Return m_CheckedValue
        End Get
        Set(value As Object)

            Dim IndexOfCheckedValueInDropDownList As Integer = 1
            ' The old value is removed only if it is still in slot 1. Otherwise the new value is
            ' inserted and the list grows, e.g. setting "Yes" on {"<None>", "<Default>"} gives
            ' {"<None>", "Yes"}.
            If Object.Equals(Me.Items(IndexOfCheckedValueInDropDownList), m_CheckedValue) Then
                Me.Items.RemoveAt(IndexOfCheckedValueInDropDownList)
            End If
            m_CheckedValue = value
            Me.Items.Insert(IndexOfCheckedValueInDropDownList, m_CheckedValue)

        End Set
    End Property

    ''' <summary>
    ''' Represents the Unchecked state of this column's cells in edit mode.
    ''' </summary>
    Public Property UncheckedValue() As Object
        Get
            Return m_UncheckedValue
        End Get
        Set(value As Object)

            Dim IndexOfUncheckedValueInDropDownList As Integer = 0
            ' The old value is removed only if it is still in slot 0; otherwise the list grows by
            ' one.
            If Object.Equals(Me.Items(IndexOfUncheckedValueInDropDownList), m_UncheckedValue) Then
                Me.Items.RemoveAt(IndexOfUncheckedValueInDropDownList)
            End If
            m_UncheckedValue = value
            Me.Items.Insert(IndexOfUncheckedValueInDropDownList, m_UncheckedValue)

        End Set
    End Property

End Class
