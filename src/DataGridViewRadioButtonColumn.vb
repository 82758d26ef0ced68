' Declares a check box column whose cells are DataGridViewRadioButtonCell objects. Its GroupIndex
' groups columns: checking a row's cell in one column makes that cell uncheck the same row's cells
' in other radio button columns with an equal GroupIndex. Setting ReadOnly on the column always
' throws.
Imports System.Windows.Forms
Imports System.Windows.Forms.DataGridView
Imports System.Windows.Forms.DataGridViewCellStyle
Imports System.Windows.Forms.VisualStyles
Imports System.Windows.Forms.VisualStyles.CheckBoxState
Public Class DataGridViewRadioButtonColumn
    Inherits DataGridViewCheckBoxColumn

    ''' <summary>
    ''' Every new column starts in group 0, so columns share one group until given different
    ''' indexes.
    ''' </summary>
    Private _groupIndex As Integer = 0

    Public Sub New()
        MyBase.New()
        CellTemplate = New DataGridViewRadioButtonCell
    End Sub

    Public Property GroupIndex() As Integer
        Get
            Return _groupIndex
        End Get
        Set(value As Integer)
            _groupIndex = value
        End Set
    End Property

    Public Overrides Function Clone() As Object
        Dim c As DataGridViewRadioButtonColumn = CType(MyBase.Clone(), DataGridViewRadioButtonColumn)
        ' Without this copy, a cloned column would drop back to group 0 and could join another
        ' group.
        c.GroupIndex = Me.GroupIndex
        Return c
    End Function

    ' The read-only state of the column cannot be changed. 
    Public Overrides Property [ReadOnly]() As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
        Set(value As Boolean)
            Throw New NotSupportedException
        End Set
    End Property

End Class
