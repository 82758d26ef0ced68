''' <summary>
''' A linear programme: maximise ObjectiveFunction subject to Constraints, every variable between
''' zero and its MaximumValue. Solve keeps a copy of the problem as built, so a solver that rewrites
''' it in place (the simplex method) can be restarted from the original form, with
''' ViolationIterationCount raised, after a numerical problem.
''' </summary>
Public MustInherit Class LinearOptimizationProblem

    Public Enum SolutionResultTypes As Integer
        SolutionFound = 0
        SuccessfulSolution = 0
        NoFeasibleSolution = 1
        UnboundSolution = 2
        EncounteredNumericalProblem = 3
    End Enum

    Protected Const MAXIMUM_OBJECTIVE_RESIDUAL As Double = 0.000001
    Protected Const MAXIMUM_VARIABLE_RESIDUAL As Double = 0.001
    Private Const MAXIMUM_VIOLATION_ITERATIONS As Integer = 3

    Friend ParentForecastRun As ForecastRun
    Private ReadOnly m_ObjectiveFunction As New LinearExpression("Objective function")
    Private m_Constraints As New List(Of Constraint)
    Protected m_SolutionResultType As SolutionResultTypes = SolutionResultTypes.SolutionFound
    Protected m_ConstraintsThatCannotBeHonoured As New List(Of Constraint)
    Protected m_VariablesThatMayBeUnbound As New List(Of Variable)
    Private m_ViolationIterationCount As Integer
    Private m_WarningMessages As String = ""
    Private m_PrimalDecisionVariables As List(Of Variable)
    Private m_OriginalConstraints As List(Of Constraint)
    Private m_OriginalExpressions As Dictionary(Of LinearExpression, KeyValuePair(Of NeumaierDouble, KeyValuePair(Of Variable, NeumaierDouble)()))

    Public ReadOnly Property ObjectiveFunction As LinearExpression
        Get
            Return m_ObjectiveFunction
        End Get
    End Property
    Public ReadOnly Property Constraints As List(Of Constraint)
        Get
            Return m_Constraints
        End Get
    End Property
    Public ReadOnly Property SolutionResultType As SolutionResultTypes
        Get
            Return m_SolutionResultType
        End Get
    End Property
    Public ReadOnly Property ConstraintsThatCannotBeHonoured As List(Of Constraint)
        Get
            Return m_ConstraintsThatCannotBeHonoured
        End Get
    End Property
    Public ReadOnly Property VariablesThatMayBeUnbound As List(Of Variable)
        Get
            Return m_VariablesThatMayBeUnbound
        End Get
    End Property
    Public ReadOnly Property ViolationIterationCount As Integer
        Get
            Return m_ViolationIterationCount
        End Get
    End Property
    Public ReadOnly Property WarningMessages As String
        Get
            Return m_WarningMessages
        End Get
    End Property

    ''' <summary>
    ''' The variables of the objective and of the constraints as built (no slack or artificial
    ''' variables). Fixed when Solve starts.
    ''' </summary>
    Public ReadOnly Property PrimalDecisionVariables As List(Of Variable)
        Get
            If m_PrimalDecisionVariables IsNot Nothing Then Return m_PrimalDecisionVariables
            Dim Result As New HashSet(Of Variable)(m_ObjectiveFunction.VariableCoefficients.Keys)
            For Each TheConstraint As Constraint In m_Constraints
                Result.UnionWith(TheConstraint.ConstraintFunction.VariableCoefficients.Keys)
            Next
            Return Result.ToList
        End Get
    End Property

    Public Sub AddConstraint(ByVal TheConstraint As Constraint)
        m_Constraints.Add(TheConstraint)
    End Sub
    Protected Sub RemoveConstraint(ByVal TheConstraint As Constraint)
        m_Constraints.Remove(TheConstraint)
        TheConstraint.ConstraintFunction.ParentConstraint = Nothing
    End Sub

    Protected Sub SetIndices()
        Dim i As Integer = 0
        For Each TheVariable As Variable In PrimalDecisionVariables
            TheVariable.Index = i
            i += 1
        Next
    End Sub
    Protected Function GetCountOfVariableEntries() As Integer
        Dim Count As Integer = m_ObjectiveFunction.VariableCoefficients.Count
        For Each TheConstraint As Constraint In m_Constraints
            Count += TheConstraint.ConstraintFunction.VariableCoefficients.Count
        Next
        Return Count
    End Function

    ''' <summary>
    ''' After the change to normal form, a row without variables fixes its left-hand variable at
    ''' its constant: a slack row is dropped, an artificial row is dropped if the constant is zero
    ''' and otherwise cannot be honoured.
    ''' </summary>
    Protected Sub RemoveConstraintsKnownToBeZero()
        For Each TheConstraint As Constraint In m_Constraints.ToArray
            If TheConstraint.ConstraintFunction.VariableCoefficients.Count = 0 Then
                If TheConstraint.LeftHandVariable IsNot Nothing AndAlso TheConstraint.LeftHandVariable.IsArtificial AndAlso Math.Abs(TheConstraint.ConstraintFunction.Constant) > MAXIMUM_VARIABLE_RESIDUAL Then
                    m_ConstraintsThatCannotBeHonoured.Add(TheConstraint)
                Else
                    RemoveConstraint(TheConstraint)
                End If
            End If
        Next
    End Sub

    Public Sub Solve()
        m_WarningMessages = ""
        m_ViolationIterationCount = 0
        SaveOriginalForm()
        Do
            m_SolutionResultType = SolutionResultTypes.SolutionFound
            m_ConstraintsThatCannotBeHonoured.Clear()
            m_VariablesThatMayBeUnbound.Clear()
            For Each TheVariable As Variable In m_PrimalDecisionVariables
                TheVariable.SetSolutionValue(0)
            Next
            Try
                Solve_SpecificSolution()
                Exit Do
            Catch ex As LinearSolverNumericalException
                m_WarningMessages &= ex.Message & vbCrLf
                RestoreFromOriginalForm()
                m_ViolationIterationCount += 1
                If m_ViolationIterationCount > MAXIMUM_VIOLATION_ITERATIONS Then
                    m_SolutionResultType = SolutionResultTypes.EncounteredNumericalProblem
                    Exit Do
                End If
            End Try
        Loop
        If m_SolutionResultType = SolutionResultTypes.SolutionFound Then FindDualSolution()
    End Sub

    ''' <summary>
    ''' Keeps the constraints and every expression holding a variable of the problem as built, and
    ''' sets up the dual constraint of each variable.
    ''' </summary>
    Private Sub SaveOriginalForm()
        m_PrimalDecisionVariables = Nothing
        m_PrimalDecisionVariables = PrimalDecisionVariables
        m_OriginalConstraints = m_Constraints.ToList
        m_OriginalExpressions = New Dictionary(Of LinearExpression, KeyValuePair(Of NeumaierDouble, KeyValuePair(Of Variable, NeumaierDouble)()))
        m_OriginalExpressions(m_ObjectiveFunction) = m_ObjectiveFunction.GetSnapshot
        For Each TheConstraint As Constraint In m_Constraints
            m_OriginalExpressions(TheConstraint.ConstraintFunction) = TheConstraint.ConstraintFunction.GetSnapshot
        Next
        For Each TheVariable As Variable In m_PrimalDecisionVariables
            For Each LinExp As LinearExpression In TheVariable.TrackedLinearExpressions
                If Not LinExp.IsTemporary AndAlso Not m_OriginalExpressions.ContainsKey(LinExp) Then m_OriginalExpressions(LinExp) = LinExp.GetSnapshot
            Next
            Dim Dual As New Constraint(Nothing) With {.Name = "Dual of " & TheVariable.Name, .ConstraintType = Constraint.ConstraintTypes.Equality}
            Dual.ConstraintFunction = New LinearExpression(Dual.Name, True)
            Dim Coeff() As NeumaierDouble = Nothing
            If m_ObjectiveFunction.VariableCoefficients.TryGetValue(TheVariable, Coeff) Then Dual.ValueofConstraint = Coeff(0).Value
            TheVariable.DualConstraint = Dual
        Next
        For Each TheConstraint As Constraint In m_Constraints
            For Each Kvp In TheConstraint.ConstraintFunction.VariableCoefficients
                Kvp.Key.DualConstraint.ConstraintFunction.AddNewVariable(Kvp.Value(0), TheConstraint.DualVariable)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Puts the constraints and expressions back as they were built, keeping each variable's
    ''' value (in its original form).
    ''' </summary>
    Protected Overridable Sub RestoreFromOriginalForm()
        If m_OriginalExpressions Is Nothing Then Exit Sub
        For Each TheVariable As Variable In m_PrimalDecisionVariables
            TheVariable.UnswitchKeepingValue()
            For Each LinExp As LinearExpression In TheVariable.TrackedLinearExpressions.ToArray
                If LinExp.IsTemporary Then LinExp.Clear()
            Next
        Next
        For Each Kvp In m_OriginalExpressions
            Kvp.Key.RestoreSnapshot(Kvp.Value)
        Next
        For Each TheConstraint As Constraint In m_OriginalConstraints
            TheConstraint.ClearNormalForm()
            TheConstraint.ConstraintFunction.ParentConstraint = TheConstraint
        Next
        m_Constraints = m_OriginalConstraints.ToList
    End Sub

    Protected MustOverride Sub Solve_SpecificSolution()
    ''' <summary>
    ''' Finds the dual values (shadow prices) after a solution; True if found.
    ''' </summary>
    Protected Overridable Function FindDualSolution() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Releases the problem: every expression of it is cleared, so its variables no longer track
    ''' them.
    ''' </summary>
    Public Sub Delete()
        For Each TheConstraint As Constraint In m_Constraints
            TheConstraint.ConstraintFunction.Delete()
        Next
        m_Constraints.Clear()
        m_ObjectiveFunction.Clear()
        m_OriginalExpressions = Nothing
        m_OriginalConstraints = Nothing
    End Sub

End Class
