''' <summary>
''' A decision variable of a linear optimisation problem, with a lower bound of zero and an upper
''' bound of MaximumValue. It keeps the set of expressions that hold it (TrackedLinearExpressions),
''' so the simplex method can substitute it everywhere when it enters the basis. When switched, the
''' expressions hold MaximumValue minus the variable instead of the variable itself.
''' </summary>
Public Class Variable

    Public Name As String
    Public Tag As Object
    Friend Index As Integer
    Friend IsArtificial As Boolean
    Friend IsSlackForConstraint As Constraint
    Friend IsLeftHandSideForConstraint As Constraint
    Friend IsOmittingUpdateOfSumOfSquares As Boolean
    Private m_MaximumValue As Double = Double.PositiveInfinity
    Private m_Value As Double
    Private m_IsSwitched As Boolean
    Private m_SumOfSquares As Double
    Private m_DualConstraint As Constraint
    Private m_DualVariableForUpperBound As Variable
    Private ReadOnly m_TrackedLinearExpressions As New HashSet(Of LinearExpression)

    Public Sub New(ByVal Name As String)
        Me.Name = Name
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function

    Friend ReadOnly Property TrackedLinearExpressions As HashSet(Of LinearExpression)
        Get
            Return m_TrackedLinearExpressions
        End Get
    End Property

    Public ReadOnly Property MaximumValue As Double
        Get
            Return m_MaximumValue
        End Get
    End Property
    ''' <summary>
    ''' Lowers the upper bound to MaxValue; a bound already below it is kept.
    ''' </summary>
    Public Sub ApplyConstraintOnMaximumValue(ByVal MaxValue As Double)
        If MaxValue < m_MaximumValue Then m_MaximumValue = MaxValue
    End Sub

    Public ReadOnly Property IsSwitched As Boolean
        Get
            Return m_IsSwitched
        End Get
    End Property

    ''' <summary>
    ''' Value in the form the expressions currently hold (switched or not) when InOriginalForm is
    ''' False, otherwise the value of the variable as first defined.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal InOriginalForm As Boolean) As Double
        Get
            If InOriginalForm Then Return CurrentValueInOriginalForm Else Return m_Value
        End Get
    End Property
    Public ReadOnly Property Value As Double
        Get
            Return m_Value
        End Get
    End Property
    Public ReadOnly Property CurrentValueInOriginalForm As Double
        Get
            If m_IsSwitched Then Return m_MaximumValue - m_Value Else Return m_Value
        End Get
    End Property
    Public Sub SetValue(ByVal NewValue As Double)
        m_Value = NewValue
    End Sub
    Friend Sub SetSolutionValue(ByVal NewValue As Double)
        m_Value = NewValue
    End Sub

    ''' <summary>
    ''' Replaces the variable x by MaximumValue - x in every expression that holds it: each
    ''' constant gains coefficient * MaximumValue and each coefficient changes sign.
    ''' </summary>
    Friend Sub SwitchToMaxMinusMe()
        For Each LinExp As LinearExpression In m_TrackedLinearExpressions.ToArray
            LinExp.SwitchVariable(Me, m_MaximumValue)
        Next
        m_IsSwitched = Not m_IsSwitched
    End Sub
    ''' <summary>
    ''' Puts the variable back into its original form, keeping its value.
    ''' </summary>
    Friend Sub UnswitchKeepingValue()
        If m_IsSwitched Then
            m_Value = m_MaximumValue - m_Value
            m_IsSwitched = False
        End If
    End Sub

    Friend ReadOnly Property SumOfSquaresOfTrackedCoefficients As Double
        Get
            Return m_SumOfSquares
        End Get
    End Property
    Friend Sub CalculateSumOfSquares()
        Dim Sum As Double = 0
        SyncLock m_TrackedLinearExpressions
            For Each LinExp As LinearExpression In m_TrackedLinearExpressions
                Dim Coeff() As NeumaierDouble = Nothing
                If LinExp.ParentConstraint IsNot Nothing AndAlso LinExp.VariableCoefficients.TryGetValue(Me, Coeff) Then Sum += Coeff(0).Value * Coeff(0).Value
            Next
            m_SumOfSquares = Sum
        End SyncLock
    End Sub
    Friend Sub UpdateSumOfSquares(ByVal LinExp As LinearExpression, ByVal OldCoeff As Double, ByVal NewCoeff As Double)
        If IsOmittingUpdateOfSumOfSquares OrElse LinExp.ParentConstraint Is Nothing Then Exit Sub
        SyncLock m_TrackedLinearExpressions
            m_SumOfSquares += NewCoeff * NewCoeff - OldCoeff * OldCoeff
        End SyncLock
    End Sub
    Friend Sub Track(ByVal LinExp As LinearExpression)
        SyncLock m_TrackedLinearExpressions
            m_TrackedLinearExpressions.Add(LinExp)
        End SyncLock
    End Sub
    Friend Sub Untrack(ByVal LinExp As LinearExpression)
        SyncLock m_TrackedLinearExpressions
            m_TrackedLinearExpressions.Remove(LinExp)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Dual of the upper bound; its value is found with the other duals after a solution.
    ''' </summary>
    Friend ReadOnly Property DualVariableForUpperBound As Variable
        Get
            If m_DualVariableForUpperBound Is Nothing Then m_DualVariableForUpperBound = New Variable("Dual of upper bound of " & Name)
            Return m_DualVariableForUpperBound
        End Get
    End Property
    ''' <summary>
    ''' The dual constraint of this variable: the sum over the original constraints of their
    ''' coefficient of this variable times their dual variable equals its objective coefficient.
    ''' Set by the problem when it is solved.
    ''' </summary>
    Friend Property DualConstraint As Constraint
        Get
            Return m_DualConstraint
        End Get
        Set(value As Constraint)
            m_DualConstraint = value
        End Set
    End Property

    ''' <summary>
    ''' Removes the variable from every expression that holds it.
    ''' </summary>
    Friend Sub Delete()
        For Each LinExp As LinearExpression In m_TrackedLinearExpressions.ToArray
            LinExp.DeleteEntry(Me)
        Next
        m_TrackedLinearExpressions.Clear()
    End Sub

End Class
