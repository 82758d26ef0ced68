Imports FutureUtilities

Partial Public Class Node
    Inherits Activity

#Region "Fields"

#End Region

#Region "CO2 constants"
    ' some of these are used elsewhere as well (outside of production of GHG).  Please put them here so we know where to look for them.

#End Region
#Region "Power supplied and used"

#Region "GAS fired power plants"
    ' Make sure to assign RateExpressions.PowerSupplied
#End Region


#End Region

#Region "GHG and CO2 sequestered"

#Region "Expressions and constants used"

    Private Sub SetUpGhgSourceExpression()
        'GHG: change concentration in lift gas (lift gas or gas injected as IOR) to influence the tons of CO2 produced (pounds of methane per Mscf)
        Dim multiplier As Double = GhgMultiplierAfterPlannedChanges
        If ForecastProperties.CalculateGhgFromCompositionFlag Then
            If ParentModel.TrackOilAndGasComposition Then
                For i = 1 To 7
                    ' Each of the seven composition streams is weighted by its index times
                    ' CO2_PER_KSCF_C1. For example, i = 3 with a multiplier of 1 gives 0.153.
                    RateExpressions.GHG.AddLinearExpression(multiplier * i * CO2_PER_KSCF_C1, RateCompositionExpressions(i))
                Next
                ' The CO2 stream is weighted as if its index were 1.
                RateExpressions.GHG.AddLinearExpression(multiplier * CO2_PER_KSCF_C1, RateCompositionExpressions.CO2)
            Else
                RateExpressions.GHG.AddLinearExpression(multiplier * CO2_PER_KSCF, RateExpressions.TotalGas)
            End If
            ' The oil term is added in both composition branches. Only the gas side depends on
            ' TrackOilAndGasComposition.
            RateExpressions.GHG.AddLinearExpression(multiplier * CO2_PER_STB, RateExpressions.Oil)
        Else
            ' The forecast's own per-kscf and per-STB factors replace the built-in constants.
            RateExpressions.GHG.AddLinearExpression(multiplier * ForecastProperties.CO2_Per_Kscf, RateExpressions.TotalGas)
            RateExpressions.GHG.AddLinearExpression(multiplier * ForecastProperties.CO2_Per_Stb, RateExpressions.Oil)
        End If
    End Sub

#End Region

#End Region

