' Copies the simplex solution for a node into its rate, composition and pressure fields, and
' creates the solver variables the node contributes before a solve. It also computes residuals
' that measure how far that linear solution strays from relations the solver only approximates:
' the exact pipeline pressure and the composition or fraction of flow split between parent and
' step parent. When the simplex has no feasible solution, it can shut in the node or eventually
' abandon it. Finally, it writes flow-pressure relations to the database. The residual and writing
' routines read RatesCD, RatesToParentCD, the composition fields and OutletPressure, so they
' reflect a solve only after ReadSolutionValuesFromVariablesAndExpressions has run.
Option Strict On
Imports Microsoft.VisualBasic.FileIO
Imports FutureUtilities
Imports FUTURE.ApplicationException

Imports System.Xml.Serialization


Partial Public Class Node
    Inherits Activity

#Region " FUTURE properties that are needed when solving the recipe and writing results "

#Region " Read-Write Properties "

#End Region

#End Region

#Region " FUTURE table read and solution reading procedures "

    ''' <summary>
    ''' Each field is filled from the CurrentValue of its matching expression, so this must run
    ''' after the simplex has set those values. For a node that is not producible, the rate sets,
    ''' lift gas, to-parent CO2/H2S and pressures are reset to new or zero values instead.
    ''' </summary>
    Public Overrides Sub ReadSolutionValuesFromVariablesAndExpressions()

        If IsProducible Then

            RatesCD.UserDefinedFluid = RateExpressions.UserDefinedFluid.CurrentValue
            RatesCD.PowerSupplied = RateExpressions.PowerSupplied.CurrentValue
            RatesCD.PowerUsed = RateExpressions.PowerUsed.CurrentValue
            RatesCD.PowerGenerated = RateExpressions.PowerGenerated.CurrentValue
            RatesCD.InjectionGas = RateExpressions.InjectionGas.CurrentValue
            RatesCD.InjectionWater = RateExpressions.InjectionWater.CurrentValue

            ' Oil, gas, water, composition, lift gas and GHG are only assigned in production
            ' networks. In other network types those fields of RatesCD keep whatever they held
            ' before this call.
            If ParentNetwork.NetworkType = FUTURE.Network.NetworkTypeList.ftProduction Then
                RatesCD.Oil = RateExpressions.Oil.CurrentValue

                RatesCD.TotalGas = RateExpressions.TotalGas.CurrentValue
                ' With an indeterminate produced gas, it is taken as all of the total gas.
                ' Otherwise it is capped at total gas, e.g. a solved produced gas of 105 with
                ' total gas 100 is stored as 100.
                If ProdGasIsIndeterminate Then
                    RatesCD.ProducedGas = RatesCD.TotalGas
                Else
                    RatesCD.ProducedGas = RateExpressions.ProdGas.CurrentValue
                    If RatesCD.ProducedGas > RatesCD.TotalGas Then RatesCD.ProducedGas = RatesCD.TotalGas
                End If

                RatesCD.Water = RateExpressions.Water.CurrentValue

                ' Liquid is derived here rather than read from an expression, so it always equals
                ' oil plus water for the current solution.
                RatesCD.Liquid = RatesCD.Oil + RatesCD.Water

                RatesToParentCD.Oil = RateToFromParentExpressions.Oil.CurrentValue
                RatesToParentCD.TotalGas = RateToFromParentExpressions.TotalGas.CurrentValue
                RatesToParentCD.Water = RateToFromParentExpressions.Water.CurrentValue
                RatesToParentCD.Liquid = RatesToParentCD.Oil + RatesToParentCD.Water
                ' Unlike RatesCD.ProducedGas above, the to-parent produced gas is not capped at
                ' the to-parent total gas.
                If ProdGasIsIndeterminate Then
                    RatesToParentCD.ProducedGas = RatesToParentCD.TotalGas
                Else
                    RatesToParentCD.ProducedGas = RateToFromParentExpressions.ProdGas.CurrentValue
                End If
                RatesToParentCD.UserDefinedFluid = RateToFromParentExpressions.UserDefinedFluid.CurrentValue

                ' Component rates are only read when the model tracks composition. Otherwise
                ' CO2CD, H2SCD and the other component fields keep earlier values.
                If ParentModel.TrackOilAndGasComposition Then
                    CO2CD = RateCompositionExpressions.CO2.CurrentValue
                    ' SumOfGasComponentsCD accumulates CO2, H2S, Other, N2 and C1 to C7, eleven
                    ' component rates in all. The gas and oil mass rates read below are not part
                    ' of this sum.
                    SumOfGasComponentsCD = CO2CD

                    H2SCD = RateCompositionExpressions.H2S.CurrentValue
                    SumOfGasComponentsCD += H2SCD

                    OtherCD = RateCompositionExpressions.Other.CurrentValue
                    SumOfGasComponentsCD += OtherCD

                    N2CDRate = RateCompositionExpressions.N2.CurrentValue
                    SumOfGasComponentsCD += N2CDRate

                    ' CiCDRate is used with indices 1 to 7 only, matching the loop below.
                    CiCDRate(1) = RateCompositionExpressions.C1.CurrentValue
                    CiCDRate(2) = RateCompositionExpressions.C2.CurrentValue
                    CiCDRate(3) = RateCompositionExpressions.C3.CurrentValue
                    CiCDRate(4) = RateCompositionExpressions.C4.CurrentValue
                    CiCDRate(5) = RateCompositionExpressions.C5.CurrentValue
                    CiCDRate(6) = RateCompositionExpressions.C6.CurrentValue
                    CiCDRate(7) = RateCompositionExpressions.C7.CurrentValue
                    For i = 1 To 7
                        SumOfGasComponentsCD += CiCDRate(i)
                    Next
                    GasMassCDRate = RateCompositionExpressions.GasMass.CurrentValue '20Aug2015
                    OilMassCDRate = RateCompositionExpressions.OilMass.CurrentValue '20Aug2015

                    ' Only the CO2 and H2S rates to the parent are read. These feed
                    ' SplitCO2FractionResidual and SplitH2SFractionResidual.
                    CO2ToParentCD = RateToFromParentCompositionExpressions.CO2.CurrentValue
                    H2SToParentCD = RateToFromParentCompositionExpressions.H2S.CurrentValue
                End If

                RatesCD.LiftGas = RateExpressions.LiftGas.CurrentValue
                RatesCD.LiftGasUsed = RateExpressions.LiftGasUsed.CurrentValue
                LiftGasFromParentRateCD = RateToFromParentExpressions.LiftGas.CurrentValue

                RatesCD.GHG = RateExpressions.GHG.CurrentValue

            End If

            ' A missing pressure expression means no pressure is solved for this node, so the
            ' pressure is reported as zero.
            If ManifoldPressureLinearExpression IsNot Nothing Then
                ManifoldPressure = ManifoldPressureLinearExpression.CurrentValue
            Else
                ManifoldPressure = 0.0
            End If

            If PipelineEndPressureExpression IsNot Nothing Then
                OutletPressure = PipelineEndPressureExpression.CurrentValue
            Else
                OutletPressure = 0.0
            End If

        Else
            ' A non-producible node gets empty rate sets. The component rates to the node itself
            ' (CO2CD, H2SCD, CiCDRate and so on) are not reset on this path.
            RatesCD = New DoubleFluidSet
            RatesToParentCD = New DoubleFluidSet
            LiftGasFromParentRateCD = 0.0
            CO2ToParentCD = 0.0
            H2SToParentCD = 0.0
            ManifoldPressure = 0.0
            OutletPressure = 0.0
        End If

        'if the node's rates aren't zero then take a record of them
        If Not RatesCD.IsAllZero(Tolerance:=1.0) Then LastNonZeroRatesCD = RatesCD + New DoubleFluidSet
        ' Because each record is only updated on non-zero rates, after a shut-in it still holds
        ' the rates of the last time-step with flow.
        If Not RatesToParentCD.IsAllZero(Tolerance:=1.0) Then
            LastNonZeroRatesToParentCD = RatesToParentCD + New DoubleFluidSet
        End If

    End Sub

#End Region

#Region " FUTURE recipe solution related procedures "

    ''' <summary>
    ''' Only enabled nodes get variables. Each gas-lift allocation variable is named with its
    ''' 1-based index, e.g. "W1 gas-lift (2)". Its Tag refers back to this node so the solver can
    ''' map a variable to its owner. The entity-specific hook runs last and can be overridden by
    ''' derived node types.
    ''' </summary>
    Public Sub SetupVariables()
        If ForecastProperties.Status = NodeStates.Enabled Then
            'relevant to all node types
            m_GasLiftAllocationVariables = New List(Of Variable)
            Dim l_GasLiftAllocationVariable As Variable
            ' With NumberOfGasLiftAllocationVariables at zero, the loop does not run and the list
            ' stays empty.
            For i = 1 To ForecastProperties.NumberOfGasLiftAllocationVariables
                l_GasLiftAllocationVariable = New Variable(Name & " gas-lift (" & i.ToString & ")")
                l_GasLiftAllocationVariable.Tag = Me
                GasLiftAllocationVariables.Add(l_GasLiftAllocationVariable)
            Next
            SetupVariables_EntitySpecfic()
        End If
    End Sub

    ''' <summary>
    ''' Forward variables enter with coefficient +1 and reverse-flow variables with -1, so each
    ''' expression carries the net flow from the step parent. For example, forward 30 and reverse 5
    ''' give 25. This relies on the variables created in SetupVariables_EntitySpecfic; any left
    ''' Nothing contribute no term.
    ''' </summary>
    Private Sub AddVariablesToFlowFromStepParentExpressions()

        If InjectionGasFromStepParentVariable IsNot Nothing Then _
            RateToFromStepParentExpressions.InjectionGas.AddVariable(1, InjectionGasFromStepParentVariable)
        If ReverseFlowInjectionGasFromStepParentVariable IsNot Nothing Then _
            RateToFromStepParentExpressions.InjectionGas.AddVariable(-1, ReverseFlowInjectionGasFromStepParentVariable)
        If InjectionWaterFromStepParentVariable IsNot Nothing Then _
            RateToFromStepParentExpressions.InjectionWater.AddVariable(1, InjectionWaterFromStepParentVariable)
        If ReverseFlowInjectionWaterFromStepParentVariable IsNot Nothing Then _
            RateToFromStepParentExpressions.InjectionWater.AddVariable(-1, ReverseFlowInjectionWaterFromStepParentVariable)
        If LiftGasFromStepParentVariable IsNot Nothing Then _
            RateToFromStepParentExpressions.LiftGas.AddVariable(1, LiftGasFromStepParentVariable)
        If ReverseFlowLiftGasFromStepParentVariable IsNot Nothing Then _
            RateToFromStepParentExpressions.LiftGas.AddVariable(-1, ReverseFlowLiftGasFromStepParentVariable)
        If PowerFromStepParentVariable IsNot Nothing Then _
            RateToFromStepParentExpressions.PowerSupplied.AddVariable(1, PowerFromStepParentVariable)
        If ReverseFlowPowerFromStepParentVariable IsNot Nothing Then _
            RateToFromStepParentExpressions.PowerSupplied.AddVariable(-1, ReverseFlowPowerFromStepParentVariable)

    End Sub

    ''' <summary>
    ''' Creates the optional variables for pressure, lift-gas supply, power generation and
    ''' step-parent flows. Each is tagged with this node and named after it so solver output can be
    ''' traced back. Which ones exist depends on ForecastProperties flags and on what the step
    ''' parent can receive.
    ''' </summary>
    Protected Overridable Sub SetupVariables_EntitySpecfic()
        'relevant to all node types

        If ForecastProperties.IsCalculatingPressures Then
            m_ThpGVar = New Variable(Name & " tubing-head (pipeline end) gauge pressure")
            m_ThpGVar.Tag = Me
            ' The extra variable for pressure at full pump/compressor operation exists only
            ' alongside the main pressure variable, when turndown is part of the pressure
            ' calculation.
            If ForecastProperties.IsPressureCalcWithTurndown Then
                m_ThpGwithoutTurndown = New Variable(Name & " tubing-head (pipeline end) gauge pressure at 100% pump/compressor operation")
                m_ThpGwithoutTurndown.Tag = Me
            End If
        Else
            ' Both pressure variables are cleared when pressures are not calculated, so variables
            ' from an earlier setup are not carried into this solve.
            m_ThpGVar = Nothing
            m_ThpGwithoutTurndown = Nothing
        End If

        If ForecastProperties.IsLiftGasProvider Then
            m_LiftGasSourceVariable = New Variable(Name & " lift-gas from production")
            m_LiftGasSourceVariable.Tag = Me
        End If

        If ForecastProperties.IsPowerGenerator Then
            PowerGeneratorVariable = New Variable(Name & " power generated")
            PowerGeneratorVariable.Tag = Me
        End If

        ' Each step-parent fluid gets a forward variable only if the step parent can receive that
        ' fluid. A reverse-flow variable is added as well only when ForecastProperties allows
        ' reversible step-parent flow.
        If StepParentNode IsNot Nothing Then

            If StepParentNode.IsCapableOfReceivingFlow.InjectionGas Then
                InjectionGasFromStepParentVariable = New Variable(Name & " InjectionGas From Step parent")
                InjectionGasFromStepParentVariable.Tag = Me
                If ForecastProperties.ReversibleStepParentFlow Then
                    ReverseFlowInjectionGasFromStepParentVariable = New Variable(Name & " Reverse Flow InjectionGas From Step parent")
                    ReverseFlowInjectionGasFromStepParentVariable.Tag = Me
                End If
            End If

            If StepParentNode.IsCapableOfReceivingFlow.InjectionWater Then
                InjectionWaterFromStepParentVariable = New Variable(Name & " InjectionWater From Step parent")
                InjectionWaterFromStepParentVariable.Tag = Me
                If ForecastProperties.ReversibleStepParentFlow Then
                    ReverseFlowInjectionWaterFromStepParentVariable = New Variable(Name & " Reverse Flow InjectionWater From Step parent")
                    ReverseFlowInjectionWaterFromStepParentVariable.Tag = Me
                End If
            End If

            If StepParentNode.IsCapableOfReceivingFlow.LiftGas Then
                LiftGasFromStepParentVariable = New Variable(Name & " LiftGas From Step parent")
                LiftGasFromStepParentVariable.Tag = Me
                If ForecastProperties.ReversibleStepParentFlow Then
                    ReverseFlowLiftGasFromStepParentVariable = New Variable(Name & " Reverse Flow LiftGas From Step parent")
                    ReverseFlowLiftGasFromStepParentVariable.Tag = Me
                End If
            End If

            If StepParentNode.IsCapableOfReceivingFlow.PowerSupplied Then
                PowerFromStepParentVariable = New Variable(Name & " Power From Step parent")
                PowerFromStepParentVariable.Tag = Me
                If ForecastProperties.ReversibleStepParentFlow Then
                    ReverseFlowPowerFromStepParentVariable = New Variable(Name & " Reverse Flow Power From Step parent")
                    ReverseFlowPowerFromStepParentVariable.Tag = Me
                End If
            End If
        End If
    End Sub

#End Region

#Region " Node.ConstraintsEffect stuff "

    Public Sub WriteConstraintsEffectToDatabase()
        ' Single quotes in the node name are doubled so it stays one SQL string literal, e.g. A'B
        ' becomes A''B. The row is matched on both run ID and node name.
        Dim sqlstr = "UPDATE GUIPlatforms Set ConstraintsEffect = '" & ConstraintsEffect.ToString & "' WHERE Run = '" & ParentModel.ID & "' AND Node = '" & Replace(Name, "'", "''") & "'"
        ParentModel.Database.Execute(sqlstr, False)
    End Sub
#End Region

#Region " Database Read / Write procedures "

    Friend Overrides Sub UpdateReportingProfile()
        ' This relies on the ordering of NodeStates: statuses ranked below
        ' ShutInForCurrentTimestep do not update the reporting profile.
        If ForecastProperties.Status >= NodeStates.ShutInForCurrentTimestep Then MyBase.UpdateReportingProfile()
    End Sub

#End Region

#Region " Recipe Solving Procedures "

    ''' <summary>
    ''' Tests whether this branch blocks a feasible solution by shutting it in, refreshing the
    ''' network's producible collections so the solver sees the change, and re-solving. Afterwards
    ''' the status is set to Enabled, not to whatever it was before, and the collections are
    ''' refreshed again. A True result is logged and returned. A non-producible node is not tested
    ''' and gives False.
    ''' </summary>
    Friend Function CheckIfBranchContainsACauseOfNoFeasibleSolution() As Boolean

        Dim l_result = False

        If IsProducible Then
            ForecastProperties.Status = NodeStates.ShutInForCurrentTimestep
            ParentNetwork.UpdateProduciblesCollections()

            l_result = ParentModel.MeAsForecastRun.SolveSimplex

            ForecastProperties.Status = NodeStates.Enabled
            ParentNetwork.UpdateProduciblesCollections()
        End If

        If l_result Then
            Dim l_logentry = New LogEntry
            With l_logentry
                .AboutEntity = Me
                .TextOfEntry = "Calculation problem does not occur when the branch headed by '" & Name & "' is shut in."
            End With
            l_logentry.WriteAndClear()
        End If

        CheckIfBranchContainsACauseOfNoFeasibleSolution = l_result

    End Function

    Private ReadOnly Property MaxNumberOfShutsinsBecauseOfNoFeasibleSolution() As Integer
        Get
            ' For base nodes and multi-completion wells, the limit falls as the number of
            ' producible base nodes grows. Up to 10 nodes allow 50 shut-ins. From 11 to 250 the
            ' limit is 500 divided by the count with integer division, e.g. 11 gives 45, 40 gives
            ' 12, 250 gives 2. Above 250 it is 2. Other node types have no practical limit.
            If NodeTypeIsBase Or ForecastProperties.IsMultiCompletionWell Then
                Dim l_NumProducibleBaseNodes As Integer = ParentNetwork.ProducibleBaseNodes.Count
                'The maximum number of shutins is determined by the nunber of wells in a production network.
                'This is roughly the number of shutins required to rule out each producible in turn.
                'It turns out that the number of shutins cannot be predetermined and is variable (in an unpredictable way)
                'dependant on rules concerning the end of flow etc.  For large networks (with more than 250 producibles)
                'the number of shutins required can be large and is usually less than (l_NumProducibleBaseNodes/2)-1.
                If l_NumProducibleBaseNodes <= 10 Then
                    MaxNumberOfShutsinsBecauseOfNoFeasibleSolution = 50
                ElseIf l_NumProducibleBaseNodes <= 250 Then
                    ' In this branch the count is at least 11, so the integer division cannot be
                    ' by zero.
                    MaxNumberOfShutsinsBecauseOfNoFeasibleSolution = 500 \ ParentNetwork.ProducibleBaseNodes.Count
                Else
                    MaxNumberOfShutsinsBecauseOfNoFeasibleSolution = 2
                End If
            Else
                MaxNumberOfShutsinsBecauseOfNoFeasibleSolution = Integer.MaxValue
            End If
        End Get
    End Property
    ''' <summary>
    ''' Each call increments the node's count. While it is within
    ''' MaxNumberOfShutsinsBecauseOfNoFeasibleSolution, the node is logged and shut in for the
    ''' current time-step only. Once the limit is exceeded, the node is abandoned instead. Wells are
    ''' logged as warnings, while other nodes are logged as calculation problems and also flag the
    ''' model as having encountered problems.
    ''' </summary>
    Friend Overrides Sub ShutInAsCauseOfNoFeasibleSolution()
        n_ShutInAsCauseOfNoFeasibleSolution += 1
        If n_ShutInAsCauseOfNoFeasibleSolution <= MaxNumberOfShutsinsBecauseOfNoFeasibleSolution Then
            Dim logEntry = New LogEntry
            With logEntry
                .AboutEntity = Me
                If Not (NodeTypeIsBase Or ForecastProperties.IsMultiCompletionWell) Then
                    .EntryType = LogEntry.EntryTypes.Calculation_Problem
                    .TextOfEntry = "Node " & Name & " is identified as a cause of there being no feasible Simplex solution, hence shut-in for the current time-step."
                Else
                    .EntryType = LogEntry.EntryTypes.Calculation_Warning
                    .TextOfEntry = "Well " & Name & " is identified as a cause of there being no feasible Simplex solution, hence shut-in for the current time-step."
                End If
            End With
            logEntry.WriteAndClear()
            logEntry = Nothing
            ForecastProperties.Status = NodeStates.ShutInForCurrentTimestep
        Else
            Dim l_strAbandonmentReason As String
            If Not (NodeTypeIsBase Or ForecastProperties.IsMultiCompletionWell) Then
                ParentModel.ProblemsEncounteredDuringCalculation = True
                l_strAbandonmentReason = "PROBLEM - Node identified as cause of repeated failure of Simplex calculations"
            Else
                l_strAbandonmentReason = "Identified as cause of repeated failure of Simplex calculations"
            End If
            Abandon(l_strAbandonmentReason) 'no point hanging around is the node can't be included in calculations.
        End If
    End Sub

#End Region

#Region " Node Enforcements Calculation procedures "

    Friend Overrides Sub WriteResultsToDatabase_Uncompressed()
        'Can not guarantee that rates-split types can be determined for shut in wells because
        'branches headed by the wells may well have been abandoned.
        If ForecastProperties.Status >= NodeStates.ShutInForCurrentTimestep Then MyBase.WriteResultsToDatabase_Uncompressed()
    End Sub

    ''' <summary>
    ''' Interpolates linearly from FractionAtZeroPressure at zero outlet pressure to 1 at the
    ''' choke's reference pressure. For example, fraction 0.2, outlet 50 and reference 100 give 0.8
    ''' * 0.5 + 0.2 = 0.6. Outlet pressures above the reference give a factor above 1. Without
    ''' pressure calculation or a pressure-proportional choke, the factor is 1.
    ''' </summary>
    Friend ReadOnly Property ConstraintPressureScalingFactor As Double
        Get
            Dim result As Double
            If ForecastProperties.IsCalculatingPressures And ForecastProperties.TopChoke.IsProportionalToPressure Then
                Dim l_FracAtZeroPressure = ForecastProperties.TopChoke.FractionAtZeroPressure
                result = (1 - l_FracAtZeroPressure) * OutletPressure / ForecastProperties.TopChoke.ReferencePressure + l_FracAtZeroPressure
            Else
                result = 1.0
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Measures how far the linear pressure approximation used by the solver is from the exact
    ''' manifold pressure at the solved rates, as an absolute difference. For example, exact 52.3
    ''' and linear 50.0 give 2.3. Zero is returned when pressures are not calculated, no pressure
    ''' table is in use, or the total to-parent oil, gas and water is within 1e-6 of zero.
    ''' </summary>
    Public Overridable Function PressureResidual() As Double
        If Not ForecastProperties.IsCalculatingPressures OrElse PressureTableCalculationInUse Is Nothing OrElse _
                                                                 Utilities.IsWithinTolerance(RatesToParentCD.Oil + RatesToParentCD.TotalGas + RatesToParentCD.Water, 0, 0.000001) Then
            'a = 0 If rates are zero
            Return 0
        End If
        Dim ManifoldBhpForSelectedRates, ManifoldBhpForSelectedRates_Reference As Double
        Dim deltaPressure = Math.Abs(OutletPressure - OutletPressureBeyondChoke)
        ' After the first simplex iteration, a gap of more than 1 between the outlet pressure and
        ' the pressure beyond the choke also yields zero rather than a residual.
        If ParentModel.MeAsForecastRun.SimplexIteration > 1 And deltaPressure > 1 Then
            'This is believed to be a dependency, but these values should be updated or the constraint removed 
            'postSimplexPressureUpdate on next call to iterator
            Return 0
        End If

        ' Rates are converted from calendar-day rates with multiplier to operating-day rates
        ' without it before entering the pressure tables, so all four inputs share those units.
        Dim l_Oil = RatesToParentCD.Oil * FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier
        ' Lift gas is taken out of the gas argument and passed on its own, e.g. total gas 120 with
        ' lift gas 20 gives a gas input of 100 and a lift-gas input of 20.
        Dim l_Gas = (RatesToParentCD.TotalGas - RatesCD.LiftGas) * FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier
        Dim l_Water = RatesToParentCD.Water * FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier
        Dim l_LiftGas = RatesCD.LiftGas * FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier

        If ForecastProperties.PressureCalcType = NodeProperties.PressureCalcTypes.VfpTable Then
            With PipelineTableCalculation.Pipeline_Table
                Dim BoundsInformation = .IsOutsideTableBounds_Rates(l_Oil, l_Gas, l_Water, OutletPressureBeyondChoke, l_LiftGas)

                If BoundsInformation.IsOutside Then
                    ' The out-of-bounds warning is given at most once per node, because the flag
                    ' set below is not cleared here. It is also given only after the run has been
                    ' solved and not while impacts are being calculated. Out-of-bounds rates still
                    ' return zero even when nothing is logged.
                    If BoundsInformation.IsToBeReported And Not m_OutsideTableBoundsWarningGiven _
                    And ParentModel.MeAsForecastRun.HasBeenSolved _
                    And Not ParentModel.MeAsForecastRun.IsCalculatingImpacts Then
                        Dim l_text = "The pipeline table (VFP table) calculation has encountered rates or fluid fractions outside the bounds of the table. " & BoundsInformation.Message
                        Dim l_logentry = New LogEntry With _
                        {.AboutEntity = Me, .EntryType = LogEntry.EntryTypes.Calculation_Warning, .TextOfEntry = l_text}
                        l_logentry.WriteAndClear()
                        m_OutsideTableBoundsWarningGiven = True
                    End If
                    'now a = 0 if ouside table bounds
                    Return 0 'no point in doing the calcn below...
                End If

            End With
        End If

        With PressureTableCalculationInUse
            ' The same rates and pressure go into both the exact and the linear-approximation
            ' calculations, so the difference reflects only the approximation.
            ManifoldBhpForSelectedRates = .ManifoldPressure_Exact(l_Oil, l_Gas, l_Water, OutletPressureBeyondChoke, l_LiftGas)
            ManifoldBhpForSelectedRates_Reference = .ManifoldPressure_LinearApproximation(l_Oil, l_Gas, l_Water, OutletPressureBeyondChoke, l_LiftGas)
        End With

        Dim PressureResidualDiff = Math.Abs(ManifoldBhpForSelectedRates - ManifoldBhpForSelectedRates_Reference)
        Return PressureResidualDiff  'eg if ManifoldPressure = 50 psia then residual of the order of 0.005 should not affect the fractions.

    End Function

#Region " Split Residual procedures "

    ''' <summary>
    ''' Compares the CO2 fraction of the gas going to the parent with the CO2 fraction of the node's
    ''' total gas. It only does this when composition is tracked, a step-parent split applies, total
    ''' gas exceeds 0.001, and both parent and child streams carry more than 0.1% of the total gas.
    ''' For example, total 1000 with 400 to the parent and CO2 of 50 overall and 20 to the parent
    ''' gives 0.05 against 0.05. In all other cases the result is 0.
    ''' </summary>
    Public Function SplitCO2FractionResidual() As Double
        Dim Residual As Double = 0
        If ParentModel.TrackOilAndGasComposition Then
            If Not NoFlowExpressionsNeededToFromStepParent Then 'Note that NoFlowExpressions currently excludes not producible
                If ForecastProperties.TopChoke.FractionToStepParent <> 0 Then
                    If RatesCD.TotalGas > 0.001 Then
                        Dim TotalGasRateToParent = RatesToParentCD.TotalGas
                        Dim TotalGasRateToChild = RatesCD.TotalGas - TotalGasRateToParent
                        Dim LimitingFractionTotalGasToParent = 0.001 'value is fractional.
                        If (TotalGasRateToParent > LimitingFractionTotalGasToParent * RatesCD.TotalGas) And _
                           (TotalGasRateToChild > LimitingFractionTotalGasToParent * RatesCD.TotalGas) Then
                            'calculation only useful if gas clearly flows to both parent and child.
                            'i.e. calculate only if both Gas flow rates are > l_LimitingFractionTotalGasToParent*RatesCD.TotalGas
                            Dim CO2FractionToParent = CO2ToParentCD / TotalGasRateToParent
                            'Assuming fractionation assumes differences in all component all component fractions, this is the key calculation:
                            Dim CO2FractionTotalGas = CO2CD / RatesCD.TotalGas
                            Residual = Utilities.FractionalDifference(CO2FractionToParent, CO2FractionTotalGas)
                            'enforce zero composition if gas flow to parent is zero and for CO2 flow too
                            Dim l_CO2ToChildFlow = (CO2CD - CO2ToParentCD)
                            ' A residual of 1 flags an inconsistent solution: the CO2 to parent or
                            ' child is below -0.001, or it exceeds that stream's gas by more than
                            ' 0.001. For example, CO2 to the parent of 420 with 400 of gas to the
                            ' parent triggers it. This check runs only when gas clearly flows both
                            ' ways.
                            If l_CO2ToChildFlow < -0.001 Or CO2ToParentCD < -0.001 Or _
                                     l_CO2ToChildFlow > TotalGasRateToChild + 0.001 Or CO2ToParentCD > TotalGasRateToParent + 0.001 Then
                                'The constraints for CO2 and gas flows and are incompatible.
                                Residual = 1
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Return Residual
    End Function


    ''' <summary>
    ''' Works like SplitCO2FractionResidual for H2S, with the same guards on composition tracking,
    ''' split type, total gas and a 0.1% minimum in each stream.
    ''' </summary>
    Public Function SplitH2SFractionResidual() As Double
        Dim Residual As Double = 0
        If ParentModel.TrackOilAndGasComposition Then

            If Not NoFlowExpressionsNeededToFromStepParent Then 'Note that NoFlowExpressions currently excludes not producible
                If ForecastProperties.TopChoke.FractionToStepParent <> 0 Then
                    If RatesCD.TotalGas > 0.001 Then
                        Dim TotalGasRateToParent = RatesToParentCD.TotalGas
                        Dim TotalGasRateToChild = RatesCD.TotalGas - TotalGasRateToParent
                        Dim LimitingFractionTotalGasToParent = 0.001 'value is fractional.
                        If (TotalGasRateToParent > LimitingFractionTotalGasToParent * RatesCD.TotalGas) And _
                           (TotalGasRateToChild > LimitingFractionTotalGasToParent * RatesCD.TotalGas) Then
                            'calculation only useful if gas clearly flows to both parent and child.
                            'i.e. calculate only if both Gas flow rates are > l_LimitingFractionTotalGasToParent*RatesCD.TotalGas
                            Dim H2SFractionToParent = H2SToParentCD / TotalGasRateToParent
                            'Assuming fractionation assumes differences in all component all component fractions, this is the key calculation:
                            Dim H2SFractionTotalGas = H2SCD / RatesCD.TotalGas
                            Residual = Utilities.FractionalDifference(H2SFractionToParent, H2SFractionTotalGas)
                        End If
                        'enforce zero composition if gas flow to parent is zero and for H2S too
                        If (H2SCD - H2SToParentCD < -0.000000001) Or (H2SToParentCD < -0.000000001) Then
                            'The constraints for H2S and gas flows and are incompatible.
                            Residual = 1
                        End If
                    End If
                End If
            End If
        End If
        Return Residual
    End Function

    ''' <summary>
    ''' Compares the produced-gas fraction of the gas sent to the parent with the produced-gas
    ''' fraction of the node's total gas. It does not depend on composition tracking, but it is
    ''' skipped when produced gas is indeterminate, since that case sets produced gas equal to total
    ''' gas.
    ''' </summary>
    Public Function SplitProdGasFractionResidual() As Double
        Dim Residual As Double = 0

        If Not NoFlowExpressionsNeededToFromStepParent Then 'Note that NoFlowExpressions currently excludes not producible
            If Not ProdGasIsIndeterminate Then
                If ForecastProperties.TopChoke.FractionToStepParent <> 0 Then
                    If RatesCD.TotalGas > 0.001 Then
                        Dim TotalGasRateToParent = RatesToParentCD.TotalGas
                        Dim TotalGasRateToChild = RatesCD.TotalGas - TotalGasRateToParent
                        Dim LimitingFractionTotalGasToParent = 0.001 'value is fractional.
                        If (TotalGasRateToParent > LimitingFractionTotalGasToParent * RatesCD.TotalGas) And _
                           (TotalGasRateToChild > LimitingFractionTotalGasToParent * RatesCD.TotalGas) Then
                            'calculation only useful if gas clearly flows to both parent and child.
                            'i.e. calculate only if both Gas flow rates are > l_LimitingFractionTotalGasToParent*RatesCD.TotalGas
                            Dim ProdGasFractionToParent = RatesToParentCD.ProducedGas / TotalGasRateToParent
                            'Assuming fractionation assumes differences in all component all component fractions, this is the key calculation:
                            Dim ProdGasFractionTotalGas = RatesCD.ProducedGas / RatesCD.TotalGas
                            Residual = Utilities.FractionalDifference(ProdGasFractionToParent, ProdGasFractionTotalGas)
                        End If
                        'enforce zero composition if gas flow to parent is zero and for ProdGas too

                        Dim l_ProdGasToChildFlow As Double = (RatesCD.ProducedGas - RatesToParentCD.ProducedGas)
                        ' These bounds use a tolerance of 1.0 in rate units rather than the 0.001
                        ' of the CO2 check, and they apply whenever total gas exceeds 0.001.
                        ' Produced gas to the parent or child below -1, or above its stream's
                        ' total gas by more than 1, gives a residual of 1.
                        If RatesToParentCD.ProducedGas < -1.0 Or l_ProdGasToChildFlow < -1.0 Or _
                            l_ProdGasToChildFlow > TotalGasRateToChild + 1.0 Or _
                            RatesToParentCD.ProducedGas > RatesToParentCD.TotalGas + 1.0 Then
                            'The constraints for ProdGas and gas flows and are incompatible.
                            Residual = 1
                        End If
                    End If
                End If
            End If
        End If
        Return Residual
    End Function

    ''' <summary>
    ''' For a single-variable split, oil, water and gas should reach the parent and the child in the
    ''' same proportions. The residual is the largest FractionalDifference among the three
    ''' fractions. For example, parent 30/10/60 and child 60/20/120 give fractions of 0.3, 0.1 and
    ''' 0.6 on both sides. Splits of any other type return 0.
    ''' </summary>
    Public Function SplitSingleVariableFractionResidual() As Double
        Dim Residual As Double = 0

        If Not NoFlowExpressionsNeededToFromStepParent Then 'Note that NoFlowExpressions currently excludes not producible
            If ForecastProperties.TopChoke.FractionToStepParent = Choke.FractionToStepParentOptions.SingleVariableFraction Then
                Dim TotalGasRateToParent = RatesToParentCD.TotalGas
                Dim TotalGasRateToChild = RatesCD.TotalGas - TotalGasRateToParent

                Dim OilRateToParent = RatesToParentCD.Oil
                Dim OilRateToChild = RatesCD.Oil - OilRateToParent

                Dim WaterRateToParent = RatesToParentCD.Water
                Dim WaterRateToChild = RatesCD.Water - WaterRateToParent

                'Compute the total liquid and gas rates to parent and child.
                Dim TotalLiquidRateToParent = OilRateToParent + WaterRateToParent + TotalGasRateToParent
                Dim TotalLiquidRateToChild = OilRateToChild + WaterRateToChild + TotalGasRateToChild


                ' Fractions are only compared when each stream's combined oil, water and gas
                ' exceeds 1, which avoids dividing by a near-zero total.
                If TotalLiquidRateToParent > 1 And TotalLiquidRateToChild > 1 Then
                    Dim OilFractionToParent = OilRateToParent / TotalLiquidRateToParent
                    Dim OilFractionToChild = OilRateToChild / TotalLiquidRateToChild
                    Residual = Utilities.FractionalDifference(OilFractionToParent, OilFractionToChild)

                    Dim WaterFractionToParent = WaterRateToParent / TotalLiquidRateToParent
                    Dim WaterFractionToChild = WaterRateToChild / TotalLiquidRateToChild
                    Residual = Utilities.Max(Residual, Utilities.FractionalDifference(WaterFractionToParent, WaterFractionToChild))

                    Dim GasFractionToParent = TotalGasRateToParent / TotalLiquidRateToParent
                    Dim GasFractionToChild = TotalGasRateToChild / TotalLiquidRateToChild
                    Residual = Utilities.Max(Residual, Utilities.FractionalDifference(GasFractionToParent, GasFractionToChild))
                End If

                ' Any child rate below -1 overrides the residual with 1 and records the start date
                ' of the current time-step.
                If OilRateToChild < -1 Or WaterRateToChild < -1 Or TotalGasRateToChild < -1 Then
                    m_DateOfLastEncounterOfNegativeRatesInSingleVariableSplit = ParentModel.MeAsForecastRun.Date_StartOfCurrentTimeStep
                    'Either Future should allow negative rates at some nodes (rather than branches),
                    'or a solution to would be to add a tuning parameter to be applied to the "Residual feedback"
                    'coefficients set on the constraint.  This paremeter should reduce the slope of the feedback at zero
                    'for gasflows below, say, 10MMscfpd.   Then allowing a slight negative flow at zero slope
                    'would disturb the calculation when gas flows are high.
                    Residual = 1 'The constraints for Split flows and total flows are incompatible.
                End If

                ' Negative rates to the parent are only treated this way when parent flow is not
                ' reversible. With reversible parent flow, negative parent rates are accepted.
                If Not ForecastProperties.ReversibleParentFlow AndAlso (OilRateToParent < -1 Or WaterRateToParent < -1 Or TotalGasRateToParent < -1) Then
                    m_DateOfLastEncounterOfNegativeRatesInSingleVariableSplit = ParentModel.MeAsForecastRun.Date_StartOfCurrentTimeStep
                    Residual = 1 'The constraints for Split flows and total flows are incompatible.
                End If
            End If
        End If

        Return Residual
    End Function
