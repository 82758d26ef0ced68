' Builds the linear expressions that divide a node's oil mass, produced gas and gas components
' between its parent and step parent, rewrites its rate expressions through fluid transformation
' factors, and provides network traversal, producibility, cumulative-result and curb helpers. The
' split routines derive prior ratios (oil mass per volume, produced gas per total gas, component
' fractions). They take these from the node's current rates when those are non-zero, and otherwise
' from potentials of the producible wells below it, then add weighted terms to the step-parent
' expressions. The gas routine keeps its ratios in m_PriorEst fields that persist across calls,
' and it runs the well-potential estimator only until that first yields a non-zero gas rate. The
' wells behind those estimates come from AllLowerNodes; that set, the other upper and lower node
' sets and the well list are all built lazily and cached on first read.
Imports System.ComponentModel
Imports System.Linq.Expressions
Imports FUTURE.Enums

Partial Public Class Node
    Inherits Activity
    Implements IEntityWithGUI, IEntityWithPrimaryDiagram

#Region "Private methods"
    ''' <summary>
    ''' Adds a term proportional to the step-parent oil rate to the oil-mass expression for flow
    ''' exchanged with the step parent, using a prior oil mass-per-volume ratio. When the parent
    ''' cannot take oil, the node's own oil-mass expression is assigned instead and nothing is
    ''' added. The ratio comes from current rates when the node has oil flow and from well
    ''' potentials otherwise.
    ''' </summary>
    Private Sub SetUpOilMassExpressionsInVariableSplit()

        'Estimates of StepParentIsWithInGasSplit must have already happened, but only done if needed
        If Me.ParentModel.TrackOilAndGasComposition AndAlso
                (Me.StepParentNode.IsCapableOfReceivingFlow.Oil) Then

            ' The step parent is then the only oil outlet, so its oil-mass split is simply the
            ' node's own oil-mass expression.
            If (Not Me.ParentNode.IsCapableOfReceivingFlow.Oil) Then
                'Set up mass split to oil is same as for total-split to oil
                RateToFromStepParentCompositionExpresssions.OilMass = RateCompositionExpressions.OilMass
                'This node then is not capable of receivingOil, so skip out.
                Exit Sub
            End If

            ' Stays 0 when no well contributes, which fails the range check below and leaves the
            ' expression without the added term.
            Dim PriorEstOfOFMR As Double
            If Me.RatesCD.Oil <= 0 Then
                'Add up the sum of wells OFR * MaxRateCD, and OFM * OFR
                Dim SumOfOFR_Times_MaxRateCD As Double = 0
                ' This builds a weighted average of surface oil density times 0.001, weighted by
                ' each well's oil potential OFR × MaxFluidRateCD. For example, weights 100 and 300
                ' with densities 800 and 900 give (80 + 270) / 400 = 0.875.
                Dim SumOfOFM_Times_OFR_Times_MaxRateCD As Double = 0
                For Each Well As Well In Me.ProducibleWellSegments
                    ' Wells whose MaxFluidRateCD is NaN are left out of both sums, so they neither
                    ' weigh in nor dilute the average.
                    If Not Double.IsNaN(Well.MaxFluidRateCD) Then
                        Dim TempOFR_Times_MaxRateCD As Double = Well.OFR * Well.MaxFluidRateCD
                        SumOfOFR_Times_MaxRateCD += TempOFR_Times_MaxRateCD
                        SumOfOFM_Times_OFR_Times_MaxRateCD += TempOFR_Times_MaxRateCD *
                                Well.ParentReservoir.ForecastProperties.OilComposition.OilDensityAtSurface_Metric(0) * 0.001
                    End If
                Next
                ' Guards the division: with no oil potential at all the estimate stays 0.
                If SumOfOFR_Times_MaxRateCD > 0 Then PriorEstOfOFMR = SumOfOFM_Times_OFR_Times_MaxRateCD / SumOfOFR_Times_MaxRateCD
            Else
                ' The oil rate is positive in this branch, so this is the node's current
                ' mass-per-volume ratio.
                PriorEstOfOFMR = Me.OilMassCDRate / Me.RatesCD.Oil
            End If

            ' Only a ratio strictly between 0.1 and 2 is used; any other estimate leaves the
            ' step-parent oil-mass expression unchanged.
            If (PriorEstOfOFMR > 0.1) And (PriorEstOfOFMR < 2) Then
                RateToFromStepParentCompositionExpresssions.OilMass.AddLinearExpression(PriorEstOfOFMR, RateToFromStepParentExpressions.Oil)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Fills the gas prior-estimate fields from potentials of the producible wells below this node:
    ''' the produced-to-total gas ratio, component fractions of total gas, gas specific gravity, the
    ''' total gas rate and the step-parent share. Total gas is the wells' produced-gas potential
    ''' plus an estimated lift-gas need. Every composition sum is divided by that total, so lift gas
    ''' dilutes the component fractions without adding to them.
    ''' </summary>
    Private Sub SetUpGasCompositionPriorEstimatesFromWellPotentials()

        'This only gets called if we are inside the StepParentIsWithInSplit that is handled in subroutine 
        'SetUpGasComponentExpressionsInVariableSplit
        Dim PriorEstOfLiftGasRateBasedOnMaxRateCDTGLR As Double = 0
        Dim TotalGasFromWellPotentials As Double = 0
        ' Each sum weights a reservoir gas-composition value by the well's produced-gas potential,
        ' MaxFluidRateCD × PGFR.
        Dim SumOfCO2_Times_GasMaxRateCD As Double = 0
        Dim SumOfH2S_Times_GasMaxRateCD As Double = 0
        Dim SumOfOther_Times_GasMaxRateCD As Double = 0
        ' Declared with bounds 0 to 7, but only indices 1 to 7 are filled, matching the seven Ci
        ' components read below.
        Dim SumOfCI_Times_GasMaxRateCD(7) As Double
        Dim SumOfN2_Times_GasMaxRateCD As Double = 0
        Dim SumOfSpecificGravity_Times_GasMaxRateCD As Double = 0

        'Add up the sum of wells MaxRateCD_for Gas * PGFR, and Ci * PGFR, etc.
        For Each Well As Well In Me.ProducibleWellSegments
            ' Wells with NaN MaxFluidRateCD contribute neither gas potential nor lift-gas
            ' estimate.
            If Not Double.IsNaN(Well.MaxFluidRateCD) Then
                Dim TotalOfTempVariables_Times_WellMaxRateCD As Double = Well.MaxFluidRateCD * Well.PGFR
                TotalGasFromWellPotentials += TotalOfTempVariables_Times_WellMaxRateCD
                SumOfCO2_Times_GasMaxRateCD += TotalOfTempVariables_Times_WellMaxRateCD * Well.ParentReservoir.ForecastProperties.GasComposition.CO2(0)
                SumOfH2S_Times_GasMaxRateCD += TotalOfTempVariables_Times_WellMaxRateCD * Well.ParentReservoir.ForecastProperties.GasComposition.H2S(0)
                SumOfOther_Times_GasMaxRateCD += TotalOfTempVariables_Times_WellMaxRateCD * Well.ParentReservoir.ForecastProperties.GasComposition.Other(0)
                Dim TotalLiquidFR As Double
                For i As Integer = 1 To 7
                    SumOfCI_Times_GasMaxRateCD(i) += TotalOfTempVariables_Times_WellMaxRateCD * Well.ParentReservoir.ForecastProperties.GasComposition.Ci(i, 0)
                Next
                SumOfN2_Times_GasMaxRateCD += TotalOfTempVariables_Times_WellMaxRateCD * Well.ParentReservoir.ForecastProperties.GasComposition.N2(0)
                SumOfSpecificGravity_Times_GasMaxRateCD += TotalOfTempVariables_Times_WellMaxRateCD * Well.ParentReservoir.ForecastProperties.GasComposition.SpecificGravity(0)

                'Add for special case where the TGLR is not given, and PGFR is not zero, and the well is "lift-gas allowed"
                'This was basically copied from the EstimatePriorGasRateEstimates Function above
                'Except this does it for the total production set of wells, not just the ones on this link- not worth worrying about
                TotalLiquidFR = Well.OFR + Well.WFR
                ' Wells with no oil or water fraction get no lift-gas estimate, which also avoids
                ' dividing by zero.
                If TotalLiquidFR > 0 Then
                    ' The well's produced gas-to-liquid ratio; for example, PGFR 0.2 with OFR 0.3
                    ' and WFR 0.5 gives 0.25.
                    Dim TempPGTGR As Double = Well.PGFR / TotalLiquidFR
                    Dim PriorEstOfPGTGR As Double = Well.GasLiftMinimumTGLR(False)
                    ' Lift gas is assumed only when the well's minimum TGLR exceeds its own ratio.
                    ' With a minimum of 0.4 and MaxFluidRateCD 1000, the shortfall is (0.4 − 0.25)
                    ' × 1000 = 150.
                    If (PriorEstOfPGTGR > TempPGTGR) Then
                        Dim PriorEstOfLiftGasRateInCalculations As Double = (PriorEstOfPGTGR - TempPGTGR) * Well.MaxFluidRateCD
                        ' The per-well estimate is capped at that well's
                        ' MaxLiftGasRateInCalculations.
                        If PriorEstOfLiftGasRateInCalculations > Well.MaxLiftGasRateInCalculations(False) Then PriorEstOfLiftGasRateInCalculations = Well.MaxLiftGasRateInCalculations(False)
                        PriorEstOfLiftGasRateBasedOnMaxRateCDTGLR += PriorEstOfLiftGasRateInCalculations
                    End If
                End If
            End If
        Next

        'Set up the expressions that get added to the TotalGas or ProducedGas from the StepParent
        'StepParents always are on the 'receiving side, so problem Reversal code is not needed for these.
        m_PriorEstOfTotalGasRate = PriorEstOfLiftGasRateBasedOnMaxRateCDTGLR + TotalGasFromWellPotentials
        ' Half of the estimated total gas is assumed to go to the step parent.
        m_PriorEstOfTotalGasToStepParentRate = 0.5 * m_PriorEstOfTotalGasRate
        If m_PriorEstOfTotalGasRate > 0 Then
            ' With total gas 100, of which 80 comes from well potentials, PGTGR is 0.8 and each
            ' component fraction is its weighted sum divided by 100.
            m_PriorEstOfPGTGR = TotalGasFromWellPotentials / m_PriorEstOfTotalGasRate
            m_PriorEstOfCO2TGR = SumOfCO2_Times_GasMaxRateCD / m_PriorEstOfTotalGasRate
            m_PriorEstOfH2STGR = SumOfH2S_Times_GasMaxRateCD / m_PriorEstOfTotalGasRate
            m_PriorEstOfOtherTGR = SumOfOther_Times_GasMaxRateCD / m_PriorEstOfTotalGasRate

            'Components
            For i As Integer = 1 To 7
                m_PriorEstOfCiTGR(i) = SumOfCI_Times_GasMaxRateCD(i) / m_PriorEstOfTotalGasRate
            Next
            m_PriorEstOfN2TGR = SumOfN2_Times_GasMaxRateCD / m_PriorEstOfTotalGasRate
            m_PriorEstOfGasSpecificGravity = SumOfSpecificGravity_Times_GasMaxRateCD / m_PriorEstOfTotalGasRate
        Else
            ' With no gas potential, all gas is treated as produced gas and as C1. The other
            ' fraction fields keep whatever values they held from earlier calls.
            m_PriorEstOfPGTGR = 1
            m_PriorEstOfCiTGR(1) = 1
        End If

    End Sub
    ''' <summary>
    ''' Adds terms to the step-parent produced-gas and gas-composition expressions that split the
    ''' node's gas toward the step parent, using the prior ratios held in the m_PriorEst fields. If
    ''' the parent cannot take gas, the node's own expressions are assigned instead. Otherwise the
    ''' ratios come from current rates, or from well potentials when total gas is zero. A zero-gas
    ''' call after a successful well-potential estimate reuses the earlier field values.
    ''' </summary>
    Private Sub SetUpGasComponentExpressionsInVariableSplit()
        'Estimates of StepParentIsWithInSplitGasExportFraction must have already happened
        If ((Not Me.ProdGasIsIndeterminate) Or Me.ParentModel.TrackOilAndGasComposition) AndAlso
            (Me.StepParentNode.IsCapableOfReceivingFlow.TotalGas) Then

            ' The step parent is the only gas outlet left, so its splits are set to the node's own
            ' expressions, only for the quantities being modelled.
            If (Not Me.ParentNode.IsCapableOfReceivingFlow.TotalGas) Then
                'Then set up the split from total-gas to total-gas
                If (Not Me.ProdGasIsIndeterminate) Then
                    RateToFromStepParentExpressions.ProdGas = RateExpressions.ProdGas
                End If
                If Me.ParentModel.TrackOilAndGasComposition Then
                    'set up splits to total-gas components as was done for the base splits
                    RateToFromStepParentCompositionExpresssions.CO2 = RateCompositionExpressions.CO2
                    RateToFromStepParentCompositionExpresssions.H2S = RateCompositionExpressions.H2S
                    RateToFromStepParentCompositionExpresssions.Other = RateCompositionExpressions.Other
                    For i As Integer = 1 To 7
                        RateToFromStepParentCompositionExpresssions.C(i) = RateCompositionExpressions.C(i)
                    Next
                    RateToFromStepParentCompositionExpresssions.N2 = RateCompositionExpressions.N2
                    RateToFromStepParentCompositionExpresssions.GasMass = RateCompositionExpressions.GasMass
                End If

            Else

                ' Total gas within 1e-6 of zero leaves no current rate to derive ratios from.
                If Utilities.IsWithinTolerance(Me.RatesCD.TotalGas, 0, 0.000001) Then
                    ' The well-potential estimate is rerun on each call until it yields a non-zero
                    ' total gas rate; a zero result leaves the flag clear.
                    If Not m_FirstPriorEstimateHasBeenDone Then
                        SetUpGasCompositionPriorEstimatesFromWellPotentials()
                        If Not Utilities.IsWithinTolerance(m_PriorEstOfTotalGasRate, 0, 0.000001) Then
                            m_FirstPriorEstimateHasBeenDone = True
                        End If
                    End If
                Else
                    ' Current rates give the ratios directly; TotalGas is non-zero in this branch.
                    m_PriorEstOfPGTGR = Me.RatesCD.ProducedGas / Me.RatesCD.TotalGas
                    m_PriorEstOfTotalGasRate = Me.RatesCD.TotalGas
                    ' With flow to the parent, the step-parent share is whatever remains of total
                    ' gas; otherwise 95% of total gas is assumed.
                    If Me.RatesToParentCD.TotalGas > 0 Then
                        m_PriorEstOfTotalGasToStepParentRate = Me.RatesCD.TotalGas - Me.RatesToParentCD.TotalGas
                    Else
                        m_PriorEstOfTotalGasToStepParentRate = 0.95 * m_PriorEstOfTotalGasRate
                    End If
                    If Me.ParentModel.TrackOilAndGasComposition Then
                        m_PriorEstOfCO2TGR = Me.CO2CD / Me.RatesCD.TotalGas
                        m_PriorEstOfH2STGR = Me.H2SCD / Me.RatesCD.TotalGas
                        m_PriorEstOfOtherTGR = Me.OtherCD / Me.RatesCD.TotalGas
                        For i As Integer = 1 To 7
                            m_PriorEstOfCiTGR(i) = Me.CiCDRate(i) / Me.RatesCD.TotalGas
                        Next
                        m_PriorEstOfN2TGR = Me.N2CDRate / Me.RatesCD.TotalGas
                        m_PriorEstOfGasSpecificGravity = Me.GasMassCDRate / Me.RatesCD.TotalGas
                    End If
                End If

                'Check that the ProdGasFraction is OK
                'This has to be done now because the Rate Expressions do not include 'prior estimate of outflow %'
                If m_PriorEstOfPGTGR > 1 Then m_PriorEstOfPGTGR = 1
                ' A non-positive ratio is reset to 1, not 0, so produced gas is then taken as all
                ' of total gas.
                If m_PriorEstOfPGTGR <= 0 Then m_PriorEstOfPGTGR = 1

                'Then set up the tentative split from total-gas to total-gas
                If (Not Me.ProdGasIsIndeterminate) And (m_PriorEstOfPGTGR > 0) Then
                    ' The three terms are the first-order expansion of TotalGasToStepParent ×
                    ' ProdGas / TotalGas about the prior estimates. With total 100, step-parent
                    ' share 50 and PGTGR 0.8, they are 0.8 × step-parent total gas + 0.5 × ProdGas
                    ' − 0.4 × TotalGas. At the prior point these give 40 + 40 − 40 = 40.
                    RateToFromStepParentExpressions.ProdGas.AddLinearExpression(m_PriorEstOfPGTGR, RateToFromStepParentExpressions.TotalGas)
                    Dim TotalGas As Double = Me.m_PriorEstOfTotalGasRate
                    Dim TotalGasToStepParent As Double = Me.m_PriorEstOfTotalGasToStepParentRate
                    Dim ProdGasToStepParent As Double = TotalGasToStepParent * Me.m_PriorEstOfPGTGR
                    ' Near-zero prior total gas drops the two correction terms, leaving only the
                    ' ratio term on step-parent total gas.
                    If Not Utilities.IsWithinTolerance(TotalGas, 0, 0.000001) Then
                        RateToFromStepParentExpressions.ProdGas.AddLinearExpression(TotalGasToStepParent / TotalGas, RateExpressions.ProdGas)
                        RateToFromStepParentExpressions.ProdGas.AddLinearExpression(-ProdGasToStepParent / TotalGas, RateExpressions.TotalGas)
                    End If
                End If

                If Me.ParentModel.TrackOilAndGasComposition Then
                    'These splits may need some more work to opimise the giving of the overall outflow to the stepParent
                    'Set up the (tentative) split from total-gas to total-gas CO2
                    If (m_PriorEstOfCO2TGR > 0) And (m_PriorEstOfCO2TGR <= 1) Then
                        RateToFromStepParentCompositionExpresssions.CO2.AddLinearExpression(m_PriorEstOfCO2TGR, RateToFromStepParentExpressions.TotalGas)
                        Dim TotalGas As Double = Me.m_PriorEstOfTotalGasRate
                        Dim TotalGasToStepParent As Double = Me.m_PriorEstOfTotalGasToStepParentRate
                        Dim CO2ToStepParent As Double = TotalGasToStepParent * Me.m_PriorEstOfCO2TGR
                        If Not Utilities.IsWithinTolerance(TotalGas, 0, 0.000001) Then
                            RateToFromStepParentCompositionExpresssions.CO2.AddLinearExpression(TotalGasToStepParent / TotalGas, RateCompositionExpressions.CO2)
                            RateToFromStepParentCompositionExpresssions.CO2.AddLinearExpression(-CO2ToStepParent / TotalGas, RateExpressions.TotalGas)
                        End If
                    End If
                    'Assume positive
                    If (m_PriorEstOfH2STGR > 0) And (m_PriorEstOfH2STGR <= 1) Then
                        ' Same three-term pattern as CO2, using the H2S fraction and the node's
                        ' H2S composition expression; the Other block below repeats it again.
                        RateToFromStepParentCompositionExpresssions.H2S.AddLinearExpression(m_PriorEstOfH2STGR, RateToFromStepParentExpressions.TotalGas)
                        Dim TotalGas As Double = Me.m_PriorEstOfTotalGasRate
                        Dim TotalGasToStepParent As Double = Me.m_PriorEstOfTotalGasToStepParentRate
                        Dim H2SToStepParent As Double = TotalGasToStepParent * Me.m_PriorEstOfH2STGR
                        If Not Utilities.IsWithinTolerance(TotalGas, 0, 0.000001) Then
                            RateToFromStepParentCompositionExpresssions.H2S.AddLinearExpression(TotalGasToStepParent / TotalGas, RateCompositionExpressions.H2S)
                            RateToFromStepParentCompositionExpresssions.H2S.AddLinearExpression(-H2SToStepParent / TotalGas, RateExpressions.TotalGas)
                        End If
                    End If
                    'Assume positive
                    If (m_PriorEstOfOtherTGR > 0) And (m_PriorEstOfOtherTGR <= 1) Then
                        RateToFromStepParentCompositionExpresssions.Other.AddLinearExpression(m_PriorEstOfOtherTGR, RateToFromStepParentExpressions.TotalGas)
                        Dim TotalGas As Double = Me.m_PriorEstOfTotalGasRate
                        Dim TotalGasToStepParent As Double = Me.m_PriorEstOfTotalGasToStepParentRate
                        Dim OtherToStepParent As Double = TotalGasToStepParent * Me.m_PriorEstOfOtherTGR
                        If Not Utilities.IsWithinTolerance(TotalGas, 0, 0.000001) Then
                            RateToFromStepParentCompositionExpresssions.Other.AddLinearExpression(TotalGasToStepParent / TotalGas, RateCompositionExpressions.Other)
                            RateToFromStepParentCompositionExpresssions.Other.AddLinearExpression(-OtherToStepParent / TotalGas, RateExpressions.TotalGas)
                        End If
                    End If
                    'Assume positive
                    Dim FractionToStepParent As Double = 0
                    ' The seven Ci fractions plus N2 are tested together as one sum. If it lies in
                    ' (0, 1], each component gets only the ratio term on step-parent total gas,
                    ' with no correction terms against the node's own expressions.
                    For i As Integer = 1 To 7
                        FractionToStepParent += m_PriorEstOfCiTGR(i)
                    Next
                    FractionToStepParent += m_PriorEstOfN2TGR
                    If (FractionToStepParent > 0) And (FractionToStepParent <= 1) Then
                        'C1
                        RateToFromStepParentCompositionExpresssions.C1.AddLinearExpression(m_PriorEstOfCiTGR(1), RateToFromStepParentExpressions.TotalGas)
                        'C2
                        RateToFromStepParentCompositionExpresssions.C2.AddLinearExpression(m_PriorEstOfCiTGR(2), RateToFromStepParentExpressions.TotalGas)
                        'C3
                        RateToFromStepParentCompositionExpresssions.C3.AddLinearExpression(m_PriorEstOfCiTGR(3), RateToFromStepParentExpressions.TotalGas)
                        RateToFromStepParentCompositionExpresssions.C4.AddLinearExpression(m_PriorEstOfCiTGR(4), RateToFromStepParentExpressions.TotalGas)
                        RateToFromStepParentCompositionExpresssions.C5.AddLinearExpression(m_PriorEstOfCiTGR(5), RateToFromStepParentExpressions.TotalGas)
                        RateToFromStepParentCompositionExpresssions.C6.AddLinearExpression(m_PriorEstOfCiTGR(6), RateToFromStepParentExpressions.TotalGas)
                        RateToFromStepParentCompositionExpresssions.C7.AddLinearExpression(m_PriorEstOfCiTGR(7), RateToFromStepParentExpressions.TotalGas)
                        RateToFromStepParentCompositionExpresssions.N2.AddLinearExpression(m_PriorEstOfN2TGR, RateToFromStepParentExpressions.TotalGas)
                    End If
                    'Gasmass
                    If (m_PriorEstOfGasSpecificGravity > 0.1) And (m_PriorEstOfGasSpecificGravity < 2) Then
                        RateToFromStepParentCompositionExpresssions.GasMass.AddLinearExpression(m_PriorEstOfGasSpecificGravity, RateToFromStepParentExpressions.TotalGas)
                    End If
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces the node's oil, total gas, produced gas, water and user-fluid rate expressions with
    ''' sums of the original four fluid expressions, weighted by the ForecastProperties
    ''' transformation factors. A fluid whose factors are identity (its own factor 1, the others 0)
    ''' keeps its original expression. All new expressions are built before any is assigned back, so
    ''' every sum reads untransformed rates. Assigning earlier would feed transformed oil into the
    ''' gas, water and user-fluid sums.
    ''' </summary>
    Private Sub ApplyTransformationFactorsToExpressions()
        Dim OilExpression As LinearExpression
        Dim TotalGasExpression As LinearExpression
        Dim ProdGasExpression As LinearExpression
        Dim WaterExpression As LinearExpression
        Dim UDFExpression As LinearExpression

        ' Factors are compared with exact equality, so a factor such as 0.9999999 takes the summed
        ' branch rather than the simple one.
        With ForecastProperties
            'Make sure that the non-zero factor gets the expression from this node

            'Oil
            If (.OilToOilTransFactor = 1) And
                    (.GasToOilTransFactor = 0) And
                    (.WaterToOilTransFactor = 0) And
                    (.UdfToOilTransFactor = 0) Then
                'Simple case
                OilExpression = RateExpressions.Oil
            Else
                'Sum up the 4 possiblilities
                OilExpression = New LinearExpression(Me.Name & " - oil-rate after trans")
                ' For example, OilToOil 1 and GasToOil 0.1 give oil after transformation = oil +
                ' 0.1 × total gas.
                OilExpression.AddLinearExpression(.OilToOilTransFactor, RateExpressions.Oil)
                OilExpression.AddLinearExpression(.GasToOilTransFactor, RateExpressions.TotalGas)
                OilExpression.AddLinearExpression(.WaterToOilTransFactor, RateExpressions.Water)
                OilExpression.AddLinearExpression(.UdfToOilTransFactor, RateExpressions.UserDefinedFluid)
            End If

            'Total Gas and ProdGas
            If (.GasToGasTransFactor = 1) And
                    (.OilToGasTransFactor = 0) And
                    (.WaterToGasTransFactor = 0) And
                    (.UdfToGasTransFactor = 0) Then
                'Simple case
                TotalGasExpression = RateExpressions.TotalGas
                ProdGasExpression = RateExpressions.ProdGas
            Else
                'Sum up the 4 possiblilities

                TotalGasExpression = New LinearExpression(Me.Name & " - Total Gas after trans")
                ProdGasExpression = New LinearExpression(Me.Name & " - Prod Gas after trans")


                ' Produced gas gets the same factors as total gas, so oil, water or user fluid
                ' converted to gas counts entirely as produced gas; OilToGas 0.5 adds 0.5 × oil to
                ' both.
                TotalGasExpression.AddLinearExpression(.GasToGasTransFactor, RateExpressions.TotalGas)
                ProdGasExpression.AddLinearExpression(.GasToGasTransFactor, RateExpressions.ProdGas)

                TotalGasExpression.AddLinearExpression(.OilToGasTransFactor, RateExpressions.Oil)
                ProdGasExpression.AddLinearExpression(.OilToGasTransFactor, RateExpressions.Oil)

                TotalGasExpression.AddLinearExpression(.WaterToGasTransFactor, RateExpressions.Water)
                ProdGasExpression.AddLinearExpression(.WaterToGasTransFactor, RateExpressions.Water)

                TotalGasExpression.AddLinearExpression(.UdfToGasTransFactor, RateExpressions.UserDefinedFluid)
                ProdGasExpression.AddLinearExpression(.UdfToGasTransFactor, RateExpressions.UserDefinedFluid)

            End If

            'Water
            If (.WaterToWaterTransFactor = 1) And
                    (.GasToWaterTransFactor = 0) And
                    (.OilToWaterTransFactor = 0) And
                    (.UdfToWaterTransFactor = 0) Then
                'Simple case
                WaterExpression = RateExpressions.Water
            Else
                'Sum up the possiblilities, to make everthing in water
                WaterExpression = New LinearExpression(Me.Name & " - Water after trans")
                WaterExpression.AddLinearExpression(.WaterToWaterTransFactor, RateExpressions.Water)
                WaterExpression.AddLinearExpression(.GasToWaterTransFactor, RateExpressions.TotalGas)
                WaterExpression.AddLinearExpression(.OilToWaterTransFactor, RateExpressions.Oil)
                WaterExpression.AddLinearExpression(.UdfToWaterTransFactor, RateExpressions.UserDefinedFluid)
            End If

            'UserDefinedFluid
            If (.OilToUdfTransFactor = 0) And
                    (.GasToUdfTransFactor = 0) And
                    (.WaterToUdfTransFactor = 0) And
                    (.UdfToUdfTransFactor = 1) Then
                'Simple case
                UDFExpression = RateExpressions.UserDefinedFluid
            Else
                'Sum up the 4 possiblilities, to make everthing in UserDefinedFluid
                UDFExpression = New LinearExpression(Me.Name & " - user-fluid rate after trans")
                UDFExpression.AddLinearExpression(.OilToUdfTransFactor, RateExpressions.Oil)
                UDFExpression.AddLinearExpression(.GasToUdfTransFactor, RateExpressions.TotalGas)
                UDFExpression.AddLinearExpression(.WaterToUdfTransFactor, RateExpressions.Water)
                UDFExpression.AddLinearExpression(.UdfToUdfTransFactor, RateExpressions.UserDefinedFluid)
            End If

        End With

        'Transformation can not apply to Injection Gas

        'Now replace the original with these ones
        RateExpressions.Oil = OilExpression
        RateExpressions.TotalGas = TotalGasExpression
        RateExpressions.ProdGas = ProdGasExpression
        RateExpressions.Water = WaterExpression
        RateExpressions.UserDefinedFluid = UDFExpression

    End Sub

#End Region

#Region "Constraints Effects"

    ''' <summary>
    ''' Inside a ForecastRun, a new effect is also pushed to the node with the same name in the
    ''' run's parent model. This happens only when the new effect ranks higher by enum value, so the
    ''' model node ends up holding the highest value pushed from any run.
    ''' </summary>
    Public Property ConstraintsEffect As ConstraintsEffects
        Get
            Return m_ConstraintsEffect
        End Get
        Set(value As ConstraintsEffects)
            ' Assigning the current value does nothing, so repeated sets do not propagate again.
            If value <> m_ConstraintsEffect Then
                m_ConstraintsEffect = value
                If TypeOf ParentModel Is ForecastRun Then
                    Dim ModelNode As Node = CType(ParentModel, ForecastRun).ParentModel.NodeFoundFromName(Me.Name, True, True)
                    If value > ModelNode.ConstraintsEffect Then
                        ModelNode.ConstraintsEffect = value
                    End If
                Else
                    m_ConstraintsEffect = value
                End If
            End If
        End Set
    End Property

