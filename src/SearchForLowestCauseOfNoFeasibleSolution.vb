''' <summary>
''' Searches a network branch for the lowest nodes whose shut-in makes the step's problem
''' feasible again. Starting from a node, each child branch is tried in turn; a node that is a
''' cause but none of whose children is becomes a branch end, filed by kind: a well element, a
''' multi-completion well, a node with child wells or a higher node.
''' </summary>
Friend Class SearchForLowestCauseOfNoFeasibleSolution

    Private ReadOnly m_NodeKnownAsACause As Node
    Friend WellElementCause As Node
    Friend ReadOnly MultiCompletionWellBranchEnds As New List(Of Node)
    Friend ReadOnly NodesWithChildWellsBranchEnds As New List(Of Node)
    Friend ReadOnly HigherNodeBranchEnds As New List(Of Node)

    ''' <summary>
    ''' NodeKnownAsACause, when given, is taken as a cause without a trial solve.
    ''' </summary>
    Friend Sub New(ByVal NodeKnownAsACause As Node)
        m_NodeKnownAsACause = NodeKnownAsACause
    End Sub

    Friend ReadOnly Property IsWithIdentifiedWellRelatedCause As Boolean
        Get
            Return WellElementCause IsNot Nothing OrElse MultiCompletionWellBranchEnds.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Searches the branch headed by StartNode. Stops as soon as a well-related cause is found.
    ''' </summary>
    Friend Sub ExecuteTreeSearch(ByVal StartNode As Node)
        If StartNode Is m_NodeKnownAsACause OrElse StartNode.CheckIfBranchContainsACauseOfNoFeasibleSolution Then
            SearchBelowCause(StartNode)
        End If
    End Sub

    Private Sub SearchBelowCause(ByVal Cause As Node)
        Dim LowerCauseFound As Boolean = False
        For Each Child As Node In Cause.ChildNodes.ToList
            If IsWithIdentifiedWellRelatedCause Then Exit Sub
            If Child.CheckIfBranchContainsACauseOfNoFeasibleSolution Then
                LowerCauseFound = True
                SearchBelowCause(Child)
            End If
        Next
        If LowerCauseFound OrElse IsWithIdentifiedWellRelatedCause Then Exit Sub

        If Cause.NodeTypeIsBase Then
            WellElementCause = Cause
        ElseIf Cause.ForecastProperties.IsMultiCompletionWell Then
            MultiCompletionWellBranchEnds.Add(Cause)
        ElseIf Cause.ChildNodes.Any(Function(c) c.NodeTypeIsBase) Then
            NodesWithChildWellsBranchEnds.Add(Cause)
        Else
            HigherNodeBranchEnds.Add(Cause)
        End If
    End Sub

End Class
