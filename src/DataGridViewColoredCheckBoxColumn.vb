Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.ObjectSelectorEditor

''' <summary>
''' Represents a checkbox column in a datagridview with a customizable color 
''' background in check state.
''' </summary>
''' <remarks></remarks>
Public Class DataGridViewColoredCheckBoxColumn
    Inherits DataGridViewCheckBoxColumn

    ''' <summary>
    ''' Initializes a new instance of the <see cref="DataGridViewColoredCheckBoxColumn" /> class.
    ''' It sets the cell renderer to a <see cref="DataGridViewColoredCheckBoxCell" /> instance.
    ''' </summary>
    Public Sub New()
        ' The cells and header read their colours through OwningColumn.
        MyBase.New()
        'Set the cell renderer
        Me.CellTemplate = New DataGridViewColoredCheckBoxCell()
        Me.HeaderCell = New DataGridViewColoredCheckBoxHeaderCell()

        'set the initial background colors
        _BackgroundColorOnCheck = Color.Empty
        _SelectionBackgroundColorOnCheck = Color.Empty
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
    ''' Creates an unbound copy of this instance of <see cref="DataGridViewColoredCheckBoxColumn" />.
    ''' </summary>
    ''' <returns>An <b>unbound</b> copy of this instance of <see cref="DataGridViewColoredCheckBoxColumn" />.</returns>
    Public Overrides Function Clone() As Object
        ' The base copy does not know the colour properties added here. Without the two lines
        ' below, a cloned column would have Color.Empty.
        Dim dataGridViewColumn As DataGridViewColoredCheckBoxColumn = MyBase.Clone
        'call the base implementation and store the result in a local variable typed as this instance's type
        'copy relevant properties
        dataGridViewColumn.BackgroundColorOnCheck = Me.BackgroundColorOnCheck
        dataGridViewColumn.SelectionBackgroundColorOnCheck = Me.SelectionBackgroundColorOnCheck
        Return dataGridViewColumn
    End Function


End Class