#End Region

#Region "Additional network construction properties and methods"

    ''' <summary>
    ''' Follows only ParentNode links, not step parents, and tests each ancestor up to and including
    ''' the head node. A node is not its own descendant, and a head node descends from nothing.
    ''' </summary>
    Public Function IsDirectDescendentOf(HigherNode As Node) As Boolean
        If Me.IsHeadNode Then
            Return False
        Else
            Dim TempNode As Node = Me
            Do
                TempNode = TempNode.ParentNode
                If TempNode Is HigherNode Then Return True
            Loop While (Not TempNode.IsHeadNode)
        End If
        Return False
    End Function
    ''' <summary>
    ''' Decides whether any base node lies below this node through child or step-child links. Each
    ''' answer is cached in the two sets passed in, so shared subtrees are evaluated once per pair
    ''' of sets. Base nodes and head nodes are never empty. Other nodes are empty unless a
    ''' descendant is a base node or a planned change names the node as a new parent.
    ''' </summary>
    Friend Function GetIsEmptyOfWells(EmptyNodes As HashSet(Of Node), NonEmptyNodes As HashSet(Of Node)) As Boolean

        If EmptyNodes.Contains(Me) Then
            Return True
        ElseIf NonEmptyNodes.Contains(Me) Or Me.NodeTypeIsBase Then
            Return False
        End If
        Dim Empty As Boolean
        If Me.IsHeadNode Then
            Empty = False
        Else
            Empty = True
        End If
        ' All children are visited even after one proves the node non-empty, so their results are
        ' cached as well.
        For Each ChildNode As Node In Me.ChildNodes
            If ChildNode.NodeTypeIsBase Then
                Empty = False
            ElseIf Not ChildNode.GetIsEmptyOfWells(EmptyNodes, NonEmptyNodes) Then
                Empty = False
            End If
        Next
        For Each StepChildNode As Node In Me.StepChildNodes
            If StepChildNode.NodeTypeIsBase Then
                Empty = False
            ElseIf Not StepChildNode.GetIsEmptyOfWells(EmptyNodes, NonEmptyNodes) Then
                Empty = False
            End If
        Next
        ' A node with no wells still counts as non-empty if any planned change moves something
        ' under it; each scenario entity is cast to PlannedChangeProperties.
        If Empty Then
            For Each PlannedChange As PlannedChange In (ParentModel.PlannedChanges)
                For Each DetailsForNode As EntityInScenario In PlannedChange.ScenarioEntities
                    If (CType(DetailsForNode, PlannedChangeProperties)).NewParentNode Is Me Then
                        Empty = False
                        Exit For
                    End If
                Next
                If Not Empty Then Exit For
            Next
        End If
        ' Recording the result lets later calls with the same sets return at the first check.
        If Empty Then EmptyNodes.Add(Me) Else NonEmptyNodes.Add(Me)
        Return Empty
    End Function

    ''' <summary>
    ''' Every node below this one through child and step-child links, built once on first read under
    ''' a lock. Later reads return that same cached set, shared by all callers, and nothing here
    ''' rebuilds it if links change afterwards. Each child's own AllLowerNodes is used, so caches
    ''' fill from the bottom up.
    ''' </summary>
    Public ReadOnly Property AllLowerNodes As HashSet(Of Node)
        Get
            SyncLock m_LockOnAllLowerNodesHashSet
                If m_AllLowerNodes Is Nothing Then
                    m_AllLowerNodes = New HashSet(Of Node)
                    For Each DirectChildNode As Node In Me.ChildNodes
                        m_AllLowerNodes.Add(DirectChildNode)
                        For Each SubChildNode As Node In DirectChildNode.AllLowerNodes
                            m_AllLowerNodes.Add(SubChildNode)
                        Next
                    Next
                    For Each DirectStepChildNode As Node In Me.StepChildNodes
                        m_AllLowerNodes.Add(DirectStepChildNode)
                        For Each StepSubChildNode As Node In DirectStepChildNode.AllLowerNodes
                            m_AllLowerNodes.Add(StepSubChildNode)
                        Next
                    Next
                End If
            End SyncLock
            Return m_AllLowerNodes
        End Get
    End Property

    ''' <summary>
    ''' Like AllLowerNodes but following ChildNodes only, so nodes reachable solely through
    ''' step-child links are left out.
    ''' </summary>
    Public ReadOnly Property DirectLowerNodes As HashSet(Of Node)
        Get
            SyncLock m_LockOnDirectLowerNodesHashSet
                If m_DirectLowerNodes Is Nothing Then
                    m_DirectLowerNodes = New HashSet(Of Node)
                    For Each DirectChildNode As Node In Me.ChildNodes
                        m_DirectLowerNodes.Add(DirectChildNode)
                        For Each SubChildNode As Node In DirectChildNode.DirectLowerNodes
                            m_DirectLowerNodes.Add(SubChildNode)
                        Next
                    Next
                End If
            End SyncLock
            Return m_DirectLowerNodes
        End Get
    End Property

    ''' <summary>
    ''' Collects the parent and, where present, the step parent, each with its own AllUpperNodes, so
    ''' step parents of ancestors are included too. A head node gets an empty set.
    ''' </summary>
    Public ReadOnly Property AllUpperNodes As HashSet(Of Node)
        Get
            SyncLock m_LockOnAllUpperNodesHashSet
                If m_AllUpperNodes Is Nothing Then
                    m_AllUpperNodes = New HashSet(Of Node)
                    If Not Me.IsHeadNode Then
                        m_AllUpperNodes.Add(Me.ParentNode)
                        For Each ParentNode As Node In Me.ParentNode.AllUpperNodes
                            m_AllUpperNodes.Add(ParentNode)
                        Next
                        If Me.StepParentNode IsNot Nothing Then
                            m_AllUpperNodes.Add(Me.StepParentNode)
                            For Each StepSubChildNode As Node In Me.StepParentNode.AllUpperNodes
                                m_AllUpperNodes.Add(StepSubChildNode)
                            Next
                        End If
                    End If
                End If
            End SyncLock
            Return m_AllUpperNodes
        End Get
    End Property

    ''' <summary>
    ''' Parent chain only, ending at the head node; step parents are left out, and a head node gets
    ''' an empty set.
    ''' </summary>
    Public ReadOnly Property DirectUpperNodes As HashSet(Of Node)
        Get
            SyncLock m_LockOnDirectUpperNodesHashSet
                If m_DirectUpperNodes Is Nothing Then
                    m_DirectUpperNodes = New HashSet(Of Node)
                    If Not Me.IsHeadNode Then
                        m_DirectUpperNodes.Add(Me.ParentNode)
                        For Each ParentNode As Node In Me.ParentNode.DirectUpperNodes
                            m_DirectUpperNodes.Add(ParentNode)
                        Next
                    End If
                End If
            End SyncLock
            Return m_DirectUpperNodes
        End Get
    End Property
