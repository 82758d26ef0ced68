' Builds flow–pressure relation points for a network node and passes them to a SQL insertion
' object. It also holds two setup steps run before a forecast: reopening a subtree for impact
' calculations, and creating a pressure-table calculation object. Each writer fills parallel
' arrays of oil, gas, water and lift-gas rates and of boundary and junction pressures. It sets
' these as columns with ChangeValue and calls SubmitCurrentValuesToGroup once per calculation
' type. The writers read last-solution values (names ending _lm) and pressure functions from
' PipelineTableCalculation. Each returns a count of points written, and the pipeline writer adds
' the lift-gas writer's count when more than one gas-lift allocation variable is in use.
Imports System.ComponentModel.Design.ObjectSelectorEditor
Imports System.Data.SqlTypes
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports FUTURE.NodeProperties
Imports MathNet.Numerics.Distributions
Imports MathNet.Numerics.LinearAlgebra
Imports Syncfusion.Windows.Forms.Tools
Imports System.CodeDom.Compiler
Imports Syncfusion.Windows.Forms.Spreadsheet.Cells
Imports FUTURE.PipelineTable
Imports FUTURE.PumpTable
Imports FutureUtilities

Partial Public Class Node
    Inherits Activity

    ''' <summary>
    ''' Fraction by which the multi-completion BHP sweep reaches past the manifold pressure. For
    ''' MultiInflow networks the manifold side is pushed below ManifoldPressure by 0.2 of its gap to
    ''' the highest well pressure; otherwise the inflow side is pushed above it by 0.2 of its gap to
    ''' the lowest.
    ''' </summary>
    Public Const MINIMUM_DBHP_DTHP As Double = 0.2

    ''' <summary>
    ''' Sets up this node's pictogram (parent line width 3, coordinates 60 and 20) and then attaches
    ''' the node to the given network.
    ''' </summary>
    Friend Sub SetPropertiesForBeingHeadNode(ByVal InNetwork As Network)
        With m_PictogramProps
            .ParentLineWidth = 3
            .UpdateCoordinates(60.0!, 20.0!, False)  ' put it in the middle
        End With
        m_SetParentNetwork(InNetwork)
    End Sub

    ''' <summary>
    ''' Prepares this node and everything below it for an impact calculation. Every node in the
    ''' subtree is reopened, uptime factors are recomputed, and well potentials are refreshed for
    ''' this node if it is a base node, otherwise for each base node below it.
    ''' </summary>
    Friend Overrides Sub UpdateRelevantNodeUptimesAndWellPotentialsDuringImpactCalculations()
        ' we have to set this irrespective of whether the node is open as we are assuming it will be returned to production
        ReopenIfShutIn()
        For Each Descendent As Node In AllLowerNodes
            Descendent.ReopenIfShutIn()
        Next

        ' Runs after the reopen loop, so the uptime update sees every node in the subtree already
        ' reopened.
        ForecastProperties.UpdateUptimeFactorsForMeAndLowerNodes()
        If NodeTypeIsBase Then
            DirectCast(Me, Well).UpdateWellPotential()
        Else
            ' Well here is the loop variable over AllLowerNodes; only entries flagged as base
            ' nodes are cast to Well, and other node types are skipped.
            For Each Well In AllLowerNodes
                If Well.NodeTypeIsBase Then DirectCast(Well, Well).UpdateWellPotential()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Creates the table calculation object matching PressureCalcType, and only when the forecast
    ''' uses a pressure table; any other calc type creates nothing. An exception during construction
    ''' is reported through Utilities.ErrorsFromGUI with the node name and is not rethrown.
    ''' </summary>
    Friend Sub SetUpPressureTableCalculationObjectIfToBeUsed()
        Try
            If ForecastProperties.IsUsingPressureTable Then
                Select Case ForecastProperties.PressureCalcType
                    Case PressureCalcTypes.VfpTable
                        m_PipelineTableCalculation = New PipelineTable_Calculation(Me)
                    Case PressureCalcTypes.CompressionRatioVsGasRateTable
                        m_CompressorTableCalculation = New CompressorTable_Calculation(Me)
                    Case PressureCalcTypes.HeadVsLiquidRateTable
                        m_PumpTableCalculation = New PumpTable_Calculation(Me)
                End Select
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(False, ex, Name & " - unable to set up pressure table. ", Me)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the VFP-table relation with one point per FLO value of the pipeline table. Each FLO
    ''' value is turned into oil, gas and water rates with fixed per-unit-FLO factors, then priced
    ''' with both the table's ManifoldPressure and the calculation's linear approximation. Two
    ''' groups of NFLO points are submitted (VfpTable, then Linear), and the lift-gas relation is
    ''' appended when more than one gas-lift allocation variable exists.
    ''' </summary>
    Private Function WritePipelineTableFlowPressureRelation(ByVal fprSqlInsert As SqlInsertionForFlowPressureRelation) As Integer
        Dim tmpOilFlow As Double
        Dim tmpGasFlow As Double
        Dim tmpWaterFlow As Double
        Dim bhp As Double
        Dim tmpLiftGasFlowrate As Double
        Dim GasLiquidRatioForPipelineTableCalculation As Double
        Dim OilWaterRatioForPipelineTableCalculation As Double
        Dim GasOilRatioForPipelineTableCalculation As Double
        Dim BoundaryPressure As Double
        Dim CalculatedPressure As Double
        Dim i, NumberOfCalcs As Integer
        Dim ReturnValue As Integer
        Dim BoundaryPressures(), JunctionPressures(), IPRBoundaryPressures() As Double
        Dim JunctionPressures_LinearApproximation() As Double
        Dim OilRates(), TotalGasRates(), WaterRates(), LiftGasFlowrates() As Double

        fprSqlInsert.ChangeValue("FlowType", FprFlowType.Pipe.ToString)

        ' An NFLO of 0 gives an upper index of -1, so ReDim creates empty arrays and the loop
        ' below does not run.
        NumberOfCalcs = Me.PipelineTableCalculation.Pipeline_Table.NFLO - 1 '  its zero-based so (NFLO-1) is the upper index

        ReDim BoundaryPressures(NumberOfCalcs), JunctionPressures(NumberOfCalcs), IPRBoundaryPressures(NumberOfCalcs)
        ReDim OilRates(NumberOfCalcs), TotalGasRates(NumberOfCalcs), WaterRates(NumberOfCalcs), LiftGasFlowrates(NumberOfCalcs)
        ReDim JunctionPressures_LinearApproximation(NumberOfCalcs)

        With PipelineTableCalculation.Pipeline_Table
            ' Lift gas is counted only for multi-completion wells or base nodes. It is converted
            ' from a calendar-day rate with multiplier to an operating-day rate without it, the
            ' same basis used for the node flows below.
            If ForecastProperties.IsMultiCompletionWell Or NodeTypeIsBase Then
                tmpLiftGasFlowrate = RatesCD.LiftGas * FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier
            Else
                tmpLiftGasFlowrate = 0
            End If
            ' OilWaterRatio..., GasOilRatio... and GasLiquidRatio... are used as oil, gas and
            ' water per unit of FLO: the loop multiplies each by a FLO value to get that phase's
            ' rate. The phase that FLO measures gets the factor 1.
            If NodeTypeIsBase Then
                Dim FlowSetting As PipelineTable.FLO_Setting = .FLO
                ' For a well, each factor is its phase fraction (OFR, PGFR, WFR) divided by the
                ' fraction that FLO represents. For example, under OIL with OFR 0.2, PGFR 0.7 and
                ' WFR 0.1, a FLO of 100 gives gas 350 and water 50.
                With DirectCast(Me, Well)
                    Select Case FlowSetting
                        Case PipelineTable.FLO_Setting.OIL
                            OilWaterRatioForPipelineTableCalculation = 1
                            GasOilRatioForPipelineTableCalculation = .PGFR / .OFR
                            GasLiquidRatioForPipelineTableCalculation = .WFR / .OFR
                        Case PipelineTable.FLO_Setting.GAS
                            OilWaterRatioForPipelineTableCalculation = .OFR / .PGFR
                            GasOilRatioForPipelineTableCalculation = 1
                            GasLiquidRatioForPipelineTableCalculation = .WFR / .PGFR
                        Case PipelineTable.FLO_Setting.LIQUID
                            ' LIQUID takes 1 - PGFR as the liquid fraction, so a well with PGFR
                            ' 0.7 divides each fraction by 0.3.
                            Dim LiquidFraction As Double = 1 - .PGFR
                            OilWaterRatioForPipelineTableCalculation = .OFR / LiquidFraction
                            GasOilRatioForPipelineTableCalculation = .PGFR / LiquidFraction
                            GasLiquidRatioForPipelineTableCalculation = .WFR / LiquidFraction
                        Case PipelineTable.FLO_Setting.WATER
                            OilWaterRatioForPipelineTableCalculation = .OFR / .WFR
                            GasOilRatioForPipelineTableCalculation = .PGFR / .WFR
                            GasLiquidRatioForPipelineTableCalculation = 1
                    End Select
                End With
            Else
                ' For other nodes, the factors come from the current rates sent to the parent, put
                ' on the same operating-day basis as the lift gas.
                tmpOilFlow = RatesToParentCD.Oil * FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier
                tmpGasFlow = RatesToParentCD.TotalGas * FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier
                tmpWaterFlow = RatesToParentCD.Water * FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier
                ' Lift gas is removed from the gas used for ratios, since ManifoldPressure
                ' receives lift gas as its own argument. For example, gas 500 with lift gas 100
                ' and oil 100 gives a gas factor of 4 under OIL.
                Dim ForRatioCalcGasFlow As Double = tmpGasFlow - tmpLiftGasFlowrate
                Select Case .FLO
                    Case PipelineTable.FLO_Setting.OIL
                        OilWaterRatioForPipelineTableCalculation = 1
                        GasOilRatioForPipelineTableCalculation = ForRatioCalcGasFlow / tmpOilFlow
                        GasLiquidRatioForPipelineTableCalculation = tmpWaterFlow / tmpOilFlow
                    Case PipelineTable.FLO_Setting.GAS
                        GasOilRatioForPipelineTableCalculation = 1
                        ' With no produced gas, the ratios fall back to the calculation's
                        ' last-solution rates. If those hold no gas either, the oil and water
                        ' factors are 0, so every point carries gas only.
                        If ForRatioCalcGasFlow > 0 Then
                            OilWaterRatioForPipelineTableCalculation = tmpOilFlow / ForRatioCalcGasFlow
                            GasLiquidRatioForPipelineTableCalculation = tmpWaterFlow / ForRatioCalcGasFlow
                        Else
                            If PipelineTableCalculation.Gas_lm > 0 Then
                                OilWaterRatioForPipelineTableCalculation = PipelineTableCalculation.Oil_lm / PipelineTableCalculation.Gas_lm
                                GasLiquidRatioForPipelineTableCalculation = PipelineTableCalculation.Water_lm / PipelineTableCalculation.Gas_lm
                            Else
                                OilWaterRatioForPipelineTableCalculation = 0
                                GasLiquidRatioForPipelineTableCalculation = 0
                            End If
                        End If
                    Case PipelineTable.FLO_Setting.LIQUID
                        Dim ForRatioCalcLiqudFlow As Double = tmpOilFlow + tmpWaterFlow
                        ' If both the current and the last-solution liquid are zero, all three
                        ' factors keep their initial 0, so every point has zero oil, gas and
                        ' water.
                        If ForRatioCalcLiqudFlow > 0 Then
                            OilWaterRatioForPipelineTableCalculation = tmpOilFlow / ForRatioCalcLiqudFlow
                            GasOilRatioForPipelineTableCalculation = ForRatioCalcGasFlow / ForRatioCalcLiqudFlow
                            GasLiquidRatioForPipelineTableCalculation = tmpWaterFlow / ForRatioCalcLiqudFlow
                        Else
                            Dim ForRatioCalcLiquidFlow_lm As Double = PipelineTableCalculation.Oil_lm + PipelineTableCalculation.Water_lm
                            If ForRatioCalcLiquidFlow_lm > 0 Then
                                OilWaterRatioForPipelineTableCalculation = PipelineTableCalculation.Oil_lm / ForRatioCalcLiquidFlow_lm
                                GasOilRatioForPipelineTableCalculation = PipelineTableCalculation.Gas_lm / ForRatioCalcLiquidFlow_lm
                                GasLiquidRatioForPipelineTableCalculation = PipelineTableCalculation.Water_lm / ForRatioCalcLiquidFlow_lm
                            End If
                        End If
                    Case PipelineTable.FLO_Setting.WATER
                        OilWaterRatioForPipelineTableCalculation = tmpOilFlow / tmpWaterFlow
                        GasOilRatioForPipelineTableCalculation = ForRatioCalcGasFlow / tmpWaterFlow
                        GasLiquidRatioForPipelineTableCalculation = 1
                End Select
            End If
            ' The outlet pressure is the fixed boundary only when above 1; otherwise the last
            ' solution's THP is used. A NaN from either falls back to the network's boundary
            ' pressure (a NaN outlet fails the > 1 test).
            If OutletPressure > 1 Then
                CalculatedPressure = OutletPressure
            Else
                CalculatedPressure = PipelineTableCalculation.THP_lm
            End If
            If Double.IsNaN(CalculatedPressure) Then CalculatedPressure = ParentNetwork.ForecastProperties.BoundaryPressure
            ' The Linear group's boundary is the last-solution THP (or the network boundary
            ' pressure when that is NaN), even when OutletPressure was used for the VfpTable
            ' group.
            Dim CalculatedValueOnCompressorTable As Double = PipelineTableCalculation.THP_lm
            If Double.IsNaN(CalculatedValueOnCompressorTable) Then CalculatedValueOnCompressorTable = ParentNetwork.ForecastProperties.BoundaryPressure

            ' Stored rates are scaled by RateMultiplierInCurrentTimeStep, while both pressure
            ' calls use the unscaled operating-day rates.
            For i = 0 To NumberOfCalcs
                BoundaryPressure = .FloVals(i)
                tmpOilFlow = OilWaterRatioForPipelineTableCalculation * BoundaryPressure
                tmpGasFlow = GasOilRatioForPipelineTableCalculation * BoundaryPressure
                tmpWaterFlow = GasLiquidRatioForPipelineTableCalculation * BoundaryPressure
                OilRates(i) = tmpOilFlow * RateMultiplierInCurrentTimeStep
                TotalGasRates(i) = tmpGasFlow * RateMultiplierInCurrentTimeStep
                WaterRates(i) = tmpWaterFlow * RateMultiplierInCurrentTimeStep
                LiftGasFlowrates(i) = tmpLiftGasFlowrate * RateMultiplierInCurrentTimeStep
                BoundaryPressures(i) = CalculatedPressure
                JunctionPressures(i) = .ManifoldPressure(tmpOilFlow, tmpGasFlow, tmpWaterFlow, CalculatedPressure, tmpLiftGasFlowrate)

                bhp = PipelineTableCalculation.ManifoldPressure_LinearApproximation(tmpOilFlow, tmpGasFlow, tmpWaterFlow, CalculatedPressure, tmpLiftGasFlowrate)
                ' Negative linear-approximation pressures are clamped to 0 before storing.
                If bhp < 0 Then bhp = 0
                JunctionPressures_LinearApproximation(i) = bhp
                IPRBoundaryPressures(i) = CalculatedValueOnCompressorTable
            Next
        End With
        fprSqlInsert.ChangeValue("OilPerOpDay", Utilities.ConvertDoubleArrayToByteArray(OilRates, False))
        fprSqlInsert.ChangeValue("TotalGasPerOpDay", Utilities.ConvertDoubleArrayToByteArray(TotalGasRates, False))
        fprSqlInsert.ChangeValue("WaterPerOpDay", Utilities.ConvertDoubleArrayToByteArray(WaterRates, False))
        fprSqlInsert.ChangeValue("LiftGasPerOpDay", Utilities.ConvertDoubleArrayToByteArray(LiftGasFlowrates, False))
        fprSqlInsert.ChangeValue("CalculationType", "VfpTable")
        fprSqlInsert.ChangeValue("BoundaryPressure", Utilities.ConvertDoubleArrayToByteArray(BoundaryPressures, False))
        fprSqlInsert.ChangeValue("JunctionPressure", Utilities.ConvertDoubleArrayToByteArray(JunctionPressures, False))
        fprSqlInsert.SubmitCurrentValuesToGroup()
        ' Only CalculationType and the two pressure columns are changed before this second
        ' submission; the rate columns were last set for the VfpTable group.
        fprSqlInsert.ChangeValue("CalculationType", "Linear")
        fprSqlInsert.ChangeValue("BoundaryPressure", Utilities.ConvertDoubleArrayToByteArray(IPRBoundaryPressures, False))
        fprSqlInsert.ChangeValue("JunctionPressure", Utilities.ConvertDoubleArrayToByteArray(JunctionPressures_LinearApproximation, False))
        fprSqlInsert.SubmitCurrentValuesToGroup()
        ReturnValue = 2 * (NumberOfCalcs + 1) ' pipeline table has 2 rows (vfp table and linear)
        ' Lift-gas points are added only with more than one gas-lift allocation variable. For
        ' example, NFLO 10 gives 20 pipeline points, plus 164 when every lift-gas group is
        ' written.
        If ForecastProperties.NumberOfGasLiftAllocationVariables > 1 Then ReturnValue = ReturnValue + WriteLiftGasFlowPressureRelation(fprSqlInsert)
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Writes lift-gas relations at the last solution's oil, gas and water rates. First comes a
    ''' 41-point sweep of lift gas from 0 to MaxLiftGasRateInCalculations (5000 when that is NaN),
    ''' priced with the table and the linear approximation. For base nodes, a sweep across the
    ''' table's ALQ range and an IsoValue line follow. Returns 0 when any last-solution rate is NaN,
    ''' 82 without the base-node part, or 164 with it.
    ''' </summary>
    Private Function WriteLiftGasFlowPressureRelation(ByVal FprInsertString As SqlInsertion) As Integer
        ' FlowType is set before the NaN check, so the insertion object holds LiftGasBhp even when
        ' nothing is submitted.
        FprInsertString.ChangeValue("FlowType", FprFlowType.LiftGasBhp.ToString)
        Dim LiftGasFlowPressureCalculations As Integer
        Dim MaxLiftGas As Double

        If Not Double.IsNaN(MaxLiftGasRateInCalculations(False)) Then
            MaxLiftGas = MaxLiftGasRateInCalculations(False)
        Else
            MaxLiftGas = 5000
        End If
        Dim i As Integer
        ' Upper array index, giving 41 points per sweep.
        Const NumberOfCalcs As Integer = 40
        Dim BoundaryPressures(), JunctionPressures(), IPRBoundaryPressures() As Double
        Dim OilRates(), TotalGasRates(), WaterRates(), LiftGasFlowrates() As Double
        ReDim BoundaryPressures(NumberOfCalcs), JunctionPressures(NumberOfCalcs), IPRBoundaryPressures(NumberOfCalcs)
        ReDim OilRates(NumberOfCalcs), TotalGasRates(NumberOfCalcs), WaterRates(NumberOfCalcs), LiftGasFlowrates(NumberOfCalcs)
        Dim Oil As Double = PipelineTableCalculation.Oil_lm
        Dim Gas As Double = PipelineTableCalculation.Gas_lm
        Dim Water As Double = PipelineTableCalculation.Water_lm

        If Double.IsNaN(Oil) Or Double.IsNaN(Gas) Or Double.IsNaN(Water) Then
            Return 0
        Else
            Dim LiftGasScaleFactor As Double = RateMultiplierInCurrentTimeStep
            For i = 0 To NumberOfCalcs
                ' Equal steps from 0 to MaxLiftGas; with 5000, each step is 125.
                Dim LiftGasFlowRate As Double = MaxLiftGas * i / NumberOfCalcs
                LiftGasFlowrates(i) = LiftGasFlowRate * LiftGasScaleFactor
                ' Phase rates stay at the last-solution values across the sweep, so only lift gas
                ' varies. Stored values are scaled, while the pressure calls get unscaled ones.
                OilRates(i) = Oil * LiftGasScaleFactor
                TotalGasRates(i) = Gas * LiftGasScaleFactor
                WaterRates(i) = Water * LiftGasScaleFactor
                With PipelineTableCalculation
                    BoundaryPressures(i) = .THP_lm
                    JunctionPressures(i) = .Pipeline_Table.ManifoldPressure(Oil, Gas, Water, .THP_lm, LiftGasFlowRate)
                    ' IPRBoundaryPressures holds the linear-approximation junction pressure here
                    ' and is submitted as the Linear group's JunctionPressure.
                    IPRBoundaryPressures(i) = .ManifoldPressure_LinearApproximation(Oil, Gas, Water, .THP_lm, LiftGasFlowRate)
                End With
            Next
            FprInsertString.ChangeValue("CalculationType", "VfpTable")
            FprInsertString.ChangeValue("JunctionPressure", Utilities.ConvertDoubleArrayToByteArray(JunctionPressures, False))
            FprInsertString.ChangeValue("BoundaryPressure", Utilities.ConvertDoubleArrayToByteArray(BoundaryPressures, False))
            FprInsertString.ChangeValue("OilPerOpDay", Utilities.ConvertDoubleArrayToByteArray(OilRates, False))
            FprInsertString.ChangeValue("TotalGasPerOpDay", Utilities.ConvertDoubleArrayToByteArray(TotalGasRates, False))
            FprInsertString.ChangeValue("WaterPerOpDay", Utilities.ConvertDoubleArrayToByteArray(WaterRates, False))
            FprInsertString.ChangeValue("LiftGasPerOpDay", Utilities.ConvertDoubleArrayToByteArray(LiftGasFlowrates, False))
            FprInsertString.SubmitCurrentValuesToGroup()
            LiftGasFlowPressureCalculations = NumberOfCalcs + 1
            ' Only CalculationType and JunctionPressure change before this submission; rates and
            ' boundary pressures are the ones just set.
            FprInsertString.ChangeValue("CalculationType", "Linear")
            FprInsertString.ChangeValue("JunctionPressure", Utilities.ConvertDoubleArrayToByteArray(IPRBoundaryPressures, False))
            FprInsertString.SubmitCurrentValuesToGroup()
            LiftGasFlowPressureCalculations = LiftGasFlowPressureCalculations + NumberOfCalcs + 1
            ' now make an IsoValue Lift gas calculation
            FprInsertString.ChangeValue("FlowType", FprFlowType.LiftGasOilRate.ToString)
            Dim TotalLiquidAtZeroLiftGas As Double
            Dim ProducedRatePerOilRate As Double = 0
            Dim ProducedRatePerGasRate As Double = 0
            Dim ProducedRatePerWaterRate As Double = 0
            Dim OldOil, OldGas, OldWater As Double
            ' The sum of the three last-solution rates; each phase's share of it splits the
            ' lift-gas response in the IsoValue line.
            TotalLiquidAtZeroLiftGas = Oil + Gas + Water
            ' Runs only for base nodes with a positive total rate; otherwise the count stays at
            ' 82.
            If TotalLiquidAtZeroLiftGas > 0 And NodeTypeIsBase Then
                Dim WellSegment As Well = AsWellSegment
                ProducedRatePerOilRate = Oil / TotalLiquidAtZeroLiftGas
                ProducedRatePerGasRate = Gas / TotalLiquidAtZeroLiftGas
                ProducedRatePerWaterRate = Water / TotalLiquidAtZeroLiftGas
                With PipelineTableCalculation
                    ' ALQ_lm on the calculation object is overwritten during the sweep and
                    ' restored from SavedLiftGas afterwards. SavedSolutionFlo is replaced at every
                    ' step.
                    Dim SavedSolutionFlo As Double = .FLO_lm
                    Dim SavedLiftGas As Double = .ALQ_lm
                    ' Covers the table's ALQ range from MinALQ to MaxALQ in 40 equal steps.
                    Dim LiftGasStepSize As Double = (.Pipeline_Table.MaxALQ - .Pipeline_Table.MinALQ) / NumberOfCalcs
                    Dim LiftGas As Double = .Pipeline_Table.MinALQ
                    Dim SavedIpr() As Double
                    For i = 0 To NumberOfCalcs
                        .ALQ_lm = LiftGas
                        ' At each lift-gas value, the well finds a FLO solution from FLO_lm. The
                        ' table converts that FLO, with last-solution GFR and WFR and the current
                        ' ALQ, into rates: indices 0 to 3 are oil, gas, water and lift gas.
                        SavedSolutionFlo = WellSegment.FindLocalSolutionForFloVal(.FLO_lm)
                        SavedIpr = .Pipeline_Table.RatesFromTableParameters(SavedSolutionFlo, .GFR_lm, .WFR_lm, .ALQ_lm)
                        OilRates(i) = SavedIpr(0) * LiftGasScaleFactor
                        TotalGasRates(i) = SavedIpr(1) * LiftGasScaleFactor
                        WaterRates(i) = SavedIpr(2) * LiftGasScaleFactor
                        LiftGasFlowrates(i) = SavedIpr(3) * LiftGasScaleFactor
                        BoundaryPressures(i) = .THP_lm
                        JunctionPressures(i) = .Pipeline_Table.ManifoldPressure(SavedIpr(0), SavedIpr(1), SavedIpr(2), .THP_lm, SavedIpr(3))
                        LiftGas = LiftGas + LiftGasStepSize
                    Next
                    FprInsertString.ChangeValue("CalculationType", "VfpTable")
                    FprInsertString.ChangeValue("JunctionPressure", Utilities.ConvertDoubleArrayToByteArray(JunctionPressures, False))
                    FprInsertString.ChangeValue("BoundaryPressure", Utilities.ConvertDoubleArrayToByteArray(BoundaryPressures, False))
                    FprInsertString.ChangeValue("OilPerOpDay", Utilities.ConvertDoubleArrayToByteArray(OilRates, False))
                    FprInsertString.ChangeValue("TotalGasPerOpDay", Utilities.ConvertDoubleArrayToByteArray(TotalGasRates, False))
                    FprInsertString.ChangeValue("WaterPerOpDay", Utilities.ConvertDoubleArrayToByteArray(WaterRates, False))
                    FprInsertString.ChangeValue("LiftGasPerOpDay", Utilities.ConvertDoubleArrayToByteArray(LiftGasFlowrates, False))
                    FprInsertString.SubmitCurrentValuesToGroup()
                    LiftGasFlowPressureCalculations = LiftGasFlowPressureCalculations + NumberOfCalcs + 1

                    .ALQ_lm = SavedLiftGas
                    ' The IsoValue line weights lift gas by its cost relative to the fluid's value
                    ' and passes through the current point, returning the current rate at
                    ' RatesCD.LiftGasUsed. For example, weight 0.5, oil share 0.6, lift gas used
                    ' 1000 and oil 800 give OldOil 500, and lift gas 2000 then gives 1100.
                    Dim GasLiftGasRateWeightFactor As Double = WellSegment.ParentReservoir.ForecastProperties.LiftGasCost / WellSegment.ValueOfFluidAtCurrentInstant
                    OldOil = RatesCD.Oil - GasLiftGasRateWeightFactor * ProducedRatePerOilRate * RatesCD.LiftGasUsed
                    OldGas = RatesCD.ProducedGas - GasLiftGasRateWeightFactor * ProducedRatePerGasRate * RatesCD.LiftGasUsed
                    OldWater = RatesCD.Water - GasLiftGasRateWeightFactor * ProducedRatePerWaterRate * RatesCD.LiftGasUsed
                    ' LiftGasFlowrates still holds the scaled lift gas from the ALQ sweep, so the
                    ' line is evaluated at those points.
                    For i = 0 To NumberOfCalcs
                        OilRates(i) = GasLiftGasRateWeightFactor * ProducedRatePerOilRate * LiftGasFlowrates(i) + OldOil
                        TotalGasRates(i) = GasLiftGasRateWeightFactor * ProducedRatePerGasRate * LiftGasFlowrates(i) + OldGas
                        WaterRates(i) = GasLiftGasRateWeightFactor * ProducedRatePerWaterRate * LiftGasFlowrates(i) + OldWater
                    Next
                    ' IsoValue rows carry no pressures; both pressure columns get a zero-filled
                    ' array of 41 values.
                    Dim DummyArray() As Byte = Utilities.ConvertDoubleArrayToByteArray(New Double(NumberOfCalcs) {}, False)
                    FprInsertString.ChangeValue("CalculationType", "IsoValue")
                    FprInsertString.ChangeValue("JunctionPressure", DummyArray)
                    FprInsertString.ChangeValue("BoundaryPressure", DummyArray)
                    FprInsertString.ChangeValue("OilPerOpDay", Utilities.ConvertDoubleArrayToByteArray(OilRates, False))
                    FprInsertString.ChangeValue("TotalGasPerOpDay", Utilities.ConvertDoubleArrayToByteArray(TotalGasRates, False))
                    FprInsertString.ChangeValue("WaterPerOpDay", Utilities.ConvertDoubleArrayToByteArray(WaterRates, False))
                    FprInsertString.ChangeValue("LiftGasPerOpDay", Utilities.ConvertDoubleArrayToByteArray(LiftGasFlowrates, False))
                    FprInsertString.SubmitCurrentValuesToGroup()
                    LiftGasFlowPressureCalculations = LiftGasFlowPressureCalculations + NumberOfCalcs + 1
                End With
            End If

            Return LiftGasFlowPressureCalculations
        End If
    End Function

    ''' <summary>
    ''' Writes the relation seen from the inflow side. Multi-completion wells get 21 BHP values
    ''' swept between an inflow-side and a manifold-side pressure, with the child wells' rates
    ''' summed at each (Reservoir rows). Other nodes get a two-point Manifold line from the current
    ''' point to the BHP where the gas rate extrapolates to zero. Returns 0 without writing when
    ''' PipelineTableCalculation is Nothing.
    ''' </summary>
    Protected Overridable Function WriteManifoldOrReservoirFlowPressureRelation(ByVal FprInsertString As SqlInsertion) As Integer

        If PipelineTableCalculation Is Nothing Then Return 0
        Dim ReturnValue, NumberOfCalcs As Integer
        Dim BHPSearchArr(), JunctionPressures(), BoundaryPressures(), InflowOnirRatePerOpDayArr(), InflowTgRatePerOpDayArr(), InflowWaterRatePerOpDayArr() As Double
        Dim ChildNodeOnirRatePerOpDayArr(), ChildNodeTgRatePerOpDayArr(), ChildNodeWaterRatePerOpDayArr() As Double
        Dim InflowOnirRatePerOpDayArr_Zero_BHP(), InflowTgRatePerOpDayArr_Zero_BHP(), InflowWaterRatePerOpDayArr_Zero_BHP() As Double
        ' Upper index: 21 points for multi-completion wells, 2 for other nodes.
        If ForecastProperties.IsMultiCompletionWell Then
            NumberOfCalcs = 20
        Else
            NumberOfCalcs = 1
        End If

        ReDim BHPSearchArr(NumberOfCalcs), JunctionPressures(NumberOfCalcs), BoundaryPressures(NumberOfCalcs), InflowOnirRatePerOpDayArr(NumberOfCalcs), InflowTgRatePerOpDayArr(NumberOfCalcs), InflowWaterRatePerOpDayArr(NumberOfCalcs), ChildNodeOnirRatePerOpDayArr(NumberOfCalcs), ChildNodeTgRatePerOpDayArr(NumberOfCalcs), ChildNodeWaterRatePerOpDayArr(NumberOfCalcs), InflowOnirRatePerOpDayArr_Zero_BHP(NumberOfCalcs), InflowTgRatePerOpDayArr_Zero_BHP(NumberOfCalcs), InflowWaterRatePerOpDayArr_Zero_BHP(NumberOfCalcs)
        If ForecastProperties.IsMultiCompletionWell Then
            Dim AnyWellsShut As Boolean = False
            Dim AnyWellsUseGasPseudoPressured As Boolean = False
            Dim MaxBHP, MinBHP As Double
            MaxBHP = 0
            MinBHP = Double.MaxValue
            ' Finds the highest and lowest local reservoir pressure among producing children
            ' (status at least SteadyState and a nonzero maximum rate). A shut-in is noted only
            ' among those wells, and every child is treated as a Well. With no producing child,
            ' MaxBHP stays 0 and MinBHP stays Double.MaxValue.
            For Each Well As Well In ChildNodes()
                If Well.ForecastProperties.InflowEquation = WellProperties.InflowEquationTypes.GasPseudoPressure Then AnyWellsUseGasPseudoPressured = True
                If Well.ForecastProperties.Status >= NodeStates.SteadyState And Well.MaxFluidRateIsNonZero Then
                    Dim BHP As Double = Well.CurrentLocalReservoirPressure
                    If MaxBHP < BHP Then MaxBHP = BHP
                    If BHP < MinBHP Then MinBHP = BHP
                    If Well.ForecastProperties.Status = NodeStates.ShutInForCurrentTimestep Then AnyWellsShut = True
                End If
            Next
            Dim ManifoldSideBHP, InflowSideBHP As Double
            ' For MultiInflow networks, the sweep runs from the highest reservoir pressure down to
            ' below the manifold pressure: MaxBHP 3000 and ManifoldPressure 1000 give a manifold
            ' side of 600. Otherwise it runs from above the manifold pressure down to the lowest
            ' reservoir pressure.
            If ParentNetwork.NetworkType = Network.NetworkTypeList.MultiInflow Then
                InflowSideBHP = MaxBHP
                ManifoldSideBHP = ManifoldPressure - MINIMUM_DBHP_DTHP * (MaxBHP - ManifoldPressure)
            Else
                ManifoldSideBHP = MinBHP
                InflowSideBHP = ManifoldPressure + MINIMUM_DBHP_DTHP * (ManifoldPressure - MinBHP)
            End If
            ' For example, a computed 60 is raised to 100.
            If ManifoldSideBHP < 100 Then  ' set a minumum
                ManifoldSideBHP = 100
            End If

            Dim InflowSideBoundary As Double
            Dim FlowVsBHPSign As Double
            ' This choice reads the network type through ParentNode. A FlowVsBHPSign of 1 makes
            ' each point's boundary the lowest pressure among wells flowing there; -1 makes it the
            ' highest.
            If ParentNode.ParentNetwork.NetworkType = Network.NetworkTypeList.MultiInflow Then
                InflowSideBoundary = MaxBHP
                FlowVsBHPSign = 1
            Else
                InflowSideBoundary = MinBHP
                FlowVsBHPSign = -1
            End If
            For i As Integer = 0 To NumberOfCalcs
                ' Point 0 is the inflow side and point 20 the manifold side; for example, going
                ' from 3000 to 600, point 10 is 1800.
                Dim BHP As Double = InflowSideBHP + (ManifoldSideBHP - InflowSideBHP) * i / NumberOfCalcs
                BHPSearchArr(i) = BHP
                BoundaryPressures(i) = InflowSideBoundary
                For Each Well As Well In ChildNodes()
                    If Well.ForecastProperties.Status >= NodeStates.SteadyState And Well.MaxFluidRateIsNonZero Then
                        ' Each producing well's rate at this BHP is scaled by its multiplier and
                        ' capped at MaxFluidRateCD divided by uptime when that is not NaN. Only
                        ' positive rates are split by OFR, PGFR and WFR into the totals.
                        Dim WellRate As Double = Well.FluidFlowRate(BHP) * Well.RateMultiplierInCurrentTimeStep
                        If Not Double.IsNaN(Well.MaxFluidRateCD) Then
                            Dim WellTestRate As Double = Well.MaxFluidRateCD / Well.ForecastProperties.Uptime
                            If WellRate > WellTestRate Then WellRate = WellTestRate
                        End If
                        If WellRate > 0 Then
                            InflowOnirRatePerOpDayArr(i) += WellRate * Well.OFR
                            InflowTgRatePerOpDayArr(i) += WellRate * Well.PGFR
                            InflowWaterRatePerOpDayArr(i) += WellRate * Well.WFR
                            Dim WellBHP As Double = Well.CurrentLocalReservoirPressure
                            ' Moves the point's boundary to the pressure of a well flowing at this
                            ' BHP when that pressure lies further in the FlowVsBHPSign direction.
                            If FlowVsBHPSign * BoundaryPressures(i) > FlowVsBHPSign * WellBHP Then BoundaryPressures(i) = WellBHP
                        End If
                        ' When any child uses the gas pseudo-pressure equation, every well also
                        ' adds linearised rates, and these (not WellRate) feed the after-shut-ins
                        ' totals.
                        If AnyWellsUseGasPseudoPressured Then
                            Dim LinearisedWellRate As Double = Well.FluidFlowRate_Linearisation(BHP) * Well.RateMultiplierInCurrentTimeStep
                            If LinearisedWellRate > 0 Then
                                ChildNodeOnirRatePerOpDayArr(i) += LinearisedWellRate * Well.OFR
                                ChildNodeTgRatePerOpDayArr(i) += LinearisedWellRate * Well.PGFR
                                ChildNodeWaterRatePerOpDayArr(i) += LinearisedWellRate * Well.WFR
                                If AnyWellsShut And Well.ForecastProperties.Status = NodeStates.Enabled Then
                                    InflowOnirRatePerOpDayArr_Zero_BHP(i) += LinearisedWellRate * Well.OFR
                                    InflowTgRatePerOpDayArr_Zero_BHP(i) += LinearisedWellRate * Well.PGFR
                                    InflowWaterRatePerOpDayArr_Zero_BHP(i) += LinearisedWellRate * Well.WFR
                                End If
                            End If
                        Else    ' standard case
                            ' After-shut-ins totals count only Enabled wells, and only when some
                            ' producing well is shut in for the current timestep.
                            If AnyWellsShut And Well.ForecastProperties.Status = NodeStates.Enabled Then
                                If WellRate > 0 Then
                                    InflowOnirRatePerOpDayArr_Zero_BHP(i) += WellRate * Well.OFR
                                    InflowTgRatePerOpDayArr_Zero_BHP(i) += WellRate * Well.PGFR
                                    InflowWaterRatePerOpDayArr_Zero_BHP(i) += WellRate * Well.WFR
                                End If
                            End If
                        End If
                    End If
                Next
            Next

            FprInsertString.ChangeValue("FlowType", FprFlowType.Reservoir.ToString)
            FprInsertString.ChangeValue("CalculationType", "Inflow")
            FprInsertString.ChangeValue("BoundaryPressure", Utilities.ConvertDoubleArrayToByteArray(BoundaryPressures, False))
            FprInsertString.ChangeValue("JunctionPressure", Utilities.ConvertDoubleArrayToByteArray(BHPSearchArr, False))
            FprInsertString.ChangeValue("OilPerOpDay", Utilities.ConvertDoubleArrayToByteArray(InflowOnirRatePerOpDayArr, False))
            FprInsertString.ChangeValue("TotalGasPerOpDay", Utilities.ConvertDoubleArrayToByteArray(InflowTgRatePerOpDayArr, False))
            FprInsertString.ChangeValue("WaterPerOpDay", Utilities.ConvertDoubleArrayToByteArray(InflowWaterRatePerOpDayArr, False))
            ' Reservoir rows carry no lift gas.
            FprInsertString.ChangeValue("LiftGasPerOpDay", Nothing)
            FprInsertString.SubmitCurrentValuesToGroup()
            ' Each submitted group adds NumberOfCalcs to the count.
            ReturnValue = ReturnValue + NumberOfCalcs

            If AnyWellsUseGasPseudoPressured Then
                ' JunctionPressure keeps the BHP sweep from the Inflow group. BoundaryPressure
                ' gets JunctionPressures, which is never filled and so holds zeros.
                FprInsertString.ChangeValue("CalculationType", "Linear")
                FprInsertString.ChangeValue("BoundaryPressure", Utilities.ConvertDoubleArrayToByteArray(JunctionPressures, False))
                FprInsertString.ChangeValue("OilPerOpDay", Utilities.ConvertDoubleArrayToByteArray(ChildNodeOnirRatePerOpDayArr, False))
                FprInsertString.ChangeValue("TotalGasPerOpDay", Utilities.ConvertDoubleArrayToByteArray(ChildNodeTgRatePerOpDayArr, False))
                FprInsertString.ChangeValue("WaterPerOpDay", Utilities.ConvertDoubleArrayToByteArray(ChildNodeWaterRatePerOpDayArr, False))
                FprInsertString.SubmitCurrentValuesToGroup()
                ReturnValue = ReturnValue + NumberOfCalcs
            End If
            ' Submitted in every multi-completion case; without shut-in wells, its rate columns
            ' get the same zero array as its boundary pressure.
            FprInsertString.ChangeValue("CalculationType", "AfterShutIns")
            Dim RePopulateArr() As Byte = Utilities.ConvertDoubleArrayToByteArray(JunctionPressures, False)
            FprInsertString.ChangeValue("BoundaryPressure", RePopulateArr)
            If AnyWellsShut Then
                FprInsertString.ChangeValue("OilPerOpDay", Utilities.ConvertDoubleArrayToByteArray(InflowOnirRatePerOpDayArr_Zero_BHP, False))
                FprInsertString.ChangeValue("TotalGasPerOpDay", Utilities.ConvertDoubleArrayToByteArray(InflowTgRatePerOpDayArr_Zero_BHP, False))
                FprInsertString.ChangeValue("WaterPerOpDay", Utilities.ConvertDoubleArrayToByteArray(InflowWaterRatePerOpDayArr_Zero_BHP, False))
            Else
                FprInsertString.ChangeValue("OilPerOpDay", RePopulateArr)
                FprInsertString.ChangeValue("TotalGasPerOpDay", RePopulateArr)
                FprInsertString.ChangeValue("WaterPerOpDay", RePopulateArr)
            End If
            FprInsertString.SubmitCurrentValuesToGroup()
            ReturnValue = ReturnValue + NumberOfCalcs
        Else
            ' Single-completion case: point 0 is the current manifold pressure, the outlet
            ' pressure and the operating-day rates (calendar-day rates divided by uptime).
            With PipelineTableCalculation
                BHPSearchArr(0) = ManifoldPressure
                BoundaryPressures(0) = OutletPressure
                InflowOnirRatePerOpDayArr(0) = RatesCD.Oil / ForecastProperties.Uptime
                InflowTgRatePerOpDayArr(0) = RatesCD.TotalGas / ForecastProperties.Uptime
                InflowWaterRatePerOpDayArr(0) = RatesCD.Water / ForecastProperties.Uptime

                Dim Gradient As Double
                Dim Constant As Double
                ' Gas rate is taken as linear in manifold pressure through the current point and
                ' (m_bhp_niocf, m_gas_niocf). When ManifoldPressure equals m_bhp_niocf, or the
                ' line is flat, nothing is written and 0 is returned.
                Dim ModifiedManifoldPressure As Double = ManifoldPressure - .m_bhp_niocf 'in case we are in outflow mode.
                If ModifiedManifoldPressure = 0 Then Return 0
                Gradient = (InflowTgRatePerOpDayArr(0) - .m_gas_niocf) / ModifiedManifoldPressure
                Constant = InflowTgRatePerOpDayArr(0) - Gradient * ManifoldPressure
                If Gradient = 0 Then Return 0
                ' For example, manifold 1000 with gas 5000, and m_bhp_niocf 800 with m_gas_niocf
                ' 3000, give gradient 10, constant -5000 and a zero-gas BHP of 500; point 1 has
                ' zero rates there.
                Dim ZeroGasRateBHP As Double = -Constant / Gradient
                BHPSearchArr(1) = ZeroGasRateBHP
                InflowTgRatePerOpDayArr(1) = 0
                InflowOnirRatePerOpDayArr(1) = 0
                InflowWaterRatePerOpDayArr(1) = 0
                ' Outlet pressure is interpolated on the same axis through (ManifoldPressure,
                ' OutletPressure) and (m_bhp_niocf, m_thp_niocf). Continuing the example, outlet
                ' 400 and m_thp_niocf 360 give gradient 0.2 and constant 200, so point 1's
                ' boundary is 300.
                Gradient = (OutletPressure - .m_thp_niocf) / ModifiedManifoldPressure
                Constant = OutletPressure - Gradient * ManifoldPressure

                BoundaryPressures(1) = Constant + Gradient * ZeroGasRateBHP
            End With
            ' Only FlowType, CalculationType, the two pressure columns and the three phase-rate
            ' columns are changed before this two-point submission.
            FprInsertString.ChangeValue("FlowType", FprFlowType.Manifold.ToString)

            FprInsertString.ChangeValue("CalculationType", "Network")
            FprInsertString.ChangeValue("BoundaryPressure", Utilities.ConvertDoubleArrayToByteArray(BoundaryPressures, False))
            FprInsertString.ChangeValue("JunctionPressure", Utilities.ConvertDoubleArrayToByteArray(BHPSearchArr, False))
            FprInsertString.ChangeValue("OilPerOpDay", Utilities.ConvertDoubleArrayToByteArray(InflowOnirRatePerOpDayArr, False))
            FprInsertString.ChangeValue("TotalGasPerOpDay", Utilities.ConvertDoubleArrayToByteArray(InflowTgRatePerOpDayArr, False))
            FprInsertString.ChangeValue("WaterPerOpDay", Utilities.ConvertDoubleArrayToByteArray(InflowWaterRatePerOpDayArr, False))
            FprInsertString.SubmitCurrentValuesToGroup()
            ReturnValue = ReturnValue + 2
        End If
        Return ReturnValue
    End Function
End Class
