''' <summary>
''' Represents a "curb" which may be set in the forecast. The curb may represent a permanent or 
''' planned-but-uncertain shutdown of a collection or gathering system node.  
''' </summary>
Public Class Curb
    Inherits Modification

    ''' <summary>
    ''' Defaults to True, so new curbs take part in the stochastic calculation unless switched off,
    ''' and CopySettingsTo carries the flag to copies.
    ''' </summary>
    Private m_InStochasticDurations As Boolean = True
    Private m_CountOfRepeats As Integer = 0

    Public Sub New()
        ' Set in both constructors, so every Curb uses the automatic schema however it is built.
        Me.m_UsesAutomaticSchema = True
    End Sub

    Public Sub New(ByVal ParentModel As Model, ByVal NameOfCurb As String)
        MyBase.New(ParentModel, NameOfCurb)
        Me.m_UsesAutomaticSchema = True
    End Sub

    Public Property InStochasticDurations() As Boolean
        Get
            Return Me.m_InStochasticDurations
        End Get
        Set(ByVal value As Boolean)
            Me.m_InStochasticDurations = value
        End Set
    End Property

    ''' <summary>
    ''' If True, then the Curb and its impact will be included in the stochastic forecast
    ''' </summary>
    Friend Overrides ReadOnly Property IsSuitableForStochasticStartCalculation() As Boolean
        Get
            ' Both the base test and InStochasticDurations must be True, so clearing the flag
            ' alone drops the curb from the stochastic start calculation.
            Return MyBase.IsSuitableForStochasticStartCalculation And Me.InStochasticDurations
        End Get
    End Property


    ''' <summary>
    ''' Stays Nothing until SetUpDurationsDistribution succeeds, and each call resets it first, so
    ''' readers must allow for Nothing after a failed setup.
    ''' </summary>
    Private m_DurationsDistribution As RandomVariable
    Friend ReadOnly Property DurationDistribution As RandomVariable
        Get
            Return Me.m_DurationsDistribution
        End Get
    End Property

    ''' <summary>
    ''' Builds a trapezium distribution of the curb's duration in days from one CDF point per
    ''' scenario: that scenario's termination minus implementation, paired with its
    ''' DurationsProbability. Scenarios come from the forecast run's parent model, in order of
    ''' increasing probability. For example, durations of 10, 30 and 60 days with probabilities 0.1,
    ''' 0.5 and 0.9 give three points. Returns False after logging a calculation warning.
    ''' </summary>
    Friend Function SetUpDurationsDistribution() As Boolean
        ' Cleared first so a failed call leaves no distribution from an earlier run behind.
        Me.m_DurationsDistribution = Nothing
        Dim newrandvar As New RandomVariable
        Dim Scenarios As List(Of Scenario) = Me.ParentModel.MeAsForecastRun.ParentModel.ScenariosInOrderOfIncreasingDurationsProbability
        Dim np As Integer = Scenarios.Count
        Dim durations(np - 1) As Double
        Dim probs(np - 1) As Double
        For k As Integer = 0 To Scenarios.Count - 1
            Dim Sc As Scenario = Scenarios.Item(k)
            ' Fetches this curb's properties for scenario Sc, and index k keeps durations and
            ' probs aligned with Scenarios.
            Dim thisScProperties As CurbProperties = DirectCast(Me.ForecastProperties.EntityInOtherScenario(Sc), CurbProperties)
            ' TotalDays keeps fractions, e.g. a 36-hour curb gives 1.5, and a termination before
            ' implementation gives a negative duration.
            durations(k) = (thisScProperties.TerminationDate - thisScProperties.ImplementationDate).TotalDays
            probs(k) = Sc.DurationsProbability
        Next
        Try
            newrandvar.DefineTrapeziumFromPointsInCDF(durations, probs)
        Catch ex As Exception
            Dim MLE As New Utilities.LogEntry With {.AboutEntity = Me, _
                                                    .EntryType = Utilities.LogEntry.EntryTypes.Calculation_Warning, _
                                                    .TextOfEntry = "Error in Curb durations distribution. Details = " & ex.Message}
            MLE.WriteAndClear()
            Return False
        End Try
        ' A fit that does not throw can still be unusable, so a NaN mean or SD is also treated as
        ' failure and the distribution stays Nothing.
        If Double.IsNaN(newrandvar.Mean) Or Double.IsNaN(newrandvar.SD) Then
            Dim MLE As New Utilities.LogEntry With {.AboutEntity = Me, _
                                                    .EntryType = Utilities.LogEntry.EntryTypes.Calculation_Warning, _
                                                    .TextOfEntry = "Error in Curb durations distribution. "}
            MLE.WriteAndClear()
            Return False
        End If
        Me.m_DurationsDistribution = newrandvar
        Return True
    End Function

    Public Overrides Sub CopySettingsTo(ByVal AnotherEntity As Entity)
        MyBase.CopySettingsTo(AnotherEntity)
        ' AnotherEntity must be a Curb, otherwise DirectCast throws after the base copy has
        ' already run.
        DirectCast(AnotherEntity, Curb).InStochasticDurations = Me.InStochasticDurations
    End Sub


    Protected Overrides Function GetSqlInsertStringForWriteImpactToDb() As SqlInsertion
        Dim S As SqlInsertion = MyBase.GetSqlInsertStringForWriteImpactToDb
        ' EndDate comes from the first scenario's properties, the same source as the rest of this
        ' class's forecast-time reads.
        S.AddField("EndDate", Me.ForecastProperties.TerminationDate, FutureDataType.ftDate)
        Return S
    End Function


    ''' <summary>
    ''' Active over the half-open interval from ImplementationDate up to but not including
    ''' TerminationDate, tested at the start of the current time step. With implementation on day 10
    ''' and termination on day 20, a step starting on day 20 is already outside. Inside the window,
    ''' IsIncludedInForecast is inverted while IsInCalculationOfMyImpact is set, so an impact run
    ''' sees the curb in the opposite state.
    ''' </summary>
    Public ReadOnly Property IsActiveInCurrentForecastSolution As Boolean
        Get
            Dim CuTI As Date = Me.ParentModel.MeAsForecastRun.Date_StartOfCurrentTimeStep
            If Me.ForecastProperties.ImplementationDate <= CuTI And _
               Me.ForecastProperties.TerminationDate > CuTI Then
                If Me.IsInCalculationOfMyImpact Then
                    Return Not Me.IsIncludedInForecast
                Else
                    Return Me.IsIncludedInForecast
                End If
            Else
                Return False
            End If
        End Get
    End Property

#Region "constraints"

    ''' <summary>
    ''' Adds one LessThanOrEquals constraint to the forecast run's FlowAndPressureCalculation for
    ''' each limit in ForecastProperties that is not NaN, since NaN means no limit. It proceeds only
    ''' when NodeForModification is Nothing, and not for a Project or ProjectGroup left out of the
    ''' forecast.
    ''' </summary>
    Friend Sub SetUpRateConstraintsIfNecessary()

        'called when setting up forecast if this curb is being used to constrain a node
        '   sets up rate constraint corresponding to the liquid and/or oil constraint in the Curb, if required

        If (Me.NodeForModification) IsNot Nothing Then Exit Sub
        ' GetType Is compares exact types, so a subclass of Project or ProjectGroup would take the
        ' Else branch and always proceed.
        If Me.EntityForModification.GetType Is GetType(Project) Then
            With DirectCast(Me.EntityForModification, Project)
                If .IncludedInForecast = False Then Exit Sub
            End With
        ElseIf Me.EntityForModification.GetType Is GetType(ProjectGroup) Then
            With DirectCast(Me.EntityForModification, ProjectGroup)
                If .IncludedInForecast = False Then Exit Sub
            End With
        Else
            'proceed
        End If

        Dim NewConstraint As Constraint
        Dim ConstraintValue As Double
        With Me.ForecastProperties
            ' The liquid limit caps oil plus water, e.g. 800 oil and 300 water make 1100, breaking
            ' a limit of 1000.
            ConstraintValue = .LiquidConstraint
            If Not Double.IsNaN(ConstraintValue) Then
                ' Each constraint belongs to EntityForModification and is named from the curb name
                ' plus the quantity, e.g. "C1 max liquid rate".
                NewConstraint = New Constraint(Me.EntityForModification)
                NewConstraint.Name = Me.Name & " max liquid rate"
                NewConstraint.ConstraintFunction.AddLinearExpression(1, Me.EntityForModification.RateExpressions.Oil)
                NewConstraint.ConstraintFunction.AddLinearExpression(1, Me.EntityForModification.RateExpressions.Water)
                NewConstraint.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
                NewConstraint.ValueofConstraint = ConstraintValue
                Me.ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(NewConstraint)
            End If

            ConstraintValue = .OilConstraint
            If Not Double.IsNaN(ConstraintValue) Then
                NewConstraint = New Constraint(Me.EntityForModification)
                NewConstraint.Name = Me.Name & " max oil rate"
                NewConstraint.ConstraintFunction.AddLinearExpression(1, Me.EntityForModification.RateExpressions.Oil)
                NewConstraint.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
                NewConstraint.ValueofConstraint = ConstraintValue
                Me.ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(NewConstraint)
            End If

            ConstraintValue = .WaterConstraint
            If Not Double.IsNaN(ConstraintValue) Then
                NewConstraint = New Constraint(Me.EntityForModification)
                NewConstraint.Name = Me.Name & " max water rate"
                NewConstraint.ConstraintFunction.AddLinearExpression(1, Me.EntityForModification.RateExpressions.Water)
                NewConstraint.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
                NewConstraint.ValueofConstraint = ConstraintValue
                Me.ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(NewConstraint)
            End If

            ConstraintValue = .LiftGasConstraint
            If Not Double.IsNaN(ConstraintValue) Then
                NewConstraint = New Constraint(Me.EntityForModification)
                NewConstraint.Name = Me.Name & " max lift-gas rate"
                NewConstraint.ConstraintFunction.AddLinearExpression(1, Me.EntityForModification.RateExpressions.LiftGas)
                NewConstraint.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
                NewConstraint.ValueofConstraint = ConstraintValue
                Me.ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(NewConstraint)
            End If

            ' The lift-gas-used limit is applied only to entities that are not well based, and is
            ' ignored for well-based ones even when set.
            If Me.EntityForModification.IsWellBased = False Then
                ConstraintValue = .LiftGasUsedConstraint
                If Not Double.IsNaN(ConstraintValue) Then
                    NewConstraint = New Constraint(Me.EntityForModification)
                    NewConstraint.Name = Me.Name & " max lift-gas used rate"
                    NewConstraint.ConstraintFunction.AddLinearExpression(1, Me.EntityForModification.RateExpressions.LiftGasUsed)
                    NewConstraint.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
                    NewConstraint.ValueofConstraint = ConstraintValue
                    Me.ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(NewConstraint)
                End If
            End If

            ConstraintValue = .TotalGasConstraint
            If Not Double.IsNaN(ConstraintValue) Then
                NewConstraint = New Constraint(Me.EntityForModification)
                NewConstraint.Name = Me.Name & " max total gas rate"
                NewConstraint.ConstraintFunction.AddLinearExpression(1, Me.EntityForModification.RateExpressions.TotalGas)
                NewConstraint.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
                NewConstraint.ValueofConstraint = ConstraintValue
                Me.ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(NewConstraint)
            End If
            ' Produced gas and total gas are separate limits on different rate expressions, so
            ' both can be in force together.
            ConstraintValue = .ProdGasConstraint
            If Not Double.IsNaN(ConstraintValue) Then
                NewConstraint = New Constraint(Me.EntityForModification)
                NewConstraint.Name = Me.Name & " max produced gas rate"
                NewConstraint.ConstraintFunction.AddLinearExpression(1, Me.EntityForModification.RateExpressions.ProdGas)
                NewConstraint.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
                NewConstraint.ValueofConstraint = ConstraintValue
                Me.ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(NewConstraint)
            End If

            ConstraintValue = .UdfConstraint
            If Not Double.IsNaN(ConstraintValue) Then
                NewConstraint = New Constraint(Me.EntityForModification)
                NewConstraint.Name = Me.Name & " max user-defined rate"
                NewConstraint.ConstraintFunction.AddLinearExpression(1, Me.EntityForModification.RateExpressions.UserDefinedFluid)
                NewConstraint.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
                NewConstraint.ValueofConstraint = ConstraintValue
                Me.ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(NewConstraint)
            End If
            'PROJECT INJ 20110706
            ConstraintValue = .InjectionWaterConstraint
            If Not Double.IsNaN(ConstraintValue) Then
                NewConstraint = New Constraint(Me.EntityForModification)
                NewConstraint.Name = Me.Name & " max water injection rate"
                NewConstraint.ConstraintFunction.AddLinearExpression(1, Me.EntityForModification.RateExpressions.InjectionWater)
                NewConstraint.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
                NewConstraint.ValueofConstraint = ConstraintValue
                Me.ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(NewConstraint)
            End If

            ConstraintValue = .InjectionGasConstraint
            If Not Double.IsNaN(ConstraintValue) Then
                NewConstraint = New Constraint(Me.EntityForModification)
                NewConstraint.Name = Me.Name & " max gas injection rate"
                NewConstraint.ConstraintFunction.AddLinearExpression(1, Me.EntityForModification.RateExpressions.InjectionGas)
                NewConstraint.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
                NewConstraint.ValueofConstraint = ConstraintValue
                Me.ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(NewConstraint)
            End If
            'PROJECT INJ 20110706
            ConstraintValue = .PowerSuppliedConstraint
            If Not Double.IsNaN(ConstraintValue) Then
                NewConstraint = New Constraint(Me.EntityForModification)
                NewConstraint.Name = Me.Name & " max power supplied"
                NewConstraint.ConstraintFunction.AddLinearExpression(1, Me.EntityForModification.RateExpressions.PowerSupplied)
                NewConstraint.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
                NewConstraint.ValueofConstraint = ConstraintValue
                Me.ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(NewConstraint)
            End If

            ConstraintValue = .GhgConstraint
            If Not Double.IsNaN(ConstraintValue) Then
                NewConstraint = New Constraint(Me.EntityForModification)
                NewConstraint.Name = Me.Name & " max GHG emissions"
                NewConstraint.ConstraintFunction.AddLinearExpression(1, Me.EntityForModification.RateExpressions.GHG)
                NewConstraint.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
                NewConstraint.ValueofConstraint = ConstraintValue
                Me.ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(NewConstraint)
            End If
        End With
    End Sub

#End Region

#Region "mods"

    ''' <summary>
    ''' Besides the base test, the curb must still run for more than one MinimumTimeStep past the
    ''' step start. With the step starting on day 100 and a 1-day minimum, a termination on day
    ''' 100.5 fails, so such a curb is not started in this step.
    ''' </summary>
    Friend Overrides ReadOnly Property WouldStartInThisCalculationStep As Boolean
        Get
            'checks if this modification is being introduced for pressure calcs based on whether its start date 
            '   corresponds to a date in the current step loop
            '   and its termination date is later than the start of the timestep

            If MyBase.WouldStartInThisCalculationStep() And Me.ForecastProperties.TerminationDate > Me.ParentModel.MeAsForecastRun.Date_StartOfCurrentTimeStep + Me.ParentModel.MeAsForecastRun.MinimumTimeStep Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' for Crystal Ball report
    ''' </summary>
    Public Property NameOfNode As String
        Get
            ' Gives an empty string when no entity is set, so the report gets a value instead of
            ' an exception.
            If Me.EntityForModification Is Nothing Then
                Return ""
            Else
                Return Me.EntityForModification.Name
            End If
        End Get
        Set(ByVal value As String)
            ' The lookup covers any entity with a forecast profile, not only nodes, unlike
            ' NameOfParentNode.
            Me.EntityForModification = Me.ParentModel.EntityWithProfileFoundFromName(value)
        End Set
    End Property

    Friend Overrides ReadOnly Property CollectionOfParentModel As System.Collections.IList
        Get
            ' The model-wide curb list, as opposed to the per-node Curbs lists kept by the two
            ' methods below.
            Return Me.ParentModel.Curbs
        End Get
    End Property

    Protected Overrides Sub RemoveMeFromCollection(ByVal OfOldParentNode As Node)
        ' Together with AddMeToCollection, keeps each node's Curbs list matched to the node the
        ' curb is attached to.
        OfOldParentNode.Curbs.Remove(Me)
    End Sub

    Protected Overrides Sub AddMeToCollection(ByVal OfNewParentNode As Node)
        OfNewParentNode.Curbs.Add(Me)
    End Sub

    Friend Overrides Function AddNewScenarioEntity(ByVal ParentScenario As Scenario) As EntityInScenario
        ' Each scenario gets its own CurbProperties, and these are the items ForecastProperties
        ' and SetUpDurationsDistribution read.
        Return New CurbProperties(ParentScenario, Me)
    End Function

    Public Overrides Function IsValidForPaste(ByVal Destination As EntityInModel) As Boolean

        'Should only paste to Node
        If Destination Is Nothing Then Return False
        ' Accepts an entity with a forecast profile unless it is itself a modification, so another
        ' Curb is always rejected.
        Return (TypeOf Destination Is EntityInModelWithForecastProfile) And Not (TypeOf Destination Is Modification)

    End Function

    Public ReadOnly Property ForecastProperties() As CurbProperties
        Get
            ' Item 0 of ScenarioEntities, so at least one scenario entity must exist before any
            ' date or limit is read through it.
            Return DirectCast(Me.ScenarioEntities.Item(0), CurbProperties)
        End Get
    End Property

    ''' <summary>
    '''  name of the parent node - for compatibility
    ''' </summary>
    Friend Property NameOfParentNode() As String
        Get
            Return Me.EntityForModification.Name
        End Get
        Set(ByVal Value As String)
            'finds the node with this name
            Dim ParentNode As Node = Me.ParentModel.NodeFoundFromName(Value, True, False)
            If ParentNode Is Nothing Then
                Throw New ApplicationException("Cannot find the node '" & value & "' which is specified as the ParentNode of the Curb '" & Me.Name & "'. ")
            Else
                'set the node
                Me.EntityForModification = ParentNode
            End If
        End Set
    End Property
#End Region

End Class