#Region "Properties and Flags"
#Region "Submodel Properties/Flags"


    Friend ReadOnly Property EffectiveFractionToStepParentOption As Choke.FractionToStepParentOptions
        Get
            'Use the wellhead choke option for single variable fraction to step parent.
            'NOTES: I've overridden the calculated fraction to step parent to ignore liquid or gas bounds.  This causes problems with numerical instability,
            ' and should be rectified correctly by (1) ignoring the step child's fluids that are at their bounds, and (2) and multiplying by the ratio of the step child's value 
            ' for the step parent's parent (e.g. ST2A's parent) to ensure that the net fraction is determined.  Since this is a rare condition, I'm simply disabling it for now.

            Dim toReturn As Choke.FractionToStepParentOptions

            ' Only SingleVariableFraction is ever changed. Any other option is returned as-is.
            If ForecastProperties.TopChoke.FractionToStepParent = Choke.FractionToStepParentOptions.SingleVariableFraction Then
                Dim fluidsCanStepParentGas As Boolean = False
                Dim fluidsStepParentGas As Boolean = False
                Dim numFlowFluids = 0

                ' A fluid counts only if this node can receive it. Either flag becomes true if any
                ' counted fluid is receivable by the parent or step parent.
                If IsCapableOfReceivingFlow.Oil Then
                    If ParentNode.IsCapableOfReceivingFlow.Oil Then fluidsCanStepParentGas = True
                    If StepParentNode.IsCapableOfReceivingFlow.Oil Then fluidsStepParentGas = True
                    numFlowFluids += 1
                End If

                If IsCapableOfReceivingFlow.TotalGas Then
                    If ParentNode.IsCapableOfReceivingFlow.TotalGas Then fluidsCanStepParentGas = True
                    If StepParentNode.IsCapableOfReceivingFlow.TotalGas Then fluidsStepParentGas = True
                    numFlowFluids += 1
                End If

                If IsCapableOfReceivingFlow.Water Then
                    If ParentNode.IsCapableOfReceivingFlow.Water Then fluidsCanStepParentGas = True
                    If StepParentNode.IsCapableOfReceivingFlow.Water Then fluidsStepParentGas = True
                    numFlowFluids += 1
                End If

                'FOR NOW: requires 2+ fluids, at least one can be stepped on by the parent and at least one can be stepped on by the step-parent.
                If numFlowFluids > 1 And fluidsCanStepParentGas And fluidsStepParentGas Then
                    toReturn = Choke.FractionToStepParentOptions.SingleVariableFraction

                Else
                    toReturn = Choke.FractionToStepParentOptions.VariableFractions ' Stay with global if not satisfied.
                End If

                'if last non-zero rates are zero, then don't do single fraction, which can lead to a divide by zero error
                'in those cases, causing bounds on variables to not be respected. 
                If toReturn = Choke.FractionToStepParentOptions.SingleVariableFraction AndAlso LastNonZeroRatesCD.IsAllZero Then toReturn = Choke.FractionToStepParentOptions.VariableFractions

            Else
                toReturn = ForecastProperties.TopChoke.FractionToStepParent ' If both the same, then no need to change
            End If

            Return toReturn

        End Get
    End Property

#End Region

#End Region

#Region "Get/set Methods"
#Region "Economics Methods and Properties"

#End Region

    Protected Sub SetUpPowerUsedExpression()
        'if ignoring power and GHG calculations, simply don't add it to the map.
        If Not ParentModel.MeAsForecastRun.Forecast.IgnorePowerAndGhg Then
            With RateExpressions
                ' Only the constant is scaled by uptime. For example, 50 × 0.95 adds 47.5.
                .PowerUsed.AddToConstant(ForecastProperties.PowerUsedConstant * ForecastProperties.Uptime)
                .PowerUsed.AddLinearExpression(ForecastProperties.PowerUsedPerFluid.Oil, .Oil)
                .PowerUsed.AddLinearExpression(ForecastProperties.PowerUsedPerFluid.TotalGas, .TotalGas)
                .PowerUsed.AddLinearExpression(ForecastProperties.PowerUsedPerFluid.LiftGas, .LiftGas)
                .PowerUsed.AddLinearExpression(ForecastProperties.PowerUsedPerFluid.Water, .Water)
                .PowerUsed.AddLinearExpression(ForecastProperties.PowerUsedPerFluid.InjectionGas, .InjectionGas)
                .PowerUsed.AddLinearExpression(ForecastProperties.PowerUsedPerFluid.InjectionWater, .InjectionWater)
                ' Skipped when the multiplier is exactly 1, since scaling by 1 leaves the
                ' expression unchanged.
                If PowerUsedMultiplierAfterPlannedChanges <> 1 Then
                    .PowerUsed.ApplyMultiplierToCoefficients(NeumaierDouble.FromDouble(PowerUsedMultiplierAfterPlannedChanges))
                    ' ApplyMultiplierToCoefficients scales only the linear terms, so the constant
                    ' is scaled here as well. For example, a constant of 90 with a multiplier of
                    ' 1.2 becomes 108.
                    .PowerUsed.Constant_NeumaierDouble *= PowerUsedMultiplierAfterPlannedChanges

                End If

                ' Power used is added to PowerSupplied with coefficient 1, after the multiplier
                ' step has run.
                .PowerSupplied.AddLinearExpression(1, .PowerUsed)

            End With
        End If
    End Sub

#End Region

End Class
