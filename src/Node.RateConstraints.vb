' Translates a node's forecast limits, and the limits of its curbs active in the current time
' step, into linear constraints that are added to the forecast run's flow-and-pressure
' calculation. UpdateActiveCurbsList must run first for the step, because each
' Max...InCalculations property reads the resulting curb list. Those properties return the
' tightest applicable upper limit, or NaN when no limit applies. SetUpRateConstraints turns every
' non-NaN value into a constraint through SetUpSingleRateConstraint, and passes production
' networks on to SetUpRateConstraints_Production. Node limits whose top-choke type is not "less
' than or equals" are added separately, using that type. The end of the file derives chokes'
' outlet pressures and node generation, and reads solved pressures back from a stored profile.
Option Strict On
Imports FutureUtilities

Partial Public Class Node
    Inherits Activity
    Implements IEntityWithGUI, IEntityWithPrimaryDiagram

#Region "Fields"

#End Region
#Region "Forecast properties"
    ''' <summary>
    ''' Returns the lift-gas ceiling for this step, or NaN if nothing limits it. The limit is built
    ''' in stages: the node's own limit, a zero limit when the node has no supply, the tightest
    ''' active curb, the pipeline-table maximum and, last, the calendar-day factor and time-step
    ''' multiplier. Passing IgnoreNoSupply = True skips the no-supply stage, so the result reflects
    ''' only the configured limits.
    ''' </summary>
    Friend ReadOnly Property MaxLiftGasRateInCalculations(Optional IgnoreNoSupply As Boolean = False) As Double
        Get
            Dim TempVar As Double

            ' The node's own limit counts as a ceiling only when the top choke is "less than or
            ' equals". For any other choke type the value starts as NaN, meaning no ceiling so
            ' far, and that node limit is added later as a constraint of the choke's own type.
            If ForecastProperties.TopChoke.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals Then TempVar = Me.ForecastProperties.LiftGasConstraint Else TempVar = Double.NaN
            If Not IgnoreNoSupply Then
                ' A node that gets no lift gas from a parent or step-parent, and does not provide
                ' lift gas itself, is capped at zero. Because a curb replaces the value only when
                ' it is lower, a zero cap normally survives the curb loop.
                If NoLiftGasFromParentOrStepParent And Not ForecastProperties.IsLiftGasProvider Then TempVar = 0
            End If

            ' The loop keeps the smallest curb limit and skips NaN curb limits. Example: a node
            ' limit of 800 with curbs of 600 and NaN gives 600. With a NaN node limit, the first
            ' non-NaN curb limit is taken.
            For Each Curb In Me.CurbsActiveThisCalculation
                Dim LiquidRate As Double = Curb.ForecastProperties.LiftGasConstraint
                If Not Double.IsNaN(LiquidRate) Then
                    If Double.IsNaN(TempVar) OrElse LiquidRate < TempVar Then TempVar = LiquidRate
                End If
            Next

            ' When pressures are being calculated, the pipeline table's maximum lift-gas rate caps
            ' the value, and it also replaces a NaN. Under a calendar-day constraint that maximum
            ' is scaled by uptime first; for example, a maximum of 1000 with uptime 0.9 gives 900.
            If Me.ForecastProperties.IsCalculatingPressures And Me.PipelineTableCalculation IsNot Nothing Then
                Dim MaxRate As Double = Me.PipelineTableCalculation.Pipeline_Table.MaxLiftGasRate
                If TempVar > MaxRate Or Double.IsNaN(TempVar) Then
                    If Me.ForecastProperties.IsCalendarDayConstraint Then TempVar = MaxRate * Me.ForecastProperties.Uptime Else TempVar = MaxRate
                End If
            End If

            ' NaN passes through the multiplication unchanged, so callers can keep treating NaN as
            ' "no limit".
            Return TempVar * Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays * RateMultiplierInCurrentTimeStep
        End Get
    End Property
    ''' <summary>
    ''' Uses the same node-then-tightest-curb rule as lift gas, applied to produced gas, with no
    ''' supply or pipeline stages.
    ''' </summary>
    Friend ReadOnly Property MaxProdGasRateInCalculations As Double
        Get
            Dim TempVar As Double

            If ForecastProperties.TopChoke.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals Then TempVar = Me.ForecastProperties.ProdGasConstraint Else TempVar = Double.NaN

            For Each Curb In CurbsActiveThisCalculation
                Dim GasRate As Double = Curb.ForecastProperties.ProdGasConstraint
                If Not Double.IsNaN(GasRate) Then
                    If Double.IsNaN(TempVar) OrElse GasRate < TempVar Then TempVar = GasRate
                End If
            Next
            Return TempVar * Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays * RateMultiplierInCurrentTimeStep
        End Get
    End Property

    ''' <summary>
    ''' Uses the same node-then-tightest-curb rule, applied to the user-defined fluid limit.
    ''' </summary>
    Friend ReadOnly Property MaxUdfRateInCalculations As Double
        Get
            Dim TempVar As Double

            If ForecastProperties.TopChoke.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals Then TempVar = Me.ForecastProperties.UdfConstraint Else TempVar = Double.NaN

            For Each Curb In CurbsActiveThisCalculation
                Dim Rate As Double = Curb.ForecastProperties.UdfConstraint
                If Not Double.IsNaN(Rate) Then
                    If Double.IsNaN(TempVar) OrElse Rate < TempVar Then TempVar = Rate
                End If
            Next
            Return TempVar * Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays * RateMultiplierInCurrentTimeStep
        End Get
    End Property

    ''' <summary>
    ''' Uses the same node-then-tightest-curb rule, applied to total gas.
    ''' </summary>
    Friend ReadOnly Property MaxTotalGasRateInCalculations As Double
        Get
            Dim TempVar As Double

            If ForecastProperties.TopChoke.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals Then TempVar = Me.ForecastProperties.TotalGasConstraint Else TempVar = Double.NaN

            For Each Curb In CurbsActiveThisCalculation
                Dim GasRate As Double = Curb.ForecastProperties.TotalGasConstraint
                If Not Double.IsNaN(GasRate) Then
                    If Double.IsNaN(TempVar) OrElse GasRate < TempVar Then TempVar = GasRate
                End If
            Next
            ' At zero uptime the limit is forced to 0, even if it was NaN, so a zero-uptime node
            ' always receives a total-gas constraint that blocks flow.
            If Me.ForecastProperties.Uptime = 0 Then TempVar = 0
            Return TempVar * Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays * RateMultiplierInCurrentTimeStep
        End Get
    End Property
    ''' <summary>
    ''' Uses the same node-then-tightest-curb rule, applied to liquid. Zero uptime again forces a
    ''' limit of 0.
    ''' </summary>
    Friend ReadOnly Property MaxLiquidRateInCalculations As Double
        Get
            Dim TempVar As Double

            If ForecastProperties.TopChoke.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals Then TempVar = Me.ForecastProperties.LiquidConstraint Else TempVar = Double.NaN

            For Each Curb In CurbsActiveThisCalculation
                Dim LiquidRate As Double = Curb.ForecastProperties.LiquidConstraint
                If Not Double.IsNaN(LiquidRate) Then
                    If Double.IsNaN(TempVar) OrElse LiquidRate < TempVar Then TempVar = LiquidRate
                End If
            Next
            If Me.ForecastProperties.Uptime = 0 Then TempVar = 0
            Return TempVar * Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays * RateMultiplierInCurrentTimeStep
        End Get
    End Property
    ''' <summary>
    ''' Rebuilds CurbsActiveThisCalculation for the current time step. Clearing the list first stops
    ''' curbs from an earlier step from lingering. Only curbs included in the forecast are
    ''' considered.
    ''' </summary>
    Friend Sub UpdateActiveCurbsList()
        CurbsActiveThisCalculation.Clear()
        With ParentModel.MeAsForecastRun
            Dim CurrentDate As Date = .Date_StartOfCurrentTimeStep
            Dim TimeStep As TimeSpan = .MinimumTimeStep
            For Each CurrentCurb As Curb In Me.Curbs
                If CurrentCurb.IsIncludedInForecast Then
                    With CurrentCurb.ForecastProperties
                        ' A curb's dates are tested against a single point, the step start plus
                        ' the minimum time step, and not against the step start itself. A curb
                        ' counts as active if it is implemented on or before that point and
                        ' terminates strictly after it, so a curb whose termination falls exactly
                        ' on that point is excluded.
                        If .ImplementationDate <= (CurrentDate + TimeStep) And .TerminationDate > (CurrentDate + TimeStep) Then
                            CurbsActiveThisCalculation.Add(CurrentCurb)
                        End If
                    End With
                End If
            Next
        End With
    End Sub

