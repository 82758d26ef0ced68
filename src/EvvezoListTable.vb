Imports System.Collections.Specialized

''' <summary>
''' A one-column read-only list of the names of a run's entities (those with profiles, payments or
''' flow-pressure relations), from which the user selects rows.
''' </summary>
Public Class EvvezoListTable
    Inherits EvvezoDataGridView

    Public Enum ListTypes
        EntitiesWithProfiles
        EntitiesWithPayment
        EntitiesWithFlowPressure
    End Enum

    Private Const NAME_COLUMN As String = "EntityName"

    ''' <summary>A list to select from: no row editing menu unless a form turns it on.</summary>
    Public Sub New()
        MyBase.New()
        IsBuiltInContextMenuEnabled = False
    End Sub

    ''' <summary>
    ''' Lists the run's entity names of the given kind, sorted; Nothing empties the list. The
    ''' reference run is not needed here, since the list shows names only.
    ''' </summary>
    Public Sub FillTable(dbRun As DatabaseRun, Optional referenceDBRun As DatabaseRun = Nothing, Optional listType As ListTypes = ListTypes.EntitiesWithProfiles)
        DataSource = Nothing
        Rows.Clear()
        If Columns(NAME_COLUMN) Is Nothing Then
            Columns.Add(New DataGridViewTextBoxColumn With {.Name = NAME_COLUMN, .HeaderText = "Name", .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill, .ReadOnly = True})
        End If
        If dbRun Is Nothing Then Exit Sub
        Dim names As IEnumerable(Of String)
        Select Case listType
            Case ListTypes.EntitiesWithPayment
                names = dbRun.EntitiesWithPayments
            Case ListTypes.EntitiesWithFlowPressure
                names = dbRun.EntitiesWithFlowPressureRelations
            Case Else
                names = dbRun.EntitiesWithProfiles.Keys
        End Select
        For Each entityName In names.Distinct.OrderBy(Function(n) n, StringComparer.OrdinalIgnoreCase)
            Rows(Rows.Add()).Cells(NAME_COLUMN).Value = entityName
        Next
        ClearSelection()
    End Sub

    ''' <summary>The names on the selected rows, in list order.</summary>
    Public Function GetSelectedEntities() As StringCollection
        Dim names As New StringCollection
        If Columns(NAME_COLUMN) Is Nothing Then Return names
        For Each row As DataGridViewRow In GetRowsWithSelectedCells().OrderBy(Function(r) r.Index)
            names.Add(CStr(row.Cells(NAME_COLUMN).Value))
        Next
        Return names
    End Function

End Class
