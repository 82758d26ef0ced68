Imports FUTURE

''' <summary>
''' The flow and pressure calculation of a forecast solves linear programmes through
''' SimplexMethodLinearOptimizationProblem, with its own simplex or with HiGHS.
''' </summary>
Public Class LinearOptimisationTests

    ' The example of TemporaryTestCode.ExampleOfSimplex: maximise 2x + 4y with a mix of <=, >= and =
    ' rows. Its optimum is y = 50/11, x = 5y - 15, objective 14y - 30.
    Private Shared Function ExampleProblem(Solver As LinearSolvers, x As Variable, y As Variable, Optional ExtraRow As Constraint = Nothing) As SimplexMethodLinearOptimizationProblem
        Dim Problem As New SimplexMethodLinearOptimizationProblem With {.LinearSolverPreference = Solver}
        Problem.ObjectiveFunction.AddNewVariable(2, x)
        Problem.ObjectiveFunction.AddNewVariable(4, y)
        Problem.AddConstraint(Row(Constraint.ConstraintTypes.LessThanOrEquals, 20, 2, x, 1, y))
        Problem.AddConstraint(Row(Constraint.ConstraintTypes.MoreThanOrEquals, -10, 4, x, -5, y))
        Problem.AddConstraint(Row(Constraint.ConstraintTypes.MoreThanOrEquals, -2, -1, x, 2, y))
        Problem.AddConstraint(Row(Constraint.ConstraintTypes.Equality, 15, -1, x, 5, y))
        If ExtraRow IsNot Nothing Then Problem.AddConstraint(ExtraRow)
        Return Problem
    End Function

    Private Shared Function Row(Type As Constraint.ConstraintTypes, Value As Double, a As Double, x As Variable, b As Double, y As Variable) As Constraint
        Dim C As New Constraint(Nothing) With {.ConstraintType = Type, .ValueofConstraint = Value}
        C.ConstraintFunction.AddNewVariable(a, x)
        C.ConstraintFunction.AddNewVariable(b, y)
        Return C
    End Function

    <Theory>
    <InlineData(LinearSolvers.EvvezoSimplex)>
    Public Sub TheSimplexFindsTheOptimum(Solver As LinearSolvers)
        Dim x As New Variable("x"), y As New Variable("y")
        Dim Problem = ExampleProblem(Solver, x, y)
        Problem.Solve()

        Assert.Equal(LinearOptimizationProblem.SolutionResultTypes.SolutionFound, Problem.SolutionResultType)
        Assert.Equal(50.0 / 11.0, y.CurrentValueInOriginalForm, 6)
        Assert.Equal(5 * 50.0 / 11.0 - 15, x.CurrentValueInOriginalForm, 6)
    End Sub

    <Theory>
    <InlineData(LinearSolvers.EvvezoSimplex)>
    Public Sub ContradictoryRowsAreReportedInfeasible(Solver As LinearSolvers)
        Dim x As New Variable("x"), y As New Variable("y")
        ' x + y <= 1 cannot hold beside -x + 5y = 15 with x, y >= 0.
        Dim Problem = ExampleProblem(Solver, x, y, Row(Constraint.ConstraintTypes.LessThanOrEquals, 1, 1, x, 1, y))
        Problem.Solve()

        Assert.Equal(LinearOptimizationProblem.SolutionResultTypes.NoFeasibleSolution, Problem.SolutionResultType)
    End Sub

End Class
