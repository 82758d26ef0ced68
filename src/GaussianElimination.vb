''' <summary>
''' Stores each equality as expression - value = 0, grouped by variable count, and solves by
''' eliminating one variable per equation.
''' </summary>
Friend Class GaussianElimination

    Private NormalisedLongerExpressions As New List(Of LinearExpression)
    Private NormalisedSingleVariableExpressions As New List(Of LinearExpression)
    Private NormalisedTwoVariableExpressions As New List(Of LinearExpression)
    Private m_SolvedVariables As New HashSet(Of Variable)

    Public Sub New()
    End Sub

    Friend Sub AddEquality(ByVal LinExp As LinearExpression, ByVal ValueOfExp As Double)
        Dim NormalisedExp As New LinearExpression("Equality " & LinExp.Name & " = " & ValueOfExp.ToString("G4"), True)
        ' The value is stored negated, so x + y = 5 becomes x + y - 5 = 0.
        NormalisedExp.Constant_Set(-ValueOfExp)
        NormalisedExp.AddNewLinearExpression(1, LinExp)
        Select Case NormalisedExp.VariableCoefficients.Count
            Case 0
                ' An equality without variables is only checked against 1e-6 and then dropped. It
                ' is not kept for solving.
                If Not Utilities.IsWithinTolerance(NormalisedExp.Constant, 0, 0.000001) Then
                    Throw New FUTUREException("No variables in " & NormalisedExp.Name & " . Please contact support - tel +00 00 0000 0000 or email support@vendor.example. ")
                End If
            Case 1
                NormalisedSingleVariableExpressions.Add(NormalisedExp)
                Exit Sub
            Case 2
                NormalisedTwoVariableExpressions.Add(NormalisedExp)
                Exit Sub
            Case Else
                NormalisedLongerExpressions.Add(NormalisedExp)
        End Select
    End Sub

    Friend Sub AddEquality(ByVal SingleVariable As Variable, ByVal ValueOfVar As Double)
        Dim NormalisedExp As New LinearExpression("Equality " & SingleVariable.Name & " = " & ValueOfVar.ToString("G4"), True)
        NormalisedExp.Constant_Set(-ValueOfVar)
        NormalisedExp.AddNewVariable(1, SingleVariable)
        NormalisedSingleVariableExpressions.Add(NormalisedExp)
    End Sub

    Friend ReadOnly Property SolvedVariables As HashSet(Of Variable)
        Get
            Return m_SolvedVariables
        End Get
    End Property

    Private Sub EliminateFirstVariable(ByVal FromExpression As LinearExpression)

        Dim VC As Variable, CoefficientMultiplier As NeumaierDouble
        If FromExpression.VariableCoefficients.Count = 0 Then
            ' Substitution can leave an equation with no variables. Its constant must then be
            ' within 1e-6 of zero, otherwise the equations contradict.
            If Not (Utilities.IsWithinTolerance(0, FromExpression.Constant, 0.000001)) Then
                Throw New FUTUREException("Contradiction in equations submitted to Gaussian elimination. Please contact support - tel +00 00 0000 0000 or email support@vendor.example. ")

            End If
        Else
            With FromExpression.VariableCoefficients.First
                VC = .Key
                ' Scaling by -1/a turns a·VC + rest + k = 0 into VC = -(rest + k)/a. For example,
                ' 2x + 4y - 6 leaves -2y + 3, so x = 3 - 2y.
                CoefficientMultiplier = -1 / .Value(0)
            End With
            ' VC is removed before scaling, so FromExpression becomes VC's definition without VC
            ' in it.
            FromExpression.DeleteEntry(VC)
            FromExpression.Constant_NeumaierDouble *= CoefficientMultiplier
            FromExpression.ApplyMultiplierToCoefficients(CoefficientMultiplier)

            'Replace every occurrence of VC, except in FromExpression
            For Each LinExpWithVC As LinearExpression In VC.TrackedLinearExpressions.ToArray
                LinExpWithVC.ReplaceVariableWithExpression(VC, FromExpression)

            Next

            If FromExpression.VariableCoefficients.Count = 0 Then
                'It is fully solved. Enter its value into VC
                'and keep track of variables to be set after the exploration.
                VC.SetValue(FromExpression.Constant)
                Me.SolvedVariables.Add(VC)
            Else
                'The variable that has just been eliminated has been replaced with
                'FromExpression in all other equalities. If the value of FromExpression can 
                'now be found then we will be able to know the value of VC at the end of the exploration. 
                Dim VEE As New VariableEqualsExpression
                VEE.EliminatedVariable = VC
                VEE.EqualityExpression = FromExpression
                ' This value is deferred until Solve has eliminated the remaining variables.
                ListOfVariableEqualsExpression.Add(VEE)
            End If
        End If

    End Sub

    Friend ReadOnly Property NumberOfEqualities As Integer
        Get
            Return NormalisedSingleVariableExpressions.Count + NormalisedTwoVariableExpressions.Count + NormalisedLongerExpressions.Count
        End Get
    End Property

    Private ListOfVariableEqualsExpression As New List(Of VariableEqualsExpression)

    Friend Sub Solve()

        ' Single-variable equations go first, so their values are substituted into the longer
        ' equations before those are eliminated.
        For Each CurrentListOfExpressions In New List(Of LinearExpression)() {NormalisedSingleVariableExpressions, NormalisedTwoVariableExpressions, NormalisedLongerExpressions}
            'Note, as the first variable is eliminated the length of the expression becomes reduced by one.
            For iLinExp As Integer = CurrentListOfExpressions.Count - 1 To 0 Step -1
                Dim LinExp As LinearExpression = CurrentListOfExpressions(iLinExp)
                'Note, the first variable will be eliminated from the expression given as argument
                EliminateFirstVariable(LinExp)
                CurrentListOfExpressions.RemoveAt(iLinExp)
            Next
        Next

        ' Deferred definitions are processed last-eliminated first, the reverse of elimination
        ' order.
        For i As Integer = ListOfVariableEqualsExpression.Count - 1 To 0 Step -1
            Dim VEE As VariableEqualsExpression = ListOfVariableEqualsExpression(i)
            Dim EliminatedVariable As Variable = VEE.EliminatedVariable
            EliminatedVariable.SetValue(VEE.EqualityExpression.Value)

            Me.SolvedVariables.Add(EliminatedVariable)
            ' The expression is deleted only after its value has been read.
            VEE.EqualityExpression.Delete()
        Next
    End Sub

    Friend Class VariableEqualsExpression
        Friend EliminatedVariable As Variable
        Friend EqualityExpression As LinearExpression
    End Class

End Class