#End Region

    ''' <summary>
    ''' Returns the number of values written for this node, or 0. Nothing is written when pressures
    ''' are not calculated, the status is at or below ShutInForCurrentTimestep, or a base node's
    ''' maximum fluid rate is zero. Otherwise it writes when reporting is flagged or when
    ''' PressureResidual exceeds MaxPressureResidual, so the residual must reflect the latest
    ''' solution values.
    ''' </summary>
    Friend Function WriteFlowPressureRelnsToDatabaseIfNecessary() As Integer
        If Not ForecastProperties.IsCalculatingPressures OrElse ForecastProperties.Status <= NodeStates.ShutInForCurrentTimestep _
        OrElse (NodeTypeIsBase AndAlso AsWellSegment.MaxFluidRateCD = 0) Then Return 0
        ' Want to write if node is being reported or there is a large residual
        If ReportFlowPressureRelationFlag Or (PressureTableCalculationInUse IsNot Nothing AndAlso PressureResidual() > ForecastProperties.MaxPressureResidual) Then
            Dim l_noOfValues As Integer
            ' The run's shared insertion object is reused for every node. Its table and key values
            ' are overwritten here before each writer adds its own columns.
            Dim fprSqlInsert = ParentModel.MeAsForecastRun.SqlInsertionForFPR
            fprSqlInsert.TableName = "FlowPressureArrays"
            fprSqlInsert.ChangeValue("Run", ParentModel.ID)
            fprSqlInsert.ChangeValue("Name", Name)
            fprSqlInsert.ChangeValue("DatePoint", ParentModel.MeAsForecastRun.Date_StartOfCurrentTimeStep)
            l_noOfValues += WriteManifoldOrReservoirFlowPressureRelation(fprSqlInsert)
            l_noOfValues += WritePipeEndFlowPressureRelation(fprSqlInsert)
            Return l_noOfValues
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Only the Linear type, and the VfpTable type when a pipeline table calculation exists, write
    ''' anything. All other cases fall through to return 0.
    ''' </summary>
    Private Function WritePipeEndFlowPressureRelation(fprSqlInsert As SqlInsertionForFlowPressureRelation) As Integer
        ' Returns the number of values written or 0 if an error of some sort
        Select Case ForecastProperties.PressureCalcType
            Case NodeProperties.PressureCalcTypes.Linear
                Return WriteLinearPipeFlowPressureRelation(fprSqlInsert)
            Case NodeProperties.PressureCalcTypes.VfpTable
                If PipelineTableCalculation IsNot Nothing Then Return WritePipelineTableFlowPressureRelation(fprSqlInsert)
            Case NodeProperties.PressureCalcTypes.CompressionRatioVsGasRateTable
                'NOT YET IMPLEMENTED IN CALCULATIONS
            Case NodeProperties.PressureCalcTypes.HeadVsLiquidRateTable
                'NOT YET IMPLEMENTED IN CALCULATIONS
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Writes a two-point pipe relation. The first point has zero rates, and the second has twice
    ''' the current to-parent oil, gas and water in operating-day units. Both points use the same
    ''' outlet pressure. The lift-gas array is never assigned, so it is written as zeros. The return
    ''' value is the two points written.
    ''' </summary>
    Private Function WriteLinearPipeFlowPressureRelation(fprSqlInsert As SqlInsertionForFlowPressureRelation) As Integer
        ' Returns the number of values written or 0 if an error of some sort
        fprSqlInsert.ChangeValue("FlowType", FprFlowType.Pipe.ToString)
        Dim ta(1) As Double
        Dim pa(1) As Double
        Dim oa(1) As Double
        Dim ra(1) As Double
        Dim wa(1) As Double
        Dim gla(1) As Double
        Dim ThisOutletPressure As Double
        ' An outlet pressure of 1.0 or less is replaced by the network boundary pressure, so the
        ' relation is not built around a zero pressure.
        If OutletPressure > 1.0 Then ' Can be 0.0 at start of a simplex loop
            ThisOutletPressure = OutletPressure
        Else
            ThisOutletPressure = ParentNetwork.ForecastProperties.BoundaryPressure ' This is the best guess until the pressure table calculation is complete

        End If
        pa(0) = ThisOutletPressure
        ' The zero-rate point gives the junction pressure for the no-flow case at this outlet
        ' pressure.
        ta(0) = Me.ManifoldPressure_LinearApproximation(0.0, 0.0, 0.0, ThisOutletPressure, 0.0)
        ' 2x operating day rates
        Dim x0 As Double = 2.0 * RatesToParentCD.Oil * FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier
        Dim x1 As Double = 2.0 * RatesToParentCD.TotalGas * FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier
        Dim x2 As Double = 2.0 * RatesToParentCD.Water * FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier
        oa(1) = x0
        ra(1) = x1
        wa(1) = x2
        pa(1) = ThisOutletPressure
        ta(1) = Me.ManifoldPressure_LinearApproximation(x0, x1, x2, ThisOutletPressure, 0.0)

        fprSqlInsert.ChangeValue("OilPerOpDay", Utilities.ConvertDoubleArrayToByteArray(oa, False))
        fprSqlInsert.ChangeValue("TotalGasPerOpDay", Utilities.ConvertDoubleArrayToByteArray(ra, False))
        fprSqlInsert.ChangeValue("WaterPerOpDay", Utilities.ConvertDoubleArrayToByteArray(wa, False))
        fprSqlInsert.ChangeValue("LiftGasPerOpDay", Utilities.ConvertDoubleArrayToByteArray(gla, False))
        fprSqlInsert.ChangeValue("CalculationType", "LinearCoefficients")
        fprSqlInsert.ChangeValue("BoundaryPressure", Utilities.ConvertDoubleArrayToByteArray(pa, False))
        fprSqlInsert.ChangeValue("JunctionPressure", Utilities.ConvertDoubleArrayToByteArray(ta, False))
        ' All column values for this record are set before it is submitted, so any column not
        ' changed here keeps the value left by the previous node that used the shared insertion
        ' object.
        fprSqlInsert.SubmitCurrentValuesToGroup()
        Return 2

    End Function

#End Region

End Class
