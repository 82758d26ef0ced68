' Exercises a delegate and the simplex linear-optimisation classes, showing each result in an
' application-modal message box. The delegate test applies addition and subtraction to fixed
' operands, showing 8 and then 6. The simplex routines build an objective, add constraints, call
' Solve, and report the objective's Constant along with the elapsed wall-clock time, which is
' measured from before the problem is built.
Option Strict On
Option Explicit On

Module TemporaryTestCode
    Delegate Function MathOperator(ByVal x As Double, ByVal y As Double) As Double

    Function AddNumbers(ByVal x As Double, ByVal y As Double) As Double
        Return x + y
    End Function

    Function SubtractNumbers(ByVal x As Double, ByVal y As Double) As Double
        Return x - y
    End Function

    Sub DelegateTest(ByVal x As Double, ByVal op As MathOperator, ByVal y As Double)
        ' The operator is invoked through the delegate and its result is shown as text.
        EvvezoTaskDialog.EvvezoMsgBox(CStr(op(x, y)), MsgBoxStyle.ApplicationModal, "Evvezo FUTURES")
    End Sub

    Sub Test()
        DelegateTest(5, AddressOf AddNumbers, 3)
        DelegateTest(9, AddressOf SubtractNumbers, 3)
    End Sub

    Friend Sub TestSpeedOfSimplex()
        Dim t1 As Date = Now
        Dim Nmax As Integer = 100000
        Dim NmaxDouble As Double = CDbl(Nmax)
        Dim TestSimplexMethod As New SimplexMethodLinearOptimizationProblem
        ' One shared constraint collects a unit coefficient for every variable in the loop. It is
        ' added to the problem only after the loop, once its bound of 0.5·Nmax is set; with Nmax
        ' 100000 that caps the sum at 50000.
        Dim PositiveValueConstraint As New Constraint(Nothing)
        Dim PVC As LinearExpression = PositiveValueConstraint.ConstraintFunction

        Dim ui As Variable
        ' The loop runs 0 to Nmax inclusive, so 100001 variables and as many per-variable bound
        ' constraints are created, and x_0 gets objective coefficient 0.
        For i As Integer = 0 To Nmax Step 1
            ui = New Variable(i.ToString)
            'Sets objective function to maximize sum(i/N * x_i). if all x_i get 1, Obj value =1/N * sum(i) = 1/N * (N)*(N+1)/2 = (N+1)/2
            TestSimplexMethod.ObjectiveFunction.AddNewVariable(CDbl(i) / NmaxDouble, ui)
            ' This makes the positive value constraint.
            PVC.AddNewVariable(1, ui)
            'Makes each constraint x_i <1
            Dim XLessThanOne As New Constraint(Nothing)
            XLessThanOne.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
            XLessThanOne.ConstraintFunction.AddNewVariable(1, ui)
            XLessThanOne.ValueofConstraint = 1
            TestSimplexMethod.AddConstraint(XLessThanOne)
        Next

        PositiveValueConstraint.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
        'Sets that sum(x_i) <= 0.5 N
        PositiveValueConstraint.ValueofConstraint = 0.5 * NmaxDouble
        TestSimplexMethod.AddConstraint(PositiveValueConstraint)

        TestSimplexMethod.Solve()
        ' The elapsed time covers building all constraints as well as Solve.
        Dim t2 As TimeSpan = Now - t1
        EvvezoTaskDialog.EvvezoMsgBox("N= " & Nmax.ToString & " ; " & "Obj value = " & TestSimplexMethod.ObjectiveFunction.Constant.ToString & " ; " & "Time taken (s) = " & t2.TotalSeconds.ToString, MsgBoxStyle.ApplicationModal, "Evvezo FUTURES")
    End Sub

    Friend Sub ExampleOfSimplex()
        Dim t1 As Date = Now
        Dim TestSimplexMethod As New SimplexMethodLinearOptimizationProblem
        Dim x As New Variable("x")
        Dim y As New Variable("y")
        TestSimplexMethod.ObjectiveFunction.AddNewVariable(2, x)
        TestSimplexMethod.ObjectiveFunction.AddNewVariable(4, y)

        ' The problem is objective 2x+4y subject to 2x+y ≤ 20, 4x−5y ≥ −10, −x+2y ≥ −2 and −x+5y =
        ' 15.
        Dim C1 As New Constraint(Nothing)
        C1.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
        C1.ValueofConstraint = 20
        C1.ConstraintFunction.AddNewVariable(2, x)
        C1.ConstraintFunction.AddNewVariable(1, y)

        Dim C2 As New Constraint(Nothing)
        C2.ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
        C2.ValueofConstraint = -10
        C2.ConstraintFunction.AddNewVariable(4, x)
        C2.ConstraintFunction.AddNewVariable(-5, y)

        Dim C3 As New Constraint(Nothing)
        C3.ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
        C3.ValueofConstraint = -2
        C3.ConstraintFunction.AddNewVariable(-1, x)
        C3.ConstraintFunction.AddNewVariable(2, y)

        Dim C4 As New Constraint(Nothing)
        C4.ConstraintType = Constraint.ConstraintTypes.Equality
        C4.ValueofConstraint = 15
        C4.ConstraintFunction.AddNewVariable(-1, x)
        C4.ConstraintFunction.AddNewVariable(5, y)

        TestSimplexMethod.AddConstraint(C1)
        TestSimplexMethod.AddConstraint(C2)
        TestSimplexMethod.AddConstraint(C3)
        TestSimplexMethod.AddConstraint(C4)
        ' After Solve, the reported objective value is read from ObjectiveFunction.Constant.
        TestSimplexMethod.Solve()
        Dim t2 As TimeSpan = Now - t1
        EvvezoTaskDialog.EvvezoMsgBox("Obj value = " & TestSimplexMethod.ObjectiveFunction.Constant.ToString & " ; " & "Time taken (s) = " & t2.TotalSeconds.ToString, MsgBoxStyle.ApplicationModal, "Evvezo FUTURES")
    End Sub
End Module
