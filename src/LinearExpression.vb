''' <summary>
''' Constant plus a sum of coefficient times variable. Each coefficient is held in a one-element
''' array so that it can be changed in place, and each variable keeps track of the expressions that
''' hold it. When the expression is the function of a constraint, ParentConstraint points to it.
''' </summary>
Public Class LinearExpression

    Public Name As String
    Friend ParentConstraint As Constraint
    ''' <summary>
    ''' True for working expressions of a solver, which are not put back by
    ''' RestoreFromOriginalForm.
    ''' </summary>
    Friend ReadOnly IsTemporary As Boolean
    Private m_Constant As NeumaierDouble
    Private ReadOnly m_VariableCoefficients As New Dictionary(Of Variable, NeumaierDouble())

    Public Sub New(ByVal Name As String, Optional ByVal IsTemporary As Boolean = False)
        Me.Name = Name
        Me.IsTemporary = IsTemporary
    End Sub
    Public Sub New(ByVal Name As String, ByVal Coefficient As Double, ByVal Expression As LinearExpression)
        Me.New(Name)
        AddLinearExpression(Coefficient, Expression)
    End Sub

    Public Sub New(ByVal Name As String, ByVal Coefficient As Double, ByVal TheVariable As Variable)
        Me.New(Name)
        AddVariable(Coefficient, TheVariable)
    End Sub

    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder
        For Each Kvp In m_VariableCoefficients
            sb.Append(If(Kvp.Value(0).Value < 0, " - ", If(sb.Length > 0, " + ", ""))).Append(Math.Abs(Kvp.Value(0).Value).ToString("G6")).Append("*[").Append(Kvp.Key.Name).Append("]")
        Next
        If Constant <> 0 Or sb.Length = 0 Then sb.Append(If(Constant < 0, " - ", If(sb.Length > 0, " + ", ""))).Append(Math.Abs(Constant).ToString("G6"))
        Return sb.ToString
    End Function

    Friend ReadOnly Property VariableCoefficients As Dictionary(Of Variable, NeumaierDouble())
        Get
            Return m_VariableCoefficients
        End Get
    End Property
    Friend Function GetVariableCoefficientsInOrder() As List(Of KeyValuePair(Of Variable, NeumaierDouble()))
        Return m_VariableCoefficients.OrderBy(Function(Kvp) Kvp.Key.Index).ToList
    End Function

    Public ReadOnly Property Constant As Double
        Get
            Return m_Constant.Value
        End Get
    End Property
    Public Sub Constant_Set(ByVal Value As Double)
        m_Constant = NeumaierDouble.FromDouble(Value)
    End Sub
    Public Sub AddToConstant(ByVal Value As Double)
        m_Constant += Value
    End Sub
    ''' <summary>
    ''' True when the expression has no terms and a zero constant.
    ''' </summary>
    Public ReadOnly Property IsZero As Boolean
        Get
            Return m_VariableCoefficients.Count = 0 AndAlso m_Constant.Value = 0.0#
        End Get
    End Property
    Friend Property Constant_NeumaierDouble As NeumaierDouble
        Get
            Return m_Constant
        End Get
        Set(value As NeumaierDouble)
            m_Constant = value
        End Set
    End Property

    ''' <summary>
    ''' Value with the variables' current values: with InOriginalForm True each variable counts
    ''' with its value in original form, otherwise with its value in the form now held.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal InOriginalForm As Boolean) As Double
        Get
            Dim Sum As NeumaierDouble = m_Constant
            For Each Kvp In m_VariableCoefficients
                Sum += Kvp.Value(0).Value * Kvp.Key(InOriginalForm)
            Next
            Return Sum.Value
        End Get
    End Property
    ''' <summary>
    ''' Value with each variable at its value in the form the expression now holds, which is right
    ''' both for an expression as built and for one rewritten by a solver.
    ''' </summary>
    Public ReadOnly Property CurrentValue As Double
        Get
            Return Item(False)
        End Get
    End Property
    Public ReadOnly Property Value As Double
        Get
            Return Item(False)
        End Get
    End Property

    ''' <summary>
    ''' Adds Coefficient to the coefficient of TheVariable; an entry that comes to zero is removed.
    ''' </summary>
    Friend Sub AddToCoefficient(ByVal TheVariable As Variable, ByVal Coefficient As NeumaierDouble)
        Dim Existing() As NeumaierDouble = Nothing
        If m_VariableCoefficients.TryGetValue(TheVariable, Existing) Then
            Dim OldValue As Double = Existing(0).Value
            Existing(0) = Existing(0) + Coefficient
            If Existing(0).Value = 0.0# Then
                DeleteEntry(TheVariable)
            Else
                TheVariable.UpdateSumOfSquares(Me, OldValue, Existing(0).Value)
            End If
        ElseIf Coefficient.Value <> 0.0# Then
            m_VariableCoefficients.Add(TheVariable, New NeumaierDouble() {Coefficient})
            TheVariable.Track(Me)
            TheVariable.UpdateSumOfSquares(Me, 0, Coefficient.Value)
        End If
    End Sub
    Public Sub AddVariable(ByVal Coefficient As Double, ByVal TheVariable As Variable)
        AddToCoefficient(TheVariable, NeumaierDouble.FromDouble(Coefficient))
    End Sub
    Friend Sub AddNewVariable(ByVal Coefficient As NeumaierDouble, ByVal TheVariable As Variable)
        AddToCoefficient(TheVariable, Coefficient)
    End Sub
    Friend Sub AddNewVariable(ByVal Coefficient As Double, ByVal TheVariable As Variable)
        AddToCoefficient(TheVariable, NeumaierDouble.FromDouble(Coefficient))
    End Sub

    ''' <summary>
    ''' Adds Coefficient times Expression (constant and every term) to this expression.
    ''' </summary>
    Friend Sub AddLinearExpression(ByVal Coefficient As NeumaierDouble, ByVal Expression As LinearExpression)
        If Expression Is Nothing Then Exit Sub
        m_Constant += Expression.m_Constant * Coefficient
        For Each Kvp In Expression.m_VariableCoefficients.ToArray
            AddToCoefficient(Kvp.Key, Kvp.Value(0) * Coefficient)
        Next
    End Sub
    Public Sub AddLinearExpression(ByVal Coefficient As Double, ByVal Expression As LinearExpression)
        AddLinearExpression(NeumaierDouble.FromDouble(Coefficient), Expression)
    End Sub
    Friend Sub AddNewLinearExpression(ByVal Coefficient As Double, ByVal Expression As LinearExpression)
        AddLinearExpression(NeumaierDouble.FromDouble(Coefficient), Expression)
    End Sub

    Friend Sub ApplyMultiplierToCoefficients(ByVal Multiplier As NeumaierDouble)
        For Each Kvp In m_VariableCoefficients.ToArray
            Dim OldValue As Double = Kvp.Value(0).Value
            Kvp.Value(0) = Kvp.Value(0) * Multiplier
            If Kvp.Value(0).Value = 0.0# Then
                DeleteEntry(Kvp.Key)
            Else
                Kvp.Key.UpdateSumOfSquares(Me, OldValue, Kvp.Value(0).Value)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Substitutes Expression for TheVariable: its coefficient times Expression replaces its term.
    ''' </summary>
    Friend Sub ReplaceVariableWithExpression(ByVal TheVariable As Variable, ByVal Expression As LinearExpression)
        If Expression Is Me Then Exit Sub
        Dim Coeff() As NeumaierDouble = Nothing
        If Not m_VariableCoefficients.TryGetValue(TheVariable, Coeff) Then Exit Sub
        Dim Multiplier As NeumaierDouble = Coeff(0)
        DeleteEntry(TheVariable)
        AddLinearExpression(Multiplier, Expression)
    End Sub

    ''' <summary>
    ''' For the switch of TheVariable x to MaximumValue - x: the constant gains coefficient times
    ''' MaximumValue and the coefficient changes sign.
    ''' </summary>
    Friend Sub SwitchVariable(ByVal TheVariable As Variable, ByVal MaximumValue As Double)
        Dim Coeff() As NeumaierDouble = Nothing
        If Not m_VariableCoefficients.TryGetValue(TheVariable, Coeff) Then Exit Sub
        m_Constant += Coeff(0) * MaximumValue
        Coeff(0) = -Coeff(0)
    End Sub

    Friend Sub DeleteEntry(ByVal TheVariable As Variable)
        Dim Coeff() As NeumaierDouble = Nothing
        If m_VariableCoefficients.TryGetValue(TheVariable, Coeff) Then
            m_VariableCoefficients.Remove(TheVariable)
            TheVariable.UpdateSumOfSquares(Me, Coeff(0).Value, 0)
            TheVariable.Untrack(Me)
        End If
    End Sub

    ''' <summary>
    ''' Removes every term and sets the constant to zero.
    ''' </summary>
    Public Sub Clear()
        For Each TheVariable As Variable In m_VariableCoefficients.Keys.ToArray
            DeleteEntry(TheVariable)
        Next
        m_Constant = New NeumaierDouble
    End Sub
    Public Sub Delete()
        Clear()
        ParentConstraint = Nothing
    End Sub

    ''' <summary>
    ''' Copy of constant and terms, used to put the expression back after a solution.
    ''' </summary>
    Friend Function GetSnapshot() As KeyValuePair(Of NeumaierDouble, KeyValuePair(Of Variable, NeumaierDouble)())
        Return New KeyValuePair(Of NeumaierDouble, KeyValuePair(Of Variable, NeumaierDouble)())(m_Constant, m_VariableCoefficients.Select(Function(Kvp) New KeyValuePair(Of Variable, NeumaierDouble)(Kvp.Key, Kvp.Value(0))).ToArray)
    End Function
    Friend Sub RestoreSnapshot(ByVal Snapshot As KeyValuePair(Of NeumaierDouble, KeyValuePair(Of Variable, NeumaierDouble)()))
        Clear()
        m_Constant = Snapshot.Key
        For Each Kvp In Snapshot.Value
            AddToCoefficient(Kvp.Key, Kvp.Value)
        Next
    End Sub

End Class
