Option Explicit On
Option Strict On
Public Class SimplexMethodLinearOptimizationProblem
    Inherits LinearOptimizationProblem

    ''' <summary>
    ''' Coefficients whose magnitude is at or below this are not used as pivots or as improving
    ''' objective terms.
    ''' </summary>
    Private Const PIVOT_MINIMUM_COEFF_ABSVAL As Double = 0.000001
  
    Private Const MINIMUM_OBJECTIVE_COEFFICIENT As Double = 0.000001
    ''' <summary>
    ''' More tracked expressions than this makes ReplaceLhsVariable substitute in parallel. Up to
    ''' this many, it substitutes sequentially.
    ''' </summary>
    Private Const THRESHOLD_FOR_PARALLEL As Integer = 100

    Public Sub New()
        LinearSolverPreference = LinearSolvers.EvvezoSimplex
    End Sub
    Public Property LinearSolverPreference As LinearSolvers
      
    ''' <summary>
    ''' The phase-one solve deletes the auxiliary objective, so restoring the problem needs a new
    ''' one.
    ''' </summary>
    Protected Overrides Sub RestoreFromOriginalForm()
        MyBase.RestoreFromOriginalForm()
        AuxiliaryObjectiveFunction = New LinearExpression("Auxilliary objective function", True)
    End Sub
 
    Friend AuxiliaryObjectiveFunction As New LinearExpression("Auxilliary objective function", True)
     
    ''' <summary>
    ''' True only during phase one: SubsequentObjectiveFunction is set before it and cleared before
    ''' phase two.
    ''' </summary>
    Private ReadOnly Property IsSolvingAuxiliaryProblem() As Boolean
        Get
            If SubsequentObjectiveFunction IsNot Nothing Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Private CurrentObjectiveFunction, SubsequentObjectiveFunction As LinearExpression
    ''' <summary>
    ''' Result of a ratio test. A LimitOnVariable of PositiveInfinity means no constraint bounds the
    ''' move.
    ''' </summary>
    Friend Class PivotInformation
        Friend PivotConstraint As Constraint
        Friend LimitOnVariable As Double
        Friend PivotCoeff As NeumaierDouble
        Friend IsTakingOldLhsVariableToItsMaximum, IsTakingPivotVariableToItsMaximum As Boolean
    End Class
    ''' <summary>
    ''' Builds equations for the dual values from the built-in simplex solution. Switched nonbasic
    ''' variables fix their upper-bound dual to minus their objective coefficient, or zero if they
    ''' have none. Basic slacks fix their constraint's dual to zero. Other slacks fix it to plus or
    ''' minus their objective coefficient, with the sign set by the constraint direction. Any
    ''' exception is reported and gives False.
    ''' </summary>
    Protected Overrides Function FindDualSolution() As Boolean
        Try
            If Not (m_IsUsingEvvezoSolver And SolutionResultType = SolutionResultTypes.SolutionFound) Then Return False
            Dim GaussianSolver As New GaussianElimination
            Dim coeff() As NeumaierDouble
            For Each TheVar As Variable In PrimalDecisionVariables
                If TheVar.IsLeftHandSideForConstraint IsNot Nothing Then
                    GaussianSolver.AddEquality(TheVar.DualConstraint.ConstraintFunction, TheVar.DualConstraint.ValueofConstraint)
                ElseIf TheVar.IsSwitched Then
                    If ObjectiveFunction.VariableCoefficients.TryGetValue(TheVar, coeff) Then
                        GaussianSolver.AddEquality(TheVar.DualVariableForUpperBound, -coeff(0).Value)
                    Else
                        GaussianSolver.AddEquality(TheVar.DualVariableForUpperBound, 0.0#)
                    End If
                End If
            Next
            For Each TheConstraint As Constraint In Constraints
                If TheConstraint.SlackVariable IsNot Nothing Then
                    If TheConstraint.SlackVariable.IsLeftHandSideForConstraint IsNot Nothing Then
                        GaussianSolver.AddEquality(TheConstraint.DualVariable, 0.0#)
                    ElseIf ObjectiveFunction.VariableCoefficients.TryGetValue(TheConstraint.SlackVariable, coeff) Then
                        If TheConstraint.ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals Then
                            GaussianSolver.AddEquality(TheConstraint.DualVariable, coeff(0).Value)
                        Else
                            GaussianSolver.AddEquality(TheConstraint.DualVariable, -coeff(0).Value)
                        End If
                    Else
                        GaussianSolver.AddEquality(TheConstraint.DualVariable, 0.0#)
                    End If
                End If
            Next
            GaussianSolver.Solve()
            Return True
        Catch ex As Exception
            Utilities.ErrorsFromGUI(False, ex, "Unable to verify the optimality of the linear solver solution. If you see this message repeatedly, please contact Evvezo. ", Nothing)
            Return False
        End Try
    End Function
    Private m_UseEvvezoSolver As Boolean = False
    Private m_IsUsingEvvezoSolver As Boolean = False
    Protected Overrides Sub Solve_SpecificSolution()
        ' HiGHS is used only when it is preferred and no violation iterations have run. The flag
        ' records which solver ran, since FindDualSolution works only after the built-in simplex.
        If LinearSolverPreference = LinearSolvers.EvvezoSimplex Or ViolationIterationCount > 0 Then
            m_IsUsingEvvezoSolver = True
            Solve_SpecificSolution_Evvezo()
        Else
            m_IsUsingEvvezoSolver = False
            Solve_SpecificSolution_Highs()
        End If
    End Sub


    Private Sub Solve_SpecificSolution_Highs()
        Try
            ' Variable.Index gives the column positions for costs, bounds and matrix entries, and
            ' for reading colvalue back, so it must be set first.
            SetIndices()
            Dim TheModel = New Highs.HighsModel
            TheModel.sense = Highs.HighsObjectiveSense.kMaximize
            ' The offset makes the HiGHS objective value include the objective's constant term.
            TheModel.offset = ObjectiveFunction.Constant
            Dim NumVariables As Integer = PrimalDecisionVariables.Count
            Dim NumConstraints As Integer = Constraints.Count
            ' ctlb is left all zero, so every column has lower bound zero. Variables missing from
            ' the objective get cost zero.
            Dim ctlb(NumVariables - 1), ctub(NumVariables - 1), clb(), cub(), cCost(NumVariables - 1) As Double
            For Each Kvp As KeyValuePair(Of Variable, NeumaierDouble()) In ObjectiveFunction.VariableCoefficients
                cCost(Kvp.Key.Index) = Kvp.Value(0).Value
            Next
            For Each TheVar As Variable In PrimalDecisionVariables
                Dim I As Integer = TheVar.Index
                ctub(I) = TheVar.MaximumValue
            Next
            TheModel.colcost = cCost
            TheModel.collower = ctlb
            TheModel.colupper = ctub
            ReDim clb(NumConstraints - 1), cub(NumConstraints - 1)
            TheModel.a_format = Highs.HighsMatrixFormat.kRowwise
            ' Row-wise start offsets with NumConstraints + 1 entries and astart(0) = 0. For
            ' example, rows with 2 and 3 entries give {0, 2, 5}.
            Dim astart(NumConstraints) As Integer
            Dim aindex As New List(Of Integer), avalue As New List(Of Double)
            Dim ConstraintIndex = -1
            For Each TheConstraint As Constraint In Constraints
                ConstraintIndex += 1
                If TheConstraint.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals Then
                    clb(ConstraintIndex) = Double.NegativeInfinity
                    ' The expression's constant moves to the right-hand side. For example, 2x + 3
                    ' <= 10 becomes an upper bound of 7.
                    cub(ConstraintIndex) = TheConstraint.ValueofConstraint - TheConstraint.ConstraintFunction.Constant
                ElseIf TheConstraint.ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals Then
                    clb(ConstraintIndex) = TheConstraint.ValueofConstraint - TheConstraint.ConstraintFunction.Constant
                    cub(ConstraintIndex) = Double.PositiveInfinity
                Else
                    clb(ConstraintIndex) = TheConstraint.ValueofConstraint - TheConstraint.ConstraintFunction.Constant
                    cub(ConstraintIndex) = clb(ConstraintIndex)
                End If
                For Each Kvp As KeyValuePair(Of Variable, NeumaierDouble()) In TheConstraint.ConstraintFunction.GetVariableCoefficientsInOrder
                    Dim VarIndex = Kvp.Key.Index
                    aindex.Add(VarIndex)
                    avalue.Add(Kvp.Value(0).Value)
                Next
                astart(ConstraintIndex + 1) = astart(ConstraintIndex) + TheConstraint.ConstraintFunction.VariableCoefficients.Count
            Next
            TheModel.rowlower = clb
            TheModel.rowupper = cub
            TheModel.astart = astart
            TheModel.aindex = aindex.ToArray
            TheModel.avalue = avalue.ToArray
            Dim lp_solver As New Highs.HighsLpSolver
            If LinearSolverPreference = LinearSolvers.HighsInteriorPoint Then
                lp_solver.setOptionValue("solver", "ipm")
            Else
                lp_solver.setOptionValue("solver", "simplex")
            End If
            lp_solver.setOptionValue("small_matrix_value", "1.0e-14")
            lp_solver.passLp(TheModel)
            lp_solver.run()
            Dim model_status = lp_solver.GetModelStatus()
            ' Only the optimal status writes variable values. Any status other than optimal,
            ' unbounded or infeasible counts as a numerical problem.
            Select Case model_status
                Case Highs.HighsModelStatus.kOptimal
                    m_SolutionResultType = SolutionResultTypes.SolutionFound
                    Dim solution = lp_solver.getSolution()
                    For Each TheVariable As Variable In PrimalDecisionVariables
                        TheVariable.SetSolutionValue(solution.colvalue(TheVariable.Index))
                    Next
                Case Highs.HighsModelStatus.kUnbounded
                    m_SolutionResultType = SolutionResultTypes.UnboundSolution
                Case Highs.HighsModelStatus.kInfeasible
                    m_SolutionResultType = SolutionResultTypes.NoFeasibleSolution
                Case Else
                    m_SolutionResultType = SolutionResultTypes.EncounteredNumericalProblem
            End Select
        Catch ex As Exception
            ' Exceptions are logged as a warning and not rethrown.
            Utilities.WriteToLog("Exception with HiGHS - " & ex.Message, False, ParentForecastRun, Utilities.LogEntry.EntryTypes.Calculation_Warning)
            m_SolutionResultType = SolutionResultTypes.EncounteredNumericalProblem
        End Try
    End Sub

    Private Sub Solve_SpecificSolution_Evvezo()
        SetupInRestrictedNormalForm()

        If ConstraintsThatCannotBeHonoured.Count > 0 Then
            m_SolutionResultType = SolutionResultTypes.NoFeasibleSolution
            Exit Sub
        End If

        ' Phase one runs only if normal-form setup added artificial variables.
        If AuxiliaryObjectiveFunction.VariableCoefficients.Count > 0 Then
            'There are artificial variables so an initial feasible solution needs to be set up
            CurrentObjectiveFunction = AuxiliaryObjectiveFunction
            SubsequentObjectiveFunction = ObjectiveFunction 'When solving the auxiliary problem, we still need to maintain a list of the original objective function in order to search for linearly dependent constraints which can be deleted
            MaximiseCurrentObjectiveFunction()
            If SolutionResultType = SolutionResultTypes.UnboundSolution Then
                Throw New LinearSolverNumericalException("Unexpected result from Simplex calculations (unbound auxiliary function). Please contact Evvezo - tel +44 20 0000 0000 or email support@vendor.example. ")
            End If
            ' The auxiliary constant is the phase-one objective value. A positive residual of up
            ' to 100 is logged and solving goes on. A larger one throws. A negative one marks
            ' every artificial row with a positive value as unsatisfiable and ends as infeasible.
            If Math.Abs(AuxiliaryObjectiveFunction.Constant) > MAXIMUM_OBJECTIVE_RESIDUAL Then
                'This means that the artificial variables cannot be zero and therefore the constraints which cannot be honoured cannot be honoured in the form as given.
                If AuxiliaryObjectiveFunction.Constant > 0 Then
                    If AuxiliaryObjectiveFunction.Constant > 100 Then
                        Throw New LinearSolverNumericalException("Auxillary objective = " & AuxiliaryObjectiveFunction.Constant.ToString & " instead of zero. This is probably caused by round-off error. Please contact Evvezo - tel +44 20 0000 0000 or email support@vendor.example. ")
                    Else
                        With New Utilities.LogEntry()
                            .AboutRun = ParentForecastRun
                            .EntryType = Utilities.LogEntry.EntryTypes.Calculation_Warning
                            .TextOfEntry = "Auxillary objective = " & AuxiliaryObjectiveFunction.Constant.ToString & " instead of zero. This is probably caused by round-off error. "
                            .WriteAndClear()
                        End With
                    End If
                Else
                    For Each TheConstraint In Constraints
                        If TheConstraint.LeftHandVariable.IsArtificial And TheConstraint.ConstraintFunction.Constant > 0 Then
                            m_ConstraintsThatCannotBeHonoured.Add(TheConstraint)
                        End If
                    Next
                    m_SolutionResultType = SolutionResultTypes.NoFeasibleSolution
                    Exit Sub
                End If

            End If
            ' Iterates over a copy because RemoveConstraint changes Constraints. An artificial
            ' variable still basic at zero is swapped for the first real variable with a usable
            ' coefficient, and a row with none is redundant and removed.
            For Each TheConstraint In Constraints.ToArray
                If TheConstraint.LeftHandVariable.IsArtificial Then
                    ' The artificial variable is basic at level zero here, so its residual
                    ' constant is cleared before the exchange.
                    TheConstraint.ConstraintFunction.Constant_Set(0)
                    Dim VariableToExchange As Variable = Nothing
                    Dim CoeffOfVariableToExchange As NeumaierDouble  'Find a non artificial variable to exchange with this new constraint
                    For Each Kvp In TheConstraint.ConstraintFunction.VariableCoefficients
                        If Kvp.Key.IsArtificial = False And Math.Abs(Kvp.Value(0).Value) > PIVOT_MINIMUM_COEFF_ABSVAL Then
                            VariableToExchange = Kvp.Key
                            CoeffOfVariableToExchange = Kvp.Value(0)
                            Exit For
                        End If
                    Next
                    'Is there an option of making a variable substitution to make a left hand variable non artificial ?
                    If VariableToExchange IsNot Nothing Then
                        Dim OldLeftHandVariable As Variable = TheConstraint.LeftHandVariable
                        ReplaceLhsVariable(VariableToExchange, TheConstraint, CoeffOfVariableToExchange)
                    Else
                        'Remove this constraint. Note that this operation does not also remove any variables which left the constraint
                        RemoveConstraint(TheConstraint)
                    End If
                End If
            Next
            'Delete all artificial variables. Note that this has to be done last since otherwise they are tracked by Constraints and so the Reversing mechanism will try to reanimate them.
            For Each artVar As Variable In ArtificialVariables
                artVar.Delete()
            Next
            ArtificialVariables.Clear()
            AuxiliaryObjectiveFunction.Delete()
        End If
        CurrentObjectiveFunction = ObjectiveFunction
        SubsequentObjectiveFunction = Nothing
        MaximiseCurrentObjectiveFunction()


        ' Each basic variable's value is its row's constant.
        For Each TheConstraint In Constraints
            TheConstraint.LeftHandVariable.SetSolutionValue(TheConstraint.ConstraintFunction.Constant)
        Next
        ' A step-limited run still counts as a solution found.
        If SolutionResultType <> SolutionResultTypes.UnboundSolution Then
            m_SolutionResultType = SolutionResultTypes.SolutionFound
        End If
     
    End Sub

    Private Sub MaximiseCurrentObjectiveFunction()
        ' For example, 50 variable entries allow at most 500 pivots. Reaching the limit only logs
        ' a warning.
        Dim MaximumSteps As Integer = 10 * GetCountOfVariableEntries()
        Dim LoopCount As Integer = 0, ZeroStepCount As Integer = 0
        Dim IsDegenerate As Boolean = False
        Dim DegenerateVariables As New HashSet(Of Variable)
        Dim PivotVar As Variable
        Do
            LoopCount += 1
            PivotVar = Nothing
            Dim ValueOfPivotVar As Double = 0.0#
            'Find pivotable variables  - the max constraint value could be left infinite

            For Each Kvp In CurrentObjectiveFunction.VariableCoefficients
                Dim NewPivotVar As Variable = Kvp.Key
                ' While steps are zero length, variables already pivoted during that run are
                ' skipped so the same degenerate exchanges are not repeated. The set is cleared
                ' after the first step of nonzero length.
                If Not IsDegenerate OrElse Not DegenerateVariables.Contains(NewPivotVar) Then
                    'Does this pivot variable increase the value of the objective function?
                    Dim CoeffOfUnboundVar As Double = Kvp.Value(0).Value
                    ' Only coefficients above the threshold can increase the objective being
                    ' maximised.
                    If CoeffOfUnboundVar > PIVOT_MINIMUM_COEFF_ABSVAL Then
                        'If the function which minimises the number of additional constraints that are violated is being solved then find what the sum of squares would be without considering the objective function
                        'This is to select the pivotable variable which, based on the deicsion criterion, has the biggest effect on the objective function
                        Dim SumCoeffsSquared As Double = CoeffOfUnboundVar * CoeffOfUnboundVar
                        Dim coeffInSubsequentObjFn() As NeumaierDouble
                        If IsSolvingAuxiliaryProblem AndAlso SubsequentObjectiveFunction.VariableCoefficients.TryGetValue(NewPivotVar, coeffInSubsequentObjFn) Then SumCoeffsSquared += coeffInSubsequentObjFn(0).Value * coeffInSubsequentObjFn(0).Value
                        ' Steepest-edge style scoring: the objective coefficient is divided by the
                        ' root of the variable's tracked sum of squares, less the objective terms,
                        ' plus one. For example, coefficient 3 and tracked sum 25 give 3 / sqrt(25
                        ' − 9 + 1) ≈ 0.73.
                        Dim Denominator As Double = Math.Sqrt(NewPivotVar.SumOfSquaresOfTrackedCoefficients - SumCoeffsSquared + 1) 'Unity for the objective function - this adjustment in the first iteration
                        ' A negative argument gives NaN from Sqrt, and NaN fails ">= 1", so this
                        ' also turns NaN into a divisor of one.
                        If Not (Denominator >= 1.0#) Then Denominator = 1.0#
                        Dim val As Double = CoeffOfUnboundVar / Denominator
                        'Since we either (a) never later pivot on this variable or 
                        '(b) only pivot on it after first pivoting on the variables that were causing problems with it being lefthand variable in certain constraints and having reversed
                        If ViolationIterationCount > 0 Then val /= NewPivotVar.TrackedLinearExpressions.Count + ViolationIterationCount - 1
                        'the adjustment for this is by dividing by either the sum of squares or the number of tracked linear expressions it is in
                        If val > ValueOfPivotVar Then
                            PivotVar = NewPivotVar
                            ValueOfPivotVar = val
                        End If

                    End If
                End If
            Next
            If PivotVar IsNot Nothing Then
                'Find the limit on the variable
                Dim ptc As PivotInformation = FindPivotConstraint(PivotVar)
                ' An infinite limit means no row bounds the entering variable, so the problem is
                ' reported unbounded at once.
                If Double.IsPositiveInfinity(ptc.LimitOnVariable) Then
                    m_VariablesThatMayBeUnbound.Add(PivotVar)
                    m_SolutionResultType = SolutionResultTypes.UnboundSolution
                    Exit Sub
                Else
                    ' A zero limit is a degenerate step: the basis changes but the objective does
                    ' not.
                    If ptc.LimitOnVariable = 0.0# Then
                        IsDegenerate = True
                        DegenerateVariables.Add(PivotVar)
                        ZeroStepCount += 1
                    ElseIf IsDegenerate Then
                        IsDegenerate = False
                        'Reset the indicator of revisited variables
                        DegenerateVariables.Clear()
                    End If
                    'Make our move
                    'Is the Unbound Variable being exchanged to its maximum value?
                    If ptc.IsTakingPivotVariableToItsMaximum Then
                        PivotVar.SwitchToMaxMinusMe()
                    Else
                        Dim VarMovingToMax As Variable
                        ' The old left-hand variable is captured before ReplaceLhsVariable
                        ' overwrites LeftHandVariable, so the bound switch after the exchange is
                        ' applied to the variable that left, not to the one that entered.
                        If ptc.IsTakingOldLhsVariableToItsMaximum Then
                            VarMovingToMax = ptc.PivotConstraint.LeftHandVariable
                        Else
                            VarMovingToMax = Nothing
                        End If
                        Dim ModifiedExpressions = ReplaceLhsVariable(PivotVar, ptc.PivotConstraint, ptc.PivotCoeff)
                        If VarMovingToMax IsNot Nothing Then VarMovingToMax.SwitchToMaxMinusMe()
                        For Each TheLinExp As LinearExpression In ModifiedExpressions
                            Dim TheConstraint As Constraint = TheLinExp.ParentConstraint
                            If TheConstraint IsNot Nothing Then
                                'Make a test for whether the lefthand-side of the constraint has deviated outside the range in which it should be
                                Dim LeftHandVariableValue As Double
                                ' After a pivot, each changed row's constant is the value of its
                                ' basic variable and must stay within zero and that variable's
                                ' maximum. Small overshoots are snapped to the bound and larger
                                ' ones throw.
                                LeftHandVariableValue = TheConstraint.ConstraintFunction.Constant
                                If LeftHandVariableValue < 0.0# Then
                                    If LeftHandVariableValue > -0.001 Then
                                        TheConstraint.ConstraintFunction.Constant_Set(0.0#) 'Round it to zero
                                    Else
                                        Throw New LinearSolverNumericalException("Constraint LHS variable set to value of " & TheConstraint.ConstraintFunction.Constant.ToString("G10"))
                                    End If
                                ElseIf LeftHandVariableValue > TheConstraint.LeftHandVariable.MaximumValue Then
                                    If LeftHandVariableValue < TheConstraint.LeftHandVariable.MaximumValue + MAXIMUM_VARIABLE_RESIDUAL Then
                                        TheConstraint.ConstraintFunction.Constant_Set(TheConstraint.LeftHandVariable.MaximumValue) 'Round it down
                                    Else
                                        Throw New LinearSolverNumericalException("Constraint LHS variable set to value of " & LeftHandVariableValue.ToString("G10") & " ,greater than its maximum value of " & TheConstraint.LeftHandVariable.MaximumValue.ToString("G10"))
                                    End If

                                End If
                            End If
                        Next
                    End If
                End If
            End If
        Loop Until PivotVar Is Nothing Or LoopCount >= MaximumSteps
        'even the unbound columns cannot be pivoted on i.e. an all-zero column or one with only negative signs.
        If LoopCount >= MaximumSteps Then
            With New Utilities.LogEntry
                .AboutRun = ParentForecastRun
                .EntryType = Utilities.LogEntry.EntryTypes.Calculation_Warning
                .TextOfEntry = "Simplex calculations terminated on reaching maximum number of steps (" & MaximumSteps.ToString & ")."
                .WriteAndClear()
            End With
        End If
    End Sub

    Private Function FindPivotConstraint(ByVal pivotVariable As Variable) As PivotInformation
        'We are seeking out the constraint (rowno) with the lowest value of c(rowno) / a(rowno, unboundcolumn)
        'Here, c is the value of the lefthand variable of the constraint, and a is the coefficient of the unbound variable in its linear expression.
        Dim Result As New PivotInformation
        ' The entering variable's own upper bound is the starting limit. If no row gives a smaller
        ' one, the variable is switched to its maximum instead of entering the basis.
        Dim MinimumValue As Double = pivotVariable.MaximumValue
        If MinimumValue < Double.PositiveInfinity Then
            Result.IsTakingPivotVariableToItsMaximum = True
        End If
        Dim ZeroedExpressionsWithZeroConstant As New List(Of LinearExpression)
        For Each TheExpression As LinearExpression In pivotVariable.TrackedLinearExpressions
            If TheExpression.ParentConstraint IsNot Nothing Then
                Dim coefficient() As NeumaierDouble = TheExpression.VariableCoefficients(pivotVariable)
                Dim val As Double = coefficient(0).Value
                Dim LeftHandVariable As Variable = TheExpression.ParentConstraint.LeftHandVariable
                Dim MaxLimitFromConstraint As Double
                ' A row limits the entering variable only if its basic variable falls toward zero
                ' (negative coefficient) or rises toward a finite upper bound.
                If val < 0.0# Or LeftHandVariable.MaximumValue < Double.PositiveInfinity Then
                    Dim LimitVariableIsSwitched As Boolean = False
                    ' A near-zero coefficient in a row whose constant is zero imposes no limit.
                    ' The entry is deleted after the loop, not while the tracked expressions are
                    ' still being enumerated.
                    If TheExpression.Constant = 0.0# And Math.Abs(val) < PIVOT_MINIMUM_COEFF_ABSVAL Then
                        'If there only very small negative coefficients and zero constants then delete the coefficient
                        MaxLimitFromConstraint = Double.PositiveInfinity
                        ZeroedExpressionsWithZeroConstant.Add(TheExpression)
                    Else
                        Dim MinLimitFromConstraint As Double
                        If val < 0.0# Then
                            MinLimitFromConstraint = 0.0#
                        Else
                            MinLimitFromConstraint = LeftHandVariable.MaximumValue
                            LimitVariableIsSwitched = True
                        End If
                        ' Ratio test. For example, constant 6 and coefficient −2 give (0 − 6) / −2
                        ' = 3. Constant 4, coefficient 2 and maximum 10 give (10 − 4) / 2 = 3, and
                        ' the old basic variable then sits at its maximum.
                        MaxLimitFromConstraint = (MinLimitFromConstraint - TheExpression.Constant) / val
                        ' Slightly negative limits down to −0.001 are taken as a zero-length step.
                        ' Anything lower throws.
                        If MaxLimitFromConstraint < 0.0# Then
                            If MaxLimitFromConstraint < -0.001 Then
                                Throw New LinearSolverNumericalException("Calculation of negative value (" & MaxLimitFromConstraint.ToString("G4") & ") for pivot variable with constraint '" & TheExpression.ParentConstraint.Name & "' ")
                            Else
                                MaxLimitFromConstraint = 0.0#
                            End If
                        End If
                    End If
                    ' Strict comparison, so on a tie the first row found is kept.
                    If MaxLimitFromConstraint < MinimumValue Then
                        MinimumValue = MaxLimitFromConstraint
                        Result.IsTakingPivotVariableToItsMaximum = False
                        Result.IsTakingOldLhsVariableToItsMaximum = LimitVariableIsSwitched
                        Result.PivotConstraint = TheExpression.ParentConstraint
                        Result.PivotCoeff = coefficient(0)
                    End If
                End If
            End If
        Next
        Result.LimitOnVariable = MinimumValue
        For Each LinExp As LinearExpression In ZeroedExpressionsWithZeroConstant
            LinExp.DeleteEntry(pivotVariable)
        Next
        Return (Result)
    End Function
    Friend Function FindLimitForShadowPrice(ByVal SlackVariable As Variable) As PivotInformation
        Dim ResultPivotInfo As New PivotInformation With {.IsTakingPivotVariableToItsMaximum = False}
        'We are seeking out the constraint (rowno) with the lowest value of c(rowno) / a(rowno, unboundcolumn)
        'Here, c is the value of the lefthand variable of the constraint, and a is the coefficient of the unbound variable in its linear expression.
        Dim MinimumValue As Double = Double.MinValue
        For Each TheExpression As LinearExpression In SlackVariable.TrackedLinearExpressions
            If TheExpression.ParentConstraint IsNot Nothing Then
                Dim val As NeumaierDouble
                val = TheExpression.VariableCoefficients(SlackVariable)(0)

                Dim ConstraintCoefficient As Double = val.Value
                Dim RHS As Variable = TheExpression.ParentConstraint.LeftHandVariable
                Dim MaxLimitFromConstraint As Double
                If ConstraintCoefficient > 0.0# Or RHS.MaximumValue < Double.PositiveInfinity Then
                    Dim LimitVariableIsSwitched As Boolean = False
                    If Math.Abs(ConstraintCoefficient) < PIVOT_MINIMUM_COEFF_ABSVAL And TheExpression.Constant = 0.0# Then
                        MaxLimitFromConstraint = Double.MinValue

                    Else
                        Dim MinLimitFromConstraint As Double
                        If ConstraintCoefficient > 0.0# Then
                            MinLimitFromConstraint = 0.0#
                        Else
                            MinLimitFromConstraint = RHS.MaximumValue
                            LimitVariableIsSwitched = True
                        End If
                        ' For example, constant 6 and coefficient 2 give (0 − 6) / 2 = −3.
                        MaxLimitFromConstraint = (MinLimitFromConstraint - TheExpression.Constant) / ConstraintCoefficient
                    End If
                    If MaxLimitFromConstraint > MinimumValue Then
                        MinimumValue = MaxLimitFromConstraint
                        ResultPivotInfo.IsTakingOldLhsVariableToItsMaximum = LimitVariableIsSwitched
                        ResultPivotInfo.PivotConstraint = TheExpression.ParentConstraint
                        ResultPivotInfo.PivotCoeff = val
                    End If
                End If
            End If
        Next

        ResultPivotInfo.LimitOnVariable = MinimumValue
        Return (ResultPivotInfo)
    End Function
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Friend Function ReplaceLhsVariable(ByVal WithRhsVariable As Variable, ByVal InConstraint As Constraint, ByVal PivotCoefficient As NeumaierDouble) As LinearExpression()
        'Since we are replacing a previous lefthand variable which was included in this linear expression, we must divide by a minus. 
        'Note that constraints are part of the linear expression
        WithRhsVariable.IsOmittingUpdateOfSumOfSquares = True
        ' Solving the pivot row L = c + a·x + rest for x gives x = m·c + m·rest − m·L with m =
        ' −1/a. For example, L = 4 − 2x + y gives m = 0.5 and x = 2 + 0.5y − 0.5L.
        Dim Multiplier As NeumaierDouble = -1 / PivotCoefficient
        InConstraint.ConstraintFunction.DeleteEntry(WithRhsVariable) 'Replacevariable adds in the existing coefficient so quicker to make sure that there is no previous coefficient for this variable
        InConstraint.ConstraintFunction.Constant_NeumaierDouble = InConstraint.ConstraintFunction.Constant_NeumaierDouble * Multiplier
        ' A negative constant after scaling by a negative pivot is clamped to zero if it is within
        ' 0.001 of zero, otherwise the exchange throws.
        If InConstraint.LeftHandVariable IsNot Nothing And InConstraint.ConstraintFunction.Constant < 0.0# And PivotCoefficient.Value < 0.0# Then
            If InConstraint.ConstraintFunction.Constant < -0.001 Then Throw New LinearSolverNumericalException("Attempt to give negative value (" & InConstraint.ConstraintFunction.Constant.ToString("G4") & ") to Constraint '" & InConstraint.Name & "' while replacing left-hand variable '" & InConstraint.LeftHandVariable.Name & " with ' " & WithRhsVariable.Name & "'")
            InConstraint.ConstraintFunction.Constant_Set(0.0#)
        End If
        'As well as updating the coefficients of the new lefthand variable and getting rid of the constraint function, we need to multiply all the coefficients by -PivotCoeffOfRhsVariable (which is negative)
        InConstraint.ConstraintFunction.ApplyMultiplierToCoefficients(Multiplier)
        'If the constraint already has a left hand variable, add it to the linear expression with a minus sign.
        If InConstraint.LeftHandVariable IsNot Nothing Then
            InConstraint.ConstraintFunction.AddNewVariable(-Multiplier, InConstraint.LeftHandVariable)
        End If
        ' This is set only after the old left-hand variable has been added back into the row with
        ' coefficient −m.
        InConstraint.LeftHandVariable = WithRhsVariable
        Dim TrackedLinearExpressionCount = WithRhsVariable.TrackedLinearExpressions.Count
        ' The array is a snapshot taken before substitution, and the same array is returned so the
        ' caller can check every row that changed.
        Dim TrackedLinearExpressions() As LinearExpression = WithRhsVariable.TrackedLinearExpressions.ToArray
        If TrackedLinearExpressionCount > THRESHOLD_FOR_PARALLEL Then
            Threading.Tasks.Parallel.ForEach(TrackedLinearExpressions, Sub(linExp)
                                                                           linExp.ReplaceVariableWithExpression(WithRhsVariable, InConstraint.ConstraintFunction)
                                                                       End Sub)
        Else
            For Each LinExp In TrackedLinearExpressions
                LinExp.ReplaceVariableWithExpression(WithRhsVariable, InConstraint.ConstraintFunction)
            Next
        End If
        'Depreciate this so that the sum of squares is given from the formulation before, i.e. that includes the variables currently being taken away from its constraint and moved to the objective function.
        WithRhsVariable.CalculateSumOfSquares()
        WithRhsVariable.IsOmittingUpdateOfSumOfSquares = False
        Return (TrackedLinearExpressions)
    End Function
    Private Sub SetupInRestrictedNormalForm()
        For Each TheConstraint In Constraints.ToArray
            TheConstraint.ConvertFromRestrictedToRestictedNormalForm()
            If TheConstraint.ArtificialVariable IsNot Nothing Then
                ' The auxiliary objective sums the artificial rows, each weighted by its objective
                ' coefficient.
                AuxiliaryObjectiveFunction.AddLinearExpression(TheConstraint.ArtificialVariableObjectiveCoefficient, TheConstraint.ConstraintFunction)
                ArtificialVariables.Add(TheConstraint.ArtificialVariable)
            End If
        Next
        RemoveConstraintsKnownToBeZero()
    End Sub
    ''' <summary>
    ''' Cleared once its variables are deleted after phase one.
    ''' </summary>
    Friend ArtificialVariables As New HashSet(Of Variable)

End Class
