' Records one network node's solved rates for a forecast time step and enforces its rate and
' well-count limits. After a solve, the results code stores per-step rates for variant forecasts,
' or otherwise adds rate-times-days volumes to cumulatives, then saves pressures, well counts and
' gas/oil composition into the node's results profile.
' ReadSolutionValuesThatAreNotVariablesOrExpressions walks the node tree children-first, deriving
' choke carry-through factors and routing condensate and solution gas upward from child and
' step-child rates. The constraint code compares each calendar-day rate in RatesCD with the
' tightest limit from the node and its active curbs, and marks the node as a bottleneck on its
' first hit. ApplyMaxWellCount abandons the lowest-rate children until the active well count is
' within a maximum.
Imports FutureProductionProfile.ProductionProfile_BaseClass
Imports Refractions
Imports Microsoft.Win32
Imports Syncfusion.XlsIO.Parser.Biff_Records

Partial Public Class Node
    Inherits Activity
    Implements IEntityWithGUI
    Implements IEntityWithPrimaryDiagram

#Region "Variables and properties"

#End Region

#Region "Results and Cumulatives"


    ''' <summary>
    ''' Per-step arrays are indexed TimeIndex - 1 and cumulative arrays TimeIndex, so a TimeIndex of
    ''' 1 writes step slot 0 and cumulative slot 1. Only the cumulatives of non-variant forecasts
    ''' change. Pressures, well counts and path profiles are refreshed on every call for both kinds
    ''' of forecast.
    ''' </summary>
    Protected Overrides Sub UpdateCumulatives_EntitySpecificPortion(ByVal TimeIndex As Integer)
        With Me.ParentModel
            ' Length of the step in days, used to turn a calendar-day rate into a volume: for
            ' example, 1000 stb/day over a 30-day step adds 30000 stb.
            Dim DaysIn As Double = .TotalDaysInCurrentTimeStep
            ' Variant forecasts store the step's calendar-day rates directly and do not add to any
            ' cumulative.
            If Me.ParentModel.MeAsForecastRun.Forecast.IsVariantForecast Then

                Me.ResultsProfile.UserDefinedFluid(TimeIndex - 1) = Me.RatesCD.UserDefinedFluid
                Me.ResultsProfile.PowerSupplied(TimeIndex - 1) = Me.RatesCD.PowerSupplied
                Me.ResultsProfile.PowerUsed(TimeIndex - 1) = Me.RatesCD.PowerUsed
                Me.ResultsProfile.PowerGenerated(TimeIndex - 1) = Me.RatesCD.PowerGenerated

                Me.ResultsProfile.InjectionGas(TimeIndex - 1) = Me.RatesCD.InjectionGas
                Me.ResultsProfile.InjectionWater(TimeIndex - 1) = Me.RatesCD.InjectionWater

                ' Hydrocarbon, water, lift gas and GHG rates only exist for production networks;
                ' injection networks keep only the fluids recorded above.
                If Me.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                    Me.ResultsProfile.Oil(TimeIndex - 1) = Me.RatesCD.Oil
                    Me.ResultsProfile.Condensate(TimeIndex - 1) = Me.RatesCD.Condensate
                    Me.ResultsProfile.TotalGas(TimeIndex - 1) = Me.RatesCD.TotalGas
                    Me.ResultsProfile.ProdGas(TimeIndex - 1) = Me.RatesCD.ProducedGas
                    Me.ResultsProfile.SolutionGas(TimeIndex - 1) = Me.RatesCD.SolutionGas
                    Me.ResultsProfile.Water(TimeIndex - 1) = Me.RatesCD.Water
                    Me.ResultsProfile.LiftGas(TimeIndex - 1) = Me.RatesCD.LiftGas
                    Me.ResultsProfile.LiftGasUsed(TimeIndex - 1) = Me.RatesCD.LiftGasUsed
                    ' Liquid is not a separate solved rate; it is rebuilt here as oil plus water.
                    Me.ResultsProfile.Liquid(TimeIndex - 1) = Me.RatesCD.Oil + Me.RatesCD.Water
                    Me.ResultsProfile.GHG(TimeIndex - 1) = Me.RatesCD.GHG
                End If
            Else

                ' The "+=" adds this step's volume onto whatever is already held at slot TimeIndex
                ' for each cumulative.
                Me.ResultsProfile.UserDefinedFluid.Cumulative(TimeIndex) += Me.RatesCD.UserDefinedFluid * DaysIn
                Me.ResultsProfile.PowerSupplied.Cumulative(TimeIndex) += Me.RatesCD.PowerSupplied * DaysIn
                Me.ResultsProfile.PowerUsed.Cumulative(TimeIndex) += Me.RatesCD.PowerUsed * DaysIn
                Me.ResultsProfile.PowerGenerated.Cumulative(TimeIndex) += Me.RatesCD.PowerGenerated * DaysIn

                Me.CumulativeGasInj(TimeIndex) += Me.RatesCD.InjectionGas * DaysIn
                Me.CumulativeWaterInj(TimeIndex) += Me.RatesCD.InjectionWater * DaysIn

                ' Voidage and replacement are only accumulated here; the variant branch does not
                ' record them per step.
                Me.ResultsProfile.Voidage.Cumulative(TimeIndex) += Me.RatesCD.Voidage * DaysIn
                Me.ResultsProfile.Replacement.Cumulative(TimeIndex) += Me.RatesCD.Replacement * DaysIn

                If Me.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then

                    Me.CumulativeOil(TimeIndex) += Me.RatesCD.Oil * DaysIn
                    Me.ResultsProfile.Condensate.Cumulative(TimeIndex) += Me.RatesCD.Condensate * DaysIn
                    Me.CumulativeTotalGas(TimeIndex) += Me.RatesCD.TotalGas * DaysIn
                    Me.CumulativeProducedGas(TimeIndex) += Me.RatesCD.ProducedGas * DaysIn
                    Me.ResultsProfile.SolutionGas.Cumulative(TimeIndex) += Me.RatesCD.SolutionGas * DaysIn
                    Me.CumulativeWater(TimeIndex) += Me.RatesCD.Water * DaysIn
                    Me.CumulativeLiftGas(TimeIndex) += Me.RatesCD.LiftGas * DaysIn
                    Me.ResultsProfile.LiftGasUsed.Cumulative(TimeIndex) += Me.RatesCD.LiftGasUsed * DaysIn
                    ' Liquid cumulative is assigned, not added, from the results profile's Oil and
                    ' Water cumulatives, so it stays equal to their sum at this index.
                    Me.ResultsProfile.Liquid.Cumulative(TimeIndex) = Me.ResultsProfile.Oil.Cumulative(TimeIndex) + Me.ResultsProfile.Water.Cumulative(TimeIndex)

                    Me.ResultsProfile.GHG.Cumulative(TimeIndex) += Me.RatesCD.GHG * DaysIn
                End If
            End If

            ' Capacities are refreshed on every call, whatever the forecast type or network type.
            Me.UpdateResultsProfileCapacities(TimeIndex)

            'Save Uptime Fraction
            If Me.RatesCD.IsAllZero(0.000001) = False Then
                'Record that flow has occurred
                Me.ResultsProfile.UptimeFraction(TimeIndex - 1) = Me.ForecastProperties.Uptime

                'Accumulate uptime days
                If Not Me.ParentModel.MeAsForecastRun.Forecast.IsVariantForecast Then Me.ResultsProfile.CumulativeOperatingDays(TimeIndex) += DaysIn * Me.ForecastProperties.Uptime

                'Remember the Manifold Pressure
                Me.MostRecentManifoldPressureForNonZeroRates = Me.ManifoldPressure
            End If

            'Save Pressures
            Me.m_ResultsProfile.ReservoirOrInPressure(TimeIndex - 1) = Me.ManifoldPressure
            ' A base node or multi-completion well in a production network whose manifold and
            ' outlet pressures differ by less than 1 reports the pressure beyond the choke
            ' instead. For example, a manifold at 500 and an outlet at 499.5 give a difference of
            ' 0.5, so OutletPressureBeyondChoke is saved.
            Dim OutPressure As Double = Me.OutletPressure
            If (Me.NodeTypeIsBase Or Me.ForecastProperties.IsMultiCompletionWell) AndAlso
                Me.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction AndAlso
                Me.ManifoldPressure - OutPressure < 1 Then
                OutPressure = Me.OutletPressureBeyondChoke
            End If
            Me.m_ResultsProfile.OutPressure(TimeIndex - 1) = OutPressure

            'Zero Well Counts
            With Me.ResultsProfile
                ' Counts are cleared before being set or summed below, so calling this again for
                ' the same step does not double them; statuses other than Abandoned, Enabled or
                ' ShutInForCurrentTimestep leave them at zero.
                .ActiveWells(TimeIndex - 1) = 0
                .AbandonedWells(TimeIndex - 1) = 0
                .FlowingWells(TimeIndex - 1) = 0
                .ShutInWells(TimeIndex - 1) = 0
                .ProducingWells(TimeIndex - 1) = 0
                .InjectingWells(TimeIndex - 1) = 0
            End With

            ' A Well whose termination date is on or before this step's date reports only its own
            ' count contribution; any other node sums contributions from the base nodes beneath it
            ' in the loop below.
            If TypeOf Me Is Well AndAlso Me.AsWellSegment.ForecastProperties.TerminationDate <= Me.ParentModel.MeAsForecastRun.TimeStepArray(TimeIndex - 1) Then
                'Last Step of Forecast
                Dim Count As Double = Me.AsWellSegment.ForecastProperties.WellCountContribution
                Select Case Me.ForecastProperties.Status
                    Case NodeStates.Abandoned
                        Me.ResultsProfile.AbandonedWells(TimeIndex - 1) = Count
                    ' A well shut in for the current step still counts as active; whether it
                    ' counts as flowing or shut-in depends only on whether its rates are above
                    ' 1e-6.
                    Case NodeStates.Enabled, NodeStates.ShutInForCurrentTimestep
                        Me.ResultsProfile.ActiveWells(TimeIndex - 1) = Count
                        If Me.RatesCD.IsAllZero(0.000001) = False Then
                            Me.ResultsProfile.FlowingWells(TimeIndex - 1) = Count
                            ' A flowing well counts as producing in a production network and as
                            ' injecting in any other network type.
                            If Me.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                                Me.ResultsProfile.ProducingWells(TimeIndex - 1) = Count
                            Else
                                Me.ResultsProfile.InjectingWells(TimeIndex - 1) = Count
                            End If
                        Else
                            Me.ResultsProfile.ShutInWells(TimeIndex - 1) = Count
                        End If
                End Select
            Else
                'All other timesteps

                For Each n As Node In Me.AllLowerNodes
                    ' Each qualifying base node adds its fractional WellCountContribution to
                    ' ActiveWells and to exactly one of FlowingWells or ShutInWells, judged by
                    ' that node's own rates. For example, two enabled wells of 1.0 and 0.5, one
                    ' with zero rates, give ActiveWells 1.5, FlowingWells 1.0 and ShutInWells 0.5.
                    If n.NodeTypeIsBase AndAlso n.AsWellSegment.ForecastProperties.TerminationDate <= Me.ParentModel.MeAsForecastRun.TimeStepArray(TimeIndex - 1) Then

                        Dim Count As Double = n.AsWellSegment.ForecastProperties.WellCountContribution
                        Select Case n.ForecastProperties.Status
                            Case NodeStates.Abandoned
                                Me.ResultsProfile.AbandonedWells(TimeIndex - 1) += Count
                            Case NodeStates.Enabled, NodeStates.ShutInForCurrentTimestep
                                Me.ResultsProfile.ActiveWells(TimeIndex - 1) += Count
                                If n.RatesCD.IsAllZero(0.000001) = False Then
                                    Me.ResultsProfile.FlowingWells(TimeIndex - 1) += Count
                                    If Me.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                                        Me.ResultsProfile.ProducingWells(TimeIndex - 1) += Count
                                    Else
                                        Me.ResultsProfile.InjectingWells(TimeIndex - 1) += Count
                                    End If
                                Else
                                    Me.ResultsProfile.ShutInWells(TimeIndex - 1) += Count
                                End If
                        End Select
                    End If
                Next
            End If

            'Save Rates for Paths
            If Me.IsUsingWellPathRatesForSalesAllocation Then
                ' Path profiles are kept only for nodes that allocate sales from well path rates.
                Me.UpdatePathProfilesForWellsInTranche(TimeIndex)
            End If

        End With


    End Sub