#End Region

#Region "Producible"
    ''' <summary>
    ''' Producible wells below this node, found through AllLowerNodes and therefore including
    ''' step-child subtrees. The list is cached on first read without a lock. A node whose status is
    ''' not Enabled caches an empty list, so the potential-based estimates above see no wells.
    ''' </summary>
    Public Overridable ReadOnly Property ProducibleWellSegments() As List(Of Well)
        Get
            If m_ProducibleWellSegments Is Nothing Then
                m_ProducibleWellSegments = New List(Of Well)
                If Me.ForecastProperties.Status = NodeStates.Enabled Then
                    For Each BaseNode As Node In Me.AllLowerNodes
                        If TypeOf BaseNode Is Well Then
                            Dim BaseWell As Well = CType(BaseNode, Well)
                            If BaseWell.IsProducible Then
                                m_ProducibleWellSegments.Add(BaseWell)
                            End If
                        End If
                    Next
                End If
            End If
            Return m_ProducibleWellSegments
        End Get
    End Property

    Public ReadOnly Property IsProducible() As Boolean
        Get
            Return m_IsProducible
        End Get
    End Property

    Friend Overrides ReadOnly Property UsesSumOfWellsForProfiles As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' A non-producible node returns the shared all-false set, so callers treat it as unable to
    ''' receive any fluid whatever its own flags hold.
    ''' </summary>
    Friend ReadOnly Property IsCapableOfReceivingFlow As ReadOnlyWrapperForFluidSet(Of Boolean)
        Get
            If IsProducible Then
                Return m_IsCapableOfReceivingFlow_ReadOnlyWrapper
            Else
                Return FutureApp.AllNegativeReadOnlyBooleanFluidSet
            End If
        End Get
    End Property

    ''' <summary>
    ''' GetIsEmptyOfWells treats a node returning True as holding wells and does not recurse below
    ''' it; this class returns False.
    ''' </summary>
    Public Overridable ReadOnly Property NodeTypeIsBase As Boolean
        Get
            Return False
        End Get
    End Property
#End Region

#Region "Optimisation expressions and results"

#Region "Cumulative"
    ''' <summary>
    ''' Each cumulative property reads or writes one fluid's cumulative value at a time-step index
    ''' in the results profile, with no index checks of its own.
    ''' </summary>
    Public Property CumulativeOil(TimeStepIndex As Integer) As Double
        Get
            Return m_ResultsProfile.Oil.Cumulative(TimeStepIndex)
        End Get
        Set(value As Double)
            m_ResultsProfile.Oil.Cumulative(TimeStepIndex) = value
        End Set
    End Property
    Public Property CumulativeTotalGas(TimeStepIndex As Integer) As Double
        Get
            Return m_ResultsProfile.TotalGas.Cumulative(TimeStepIndex)
        End Get
        Set(value As Double)
            m_ResultsProfile.TotalGas.Cumulative(TimeStepIndex) = value
        End Set
    End Property
    Public Property CumulativeProducedGas(TimeStepIndex As Integer) As Double
        Get
            Return m_ResultsProfile.ProdGas.Cumulative(TimeStepIndex)
        End Get
        Set(value As Double)
            m_ResultsProfile.ProdGas.Cumulative(TimeStepIndex) = value
        End Set
    End Property
    Public Property CumulativeWater(TimeStepIndex As Integer) As Double
        Get
            Return m_ResultsProfile.Water.Cumulative(TimeStepIndex)
        End Get
        Set(value As Double)
            m_ResultsProfile.Water.Cumulative(TimeStepIndex) = value
        End Set
    End Property
    Public Property CumulativeGasInj(TimeStepIndex As Integer) As Double
        Get
            Return m_ResultsProfile.InjectionGas.Cumulative(TimeStepIndex)
        End Get
        Set(value As Double)
            m_ResultsProfile.InjectionGas.Cumulative(TimeStepIndex) = value
        End Set
    End Property
    Public Property CumulativeLiftGas(TimeStepIndex As Integer) As Double
        Get
            Return m_ResultsProfile.LiftGas.Cumulative(TimeStepIndex)
        End Get
        Set(value As Double)
            m_ResultsProfile.LiftGas.Cumulative(TimeStepIndex) = value
        End Set
    End Property
    Public Property CumulativeWaterInj(TimeStepIndex As Integer) As Double
        Get
            Return m_ResultsProfile.InjectionWater.Cumulative(TimeStepIndex)
        End Get
        Set(value As Double)
            m_ResultsProfile.InjectionWater.Cumulative(TimeStepIndex) = value
        End Set
    End Property

#End Region

#End Region

#Region "Utility Functions"
    Public ReadOnly Property ChildNodes As List(Of Node)
        Get
            Return m_ChildNodes
        End Get
    End Property

    Public ReadOnly Property StepChildNodes As List(Of Node)
        Get
            Return m_StepChildNodes
        End Get
    End Property

    Public ReadOnly Property Connectors As List(Of Connector)
        Get
            Return m_Connectors
        End Get
    End Property

    Public ReadOnly Property Curbs As List(Of Curb)
        Get
            Return m_Curbs
        End Get
    End Property

    ''' <summary>
    ''' Returns this node's own curbs plus any model curb whose target is not a Node and whose
    ''' weighted nodes include this node. Model curbs that target a Node directly are skipped here.
    ''' </summary>
    Public Function GetAllCurbs() As List(Of Curb)
        Dim AllCurbs As New List(Of Curb)
        AllCurbs.AddRange(Curbs)
        For Each MarkedCurb As Curb In ParentModel.Curbs
            If Not TypeOf MarkedCurb.EntityForModification Is Node Then
                For Each nodeWeightsLoop As KeyValuePair(Of Node, DoubleFluidSet) In MarkedCurb.EntityForModification.WeightedNodes.InternalDictionary
                    If nodeWeightsLoop.Key Is Me Then
                        AllCurbs.Add(MarkedCurb)
                    End If
                Next
            End If
        Next
        Return AllCurbs

    End Function

#End Region

End Class
