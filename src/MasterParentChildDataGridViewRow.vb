''' <summary>
''' A row of a ParentChildDataGridView: a master row, a parent row (the default) or a child row,
''' which belongs to the nearest parent row above it.
''' </summary>
Public Class MasterParentChildDataGridViewRow
    Inherits DataGridViewRow

    Private Enum RowKinds
        Master
        Parent
        Child
    End Enum

    Private m_Kind As RowKinds = RowKinds.Parent

    Public ReadOnly Property IsMaster As Boolean
        Get
            Return m_Kind = RowKinds.Master
        End Get
    End Property

    Public ReadOnly Property IsChild As Boolean
        Get
            Return m_Kind = RowKinds.Child
        End Get
    End Property

    Public ReadOnly Property IsParent As Boolean
        Get
            Return m_Kind = RowKinds.Parent
        End Get
    End Property

    ''' <summary>For a child row, the parent row it belongs to; otherwise Nothing.</summary>
    Public ReadOnly Property ParentRow As MasterParentChildDataGridViewRow
        Get
            Return If(IsChild, FindAvailableParentAbove(), Nothing)
        End Get
    End Property

    ''' <summary>The nearest parent row above this one, or Nothing.</summary>
    Public Function FindAvailableParentAbove() As MasterParentChildDataGridViewRow
        If DataGridView Is Nothing Then Return Nothing
        For i As Integer = Index - 1 To 0 Step -1
            Dim row = TryCast(DataGridView.Rows(i), MasterParentChildDataGridViewRow)
            If row IsNot Nothing AndAlso row.IsParent Then Return row
        Next
        Return Nothing
    End Function

    Public Sub SetAsMasterRow()
        SetKind(RowKinds.Master)
    End Sub

    Public Sub SetAsParentRow()
        SetKind(RowKinds.Parent)
    End Sub

    ''' <summary>A row can only become a child when there is a parent row above it.</summary>
    Public Sub SetAsChildRow()
        If FindAvailableParentAbove() Is Nothing Then Throw New ApplicationException("A variant row needs a standard row above it to belong to.")
        SetKind(RowKinds.Child)
    End Sub

    Private Sub SetKind(kind As RowKinds)
        m_Kind = kind
        Dim grid = TryCast(DataGridView, ParentChildDataGridView)
        If grid Is Nothing Then Exit Sub
        Select Case kind
            Case RowKinds.Master : DefaultCellStyle = grid.MasterRowDefaultCellStyle
            Case RowKinds.Child : DefaultCellStyle = grid.ChildRowDefaultCellStyle
            Case Else : DefaultCellStyle = grid.ParentRowDefaultCellStyle
        End Select
    End Sub

    Public Overrides Function Clone() As Object
        Dim copy = CType(MyBase.Clone(), MasterParentChildDataGridViewRow)
        copy.m_Kind = m_Kind
        Return copy
    End Function

End Class