#End Region

#Region "Properties and Methods"

    ''' <summary>
    ''' Sums WellCountContribution over base nodes beneath this node whose termination date is on or
    ''' before the start of the current step and whose status is Enabled or
    ''' ShutInForCurrentTimestep. This date test uses Date_StartOfCurrentTimeStep rather than the
    ''' TimeStepArray entry used for the stored counts. ApplyMaxWellCount reads this count again
    ''' after each abandonment.
    ''' </summary>
    Friend Overrides ReadOnly Property ActiveWellCount() As Double
        Get
            Dim Count As Double = 0
            For Each n As Node In Me.AllLowerNodes
                If n.NodeTypeIsBase AndAlso
                    n.AsWellSegment.ForecastProperties.TerminationDate <= Me.ParentModel.MeAsForecastRun.Date_StartOfCurrentTimeStep AndAlso
                    (n.ForecastProperties.Status = NodeStates.Enabled Or n.ForecastProperties.Status = NodeStates.ShutInForCurrentTimestep) Then
                    Count += n.AsWellSegment.ForecastProperties.WellCountContribution
                End If
            Next n
            Return Count
        End Get
    End Property

    ''' <summary>
    ''' Skipped when the current step is already the last completed one. Otherwise each gas
    ''' component's fraction is its calendar-day rate divided by SumOfGasComponentsCD, and oil
    ''' specific gravity is oil mass rate over oil rate.
    ''' </summary>
    Friend Overrides Sub UpdateOilAndGasComposition()
        Dim CurrentTimeStepIndex As Integer = Me.ParentNetwork.ParentModel.MeAsForecastRun.CurrentTimeStepIndex
        If Not (CurrentTimeStepIndex = Me.ParentNetwork.ParentModel.MeAsForecastRun.LastCompletedTimeStepIndex) Then
            'Gas Composition requires additional efforts on a Node.
            'Everything else is dealt with in Activity.UpdateOilAndGasComposition
            Dim i As Integer
            ' The smallest component sum accepted is 5% of the node's total gas rate, but never
            ' less than 0.1: a total gas of 1000 gives 50, while a total gas of 1 gives 0.05,
            ' which is raised to 0.1.
            Dim Threshold As Double = 0.05 * Me.RatesCD.TotalGas
            If Threshold < 0.1 Then Threshold = 0.1
            Dim ValueIsBad As Boolean = False
            If Me.SumOfGasComponentsCD < Threshold Then
                'If the cumulative gas is getting too small, it is difficult to calculate the gas composition - too 
                'much chance of large numbers from Rachford_rice method when the denominator is very small
                ValueIsBad = True
            Else
                ' Small negative component rates are tolerated down to -0.1% of the component sum:
                ' a sum of 200 allows down to -0.2, so a CO2 rate of -0.3 marks the composition as
                ' bad.
                Dim NegativeThreshold As Double = -0.001 * Me.SumOfGasComponentsCD
                If Me.CO2CD < NegativeThreshold Then ValueIsBad = True
                If Me.H2SCD < NegativeThreshold Then ValueIsBad = True
                If Me.OtherCD < NegativeThreshold Then ValueIsBad = True
                If Me.N2CDRate < NegativeThreshold Then ValueIsBad = True
                For i = 1 To 7
                    If Me.CiCDRate(i) < NegativeThreshold Then
                        ValueIsBad = True
                        Exit For
                    End If
                Next
            End If
            ' If the composition is judged bad, the gas composition entries for this step are left
            ' as they were; only strictly positive components overwrite their entry.
            If ValueIsBad = False Then
                Dim g As Double = Me.SumOfGasComponentsCD
                With Me.ResultsProfile.Composition.CompositionArrays
                    If Me.CO2CD > 0 Then .Gas_CO2(CurrentTimeStepIndex - 1) = Me.CO2CD / g
                    ' H2S is stored in parts per million, so a fraction of 0.0002 (H2S 0.02 over a
                    ' sum of 100) is stored as 200.
                    If Me.H2SCD > 0 Then .Gas_H2Sppm(CurrentTimeStepIndex - 1) = 1000000 * Me.H2SCD / g
                    If Me.OtherCD > 0 Then .Gas_Other(CurrentTimeStepIndex - 1) = Me.OtherCD / g
                    For i = 1 To 7
                        ' The composition arrays are indexed by component number 1 to 7, matching
                        ' CiCDRate(i).
                        If Me.CiCDRate(i) > 0 Then Me.ResultsProfile.Composition.CompositionArrays(i)(CurrentTimeStepIndex - 1) = Me.CiCDRate(i) / g
                    Next
                    If Me.N2CDRate > 0 Then .Gas_N2(CurrentTimeStepIndex - 1) = Me.N2CDRate / g
                    ' Gas specific gravity is taken as gas mass rate over the same component sum
                    ' used for the fractions.
                    If Me.GasMassCDRate > 0 Then .Gas_SpecificGravity(CurrentTimeStepIndex - 1) = Me.GasMassCDRate / g
                End With
            End If
            ' Requiring an oil rate above 1e-6 keeps the division from running on a rate that is
            ' effectively zero.
            If Me.RatesCD.Oil > 0.000001 And Me.OilMassCDRate > 0 Then
                Me.ResultsProfile.Composition.CompositionArrays.Oil_SpecificGravity(CurrentTimeStepIndex - 1) = Me.OilMassCDRate / Me.RatesCD.Oil
            End If
        End If
    End Sub


    ''' <summary>
    ''' Recurses through children and step-children before handling this node, because the sums
    ''' below read the carry-through factors and rates that each child sets in its own call. The
    ''' flag makes sure a node reached through more than one parent list is processed only once.
    ''' </summary>
    Friend Overridable Sub ReadSolutionValuesThatAreNotVariablesOrExpressions()
        If Me.SolutionValuesThatAreNotExpressionsHaveBeenReadFlag = False Then

            'Process any children
            For Each c As Node In Me.ChildNodes
                c.ReadSolutionValuesThatAreNotVariablesOrExpressions()
            Next c
            For Each c As Node In Me.StepChildNodes
                c.ReadSolutionValuesThatAreNotVariablesOrExpressions()
            Next

            'Calculate the fraction of fluid passing through this Node TO StepParent (OK if stepparent has no variables or solutions)
            If Me.ForecastProperties.TopChoke.FractionToStepParent <> Choke.FractionToStepParentOptions.None Then
                If Me.NoFlowExpressionsNeededToFromStepParent Then
                    'The two Nodes do not always communicate, so relationships between rates and nodal properties are not constant
                    'Therefore, rates can't be expressed in terms of Expressions (No ToFromStepParent RatesExpressionSet is set up)
                    Me.ForecastProperties.TopChoke.OilCarryThroughFactor = 1
                    Me.ForecastProperties.TopChoke.GasCarryThroughFactor = 1
                    Me.ForecastProperties.TopChoke.WaterCarryThroughFactor = 1
                    Me.ForecastProperties.TopChoke.UdfCarryThroughFactor = 1
                Else
                    'Get fraction to Step Parent from rates
                    If Me.RatesCD.Oil <> 0 Then
                        ' The carry-through factor is the share of this node's rate left after the
                        ' step-parent rate is taken out: an oil rate of 1000 with a step-parent
                        ' expression value of 250 gives 1 - 0.25 = 0.75.
                        Me.ForecastProperties.TopChoke.OilCarryThroughFactor = 1 - (Me.RateToFromStepParentExpressions.Oil(False) / Me.RatesCD.Oil)
                    Else
                        ' A zero rate would divide by zero, so the factor defaults to 1.
                        Me.ForecastProperties.TopChoke.OilCarryThroughFactor = 1
                    End If
                    If Me.RatesCD.TotalGas <> 0 Then
                        Me.ForecastProperties.TopChoke.GasCarryThroughFactor = 1 - (Me.RateToFromStepParentExpressions.TotalGas(False) / Me.RatesCD.TotalGas)
                    Else
                        Me.ForecastProperties.TopChoke.GasCarryThroughFactor = 1
                    End If
                    If Me.RatesCD.Water <> 0 Then
                        Me.ForecastProperties.TopChoke.WaterCarryThroughFactor = 1 - (Me.RateToFromStepParentExpressions.Water(False) / Me.RatesCD.Water)
                    Else
                        Me.ForecastProperties.TopChoke.WaterCarryThroughFactor = 1
                    End If
                    If Me.RatesCD.UserDefinedFluid <> 0 Then
                        Me.ForecastProperties.TopChoke.UdfCarryThroughFactor = 1 - (Me.RateToFromStepParentExpressions.UserDefinedFluid(False) / Me.RatesCD.UserDefinedFluid)
                    Else
                        Me.ForecastProperties.TopChoke.UdfCarryThroughFactor = 1
                    End If
                End If
            End If

            ' Condensate and solution gas are only rebuilt from the children's rates in production
            ' networks.
            If Me.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then

                'Route the Fluid ultimately to the Step Parent
                Me.RatesCD.SolutionGas = 0
                ' Both are cleared first so the contributions summed below replace any earlier
                ' value rather than add to it.
                Me.RatesCD.Condensate = 0
                ' CumProd, CumSol and CumTotalGas hold incoming produced, solution and total gas,
                ' each weighted by the share that reaches this node.
                Dim CumProd As Double = 0, CumTotalGas As Double = 0, CumSol As Double = 0
                ' Ordinary children send this node the carry-through share of their flow; only
                ' producible children with positive rates contribute.
                For Each c In Me.ChildNodes
                    'Childnodes are in the same network as me, so they pass through me to my step parent
                    If c.IsProducible Then
                        If c.RatesCD.Condensate > 0 Then
                            Me.RatesCD.Condensate += c.ForecastProperties.TopChoke.OilCarryThroughFactor * c.RatesCD.Condensate
                        End If
                        If c.RatesCD.ProducedGas > 0 Then CumProd += c.ForecastProperties.TopChoke.GasCarryThroughFactor * c.RatesCD.ProducedGas
                        If c.RatesCD.SolutionGas > 0 Then CumSol += c.ForecastProperties.TopChoke.GasCarryThroughFactor * c.RatesCD.SolutionGas
                        If c.RatesCD.TotalGas > 0 Then CumTotalGas += c.ForecastProperties.TopChoke.GasCarryThroughFactor * c.RatesCD.TotalGas
                    End If
                Next
                ' Step-children send this node the complementary share, 1 minus their
                ' carry-through factor: a step-child with 100 kscf/day of gas and a factor of 0.7
                ' adds 30.
                For Each n As Node In Me.StepChildNodes
                    If n.IsProducible Then
                        If n.RatesCD.Condensate > 0 Then
                            Me.RatesCD.Condensate += (1.0 - n.ForecastProperties.TopChoke.OilCarryThroughFactor) * n.RatesCD.Condensate
                        End If
                        Dim it As Double = 1.0 - n.ForecastProperties.TopChoke.GasCarryThroughFactor
                        If n.RatesCD.ProducedGas > 0 Then CumProd += it * n.RatesCD.ProducedGas
                        If n.RatesCD.SolutionGas > 0 Then CumSol += it * n.RatesCD.SolutionGas
                        If n.RatesCD.TotalGas > 0 Then CumTotalGas += it * n.RatesCD.TotalGas
                    End If
                Next
                If CumProd <> 0 Then
                    ' Solution gas is this node's produced gas scaled by the solution-gas share of
                    ' incoming produced gas: a CumSol of 20, a CumProd of 100 and a ProducedGas of
                    ' 80 give 16. With no incoming produced gas the result is 0.
                    Me.RatesCD.SolutionGas = Me.RatesCD.ProducedGas * CumSol / CumProd
                Else
                    Me.RatesCD.SolutionGas = 0
                End If

                If Me.ForecastProperties.UseTransformationFactors Then
                    ' With transformation factors on, incoming total gas is turned into extra
                    ' condensate at GasToOilTransFactor per unit of gas.
                    Me.RatesCD.Condensate += CumTotalGas * Me.ForecastProperties.GasToOilTransFactor
                End If

            End If

            ' Set only after all derived values are written, so a node reached again through
            ' another path skips the whole block.
            Me.SolutionValuesThatAreNotExpressionsHaveBeenReadFlag = True
        End If
    End Sub


    ''' <summary>
    ''' Oil, gas, water, liquid, lift gas, UDF and GHG limits are checked only for production
    ''' networks; power supplied and injection limits are checked for every network type.
    ''' </summary>
    Friend Overridable Sub CheckIfConstraintsHit()
        If Me.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
            'Producer Node
            CheckCalculatedVsConstraintRate(Me.RatesCD.Oil, Me.MaxOilRateInCalculations, "Oil", "stb/day")
            CheckCalculatedVsConstraintRate(Me.RatesCD.TotalGas, Me.MaxTotalGasRateInCalculations, "Total Gas", "kscf/day")
            CheckCalculatedVsConstraintRate(Me.RatesCD.ProducedGas, Me.MaxProdGasRateInCalculations, "Produced Gas", "kscf/day")
            CheckCalculatedVsConstraintRate(Me.RatesCD.Water, Me.MaxWaterRateInCalculations, "Water", "stb/day")
            ' Liquid is checked as oil plus water against its own limit, on top of the separate
            ' oil and water checks.
            CheckCalculatedVsConstraintRate(Me.RatesCD.Oil + Me.RatesCD.Water, Me.MaxLiquidRateInCalculations, "Liquid", "stb/day")
            CheckCalculatedVsConstraintRate(Me.RatesCD.LiftGas, Me.MaxLiftGasRateInCalculations(False), "Lift Gas", "kscf/day")
            CheckCalculatedVsConstraintRate(Me.RatesCD.UserDefinedFluid, Me.MaxUdfRateInCalculations, Me.ParentModel.UdfName, Me.ParentModel.UdfRateUnitsString)
            CheckCalculatedVsConstraintRate(Me.RatesCD.GHG, Me.MaxGhgRateInCalculations, "Greenhouse Gases", "tonne CO₂ equiv per day")
        End If

        'Always calculate Power and Water Injection
        CheckCalculatedVsConstraintRate(Me.RatesCD.PowerSupplied, Me.MaxPowerSuppliedInCalculations, "Power Supplied", "kW")
        CheckCalculatedVsConstraintRate(Me.RatesCD.InjectionWater, Me.MaxInjectionWaterRateInCalculations, "Injection Water", "stb/day")
        CheckCalculatedVsConstraintRate(Me.RatesCD.InjectionGas, Me.MaxInjectionGasRateInCalculations, "Injection Gas", "kscf/day")
    End Sub


    ''' <summary>
    ''' A NaN on either side means there is no usable limit, and nothing happens. Otherwise the
    ''' limit is first scaled by ConstraintPressureScalingFactor, then a rate at the limit counts as
    ''' a hit, and a rate above a less-than-or-equal limit is either accepted as a hit, logged as a
    ''' round-off warning, or raised as an error.
    ''' </summary>
    Private Sub CheckCalculatedVsConstraintRate(ByVal CalculatedRate As Double, ByVal ConstraintRate As Double, ByVal NameOfFluid As String, ByVal FluidUnits As String)
        If Not (Double.IsNaN(CalculatedRate) Or Double.IsNaN(ConstraintRate)) Then
            Dim MaxRate As Double = ConstraintRate * Me.ConstraintPressureScalingFactor
            Dim FirstConstraintHit As Boolean
            If Utilities.IsWithinTolerance(CalculatedRate, MaxRate, 0.0001) Then
                ' A rate and limit that are both zero match within tolerance but are not treated
                ' as hitting a constraint.
                If MaxRate <> 0 Then
                    FirstConstraintHit = True
                End If
            ElseIf CalculatedRate > MaxRate And Me.ForecastProperties.TopChoke.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals Then
                'Exceeds
                If (Me.ParentModel.MeAsForecastRun.Forecast.IgnoreNodeConstraints And Not Me.KeyNode) Or Me.ParentModel.MeAsForecastRun.Forecast.ForGenerationOfInputProfiles Then
                    FirstConstraintHit = True
                Else
                    ' Overshoot under 1% or under 100 units only logs a warning. With a limit of
                    ' 5000, a rate of 5040 warns; with a limit of 50, a rate of 140 warns because
                    ' 140 < 150. A rate of 6000 against 5000 fails both tests and throws.
                    If CalculatedRate < 1.01 * MaxRate Or CalculatedRate < MaxRate + 100 Then
                        Dim l As New Utilities.LogEntry
                        l.AboutEntity = Me
                        l.EntryType = Utilities.LogEntry.EntryTypes.Calculation_Warning
                        l.TextOfEntry = NameOfFluid & " - Calculated calendar day rate (" & CalculatedRate & ") exceeds constraint (" & MaxRate & "), probably because of round-off effects. "
                        l.WriteAndClear()
                        l = Nothing
                    Else
                        Throw New System.ApplicationException(Me.Name & " " & NameOfFluid & " - Calculated calendar day rate (" & CalculatedRate & ") exceeds constraint (" & MaxRate & "). Please contact Evvezo - tel +44 20 0000 0000 or email support@evvezo.example. ")
                    End If
                End If
            End If
            ' The first-hit message is logged only while the node is not yet marked
            ' ActualBottleneck; marking it stops the same message for the fluids checked after it.
            If FirstConstraintHit And Me.ConstraintsEffect <> ConstraintsEffects.ActualBottleneck Then
                With New Utilities.LogEntry
                    .AboutEntity = Me
                    .TextOfEntry = "First hit of constraints on this Node - " & NameOfFluid & " = " & MaxRate & " " & FluidUnits
                    .WriteAndClear()
                End With
                Me.ConstraintsEffect = ConstraintsEffects.ActualBottleneck
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps a fluid index to its effective limit. Fluids with no constraint return NaN, which the
    ''' constraint check treats as no limit, and an index missing from the list throws.
    ''' </summary>
    Protected ReadOnly Property MaxRateInCalculations(ByVal ForFluidIndex As Integer) As Double
        Get
            Dim constraintValue As Double = Double.NaN
            Select Case ForFluidIndex
                Case ORate.Oil : constraintValue = Me.MaxOilRateInCalculations
                Case ORate.TotGas : constraintValue = Me.MaxTotalGasRateInCalculations
                Case ORate.Lift : constraintValue = Me.MaxLiftGasRateInCalculations(False)
                Case ORate.LiftUsed : constraintValue = Me.MaxLiftGasUsedRateInCalculations(False)
                Case ORate.ProdGas : constraintValue = Me.MaxProdGasRateInCalculations
                Case ORate.Water : constraintValue = Me.MaxWaterRateInCalculations
                Case ORate.Injection_Gas : constraintValue = Me.MaxInjectionGasRateInCalculations
                Case ORate.Injection_Water : constraintValue = Me.MaxInjectionWaterRateInCalculations
                Case ORate.UDF : constraintValue = Me.MaxUdfRateInCalculations
                Case ORate.Liquid : constraintValue = Me.MaxLiquidRateInCalculations
                Case ORate.PowerSupplied : constraintValue = Me.MaxPowerSuppliedInCalculations
                Case ORate.GHG : constraintValue = Me.MaxGhgRateInCalculations
                Case ORate.Condensate, ORate.HeatLossed, ORate.HotFluid, ORate.CooledFluid, ORate.FlowingTemperature, ORate.LiftGasInjectionTemperature ' No constraint
                    constraintValue = Double.NaN

                Case Else
                    Throw New System.NotImplementedException("Unexpected Fluid Index")
            End Select
            Return constraintValue
        End Get
    End Property


    ''' <summary>
    ''' The node's own oil limit applies only when its top choke is a less-than-or-equal constraint,
    ''' and any active curb with a lower value replaces it. The result is converted to calendar days
    ''' and scaled by the step's rate multiplier. For example, a node limit of 5000 with curbs of
    ''' 4000 and NaN gives 4000, and a factor of 0.9 with a multiplier of 1 then returns 3600. If
    ''' neither the node nor any curb sets a limit, NaN is returned.
    ''' </summary>
    Friend ReadOnly Property MaxOilRateInCalculations As Double
        Get
            'First find lowest value among this node and any curbs
            Dim constraintValue As Double
            If Me.ForecastProperties.TopChoke.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals Then
                constraintValue = Me.ForecastProperties.OilConstraint
            Else
                constraintValue = Double.NaN
            End If
            For Each c As Curb In Me.CurbsActiveThisCalculation
                Dim curbvalue As Double = c.ForecastProperties.OilConstraint
                ' A curb's NaN is skipped; otherwise the curb value is taken when there is no
                ' limit yet or when it is lower.
                If Not Double.IsNaN(curbvalue) Then If Double.IsNaN(constraintValue) OrElse curbvalue < constraintValue Then constraintValue = curbvalue
            Next
            'Adjust limit for current timestep.
            Return constraintValue *
                Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays *
                Me.RateMultiplierInCurrentTimeStep
        End Get
    End Property

    ''' <summary>
    ''' Same lowest-of-node-and-curbs rule applied to power supplied, which is checked for every
    ''' network type.
    ''' </summary>
    Friend ReadOnly Property MaxPowerSuppliedInCalculations As Double
        Get
            'First find lowest value among this node and any curbs
            Dim constraintValue As Double
            If Me.ForecastProperties.TopChoke.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals Then
                constraintValue = Me.ForecastProperties.PowerSuppliedConstraint
            Else
                constraintValue = Double.NaN
            End If
            For Each c As Curb In Me.CurbsActiveThisCalculation
                Dim curbvalue As Double = c.ForecastProperties.PowerSuppliedConstraint
                If Not Double.IsNaN(curbvalue) Then If Double.IsNaN(constraintValue) OrElse curbvalue < constraintValue Then constraintValue = curbvalue
            Next
            'Adjust limit for current timestep.
            Return constraintValue *
                Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays *
                Me.RateMultiplierInCurrentTimeStep
        End Get
    End Property

    ''' <summary>
    ''' Same rule applied to the GHG limit, in tonnes of CO2 equivalent per day.
    ''' </summary>
    Friend ReadOnly Property MaxGhgRateInCalculations As Double
        Get
            'First find lowest value among this node and any curbs
            Dim constraintValue As Double
            If Me.ForecastProperties.TopChoke.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals Then
                constraintValue = Me.ForecastProperties.GhgConstraint
            Else
                constraintValue = Double.NaN
            End If
            For Each c As Curb In Me.CurbsActiveThisCalculation
                Dim curbvalue As Double = c.ForecastProperties.GhgConstraint
                If Not Double.IsNaN(curbvalue) Then If Double.IsNaN(constraintValue) OrElse curbvalue < constraintValue Then constraintValue = curbvalue
            Next
            'Adjust limit for current timestep.
            Return constraintValue *
                Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays *
                Me.RateMultiplierInCurrentTimeStep
        End Get
    End Property

    ''' <summary>
    ''' Returns False and changes nothing when the active count is already within MaximumWellCount.
    ''' Otherwise it repeatedly abandons the child node with the lowest last non-zero rate per
    ''' active well, then recounts. It returns True even if it stops early because every candidate
    ''' rate is zero. A whole child node is abandoned each time, so one pass can lower the count by
    ''' more than one well.
    ''' </summary>
    Friend Overrides Function ApplyMaxWellCount(ByVal MaximumWellCount As Double) As Boolean
        Dim WellCount As Double = Me.ActiveWellCount
        If Not (WellCount > MaximumWellCount) Then Return False
        Do While WellCount > MaximumWellCount
            Dim WellToAbandon As Node = Nothing
            'Choose a well that we can abandon to satisfy the max well count
            Dim MinimumRateForNextWellAbandoned As Double = Double.MaxValue
            For Each n As Node In Me.ChildNodes
                Dim NodeActiveWellCount As Double = n.ActiveWellCount
                If NodeActiveWellCount > 0 Then
                    ' Per-well rate is the child's LastNonZeroRatesCD result for the model's
                    ' BoePerKscfProdGas, divided by its active wells. For example, with a maximum
                    ' of 3 and a count of 5, a child with 2 wells at 1000 (500 per well) is kept
                    ' over a child with 3 wells at 900 (300 per well), which is abandoned.
                    Dim rate As Double = n.LastNonZeroRatesCD(Me.ParentModel.BoePerKscfProdGas) / NodeActiveWellCount
                    If rate <> 0 And rate < MinimumRateForNextWellAbandoned Then
                        MinimumRateForNextWellAbandoned = rate
                        WellToAbandon = n
                    End If
                End If
            Next
            If WellToAbandon Is Nothing Then
                Dim l As New Utilities.LogEntry
                l.AboutEntity = Me
                l.TextOfEntry = "Unable to identify Nodes to abandon to honor maximum active well count, since all rates are zero."
                l.WriteAndClear()
                Exit Do
            Else
                WellToAbandon.Abandon("Maximum active well count specified in " & Me.Name)
                WellCount = Me.ActiveWellCount
            End If
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Same lowest-of-node-and-curbs rule applied to the water rate.
    ''' </summary>
    Friend ReadOnly Property MaxWaterRateInCalculations As Double
        Get
            'First find lowest value among this node and any curbs
            Dim constraintValue As Double
            If Me.ForecastProperties.TopChoke.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals Then
                constraintValue = Me.ForecastProperties.WaterConstraint
            Else
                constraintValue = Double.NaN
            End If
            For Each c As Curb In Me.CurbsActiveThisCalculation
                Dim curbvalue As Double = c.ForecastProperties.WaterConstraint
                If Not Double.IsNaN(curbvalue) Then If Double.IsNaN(constraintValue) OrElse curbvalue < constraintValue Then constraintValue = curbvalue
            Next
            'Adjust limit for current timestep.
            Return constraintValue *
                Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays *
                Me.RateMultiplierInCurrentTimeStep
        End Get
    End Property

    ''' <summary>
    ''' Applies the node and curb rule, forces the limit to 0 when no lift gas arrives from a parent
    ''' or step parent and the node is not itself a provider (unless IgnoreNoSupply is True), then
    ''' caps it by the pipeline table's maximum lift gas rate when pressures are calculated. Once
    ''' forced to 0, a curb can only replace the limit with a lower value.
    ''' </summary>
    Friend ReadOnly Property MaxLiftGasUsedRateInCalculations(Optional ByVal IgnoreNoSupply As Boolean = False) As Double
        Get
            'First find lowest value among this node and any curbs
            Dim constraintValue As Double
            If Me.ForecastProperties.TopChoke.ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals Then
                constraintValue = Me.ForecastProperties.LiftGasUsedConstraint
            Else
                constraintValue = Double.NaN
            End If
            If Not IgnoreNoSupply AndAlso Me.NoLiftGasFromParentOrStepParent And Not Me.ForecastProperties.IsLiftGasProvider Then
                constraintValue = 0
            End If
            For Each c As Curb In Me.CurbsActiveThisCalculation
                Dim curbvalue As Double = c.ForecastProperties.LiftGasUsedConstraint
                If Not Double.IsNaN(curbvalue) Then If Double.IsNaN(constraintValue) OrElse curbvalue < constraintValue Then constraintValue = curbvalue
            Next
            If Me.ForecastProperties.IsCalculatingPressures And Me.PipelineTableCalculation IsNot Nothing Then
                'Lift gas limit from the pipeline table
                Dim liftgasconstraint As Double = Me.PipelineTableCalculation.Pipeline_Table.MaxLiftGasRate
                ' The IsNaN test is needed because comparing NaN with the table value is always
                ' False. The comparison uses the raw table maximum, but the stored value is scaled
                ' by uptime for calendar-day constraints: a table maximum of 2000 with an uptime
                ' of 0.9 gives 1800 before the final factors.
                If constraintValue > liftgasconstraint Or Double.IsNaN(constraintValue) Then
                    If Me.ForecastProperties.IsCalendarDayConstraint Then
                        constraintValue = liftgasconstraint * Me.ForecastProperties.Uptime
                    Else
                        constraintValue = liftgasconstraint
                    End If
                End If
            End If
            'Adjust limit for current timestep.
            Return constraintValue *
                Me.ForecastProperties.FactorToExpressConstraintsInCalendarDays *
                Me.RateMultiplierInCurrentTimeStep
        End Get
    End Property


#End Region

End Class
