''' <summary>
''' A linear constraint: ConstraintFunction compared with ValueofConstraint by ConstraintType.
''' Declared in FUTURE so the bare name does not bind to System.Data.Constraint. When solved by the
''' simplex method, the function is rewritten as the value of LeftHandVariable in terms of the
''' variables outside the basis.
''' </summary>
Public Class Constraint

    Public Enum ConstraintTypes As Integer
        LessThanOrEquals = 0
        MoreThanOrEquals = 1
        Equality = 2
    End Enum

    Public Name As String
    Public ConstraintType As ConstraintTypes = ConstraintTypes.LessThanOrEquals
    Public ValueofConstraint As Double
    Public IsForReportingShadowPrices As Boolean = True
    Public ReadOnly EntityConstrained As Object
    Friend SlackVariable As Variable
    Friend ArtificialVariable As Variable
    Friend Const ArtificialVariableObjectiveCoefficient As Double = -1
    Private m_ConstraintFunction As LinearExpression
    Private m_LeftHandVariable As Variable
    Private m_DualVariable As Variable

    Public Sub New(ByVal EntityConstrained As Object)
        Me.EntityConstrained = EntityConstrained
        m_ConstraintFunction = New LinearExpression("Constraint function")
        m_ConstraintFunction.ParentConstraint = Me
    End Sub

    Public Overrides Function ToString() As String
        Dim Sign As String
        Select Case ConstraintType
            Case ConstraintTypes.LessThanOrEquals : Sign = " <= "
            Case ConstraintTypes.MoreThanOrEquals : Sign = " >= "
            Case Else : Sign = " = "
        End Select
        Return m_ConstraintFunction.ToString & Sign & ValueofConstraint.ToString("G6")
    End Function

    Public Property ConstraintFunction As LinearExpression
        Get
            Return m_ConstraintFunction
        End Get
        Set(value As LinearExpression)
            If m_ConstraintFunction IsNot Nothing Then m_ConstraintFunction.ParentConstraint = Nothing
            m_ConstraintFunction = value
            If value IsNot Nothing Then value.ParentConstraint = Me
        End Set
    End Property

    Friend Property LeftHandVariable As Variable
        Get
            Return m_LeftHandVariable
        End Get
        Set(value As Variable)
            If m_LeftHandVariable IsNot Nothing AndAlso m_LeftHandVariable.IsLeftHandSideForConstraint Is Me Then m_LeftHandVariable.IsLeftHandSideForConstraint = Nothing
            m_LeftHandVariable = value
            If value IsNot Nothing Then value.IsLeftHandSideForConstraint = Me
        End Set
    End Property

    Friend ReadOnly Property DualVariable As Variable
        Get
            If m_DualVariable Is Nothing Then m_DualVariable = New Variable("Dual of " & Name)
            Return m_DualVariable
        End Get
    End Property

    ''' <summary>
    ''' Rewrites f + k (compared with V) as the value of a basic variable in terms of the others,
    ''' with a value of zero or more when the other variables are zero. With R = V - k:
    ''' f &lt;= V gives slack s = R - f, f &gt;= V gives s = f - R. Where that value would be
    ''' negative, or for an equality, an artificial variable A = |R| -/+ (f -/+ s) is made basic
    ''' instead, and must be driven to zero.
    ''' </summary>
    Friend Sub ConvertFromRestrictedToRestictedNormalForm()
        Dim R As Double = ValueofConstraint - m_ConstraintFunction.Constant
        Dim f As LinearExpression = m_ConstraintFunction
        f.Constant_Set(0)
        ' f now holds the terms only.
        Select Case ConstraintType
            Case ConstraintTypes.LessThanOrEquals
                SlackVariable = New Variable(Name & " slack") With {.IsSlackForConstraint = Me}
                If R >= 0 Then
                    f.ApplyMultiplierToCoefficients(NeumaierDouble.FromDouble(-1))
                    f.Constant_Set(R)
                    LeftHandVariable = SlackVariable
                Else
                    ' f + s = R with R < 0 gives A = -R + f + s.
                    f.AddVariable(1, SlackVariable)
                    f.Constant_Set(-R)
                    MakeArtificialBasic()
                End If
            Case ConstraintTypes.MoreThanOrEquals
                SlackVariable = New Variable(Name & " slack") With {.IsSlackForConstraint = Me}
                If R <= 0 Then
                    f.Constant_Set(-R)
                    LeftHandVariable = SlackVariable
                Else
                    ' f - s = R with R > 0 gives A = R - f + s.
                    f.ApplyMultiplierToCoefficients(NeumaierDouble.FromDouble(-1))
                    f.AddVariable(1, SlackVariable)
                    f.Constant_Set(R)
                    MakeArtificialBasic()
                End If
            Case Else
                If R >= 0 Then
                    f.ApplyMultiplierToCoefficients(NeumaierDouble.FromDouble(-1))
                    f.Constant_Set(R)
                Else
                    f.Constant_Set(-R)
                End If
                MakeArtificialBasic()
        End Select
    End Sub
    Private Sub MakeArtificialBasic()
        ArtificialVariable = New Variable(Name & " artificial") With {.IsArtificial = True}
        LeftHandVariable = ArtificialVariable
    End Sub

    ''' <summary>
    ''' Clears what solving added (slack, artificial and left-hand variables).
    ''' </summary>
    Friend Sub ClearNormalForm()
        LeftHandVariable = Nothing
        SlackVariable = Nothing
        ArtificialVariable = Nothing
    End Sub

End Class