#End Region
#Region "Setup of constraints"
    ''' <summary>
    ''' Builds one named constraint of the form "rate expression compared with limit" and adds it to
    ''' the run's flow-and-pressure calculation. When the top choke is proportional to pressure, the
    ''' limit becomes a linear function of the pipeline end pressure.
    ''' </summary>
    Private Sub SetUpSingleRateConstraint(Text As String, RateExpression As LinearExpression, Limit As Double, ConstraintType As Constraint.ConstraintTypes)
        Dim CurrentConstraint As Constraint
        ' Limits above 1e9 are clamped to 1e9, so an enormous limit still becomes a finite
        ' constraint value.
        If Limit > 1000000000.0 Then Limit = 1000000000.0
        CurrentConstraint = New Constraint(Me)
        CurrentConstraint.Name = Me.Name & " " & Text
        CurrentConstraint.ConstraintType = ConstraintType
        CurrentConstraint.ConstraintFunction.AddLinearExpression(1, RateExpression)
        If Me.ForecastProperties.TopChoke.IsProportionalToPressure And Me.ForecastProperties.IsCalculatingPressures Then
            Dim ReferencePressure As Double = Me.ForecastProperties.TopChoke.ReferencePressure
            Dim FractionAtZeroPressure As Double = Me.ForecastProperties.TopChoke.FractionAtZeroPressure
            ' Moving the pressure term to the left-hand side gives: rate ≤ Limit × (f + (1 − f) ×
            ' P / ReferencePressure), where f is FractionAtZeroPressure. Example: Limit 1000, f
            ' 0.2, reference pressure 100 and end pressure 50 give 200 + 400 = 600. At zero
            ' pressure only f × Limit is allowed.
            CurrentConstraint.ConstraintFunction.AddLinearExpression(-(1 - FractionAtZeroPressure) * Limit / ReferencePressure, PipelineEndPressureExpression)
            CurrentConstraint.ValueofConstraint = FractionAtZeroPressure * Limit
        Else
            CurrentConstraint.ValueofConstraint = Limit
        End If
        ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(CurrentConstraint)
    End Sub
    ''' <summary>
    ''' Adds every rate constraint for this node in the current step. The lift-gas allocation bounds
    ''' come first and are added even when the later early exit skips the rest. The node-level
    ''' injection and power limits follow, then either the production constraints or, for an
    ''' injection head node, the supply balance.
    ''' </summary>
    Friend Overridable Sub SetUpRateConstraints()
        Dim NumberOfGasLiftAllocationVariables As Integer = ForecastProperties.NumberOfGasLiftAllocationVariables

        If NumberOfGasLiftAllocationVariables > 0 Then
            ' Apply constraint rates to gas-lift allocation variables.
            Dim GasLiftRateConstraint As Double = Me.MaxLiftGasRateInCalculations(False)
            ' With no lift-gas limit available, a fixed default of 5000, scaled by the time-step
            ' multiplier, is used so that the allocation variables stay bounded.
            If Double.IsNaN(GasLiftRateConstraint) Then GasLiftRateConstraint = 5000 * RateMultiplierInCurrentTimeStep
            Dim index As Integer = 0
            For Each GasLiftAllocationVariable As Variable In GasLiftAllocationVariables
                index += 1
                Dim LowerRateConstraint As New Constraint(Me)
                LowerRateConstraint.Name = Name & " lift-gas allocation " & index.ToString & " of " & GasLiftAllocationVariables.Count.ToString
                LowerRateConstraint.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
                ' The lift-gas limit is split evenly across the allocation variables. Example: a
                ' limit of 5000 with 4 variables bounds each one at 1250.
                LowerRateConstraint.ValueofConstraint = GasLiftRateConstraint / ForecastProperties.NumberOfGasLiftAllocationVariables
                LowerRateConstraint.ConstraintFunction.AddVariable(1, GasLiftAllocationVariable)
                ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(LowerRateConstraint)
            Next
        End If

        ' Because And binds more tightly than Or, this exits in two cases: node constraints are
        ' ignored and this is not a key node, or the run is generating input profiles.
        If Me.ParentModel.MeAsForecastRun.Forecast.IgnoreNodeConstraints And Not KeyNode = True Or ParentModel.MeAsForecastRun.Forecast.ForGenerationOfInputProfiles Then Exit Sub

        Dim Rate As Double

        Rate = Me.MaxPowerSuppliedInCalculations
        If Not Double.IsNaN(Rate) Then SetUpSingleRateConstraint("max power", RateExpressions.PowerSupplied, Rate, Constraint.ConstraintTypes.LessThanOrEquals)

        Rate = Me.MaxInjectionWaterRateInCalculations
        If Not Double.IsNaN(Rate) Then SetUpSingleRateConstraint("max inj. water rate", RateExpressions.InjectionWater, Rate, Constraint.ConstraintTypes.LessThanOrEquals)

        Rate = Me.MaxInjectionGasRateInCalculations
        If Not Double.IsNaN(Rate) Then SetUpSingleRateConstraint("max inj. gas rate", RateExpressions.InjectionGas, Rate, Constraint.ConstraintTypes.LessThanOrEquals)

        ' With a non-"less than or equals" top choke, the Max...InCalculations properties above
        ' covered only the curbs. This block therefore adds the node's own injection limits using
        ' the choke's type. They are scaled by the calendar-day factor but not by
        ' RateMultiplierInCurrentTimeStep.
        If Me.ForecastProperties.TopChoke.ConstraintType <> Constraint.ConstraintTypes.LessThanOrEquals Then
            Dim TempConstraintValue As Double
            TempConstraintValue = Me.ForecastProperties.InjectionWaterConstraint
            If Not Double.IsNaN(TempConstraintValue) Then
                Dim InjectionWaterConstraint As Double = TempConstraintValue * Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays
                SetUpSingleRateConstraint("inj. water rate", RateExpressions.InjectionWater, InjectionWaterConstraint, Me.ForecastProperties.TopChoke.ConstraintType)
            End If

            TempConstraintValue = Me.ForecastProperties.InjectionGasConstraint
            If Not Double.IsNaN(TempConstraintValue) Then
                Dim InjectionGasConstraint As Double = TempConstraintValue * Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays
                SetUpSingleRateConstraint("inj. gas rate", RateExpressions.InjectionGas, InjectionGasConstraint, Me.ForecastProperties.TopChoke.ConstraintType)
            End If
        End If

        ' Production networks receive the full set of production constraints. In other networks,
        ' only a head node with an injection connector receives the balance constraint below.
        If Me.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
            SetUpRateConstraints_Production()
        ElseIf IsHeadNode And HasInjectionConnector Then
            ' The equality states that the head node's injection rate (gas in gas-injection
            ' networks, water otherwise) minus the sum of its connectors' injection supply
            ' variables equals zero. Connectors without a supply variable are left out of the sum.
            Dim Constraint As New Constraint(Me)
            Constraint.Name = Name & " injection supply from production Nodes"
            Constraint.ConstraintType = Constraint.ConstraintTypes.Equality
            Constraint.ValueofConstraint = 0

            If ParentNetwork.NetworkType = Network.NetworkTypeList.ftGasInjection Then
                Constraint.ConstraintFunction.AddNewLinearExpression(1, RateExpressions.InjectionGas)
            Else
                Constraint.ConstraintFunction.AddNewLinearExpression(1, RateExpressions.InjectionWater)
            End If
            For Each C As Connector In Connectors
                If Not C.InjectionSupplyVariable Is Nothing Then
                    Constraint.ConstraintFunction.AddVariable(-1, C.InjectionSupplyVariable)
                End If
            Next
            ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(Constraint)
        End If

    End Sub
    ''' <summary>
    ''' Uses the same node-then-tightest-curb rule, applied to injection water. SetUpRateConstraints
    ''' adds it as a "less than or equals" constraint.
    ''' </summary>
    Friend ReadOnly Property MaxInjectionWaterRateInCalculations As Double
        Get
            Dim TempVar As Double

            If ForecastProperties.TopChoke.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals Then TempVar = Me.ForecastProperties.InjectionWaterConstraint Else TempVar = Double.NaN

            For Each Curb In CurbsActiveThisCalculation
                Dim InjectionWater As Double = Curb.ForecastProperties.InjectionWaterConstraint
                If Not Double.IsNaN(InjectionWater) Then
                    If Double.IsNaN(TempVar) OrElse InjectionWater < TempVar Then TempVar = InjectionWater
                End If
            Next

            Return TempVar * Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays * RateMultiplierInCurrentTimeStep
        End Get
    End Property
    ''' <summary>
    ''' Uses the same node-then-tightest-curb rule, applied to injection gas.
    ''' </summary>
    Friend ReadOnly Property MaxInjectionGasRateInCalculations As Double
        Get
            Dim TempVar As Double

            If ForecastProperties.TopChoke.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals Then TempVar = Me.ForecastProperties.InjectionGasConstraint Else TempVar = Double.NaN

            For Each Curb In CurbsActiveThisCalculation
                Dim InjectionGas As Double = Curb.ForecastProperties.InjectionGasConstraint
                If Not Double.IsNaN(InjectionGas) Then
                    If Double.IsNaN(TempVar) OrElse InjectionGas < TempVar Then TempVar = InjectionGas
                End If
            Next

            Return TempVar * Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays * RateMultiplierInCurrentTimeStep
        End Get
    End Property

    ''' <summary>
    ''' Adds the production-network constraints: ceilings on liquid, oil, water, lift gas, gas, GHG
    ''' and user-defined fluid; minimum TGLR; water cut; TGOR and PGOR; and, when tracking is on,
    ''' CO2 and H2S fractions. With a non-"less than or equals" top choke, the node's own limits are
    ''' then added using the choke's type.
    ''' </summary>
    Private Sub SetUpRateConstraints_Production()
        Dim CurrentConstraint As Constraint, TempVar, TempVarProdGasRate As Double
        Dim TarGasRate, LiquidConstraintValue, GasRate As Double
        LiquidConstraintValue = Me.MaxLiquidRateInCalculations
        If Not Double.IsNaN(LiquidConstraintValue) Then
            ' Liquid is expressed as oil plus water, so one limit bounds their combined rate.
            Dim RE As New LinearExpression(Name & "Liquid rate", 1, RateExpressions.Oil)
            RE.AddLinearExpression(1, RateExpressions.Water)
            SetUpSingleRateConstraint("max liquid rate", RE, LiquidConstraintValue, Constraint.ConstraintTypes.LessThanOrEquals)
        End If
        TempVar = Me.MaxOilRateInCalculations
        ' A separate oil or water ceiling is skipped when it is not below the liquid ceiling,
        ' because oil ≤ oil + water ≤ liquid already enforces it. If the liquid ceiling is NaN,
        ' the >= test is false, so the oil or water constraint is still added.
        If Not (Double.IsNaN(TempVar) = True Or TempVar >= LiquidConstraintValue) Then SetUpSingleRateConstraint("max oil rate", RateExpressions.Oil, TempVar, Constraint.ConstraintTypes.LessThanOrEquals)
        TempVar = Me.MaxWaterRateInCalculations
        If Not (Double.IsNaN(TempVar) = True Or TempVar >= LiquidConstraintValue) Then SetUpSingleRateConstraint("max water rate", RateExpressions.Water, TempVar, Constraint.ConstraintTypes.LessThanOrEquals)

        TempVar = Me.MaxLiftGasRateInCalculations(False)
        If Not Double.IsNaN(TempVar) Then SetUpSingleRateConstraint("max lift-gas rate", RateExpressions.LiftGas, TempVar, Constraint.ConstraintTypes.LessThanOrEquals)
        ' The lift-gas-used constraint is added only when its rate expression has variables,
        ' because a constraint over an empty expression would not involve any flow.
        If RateExpressions.LiftGasUsed.VariableCoefficients.Count > 0 Then
            TempVar = Me.MaxLiftGasUsedRateInCalculations(False)
            If Not Double.IsNaN(TempVar) Then SetUpSingleRateConstraint("max lift-gas used rate", RateExpressions.LiftGasUsed, TempVar, Constraint.ConstraintTypes.LessThanOrEquals)
        End If

        TarGasRate = Me.ForecastProperties.TGLRConstraint
        If Not Double.IsNaN(TarGasRate) Then
            CurrentConstraint = New Constraint(Me)
            CurrentConstraint.Name = Name & " minimum TGLR"
            CurrentConstraint.ConstraintFunction.AddLinearExpression(1, RateExpressions.TotalGas)
            ' This encodes total gas − TGLR × (oil + water) ≥ 0. Example: a TGLR of 100 with a
            ' liquid rate of 50 requires at least 5000 of total gas.
            CurrentConstraint.ConstraintFunction.AddLinearExpression(-TarGasRate, RateExpressions.Oil)
            CurrentConstraint.ConstraintFunction.AddLinearExpression(-TarGasRate, RateExpressions.Water)
            CurrentConstraint.ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
            CurrentConstraint.ValueofConstraint = 0
            ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(CurrentConstraint)
        End If

        TempVarProdGasRate = Me.MaxProdGasRateInCalculations
        TempVar = Me.MaxTotalGasRateInCalculations
        ' When produced gas is indeterminate (taken equal to total gas), the lower of the two gas
        ' ceilings is applied to total gas alone. Setting the produced-gas value to NaN then
        ' prevents a second constraint on the same flow. A NaN produced-gas ceiling fails the <
        ' test and leaves the total-gas ceiling in place.
        If ProdGasIsIndeterminate Then
            If Double.IsNaN(TempVar) OrElse TempVarProdGasRate < TempVar Then TempVar = TempVarProdGasRate
            TempVarProdGasRate = Double.NaN
        End If

        GasRate = TempVar
        If Not Double.IsNaN(GasRate) Then SetUpSingleRateConstraint("max total gas rate", RateExpressions.TotalGas, GasRate, Constraint.ConstraintTypes.LessThanOrEquals)

        GasRate = TempVarProdGasRate
        If Not Double.IsNaN(GasRate) Then SetUpSingleRateConstraint("max produced gas rate", RateExpressions.ProdGas, GasRate, Constraint.ConstraintTypes.LessThanOrEquals)

        TempVar = Me.MaxGhgRateInCalculations
        If Not Double.IsNaN(TempVar) Then SetUpSingleRateConstraint("max GHG rate", RateExpressions.GHG, TempVar, Constraint.ConstraintTypes.LessThanOrEquals)

        TempVar = Me.MaxUdfRateInCalculations
        If Not Double.IsNaN(TempVar) Then SetUpSingleRateConstraint("max user-defined fluid rate", RateExpressions.UserDefinedFluid, TempVar, Constraint.ConstraintTypes.LessThanOrEquals)

        Dim WaterCutConstraint As Double = Me.ForecastProperties.WaterCutConstraint
        If Not Double.IsNaN(WaterCutConstraint) Then
            CurrentConstraint = New Constraint(Me)
            CurrentConstraint.Name = Name & " water-cut"
            ' Rearranging (1 − wc) × water − wc × oil against zero gives water / (oil + water)
            ' compared with wc. Example: with wc = 0.9 under "less than or equals", water ≤ 9 ×
            ' oil.
            CurrentConstraint.ConstraintFunction.AddLinearExpression(1 - WaterCutConstraint, RateExpressions.Water)
            CurrentConstraint.ConstraintFunction.AddLinearExpression(-WaterCutConstraint, RateExpressions.Oil)
            CurrentConstraint.ConstraintType = Me.ForecastProperties.TopChoke.ConstraintType
            CurrentConstraint.ValueofConstraint = 0
            ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(CurrentConstraint)
        End If

        TempVarProdGasRate = Me.ForecastProperties.PGORConstraint
        TempVar = Me.ForecastProperties.TGORConstraint
        ' With produced gas equal to total gas, the PGOR and TGOR targets are merged into a single
        ' TGOR constraint. A NaN TGOR takes the PGOR value.
        If ProdGasIsIndeterminate Then
            If Double.IsNaN(TempVar) Then
                TempVar = TempVarProdGasRate
            Else
                Select Case Me.ForecastProperties.TopChoke.ConstraintType

                    ' For an upper bound the smaller ratio is stricter. A NaN PGOR fails the
                    ' comparison, so TGOR is kept.
                    Case Constraint.ConstraintTypes.LessThanOrEquals
                        If TempVarProdGasRate < TempVar Then TempVar = TempVarProdGasRate

                    ' For a lower bound the larger ratio is stricter.
                    Case Constraint.ConstraintTypes.MoreThanOrEquals
                        If TempVarProdGasRate > TempVar Then TempVar = TempVarProdGasRate

                    Case Else
                        ' Two equality targets cannot both hold on the same flow, so differing
                        ' non-NaN values raise an error instead of producing an infeasible
                        ' problem.
                        If Not Double.IsNaN(TempVarProdGasRate) And TempVarProdGasRate <> TempVar Then Throw New ApplicationException(Name & " - you cannot have differing PGOR and TGOR equality constraints in a Node where produced gas is taken to be equal to total gas. ")

                End Select
            End If
            TempVarProdGasRate = Double.NaN
        End If

        If Not Double.IsNaN(TempVar) Then
            CurrentConstraint = New Constraint(Me)
            CurrentConstraint.Name = Name & " TGOR"
            CurrentConstraint.ConstraintFunction.AddLinearExpression(1, RateExpressions.TotalGas)
            ' This encodes total gas − TGOR × oil compared with 0, which means total gas compared
            ' with TGOR × oil.
            CurrentConstraint.ConstraintFunction.AddLinearExpression(-TempVar, RateExpressions.Oil)
            CurrentConstraint.ConstraintType = Me.ForecastProperties.TopChoke.ConstraintType
            CurrentConstraint.ValueofConstraint = 0
            ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(CurrentConstraint)
        End If

        ' After a merge this value is NaN, so a PGOR constraint is added only when produced gas is
        ' tracked separately from total gas.
        If Not Double.IsNaN(TempVarProdGasRate) Then
            CurrentConstraint = New Constraint(Me)
            CurrentConstraint.Name = Name & " PGOR"
            CurrentConstraint.ConstraintFunction.AddLinearExpression(1, RateExpressions.ProdGas)
            CurrentConstraint.ConstraintFunction.AddLinearExpression(-TempVarProdGasRate, RateExpressions.Oil)
            CurrentConstraint.ConstraintType = Me.ForecastProperties.TopChoke.ConstraintType
            CurrentConstraint.ValueofConstraint = 0
            ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(CurrentConstraint)
        End If

        ' The fraction constraints need composition rate expressions, so they are built only when
        ' the model tracks oil and gas composition.
        If ParentModel.TrackOilAndGasComposition Then
            Dim MaxCO2Fraction As Double = Me.ForecastProperties.CO2FractionConstraint
            If Not Double.IsNaN(MaxCO2Fraction) Then
                CurrentConstraint = New Constraint(Me)
                CurrentConstraint.Name = Name & " max CO2 fraction"
                CurrentConstraint.ConstraintFunction.AddLinearExpression(1, RateCompositionExpressions.CO2)
                ' CO2 − f × (sum of gas components) compared with 0 bounds CO2's share of the gas
                ' components by f.
                CurrentConstraint.ConstraintFunction.AddLinearExpression(-MaxCO2Fraction, RateCompositionExpressions.SumOfGasComponents)
                CurrentConstraint.ConstraintType = Me.ForecastProperties.TopChoke.ConstraintType
                CurrentConstraint.ValueofConstraint = 0
                ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(CurrentConstraint)
            End If
            Dim MaxH2SFraction As Double = Me.ForecastProperties.H2SFractionConstraint
            If Not Double.IsNaN(MaxH2SFraction) Then
                CurrentConstraint = New Constraint(Me)
                CurrentConstraint.Name = Name & " max H2S fraction"
                CurrentConstraint.ConstraintFunction.AddLinearExpression(1, RateCompositionExpressions.H2S)
                ' This bounds H2S's share of the gas components in the same way.
                CurrentConstraint.ConstraintFunction.AddLinearExpression(-MaxH2SFraction, RateCompositionExpressions.SumOfGasComponents)
                CurrentConstraint.ConstraintType = Me.ForecastProperties.TopChoke.ConstraintType
                CurrentConstraint.ValueofConstraint = 0
                ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(CurrentConstraint)
            End If

        End If

        ' With a non-"less than or equals" top choke, the Max...InCalculations properties returned
        ' curb limits only. The node's own production limits are therefore added here using the
        ' choke's type, scaled by the calendar-day factor but not by the time-step multiplier.
        If Me.ForecastProperties.TopChoke.ConstraintType <> Constraint.ConstraintTypes.LessThanOrEquals Then
            Dim TempVarSingleRate, SingleRate As Double
            Dim RE As LinearExpression

            TempVarSingleRate = Me.ForecastProperties.LiquidConstraint
            If Not Double.IsNaN(TempVarSingleRate) Then
                SingleRate = TempVarSingleRate * Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays
                RE = New LinearExpression("", 1, RateExpressions.Oil)
                RE.AddLinearExpression(1, RateExpressions.Water)
                SetUpSingleRateConstraint("liquid rate", RE, SingleRate, Me.ForecastProperties.TopChoke.ConstraintType)
            End If

            TempVarSingleRate = Me.ForecastProperties.OilConstraint
            If Not Double.IsNaN(TempVarSingleRate) Then
                SingleRate = TempVarSingleRate * Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays
                SetUpSingleRateConstraint("oil rate", RateExpressions.Oil, SingleRate, Me.ForecastProperties.TopChoke.ConstraintType)
            End If

            TempVarSingleRate = Me.ForecastProperties.WaterConstraint
            If Not Double.IsNaN(TempVarSingleRate) Then
                SingleRate = TempVarSingleRate * Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays
                SetUpSingleRateConstraint("water rate", RateExpressions.Water, SingleRate, Me.ForecastProperties.TopChoke.ConstraintType)
            End If

            TempVarSingleRate = Me.ForecastProperties.LiftGasConstraint
            If Not Double.IsNaN(TempVarSingleRate) Then
                SingleRate = TempVarSingleRate * Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays
                SetUpSingleRateConstraint("lift-gas rate", RateExpressions.LiftGas, SingleRate, Me.ForecastProperties.TopChoke.ConstraintType)
            End If

            TempVarSingleRate = Me.ForecastProperties.LiftGasUsedConstraint
            ' This limit is skipped when either the value is NaN or the lift-gas-used expression
            ' has no variables.
            If Not (Double.IsNaN(TempVarSingleRate) Or RateExpressions.LiftGasUsed.VariableCoefficients.Count = 0) Then
                SingleRate = TempVarSingleRate * Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays
                SetUpSingleRateConstraint("lift-gas rate", RateExpressions.LiftGasUsed, SingleRate, Me.ForecastProperties.TopChoke.ConstraintType)
            End If

            TempVarProdGasRate = Me.ForecastProperties.ProdGasConstraint
            TempVar = Me.ForecastProperties.TotalGasConstraint
            ' The produced-gas and total-gas limits are merged under the same rules as the
            ' PGOR/TGOR merge above: the larger value for a lower bound, and an error for
            ' differing equality values.
            If ProdGasIsIndeterminate Then
                If Double.IsNaN(TempVar) Then
                    TempVar = TempVarProdGasRate
                Else
                    Select Case Me.ForecastProperties.TopChoke.ConstraintType
                        Case Constraint.ConstraintTypes.LessThanOrEquals
                        Case Constraint.ConstraintTypes.MoreThanOrEquals
                            If TempVarProdGasRate > TempVar Then TempVar = TempVarProdGasRate
                        Case Else
                            If Not Double.IsNaN(TempVarProdGasRate) And TempVarProdGasRate <> TempVar Then Throw New ApplicationException(Name & " - you cannot have differing produced gas and total gas equality constraints in a Node where produced gas is taken to be equal to total gas. ")
                    End Select
                End If
                TempVarProdGasRate = Double.NaN

            End If

            ' After a merge, only this total-gas constraint remains.
            If Not Double.IsNaN(TempVar) Then
                SingleRate = TempVar * Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays
                SetUpSingleRateConstraint("total gas rate", RateExpressions.TotalGas, SingleRate, Me.ForecastProperties.TopChoke.ConstraintType)
            End If

            If Not Double.IsNaN(TempVarProdGasRate) Then
                Dim ProdGasRate As Double = TempVarProdGasRate * Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays
                SetUpSingleRateConstraint("produced gas rate", RateExpressions.ProdGas, ProdGasRate, Me.ForecastProperties.TopChoke.ConstraintType)
            End If

            Dim GhgConstraintValue As Double = Me.ForecastProperties.GhgConstraint
            If Not Double.IsNaN(GhgConstraintValue) Then
                Dim RateGHG = GhgConstraintValue * Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays
                SetUpSingleRateConstraint("GHG rate", RateExpressions.GHG, RateGHG, Me.ForecastProperties.TopChoke.ConstraintType)
            End If
            ' The node's own power limit is applied here using the choke's type. The earlier power
            ' constraint in SetUpRateConstraints is added as a "less than or equals" constraint.
            Dim PowerConstraintValue As Double = Me.ForecastProperties.PowerSuppliedConstraint
            If Not Double.IsNaN(PowerConstraintValue) Then
                Dim RateGHG = PowerConstraintValue * Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays
                SetUpSingleRateConstraint("power", RateExpressions.PowerSupplied, RateGHG, Me.ForecastProperties.TopChoke.ConstraintType)
            End If

            Dim UdfConstraintValue As Double = Me.ForecastProperties.UdfConstraint
            If Not Double.IsNaN(UdfConstraintValue) Then
                Dim RateUdf = UdfConstraintValue * Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays
                SetUpSingleRateConstraint("user-defined fluid rate", RateExpressions.UserDefinedFluid, RateUdf, Me.ForecastProperties.TopChoke.ConstraintType)
            End If

        End If

    End Sub

