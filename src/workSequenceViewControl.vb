''' <summary>
''' The Work Sequences tab of a model: one row per work sequence with its start date, last
''' completion date and total cost in the active scenario. Double-clicking a row opens the work
''' sequence for editing. The list is rebuilt when the model changes, unless the model GUI has
''' suspended refreshing.
''' </summary>
Public Class workSequenceViewControl

    ''' <summary>
    ''' Declared WithEvents so the EntityAdded, EntityRemoved and UserActionCompleted handlers below
    ''' are attached to whichever model this field holds.
    ''' </summary>
    Private WithEvents m_Model As Model
    Private m_SuspendRefresh As Boolean
    ''' <summary>
    ''' Records that a rebuild was skipped or requested but not yet done, so it can run when
    ''' refreshing is allowed again.
    ''' </summary>
    Private m_RefreshPending As Boolean

    Public Sub New(ByVal hostModelGUI As ModelMainGUIControl)
        ' This call is required by the designer.
        InitializeComponent()

        InitializeViewControl(hostModelGUI, -1)
        m_Model = m_ParentModelGUI.ModelRepresented
        ' m_Model must be set before this call, since RefreshWorkSequences with no model only
        ' marks a refresh as pending.
        RefreshWorkSequences()
    End Sub

    Friend Overrides Sub UpdateGUIRefreshState(newValue As Boolean)
        m_SuspendRefresh = newValue
        ' Passing True suspends rebuilding; passing False runs at once any rebuild that was
        ' skipped while suspended.
        If Not newValue AndAlso m_RefreshPending Then RefreshWorkSequences()
    End Sub

    Friend Overrides ReadOnly Property GetSelectedEntities() As List(Of EntityInModel)
        Get
            Dim selected As New List(Of EntityInModel)
            For Each row As DataGridViewRow In WorkSequencesDataGridView.SelectedRows
                ' Rows whose Tag is Nothing are skipped; RefreshWorkSequences sets each row's Tag
                ' to its work sequence.
                If row.Tag IsNot Nothing Then selected.Add(DirectCast(row.Tag, EntityInModel))
            Next
            Return selected
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the rows from the model's work sequences, keeping the selected work sequence
    ''' selected.
    ''' </summary>
    Private Sub RefreshWorkSequences()
        ' While suspended or without a model, the rebuild is deferred by setting the pending flag
        ' and is run later by UpdateGUIRefreshState(False).
        If m_SuspendRefresh OrElse m_Model Is Nothing Then
            m_RefreshPending = True
            Return
        End If
        m_RefreshPending = False

        ' The selection is read before Rows.Clear, which drops it, and is restored row by row
        ' below by matching each work sequence against this list.
        Dim previouslySelected As List(Of EntityInModel) = GetSelectedEntities
        With WorkSequencesDataGridView
            .SuspendLayout()
            .Rows.Clear()
            For Each workSeq As WorkSequence In m_Model.WorkSequences
                Dim rowIndex As Integer = .Rows.Add(workSeq.Name)
                Dim row As DataGridViewRow = .Rows(rowIndex)
                row.Tag = workSeq
                ' The date and cost cells stay empty when the work sequence has no entity in the
                ' active scenario or its presentation model is not a
                ' WorkSequencePresentationModel.
                If workSeq.EntityInActiveScenario IsNot Nothing Then
                    Dim pm As WorkSequencePresentationModel = TryCast(CreatePresentationModel(workSeq.EntityInActiveScenario), WorkSequencePresentationModel)
                    If pm IsNot Nothing Then
                        row.Cells(StartDateColumn.Index).Value = pm.StartDate
                        row.Cells(LastCompletionDateColumn.Index).Value = pm.LastCompletionDate
                        row.Cells(TotalCostColumn.Index).Value = pm.TotalCostMMString
                    End If
                End If
                row.Selected = previouslySelected.Contains(workSeq)
            Next
            .ResumeLayout()
        End With
    End Sub

#Region "Events"

    Private Sub m_Model_EntityAdded(e As FutureEventArgs) Handles m_Model.EntityAdded
        ' An added work sequence only marks a refresh as pending; its row appears at the next
        ' RefreshWorkSequences call, such as the one made when the user action completes.
        If TypeOf e.Item Is WorkSequence Then m_RefreshPending = True
    End Sub

    Private Sub m_Model_EntityRemoved(e As FutureEventArgs) Handles m_Model.EntityRemoved
        If TypeOf e.Item Is WorkSequence Then RefreshWorkSequences()
    End Sub

    Private Sub m_Model_UserActionCompleted(sender As Object, e As FutureEventArgs) Handles m_Model.UserActionCompleted
        Try
            ' Every completed user action triggers a rebuild, and any exception it throws is
            ' reported through ErrorsFromGUI instead of reaching the model that raised the event.
            RefreshWorkSequences()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub WorkSequencesDataGridView_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles WorkSequencesDataGridView.CellDoubleClick
        Try
            ' A double-click on the column header gives a negative row index and is ignored.
            If e.RowIndex < 0 Then Return
            Dim workSeq As EntityInModel = TryCast(WorkSequencesDataGridView.Rows(e.RowIndex).Tag, EntityInModel)
            If workSeq IsNot Nothing Then
                fMainForm.GUIEditEntities(New List(Of EntityInModel) From {workSeq}, False, False)
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub workSequenceViewControl_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Setting a WithEvents field to Nothing detaches its handlers, so the model no longer
        ' calls into this disposed control.
        m_Model = Nothing
    End Sub

#End Region

End Class
