' Schedules table refreshes when the model reports entity events, opens the copy-settings dialog
' for the entities selected in a column, and reports which entities the active grid has selected.
' Selection is read from the grid returned by GetActiveDGV. Cell tags are tried first and row tags
' second, so these members only find entities where cells or rows carry entity tags.
Partial Friend Class MACTableForm
    Inherits ModelViewControl

#Region "Other form events"
    Private Sub m_Model_EntityChangedAddedOrRemoved(e As FutureEventArgs) _
    Handles m_Model.EntityAdded, m_Model.EntityRemoved, m_Model.EntityChanged
        Try
            Dim EntityChanged As EntityInModel = e.ModelEntity
            ' A Categorisation being added, removed or changed requests a full refresh. Any other
            ' entity, or an event with no entity, only marks an ordinary refresh as required.
            If EntityChanged IsNot Nothing And TypeOf EntityChanged Is Categorisation Then
                SetFullRefreshRequired()
            Else
                SetRefreshRequired()
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub
    Private Sub ReadSettingsFromSavedScenarioToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReadSettingsFromSavedScenarioToolStripMenuItem.Click
        Try
            ' A new dialog is created and disposed on each click. The selected entities' names are
            ' handed over before ShowDialog so the dialog can preselect them at load, and the
            ' sorted set drops duplicate names.
            Using CopyRunForm As New CopyRunToScenario(ParentModel)
                Dim Names As New SortedSet(Of String)
                For Each AnEntity As EntityInModel In SelectedEntitiesInColumn
                    Names.Add(AnEntity.Name)
                Next
                CopyRunForm.NamesToBeSelectedAtFormLoad = Names
                CopyRunForm.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try

    End Sub
#End Region

    Friend Overrides ReadOnly Property GetSelectedEntities() As List(Of EntityInModel)
        Get
            Dim ActiveDGV As EvvezoDataGridView = GetActiveDGV()

            ' A selection that spans several columns goes straight to the row-based entities at
            ' the end.
            If ActiveDGV.IsSelectionSingleColumn Then

                ' The first selected cell's tag decides the mode: if it holds an entity, the
                ' entities are collected from the cell tags; otherwise the row entities are used.
                Dim Value As Object = ActiveDGV.SelectedVisibleCells.First.Tag
                If Value IsNot Nothing AndAlso GetType(EntityInModel).IsAssignableFrom(Value.GetType) Then
                    Dim SelectedEntities As New List(Of EntityInModel)
                    Dim SingleEntity As EntityInModel
                    For Each SelectedCell As DataGridViewCell In ActiveDGV.SelectedVisibleCells
                        SingleEntity = TryCast(SelectedCell.Tag, EntityInModel)
                        ' Cells whose tag is not an entity are skipped, and an entity that appears
                        ' in several cells is listed once, in the order it is first met.
                        If SingleEntity IsNot Nothing AndAlso Not SelectedEntities.Contains(SingleEntity) Then SelectedEntities.Add(SingleEntity)
                    Next
                    Return SelectedEntities
                End If
            End If

            Return GetSelectedRowEntities()
        End Get
    End Property

    Friend Overrides Property ActiveEntity() As EntityInModel
        Get
            Dim DGV As EvvezoDataGridView = GetActiveDGV()
            Dim ActiveCell As DataGridViewCell = DGV.CurrentCell
            If ActiveCell IsNot Nothing Then
                Dim CurrentEntity As EntityInModel
                CurrentEntity = TryCast(ActiveCell.Tag, EntityInModel)
                If CurrentEntity IsNot Nothing Then Return CurrentEntity
                ' When the current cell carries no entity, the entity tagged on its row is
                ' returned instead, and this may itself be Nothing.
                CurrentEntity = TryCast(DGV.CurrentRow.Tag, EntityInModel)
                Return CurrentEntity
            End If
            Return Nothing
        End Get
        Set(value As EntityInModel)

        End Set
    End Property

    Private Structure DGVInfo
        Public EntityTypeAsString As String
        Public HeaderDGV As EvvezoDataGridView
        Public filterList As List(Of String)
        Public SplitPanel As EvvezoCollapsibleSplitContainer
        Public LegendDGV As EvvezoDataGridView
        Public ApprovalsDGV As EvvezoDataGridView
        Public ApprovalsLabel As Label
    End Structure

End Class