#End Region

#Region "Calculations in profile"
    ''' <summary>
    ''' Depth of this node in its network: the head node is generation 1 and each child is one more
    ''' than its parent. The value is computed by walking up the parent chain on each call.
    ''' </summary>
    Public ReadOnly Property Generation As Integer
        Get
            If Object.ReferenceEquals(ParentNetwork.HeadNode, Me) Then Return 1 Else Return ParentNode.Generation + 1
        End Get
    End Property
    ''' <summary>
    ''' Returns the stored manifold-pressure expression. The property is Overridable, so a subclass
    ''' can return a different expression.
    ''' </summary>
    Public Overridable ReadOnly Property ManifoldPressureLinearExpression As LinearExpression
        Get
            Return m_ManifoldPressureLinearExpression
        End Get
    End Property
    ''' <summary>
    ''' Pressure applied at the downstream side of this node's choke. It is taken from the boundary
    ''' pressure or the THP limit when there is no calculating parent, and otherwise from the
    ''' parent's manifold pressure, adjusted by the THP limit.
    ''' </summary>
    Public ReadOnly Property OutletPressureBeyondChoke As Double
        Get
            Dim PressureUpstreamOfChoke As Double

            ' A head node, or a node whose parent does not calculate pressures, has no usable
            ' upstream manifold pressure, so the network boundary pressure is used. A
            ' rate-limiting THP limit replaces it when one is set.
            If IsHeadNode OrElse Not ParentNode.ForecastProperties.IsCalculatingPressures Then

                If ForecastProperties.ThpLimitIsRateLimiting And Not Double.IsNaN(ForecastProperties.ThpLimit) Then
                    PressureUpstreamOfChoke = ForecastProperties.ThpLimit
                Else
                    PressureUpstreamOfChoke = ParentNetwork.ForecastProperties.BoundaryPressure
                End If

            Else

                PressureUpstreamOfChoke = ParentNode.ManifoldPressure
                ' in production networks, treat zero pressures as if they were actually zero,
                ' but in GL and WI networks, ignore upstream pressures that are zero
                If PressureUpstreamOfChoke = 0 And ParentNetwork.NetworkType <> Network.NetworkTypeList.ftProduction Then PressureUpstreamOfChoke = ParentNetwork.ForecastProperties.BoundaryPressure

                ' A rate-limiting THP limit acts as a floor in production networks and as a cap in
                ' other networks. Example: a parent manifold pressure of 30 with a THP limit of 40
                ' gives 40 in production and 30 elsewhere.
                If ForecastProperties.ThpLimitIsRateLimiting And Not Double.IsNaN(ForecastProperties.ThpLimit) Then
                    If ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                        If PressureUpstreamOfChoke < ForecastProperties.ThpLimit Then PressureUpstreamOfChoke = ForecastProperties.ThpLimit
                    Else
                        If PressureUpstreamOfChoke > ForecastProperties.ThpLimit Then PressureUpstreamOfChoke = ForecastProperties.ThpLimit
                    End If
                End If
            End If
            Return PressureUpstreamOfChoke
        End Get
    End Property
    ''' <summary>
    ''' After the base class has read its own values, the outlet and manifold pressures at the start
    ''' of the interval are restored from the stored profile.
    ''' </summary>
    Friend Overrides Sub ReadSolutionValuesFromDatabaseProfile(DbProfile As DatabaseProductionProfile, ByVal IndexOfStartOfInterval As Integer)
        Call MyBase.ReadSolutionValuesFromDatabaseProfile(DbProfile, IndexOfStartOfInterval)
        OutletPressure = DbProfile.OutPressure(IndexOfStartOfInterval)
        ManifoldPressure = DbProfile.ReservoirOrInPressure(IndexOfStartOfInterval)
    End Sub

#End Region

End Class
