' Aggregates a node's per-well calendar-day rates from its child and step-child nodes, keeps
' per-well cumulative path profiles for the wells in a tranche, and builds the pressure
' expressions, objective terms and pressure constraints the node adds to the forecast run's
' flow-and-pressure calculation. Per-well rates build up in RatesCdByWell through
' AddToRatesCdByWell, either fluid by fluid or through the node's transformation factors, and
' UpdatePathProfilesForWellsInTranche turns them into cumulative volumes step by step.
' SetUpPressureExpressionsForNonBaseNode builds the pipeline-end and manifold pressure expressions
' from the THP variable, per-fluid slope terms and lift gas allocation variables.
' SetUpPressureConstraints and its overridable entity-specific part tie those expressions to the
' parent, the step parent, fixed limits or the network boundary pressure, so the expressions on
' this node, its parent and its step parent must exist first.
Partial Public Class Node
    Inherits Activity
    Implements IEntityWithGUI
    Implements IEntityWithPrimaryDiagram

#Region "Rates associated with producing wells"

    ''' <summary>
    ''' Fills RatesCdByWell by passing each well's child and step-child rates through the
    ''' ForecastProperties transformation factors, so one target fluid at this node can draw on
    ''' every source fluid. Each target fluid group uses its own fraction: for a child, the share it
    ''' sends to this node (1 for a base node); for a step child, the share it does not send to its
    ''' own parent. It only adds to RatesCdByWell and never clears it.
    ''' </summary>
    Private Sub GetRatesCdByWell_WithTransformationFactors()
        'Same as GetRatesCdByWell, but where the composition is calculated via transformations of CD rates based on transformation factors.

        'Child nodes.

        For Each Child As Node In Me.ChildNodes
            ' Producible children qualify, as do base nodes whose well segment has an increment
            ' profile and is included in the forecast.
            If Child.IsProducible Or (Child.NodeTypeIsBase AndAlso
                                  Child.AsWellSegment.ProfileType = Well.ProfileTypes.Increment AndAlso
                                  Child.AsWellSegment.IsIncludedInForecast = True) Then
                ' UseFraction is set to 1 once and only overwritten for non-base children, so a
                ' base child keeps 1 for all four fluid groups below.
                Dim UseFraction As Double

                'oil and condensate:
                UseFraction = 1
                ' Share of the child's oil that goes to this parent, e.g. 60 of 100 gives 0.6; a
                ' child with no oil gives 0/0 = NaN, which fails the test below, so the child is
                ' skipped for this group.
                If Child.NodeTypeIsBase = False Then UseFraction = Child.RatesToParentCD.Oil / Child.RatesCD.Oil
                If UseFraction > 0.000001 Then 'the child may be producing nothing, so there are no transformed rates from the child.

                    For Each ChildWellKVP In Child.RatesCdByWell 'When including the well segment node itself as a child to its parent node, both flow independently and are distinguished by this Well component.
                        Dim ChildRates As DoubleFluidSet = ChildWellKVP.Value
                        With ForecastProperties
                            ' Oil-equivalent at this node is a gas-derived part plus a
                            ' liquid-derived part; with OilToOilTransFactor 1 and the other oil
                            ' factors 0, the child's oil passes through unchanged.
                            Dim GasPart As Double = ChildRates.TotalGas * .GasToOilTransFactor
                            Dim LiquidPart As Double = ChildRates.Oil * .OilToOilTransFactor +
                                        ChildRates.Water * .WaterToOilTransFactor +
                                        ChildRates.UserDefinedFluid * .UdfToOilTransFactor
                            'aggregate the child rates to this (parent) node, by well:
                            AddToRatesCdByWell(UseFraction * (GasPart + LiquidPart), DoubleFluidSet.OIL_INDEX, ChildWellKVP.Key)

                            ' Condensate share of the child's oil, e.g. 20 condensate on 100 oil
                            ' gives 0.2; zero oil gives NaN or infinity, which the two clamps
                            ' below turn into 0 or 1.
                            Dim CondensateRatio As Double = ChildRates.Condensate / ChildRates.Oil
                            ' Testing Not (x >= 0) rather than x < 0 also catches NaN, since every
                            ' comparison with NaN is false.
                            If Not (CondensateRatio >= 0) Then CondensateRatio = 0
                            If Not (CondensateRatio <= 1.0) Then CondensateRatio = 1.0

                            ' All gas-derived oil counts as condensate, but liquid-derived oil
                            ' counts only at the child's condensate ratio: GasPart 10, LiquidPart
                            ' 100 and ratio 0.2 give 30.
                            Dim CondensateRate_Cd As Double = GasPart + CondensateRatio * LiquidPart
                            ' Slot 7 receives the condensate rate in this method.
                            AddToRatesCdByWell(UseFraction * CondensateRate_Cd, 7, ChildWellKVP.Key)
                        End With
                    Next

                End If

                'gas:
                If Child.NodeTypeIsBase = False Then UseFraction = Child.RatesToParentCD.TotalGas / Child.RatesCD.TotalGas
                ' Gas uses the child's total gas split; as with oil, zero total gas gives NaN and
                ' skips the block.
                If UseFraction > 0.000001 Then 'the child may be producing nothing, so there are no transformed rates from the child.

                    For Each ChildWellKVP In Child.RatesCdByWell
                        Dim ChildRates As DoubleFluidSet = ChildWellKVP.Value
                        With ForecastProperties
                            ' The non-gas part is shared by both gas slots written below, each
                            ' adding its own gas-to-gas term.
                            Dim NonGasPart As Double = ChildRates.Oil * .OilToGasTransFactor +
                                        ChildRates.Water * .WaterToGasTransFactor +
                                        ChildRates.UserDefinedFluid * .UdfToGasTransFactor
                            'aggregate the child rates to this (parent) node:
                            AddToRatesCdByWell(UseFraction * (NonGasPart + ChildRates.TotalGas * .GasToGasTransFactor), 1, ChildWellKVP.Key)
                            ' Slot 1 is built on TotalGas and slot 3 on ProducedGas, with the same
                            ' non-gas part added to both.
                            AddToRatesCdByWell(UseFraction * (NonGasPart + ChildRates.ProducedGas * .GasToGasTransFactor), 3, ChildWellKVP.Key)
                        End With
                    Next

                End If

                'water:
                If Child.NodeTypeIsBase = False Then UseFraction = Child.RatesToParentCD.Water / Child.RatesCD.Water
                ' Water uses the child's own water split, independent of the oil and gas
                ' fractions.
                If UseFraction > 0.000001 Then 'the child may be producing nothing, so there are no transformed rates from the child.

                    For Each ChildWellKVP In Child.RatesCdByWell
                        Dim ChildRates As DoubleFluidSet = ChildWellKVP.Value
                        With ForecastProperties
                            ' Every source fluid feeds water through its own factor;
                            ' WaterToWaterTransFactor 1 with the others 0 leaves water unchanged.
                            Dim WaterRate_Cd As Double = ChildRates.Oil * .OilToWaterTransFactor +
                                        ChildRates.TotalGas * .GasToWaterTransFactor +
                                        ChildRates.Water * .WaterToWaterTransFactor +
                                        ChildRates.UserDefinedFluid * .UdfToWaterTransFactor

                            ' Slot 4 receives the transformed water rate.
                            AddToRatesCdByWell(UseFraction * WaterRate_Cd, 4, ChildWellKVP.Key)
                        End With
                    Next

                End If

                'udf:
                If Child.NodeTypeIsBase = False Then UseFraction = Child.RatesToParentCD.UserDefinedFluid / Child.RatesCD.UserDefinedFluid
                ' The user-defined fluid follows the same pattern with its own split.
                If UseFraction > 0.000001 Then 'the child may be producing nothing, so there are no transformed rates from the child.

                    For Each ChildWellKVP In Child.RatesCdByWell
                        Dim ChildRates As DoubleFluidSet = ChildWellKVP.Value
                        With ForecastProperties
                            Dim UdfRate_Cd As Double = ChildRates.Oil * .OilToUdfTransFactor +
                                        ChildRates.TotalGas * .GasToUdfTransFactor +
                                        ChildRates.Water * .WaterToUdfTransFactor +
                                        ChildRates.UserDefinedFluid * .UdfToUdfTransFactor

                            'aggregate the child rates to this (parent) node:
                            AddToRatesCdByWell(UseFraction * UdfRate_Cd, DoubleFluidSet.USERDEFINEDFLUID_INDEX, ChildWellKVP.Key)
                        End With
                    Next

                End If

            End If
        Next

        'Step Child Nodes - bypass the step child
        '------------------------------------------

        For Each StepChildNode In StepChildNodes
            ' A step child sends this node the part of its flow that does not go to its own
            ' parent, so the fraction is 1 minus its parent share: 100 oil with 60 to the parent
            ' leaves 0.4 here. Only producible step children count; there is no base-node case.
            If StepChildNode.IsProducible Then

                'oil and condensate:
                Dim BypassFraction As Double = 1 - StepChildNode.RatesToParentCD.Oil / StepChildNode.RatesCD.Oil
                ' A step child sending everything to its parent gives 0, and one with no oil gives
                ' NaN; both fail this test.
                If BypassFraction > 0.000001 Then
                    For Each StepWellKVP In StepChildNode.RatesCdByWell
                        Dim StepRates As DoubleFluidSet = StepWellKVP.Value
                        With ForecastProperties
                            Dim GasPart As Double = StepRates.TotalGas * .GasToOilTransFactor
                            Dim LiquidPart As Double = StepRates.Oil * .OilToOilTransFactor +
                                                StepRates.Water * .WaterToOilTransFactor +
                                                StepRates.UserDefinedFluid * .UdfToOilTransFactor
                            ' Same oil-equivalent as in the child loop, written to literal slot 0.
                            AddToRatesCdByWell(BypassFraction * (GasPart + LiquidPart), 0, StepWellKVP.Key)

                            ' Same clamping as for children: NaN and negatives become 0, anything
                            ' above 1 becomes 1.
                            Dim CondensateRatio As Double = StepRates.Condensate / StepRates.Oil
                            If Not (CondensateRatio >= 0) Then CondensateRatio = 0
                            If Not (CondensateRatio <= 1.0) Then CondensateRatio = 1.0

                            Dim CondensateRate_Cd As Double = GasPart + CondensateRatio * LiquidPart
                            AddToRatesCdByWell(BypassFraction * CondensateRate_Cd, 7, StepWellKVP.Key)
                        End With
                    Next
                End If

                'gas:
                BypassFraction = 1 - StepChildNode.RatesToParentCD.TotalGas / StepChildNode.RatesCD.TotalGas
                ' Gas bypass uses the step child's total gas split.
                If BypassFraction > 0.000001 Then
                    For Each StepWellKVP In StepChildNode.RatesCdByWell
                        Dim StepRates As DoubleFluidSet = StepWellKVP.Value
                        With ForecastProperties
                            Dim NonGasPart As Double = StepRates.Oil * .OilToGasTransFactor +
                                                StepRates.Water * .WaterToGasTransFactor +
                                                StepRates.UserDefinedFluid * .UdfToGasTransFactor
                            ' Same two gas slots as for children: 1 from TotalGas, 3 from
                            ' ProducedGas.
                            AddToRatesCdByWell(BypassFraction * (NonGasPart + StepRates.TotalGas * .GasToGasTransFactor), 1, StepWellKVP.Key)
                            AddToRatesCdByWell(BypassFraction * (NonGasPart + StepRates.ProducedGas * .GasToGasTransFactor), 3, StepWellKVP.Key)
                        End With
                    Next
                End If

                'water:
                BypassFraction = 1 - StepChildNode.RatesToParentCD.Water / StepChildNode.RatesCD.Water
                If BypassFraction > 0.000001 Then
                    For Each StepWellKVP In StepChildNode.RatesCdByWell
                        Dim StepRates As DoubleFluidSet = StepWellKVP.Value
                        With ForecastProperties
                            Dim WaterRate_Cd As Double = StepRates.Oil * .OilToWaterTransFactor +
                                                StepRates.TotalGas * .GasToWaterTransFactor +
                                                StepRates.Water * .WaterToWaterTransFactor +
                                                StepRates.UserDefinedFluid * .UdfToWaterTransFactor
                            ' Transformed water from step children also goes to slot 4.
                            AddToRatesCdByWell(BypassFraction * WaterRate_Cd, 4, StepWellKVP.Key)
                        End With
                    Next
                End If

                'udf:
                BypassFraction = 1 - StepChildNode.RatesToParentCD.UserDefinedFluid / StepChildNode.RatesCD.UserDefinedFluid
                If BypassFraction > 0.000001 Then
                    For Each StepWellKVP In StepChildNode.RatesCdByWell
                        Dim StepRates As DoubleFluidSet = StepWellKVP.Value
                        With ForecastProperties
                            Dim UdfRate_Cd As Double = StepRates.Oil * .OilToUdfTransFactor +
                                                StepRates.TotalGas * .GasToUdfTransFactor +
                                                StepRates.Water * .WaterToUdfTransFactor +
                                                StepRates.UserDefinedFluid * .UdfToUdfTransFactor
                            ' The step-child user-defined fluid is written to literal slot 9,
                            ' where the child loop uses USERDEFINEDFLUID_INDEX.
                            AddToRatesCdByWell(BypassFraction * UdfRate_Cd, 9, StepWellKVP.Key)
                        End With
                    Next
                End If

            End If
        Next

        ' No transformation above writes Liquid, so it is set at the end as oil plus water for
        ' every well entry, including wells filled only from step children.
        For Each Well_With_Rates_In_Node In RatesCdByWell
            With Well_With_Rates_In_Node.Value
                .Liquid = .Oil + .Water
            End With
        Next

    End Sub
    ''' <summary>
    ''' Fills RatesCdByWell fluid by fluid with no transformation: each of the 18 slots is split
    ''' among wells by scaling each well's child or step-child rate. Only fluids this node itself
    ''' carries above 0.000001 are distributed, so this method writes nothing to the other slots for
    ''' any well.
    ''' </summary>
    Private Sub GetRatesCdByWell_Simple()

        For FluidIndex = 0 To 17

            If RatesCD(FluidIndex) > 0.000001 Then

                'The contribution from the child nodes (first over the child nodes, then for each child then for each well):
                For Each Child In ChildNodes
                    ' Same qualification as in the transformation method: producible children,
                    ' plus base nodes with an included increment-profile well segment.
                    If Child.IsProducible = True Or (Child.NodeTypeIsBase AndAlso
                                                  Child.AsWellSegment.ProfileType = Well.ProfileTypes.Increment AndAlso
                                                  Child.AsWellSegment.IsIncludedInForecast = True) Then
                        Dim UseFraction As Double
                        ' Base children pass all their rates up, so their fraction is fixed at 1.
                        If Child.NodeTypeIsBase Then
                            UseFraction = 1
                        Else
                            'If the child node does not produce any of that fluid, then anUseFraction will be zero.
                            UseFraction = Child.RatesToParentCD(FluidIndex) / Child.RatesCD(FluidIndex)
                        End If
                        If UseFraction > 0.000001 Then 'the child may be producing nothing, so there are no transformed rates from the child.
                            ' A well giving 50 of this fluid through a child that sends 0.6 of its
                            ' flow adds 30 here.
                            For Each ChildWellKVP In Child.RatesCdByWell 'When including the well segment node itself as a child to its parent node, both flow independently and are distinguished by this Well component.
                                'aggregate the child rates to this (parent) node:
                                AddToRatesCdByWell(UseFraction * ChildWellKVP.Value(FluidIndex), FluidIndex, ChildWellKVP.Key)
                            Next
                        End If
                    End If
                Next

                'Step Child Nodes - bypass the step child
                '---------------------------------------------
                For Each StepChildNode In StepChildNodes
                    If StepChildNode.IsProducible Then
                        Dim BypassFraction As Double
                        ' Step children contribute what they do not send to their parent, e.g. 1 -
                        ' 60/100 = 0.4 of each well's rate; no flow of the fluid gives NaN, which
                        ' the test below skips.
                        BypassFraction = 1 - StepChildNode.RatesToParentCD(FluidIndex) / StepChildNode.RatesCD(FluidIndex)
                        If BypassFraction > 0.000001 Then
                            For Each StepWellKVP In StepChildNode.RatesCdByWell
                                AddToRatesCdByWell(BypassFraction * StepWellKVP.Value(FluidIndex), FluidIndex, StepWellKVP.Key)
                            Next
                        End If
                    End If
                Next
            End If
        Next

    End Sub
    ''' <summary>
    ''' Adds one fluid rate to a well's entry in RatesCdByWell, creating a new DoubleFluidSet for a
    ''' well not yet present, so repeated calls for the same well and slot sum their rates.
    ''' </summary>
    Private Sub AddToRatesCdByWell(ByVal FluidRateCd As Double,
                                        ByVal FluidIndex As Integer,
                                        ByVal ForWell As Well)
        Dim DoubleFluidSetValue As DoubleFluidSet
        If RatesCdByWell.TryGetValue(ForWell, DoubleFluidSetValue) Then
            'Add to existing value:
            DoubleFluidSetValue(FluidIndex) += FluidRateCd
        Else
            ' A new set is registered with its first value; later calls for this well find it
            ' through TryGetValue.
            DoubleFluidSetValue = New DoubleFluidSet
            DoubleFluidSetValue(FluidIndex) += FluidRateCd
            RatesCdByWell.Add(ForWell, DoubleFluidSetValue)
        End If
    End Sub
    ''' <summary>
    ''' Exposes the per-well profiles built by SetPathProfilesForWellsInTrancheFromWellheadRates and
    ''' advanced by UpdatePathProfilesForWellsInTranche, one profile per well.
    ''' </summary>
    Friend ReadOnly Property PathProfilesForWellsInTranche As Dictionary(Of Well, DatabaseProductionProfile)
        Get
            Return m_PathProfilesForWellsInTranche
        End Get
    End Property

    ''' <summary>
    ''' For a sales point allocating its sales by wellhead rates: what the point receives of each
    ''' fluid in each step is shared among the wells in proportion to what they produce of it in that
    ''' step, and kept as their path profiles through the point.
    ''' </summary>
    Friend Sub SetPathProfilesForWellsInTrancheFromWellheadRates(Wells As List(Of Well))
        ' The forecast run's step count sizes every profile; the loops below stop at the smaller
        ' of this and the results profile's upper bound.
        Dim NumberOfSteps As Integer = ParentModel.MeAsForecastRun.NumberOfCalculationSteps
        ' Replaced on each call, so profiles from an earlier call are dropped; a well listed twice
        ' makes Dictionary.Add throw.
        m_PathProfilesForWellsInTranche = New Dictionary(Of Well, DatabaseProductionProfile)
        For Each W As Well In Wells
            Dim Profile As New DatabaseProductionProfile With {.Entity = W, .DatesTakenFromParentForecastRunTimeStepArray = True}
            Profile.ReDimArrays(NumberOfSteps, False)
            m_PathProfilesForWellsInTranche.Add(W, Profile)
        Next
        ' All 18 fluid slots are shared out independently, step by step.
        For i As Integer = 0 To 17
            For t As Integer = 1 To Math.Min(NumberOfSteps, ResultsProfile.UpperBound)
                ' Step increments come from differences of cumulatives, so step t covers t-1 to t
                ' and index 0 is never written here.
                Dim PointIncrement As Double = ResultsProfile.RateAndCumulativeArrays(i).Cumulative(t) - ResultsProfile.RateAndCumulativeArrays(i).Cumulative(t - 1)
                ' The wells' total increment must be known before any share can be computed, hence
                ' a separate first pass over the wells.
                Dim WellsIncrement As Double = 0
                For Each W As Well In Wells
                    WellsIncrement += W.ResultsProfile.RateAndCumulativeArrays(i).Cumulative(t) - W.ResultsProfile.RateAndCumulativeArrays(i).Cumulative(t - 1)
                Next
                For Each W As Well In Wells
                    Dim WellIncrement As Double = W.ResultsProfile.RateAndCumulativeArrays(i).Cumulative(t) - W.ResultsProfile.RateAndCumulativeArrays(i).Cumulative(t - 1)
                    With m_PathProfilesForWellsInTranche(W).RateAndCumulativeArrays(i)
                        ' Each well's cumulative grows by its share of the point's increment:
                        ' point 60 with wells at 30 and 90 gives 15 and 45. When no well produced
                        ' the fluid in the step, every well gets 0 and its cumulative stays flat
                        ' instead of dividing by zero.
                        .Cumulative(t) = .Cumulative(t - 1) + If(WellsIncrement = 0, 0.0, PointIncrement * WellIncrement / WellsIncrement)
                    End With
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Advances each tranche well's cumulative path profile by one time step from its calendar-day
    ''' rates at this node in RatesCdByWell. TimeIndex must be at least 1, since each step reads the
    ''' cumulative at TimeIndex - 1.
    ''' </summary>
    Private Sub UpdatePathProfilesForWellsInTranche(TimeIndex As Integer)

        ' Calendar days in the current step, matching calendar-day rates: 100 per day over a
        ' 30-day step adds 3000.
        Dim DaysInTimeStep As Double = (ParentModel.MeAsForecastRun.Date_EndOfCurrentTimeStep - ParentModel.MeAsForecastRun.Date_StartOfCurrentTimeStep).TotalDays

        For Each WellAndPathProfile In PathProfilesForWellsInTranche

            Dim WellRatesCd As DoubleFluidSet
            ' A well with rates through this node adds rate times days in each of the 18 slots.
            If RatesCdByWell.TryGetValue(WellAndPathProfile.Key, WellRatesCd) Then
                For i = 0 To 17
                    WellAndPathProfile.Value.RateAndCumulativeArrays(i).Cumulative(TimeIndex) = WellAndPathProfile.Value.RateAndCumulativeArrays(i).Cumulative(TimeIndex - 1) + WellRatesCd(i) * DaysInTimeStep
                Next
            Else
                ' A tranche well with no flow through this node carries its cumulative forward
                ' unchanged, so the profile stays continuous.
                For i = 0 To 17
                    WellAndPathProfile.Value.RateAndCumulativeArrays(i).Cumulative(TimeIndex) = WellAndPathProfile.Value.RateAndCumulativeArrays(i).Cumulative(TimeIndex - 1)
                Next
            End If

        Next


    End Sub

#End Region

    'Linear expression terms for the variable-specific factors (slopes) to the manifold constraint:
    Protected ReadOnly Property OilTermForManifoldExpression As LinearExpression
        Get
            ' Built anew on each read: the oil slope of manifold pressure, scaled to operating-day
            ' rates without multiplier, applied to the expression for oil flow to the parent.
            OilTermForManifoldExpression = New LinearExpression(Name & " - oil for manifold",
                                                                dBhp_dOil * FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier,
                                                                RateToFromParentExpressions.Oil)
        End Get
    End Property
    ''' <summary>
    ''' Water counts only in water injection networks (injected water) and production networks
    ''' (produced water); any other network type gets an empty expression that adds nothing to
    ''' manifold pressure.
    ''' </summary>
    Protected ReadOnly Property WaterTermForManifoldExpression As LinearExpression
        Get
            WaterTermForManifoldExpression = New LinearExpression(Name & " - water for manifold")

            Select Case ParentNetwork.NetworkType
                Case Network.NetworkTypeList.ftWaterInjection
                    WaterTermForManifoldExpression.AddLinearExpression(dBhp_dWater * FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier,
                                                        RateToFromParentExpressions.InjectionWater)
                Case Network.NetworkTypeList.ftProduction
                    WaterTermForManifoldExpression.AddLinearExpression(dBhp_dWater * FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier,
                                                                       RateToFromParentExpressions.Water)
            End Select
        End Get
    End Property
    ''' <summary>
    ''' In gas injection networks the gas term uses injected gas, in production networks total gas
    ''' less lift gas, and other network types get an empty expression; overridable so entities can
    ''' change it.
    ''' </summary>
    Protected Overridable ReadOnly Property GasTermForManifoldExpression As LinearExpression
        Get
            GasTermForManifoldExpression = New LinearExpression(Name & " - gas for manifold")

            Select Case ParentNetwork.NetworkType
                Case Network.NetworkTypeList.ftGasInjection
                    GasTermForManifoldExpression.AddLinearExpression(
                        dBhp_dGas * FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier,
                        RateToFromParentExpressions.InjectionGas)

                Case Network.NetworkTypeList.ftProduction
                    'Lift gas allocated to this node is subtracted from the total gas flowing through it.
                    Dim ExtractedGasProducesOilTemp As New LinearExpression("Temp", 1, RateToFromParentExpressions.TotalGas)
                    ' Each allocation variable enters with coefficient -1: total gas 500 with lift
                    ' gas variables at 100 and 50 applies the slope to 350.
                    For Each GasLiftVar In GasLiftAllocationVariables
                        ExtractedGasProducesOilTemp.AddVariable(-1, GasLiftVar)
                    Next

                    GasTermForManifoldExpression.AddLinearExpression(
                       dBhp_dGas * FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier,
                       ExtractedGasProducesOilTemp)
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Evaluates manifold pressure with the same linear model as the solver expressions, for given
    ''' rates and THP: BhpConstant plus each rate and the THP times its slope. Rates are used as
    ''' passed in, without the FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier
    ''' scaling the expressions apply.
    ''' </summary>
    Friend Overloads ReadOnly Property ManifoldPressure_LinearApproximation(ByVal OilRate As Double,
                                                   ByVal GasRate As Double,
                                                   ByVal WaterRate As Double,
                                                   THP As Double,
                                                   Optional LiftGasRate As Double = 0) As Double
        Get
            Dim BaseCalc As Double = BhpConstant +
                       OilRate * dBhp_dOil +
                       GasRate * dBhp_dGas +
                       WaterRate * dBhp_dWater +
                       THP * dBhp_dThp

            'Add the gas lift contribution.
            If ForecastProperties.PressureCalcType = NodeProperties.PressureCalcTypes.VfpTable And
                PipelineTableCalculation IsNot Nothing And
                LiftGasRate > 0 And
                ForecastProperties.NumberOfGasLiftAllocationVariables > 0 Then

                ' Lift gas counts only with VFP-table pressures, table slopes present, positive
                ' lift gas and at least one allocation variable. Each variable's capacity is the
                ' node's lift gas capacity split evenly, or 5000 split evenly when that capacity
                ' is NaN: 3000 over 3 variables gives 1000 each.
                Dim MaxGLRatePerAllocationVariable As Double
                With ForecastProperties
                    Dim ManifoldGasLiftCapacity As Double = MaxLiftGasRateInCalculations(False)
                    If Double.IsNaN(ManifoldGasLiftCapacity) = False Then
                        MaxGLRatePerAllocationVariable = ManifoldGasLiftCapacity / .NumberOfGasLiftAllocationVariables
                    Else
                        MaxGLRatePerAllocationVariable = 5000 / .NumberOfGasLiftAllocationVariables
                    End If
                End With

                Dim LiftGasToAllocate As Double = LiftGasRate
                Dim n As Integer = 0
                ' Lift gas fills the variables in order, each at its own table slope, so the
                ' effect is piecewise linear: 2500 at 1000 per variable adds 1000*s0 + 1000*s1 +
                ' 500*s2. Lift gas beyond all variables' combined capacity adds nothing.
                Do While LiftGasToAllocate > 0 And n < ForecastProperties.NumberOfGasLiftAllocationVariables
                    If LiftGasToAllocate > MaxGLRatePerAllocationVariable Then
                        BaseCalc += MaxGLRatePerAllocationVariable * PipelineTableCalculation(n)
                        LiftGasToAllocate -= MaxGLRatePerAllocationVariable
                    Else
                        BaseCalc += LiftGasToAllocate * PipelineTableCalculation(n)
                        LiftGasToAllocate = 0
                    End If
                    n += 1
                Loop

            End If

            Return BaseCalc

        End Get
    End Property
    ''' <summary>
    ''' Builds the pipeline-end (THP) and manifold (BHP) expressions for a producible node that
    ''' calculates pressures; otherwise sets both to Nothing. Must run before
    ''' SetUpPressureConstraints on this node and on any child or step child that links to it.
    ''' </summary>
    Friend Sub SetUpPressureExpressionsForNonBaseNode()

        If IsProducible = False Or ForecastProperties.IsCalculatingPressures = False Then
            m_ManifoldPressureLinearExpression = Nothing
            PipelineEndPressureExpression = Nothing
            Exit Sub
        End If

        ' Pipeline-end pressure is the THP variable plus 14.6959488, the same value used as the
        ' atmospheric floor in SetUpPressureConstraints_EntitySpecific.
        PipelineEndPressureExpression = New LinearExpression(Name & " - PipelineEnd pressure")
        PipelineEndPressureExpression.AddVariable(1.0, m_ThpGVar)
        PipelineEndPressureExpression.Constant_Set(14.6959488)
        Dim PipelineEndExpressionToUse As LinearExpression
        ' With turndown, manifold pressure is built on a separate THP variable for 100%
        ' pump/compressor operation, while the pipeline-end expression keeps the actual THP;
        ' SetUpPressureConstraints_EntitySpecific keeps the 100% value at or above the actual one.
        If ForecastProperties.IsPressureCalcWithTurndown Then
            PipelineEndPressureWithoutTurndownExpression = New LinearExpression(Name & " - PipelineEnd pressure at 100% pump/compressor operation")
            PipelineEndPressureWithoutTurndownExpression.AddVariable(1.0, m_ThpGwithoutTurndown)
            PipelineEndPressureWithoutTurndownExpression.Constant_Set(14.6959488)
            PipelineEndExpressionToUse = PipelineEndPressureWithoutTurndownExpression
        Else
            PipelineEndExpressionToUse = PipelineEndPressureExpression
        End If

        'Manifold pressure expression

        m_ManifoldPressureLinearExpression = New LinearExpression(Name & " pressure at manifold (BHP)")

        With m_ManifoldPressureLinearExpression

            .AddLinearExpression(dBhp_dThp, PipelineEndExpressionToUse)
            ' Each rate term already carries its slope and conversion factor, so it is added with
            ' coefficient 1.
            .AddLinearExpression(1, OilTermForManifoldExpression)
            .AddLinearExpression(1, WaterTermForManifoldExpression)
            .AddLinearExpression(1, GasTermForManifoldExpression)

            If ForecastProperties.PressureCalcType = NodeProperties.PressureCalcTypes.VfpTable And PipelineTableCalculation IsNot Nothing Then
                'Add the lift gas allocation variables:
                For i = 0 To ForecastProperties.NumberOfGasLiftAllocationVariables - 1
                    ' One term per lift gas allocation variable at its table slope, converted to
                    ' operating-day rates, mirroring the piecewise sum in
                    ' ManifoldPressure_LinearApproximation. Both PipelineTableCalculation and
                    ' GasLiftAllocationVariables are indexed up to
                    ' NumberOfGasLiftAllocationVariables - 1.
                    .AddVariable(PipelineTableCalculation(i) * FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier, GasLiftAllocationVariables(i))
                Next
            End If
            ' BhpConstant is the intercept of the linear model, the same one
            ' ManifoldPressure_LinearApproximation starts from.
            .Constant_NeumaierDouble += BhpConstant
        End With

    End Sub
    ''' <summary>
    ''' Plain nodes apply no rate multiplier; an override's value becomes a divisor in
    ''' FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier.
    ''' </summary>
    Friend Overridable ReadOnly Property RateMultiplierInCurrentTimeStep As Double
        Get
            Return 1.0
        End Get
    End Property

    ''' <summary>
    ''' Use this to convert rates to 'day' rates, when considering a phrase such as: F_prduction[day] * smth. = smth.
    ''' </summary>
    ''' <returns></returns>
    Friend ReadOnly Property FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier As Double
        Get
            ' Divides out the rate multiplier and uptime: with multiplier 1 and uptime 0.8 the
            ' factor is 1.25, so a calendar-day rate of 80 is 100 per operating day.
            Return 1.0 / (RateMultiplierInCurrentTimeStep * ForecastProperties.Uptime)
        End Get
    End Property

    ''' <summary>
    ''' Builds this node's objective contribution: a sales point adds fluid values and subtracts GHG
    ''' and power costs on its rate expressions, flow to a step parent adds its value when those
    ''' expressions exist, and each lift gas allocation variable subtracts LiftGasCost.
    ''' </summary>
    Public Overridable Function GetObjectiveFunctionTerm() As LinearExpression
        GetObjectiveFunctionTerm = New LinearExpression(Name & " - objective function term")

        'node/fixed term
        With ForecastProperties

            'sales point fixed terms:
            If IsSalesPoint Then
                GetObjectiveFunctionTerm.AddLinearExpression(.OilValue, RateExpressions.Oil)
                GetObjectiveFunctionTerm.AddLinearExpression(.GasValue, RateExpressions.TotalGas)
                GetObjectiveFunctionTerm.AddLinearExpression(.WaterValue, RateExpressions.Water)
                GetObjectiveFunctionTerm.AddLinearExpression(.UdfValue, RateExpressions.UserDefinedFluid)
                'subtractions ...
                GetObjectiveFunctionTerm.AddLinearExpression(-.GhgCost, RateExpressions.GHG)
                GetObjectiveFunctionTerm.AddLinearExpression(-.PowerCost, RateExpressions.PowerSupplied)
            End If

            'Allocated value to step-parent:
            If Not NoFlowExpressionsNeededToFromStepParent And .TopChoke.FractionToStepParent <> Choke.FractionToStepParentOptions.None And RateToFromStepParentExpressions IsNot Nothing Then
                ' Step-parent values are scaled by a factor just below 1 that depends on the
                ' node's ID from FutureApp.NameToID: an ID of 1000 gives about 0.9999, so nodes
                ' with different IDs get slightly different coefficients.
                Dim AllocatedFraction As Double = (1 - FutureApp.NameToID(Name) / 9999990)
                GetObjectiveFunctionTerm.AddLinearExpression(.ValueOfOilToStepParent * AllocatedFraction, RateToFromStepParentExpressions.Oil)
                GetObjectiveFunctionTerm.AddLinearExpression(.ValueOfGasToStepParent * AllocatedFraction, RateToFromStepParentExpressions.TotalGas)
                GetObjectiveFunctionTerm.AddLinearExpression(.ValueOfWaterToStepParent * AllocatedFraction, RateToFromStepParentExpressions.Water)
            End If

            'Gaslift cost for each lift gas allocation variable of this node:
            For Each GasLiftVar In GasLiftAllocationVariables
                ' Each unit of lift gas costs the average reservoir lift gas cost of this node's
                ' producible well segments.
                GetObjectiveFunctionTerm.AddVariable(-LiftGasCost, GasLiftVar)
            Next

        End With

    End Function
    ''' <summary>
    ''' The gas-lift cost is averaged by number of contributing producing wells.
    ''' </summary>
    ''' <returns></returns>
    Friend Overridable ReadOnly Property LiftGasCost As Double
        Get
            ' Stays 0 for a node with no producible well segments, which also avoids dividing by
            ' zero.
            LiftGasCost = 0.0

            Dim NumProducingSegments As Integer = ProducibleWellSegments.Count
            If NumProducingSegments > 0 Then
                Dim SumOfWellCosts As Double = 0
                For Each WellSegment In ProducibleWellSegments
                    ' Each segment adds its reservoir's cost, so a reservoir feeding several
                    ' segments weighs more: costs 2, 2 and 5 average to 3.
                    SumOfWellCosts += WellSegment.ParentReservoir.ForecastProperties.LiftGasCost
                Next
                LiftGasCost = SumOfWellCosts / NumProducingSegments
            End If

        End Get
    End Property

    ''' <summary>
    ''' Adds THP constraints for a node that calculates pressures: a link to the parent's manifold
    ''' pressure, a fixed THP limit, and the network boundary pressure as a fallback when nothing
    ''' else bounds THP. It ends with the overridable entity-specific constraints.
    ''' </summary>
    Friend Sub SetUpPressureConstraints()

        ' A node that does not calculate pressures gets no constraints, including the
        ' entity-specific ones.
        If ForecastProperties.IsCalculatingPressures = False Then Exit Sub

        Dim ParentNodeImposesThpBoundary As Boolean
        Dim ThpLimit_ImposesThpBoundary As Boolean
        Dim StepParentImposesThpBoundary As Boolean

        'Constraint for (THP at this node = BHP at parent node) if this node is producible and it has a producible parent:
        If ParentNode IsNot Nothing AndAlso (ParentNode.IsProducible And ParentNode.ForecastProperties.IsCalculatingPressures) Then
            ' The parent link counts as a THP boundary and suppresses the network boundary
            ' constraint below.
            ParentNodeImposesThpBoundary = True
            Dim ThpToBhpConstraint As New Constraint(Me)
            ThpToBhpConstraint.Name = Name & " THP and parent BHP"
            ThpToBhpConstraint.ConstraintFunction.AddLinearExpression(1.0, PipelineEndPressureExpression)
            ThpToBhpConstraint.ConstraintFunction.AddLinearExpression(-1.0, ParentNode.ManifoldPressureLinearExpression)
            ThpToBhpConstraint.ValueofConstraint = 0
            ' With a controllable choke the link becomes an inequality so the choke can absorb
            ' pressure: in production THP must be at least the parent's BHP, otherwise at most;
            ' without one, THP equals the parent's BHP.
            If ForecastProperties.TopChoke.ControllablePressureDrop Then
                Select Case ParentNetwork.NetworkType
                    Case Network.NetworkTypeList.ftProduction
                        ThpToBhpConstraint.ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
                    Case Else
                        ThpToBhpConstraint.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
                End Select
            Else
                ThpToBhpConstraint.ConstraintType = Constraint.ConstraintTypes.Equality
            End If
            ThpToBhpConstraint.IsForReportingShadowPrices = False
            ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(ThpToBhpConstraint)
        End If

        'Constraint for network = THP fixed limit, if applicable:
        If Double.IsNaN(ForecastProperties.ThpLimit) = False Then
            ' The fixed THP limit uses whatever constraint type the properties specify.
            Dim ManifoldConstraint As New Constraint(Me)
            ManifoldConstraint.Name = Name & " THP fixed limit"
            ManifoldConstraint.ConstraintFunction.AddLinearExpression(1.0, PipelineEndPressureExpression)
            ManifoldConstraint.ValueofConstraint = ForecastProperties.ThpLimit
            ManifoldConstraint.ConstraintType = ForecastProperties.ThpLimitType
            ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(ManifoldConstraint)
            'Check if it is minimizing ( injection point) or maximizing ( production point)
            Select Case ParentNetwork.NetworkType
                Case Network.NetworkTypeList.ftProduction
                    ' In production, only a limit of a type other than less-than-or-equal counts
                    ' as a boundary; in other networks, only one other than more-than-or-equal. A
                    ' limit on the other side still lets the boundary pressure constraint be
                    ' added.
                    If ForecastProperties.ThpLimitType <> Constraint.ConstraintTypes.LessThanOrEquals Then
                        ThpLimit_ImposesThpBoundary = True
                    End If
                Case Else
                    If ForecastProperties.ThpLimitType <> Constraint.ConstraintTypes.MoreThanOrEquals Then
                        ThpLimit_ImposesThpBoundary = True
                    End If
            End Select
        End If

        'A producible step parent which calculates pressures also imposes a THP boundary:
        If StepParentNode IsNot Nothing AndAlso (StepParentNode.IsProducible And StepParentNode.ForecastProperties.IsCalculatingPressures) Then
            ' A producible, pressure-calculating step parent counts because
            ' SetUpPressureConstraints_EntitySpecific links this node's BHP to it.
            StepParentImposesThpBoundary = True
        End If

        'Constraint for network = THP subject to the network boundary pressure, if nothing else imposes a THP boundary.
        If Not (ThpLimit_ImposesThpBoundary Or ParentNodeImposesThpBoundary Or StepParentImposesThpBoundary) Then
            ' Fallback: THP at least the network boundary pressure in production, at most in other
            ' network types.
            Dim ManifoldConstraint As New Constraint(Me)
            ManifoldConstraint.Name = Name & " THP subject to network boundary pressure"
            ManifoldConstraint.ConstraintFunction.AddLinearExpression(1.0, PipelineEndPressureExpression)
            ManifoldConstraint.ValueofConstraint = ParentNetwork.ForecastProperties.BoundaryPressure
            Select Case ParentNetwork.NetworkType
                Case Network.NetworkTypeList.ftProduction
                    ManifoldConstraint.ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
                Case Else
                    ManifoldConstraint.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
            End Select
            ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(ManifoldConstraint)
        End If
        SetUpPressureConstraints_EntitySpecific()
    End Sub
    ''' <summary>
    ''' Adds manifold (BHP) constraints: an optional input limit, an atmospheric floor, the turndown
    ''' relation and the step-parent link; overridable so derived entities can replace them.
    ''' </summary>
    Protected Overridable Sub SetUpPressureConstraints_EntitySpecific()

        ' The atmospheric floor is added unless an input limit of a type other than
        ' less-than-or-equal already bounds BHP.
        Dim MinimumPressureRequiredAtManifold As Boolean = True

        'Constraint for Manifold pressure: Inputted maximum or minimum requirement ...
        '============================================================================
        'Specified manifold pressure can be a maximum boundary or a minimum boundary
        If Double.IsNaN(ForecastProperties.ManifoldPressureLimit) = False Then
            Dim ManifoldConstraint As New Constraint(Me)
            ManifoldConstraint.Name = Name & " BHP"
            ManifoldConstraint.ConstraintFunction.AddLinearExpression(1.0, ManifoldPressureLinearExpression)
            ManifoldConstraint.ConstraintType = ForecastProperties.ManifoldPressureConstraintType
            ManifoldConstraint.ValueofConstraint = ForecastProperties.ManifoldPressureLimit
            ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(ManifoldConstraint)
            'Check if it is minimizing ( injection point) or maximizing ( production point)
            If ManifoldConstraint.ConstraintType <> Constraint.ConstraintTypes.LessThanOrEquals Then
                MinimumPressureRequiredAtManifold = False
            End If
        End If

        'Do not allow going below atmospheric pressure:
        If MinimumPressureRequiredAtManifold Then
            Dim ManifoldConstraint As New Constraint(Me)
            ManifoldConstraint.Name = Name & " BHP >= atmospheric"
            ManifoldConstraint.ConstraintFunction.AddLinearExpression(1.0, ManifoldPressureLinearExpression)
            ManifoldConstraint.ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
            ' 14.6959488 matches the offset in the pipeline-end expression.
            ManifoldConstraint.ValueofConstraint = 14.6959488
            ManifoldConstraint.IsForReportingShadowPrices = False
            ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(ManifoldConstraint)
        End If

        'THP at 100% >= THP actual
        If ForecastProperties.IsPressureCalcWithTurndown Then
            ' With turndown, THP at full pump/compressor operation may not fall below the actual
            ' THP.
            Dim Cnst As New Constraint(Me)
            Cnst.Name = Name & " THP with pump/compressor at 100% >= actual THP"

            Cnst.ConstraintFunction.AddLinearExpression(1.0, PipelineEndPressureWithoutTurndownExpression)

            Cnst.ConstraintFunction.AddLinearExpression(-1.0, PipelineEndPressureExpression)

            Cnst.ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
            Cnst.ValueofConstraint = 0
            Cnst.IsForReportingShadowPrices = False
            ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(Cnst)
        End If

        'Constraint for (BHP at this node = BHP at step parent node) if its step parent is producible:
        'With a controllable pressure drop, choosing the node with the higher pressure makes the choke close instead of making the problem infeasible.
        If StepParentNode IsNot Nothing AndAlso (StepParentNode.IsProducible And StepParentNode.ForecastProperties.IsCalculatingPressures) Then
            ' Same pattern as the parent THP link in SetUpPressureConstraints, but with BHP at
            ' both ends.
            Dim StepParentBhpConstraint As New Constraint(Me)
            StepParentBhpConstraint.Name = Name & " BHP and step-parent BHP"
            StepParentBhpConstraint.ConstraintFunction.AddLinearExpression(1.0, ManifoldPressureLinearExpression)
            StepParentBhpConstraint.ConstraintFunction.AddLinearExpression(-1.0, StepParentNode.ManifoldPressureLinearExpression)
            StepParentBhpConstraint.ValueofConstraint = 0
            If ForecastProperties.TopChoke.ControllablePressureDrop Then
                Select Case ParentNetwork.NetworkType
                    Case Network.NetworkTypeList.ftProduction
                        StepParentBhpConstraint.ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
                    Case Else
                        StepParentBhpConstraint.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
                End Select
            Else
                StepParentBhpConstraint.ConstraintType = Constraint.ConstraintTypes.Equality
            End If
            StepParentBhpConstraint.IsForReportingShadowPrices = False
            ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(StepParentBhpConstraint)
        End If

    End Sub

    ''' <summary>
    ''' Gives the THP limit if it is set and flagged as rate limiting; else the network boundary
    ''' pressure for a head node or a node whose parent is not producible or does not calculate
    ''' pressures; else NaN.
    ''' </summary>
    Protected ReadOnly Property RateLimitingBoundOnThp As Double
        'This boundary condition is the assumed THP value, in a situation where this node is characterized by having a max-rate down-bound
        '   imposed on flow through the pipeline from this node, and this node is in any event without a parent node which can apply a separate min.rate boundary 
        '   condition (EG ... the root node and any producible nodes with non-producible ancestors are in this category).

        'If boundary condition is already set by a THP limit, then ensure the max-rate is not violated.
        'If no THP limit but no producible ancestor, then permit a choke closure if necessary to avoid violating the max rate on flow.

        Get

            RateLimitingBoundOnThp = Double.NaN

            If Double.IsNaN(ForecastProperties.ThpLimit) = False And ForecastProperties.ThpLimitIsRateLimiting Then

                RateLimitingBoundOnThp = ForecastProperties.ThpLimit

            ElseIf IsHeadNode OrElse (ParentNode.ForecastProperties.IsCalculatingPressures = False Or ParentNode.IsProducible = False) Then

                RateLimitingBoundOnThp = ParentNetwork.ForecastProperties.BoundaryPressure

            End If

        End Get

    End Property

    ''' <summary>
    ''' True for a head node, or when neither the parent nor an existing step parent can receive
    ''' lift gas; head nodes are tested first, so ParentNode is read only for other nodes.
    ''' </summary>
    Friend ReadOnly Property NoLiftGasFromParentOrStepParent As Boolean
        Get
            NoLiftGasFromParentOrStepParent = False
            If IsHeadNode Then
                NoLiftGasFromParentOrStepParent = True
            ElseIf ParentNode.IsCapableOfReceivingFlow.LiftGas = False And (StepParentNode Is Nothing OrElse StepParentNode.IsCapableOfReceivingFlow.LiftGas = False) Then
                NoLiftGasFromParentOrStepParent = True
            End If
        End Get
    End Property
    Friend ReadOnly Property NoFlowExpressionsNeededToFromStepParent As Boolean
        Get
            ' True with no step parent, or when some fraction goes to a step parent that is not
            ' producible; a step parent with fraction None gives False.
            If StepParentNode Is Nothing OrElse (ForecastProperties.TopChoke.FractionToStepParent <> Choke.FractionToStepParentOptions.None And StepParentNode.IsProducible = False) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Friend ReadOnly Property NoFlowExpressionsNeededToFromParent As Boolean
        Get
            ' True only when there is a step parent, some fraction goes to it, and the parent is
            ' not producible.
            If StepParentNode IsNot Nothing And (ForecastProperties.TopChoke.FractionToStepParent <> Choke.FractionToStepParentOptions.None And ParentNode.IsProducible = False) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

End Class
