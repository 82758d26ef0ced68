' Builds the linear rate expressions and solver constraints for one enabled, producible node in a
' forecast time step, covering oil, gas, water, user-defined fluid, lift gas, injection fluids and
' power. The node's own totals are summed from the expressions its children and step children
' already built, then adjusted for lift gas, connector supplies and generator fuel. Those totals
' are split between the step parent (by fixed carry-through factors, free variables or one shared
' fluid variable) and the parent, which gets the remainder. Because the sub reads each child's
' to-parent and to-step-parent sets, children must be set up before their parents. Non-negativity
' and zero-flow constraints are then registered with the run's flow and pressure calculation.
Option Strict On
Option Explicit On

Partial Public Class Node
    Inherits FUTURE.Activity
    Implements IEntityWithGUI
    Implements IEntityWithPrimaryDiagram

#Region "Properties and Variables"
#Region "Single-variable splitting"

#End Region

#Region "For internal use only"

    'Variables used to keep track of internal data. 

#End Region

#End Region

#Region "Methods"

    Friend Overrides Sub SetUpRateExpressions()

        'Do not include power used in Total gas.
        'Make TotalGas equal to ProdGas minus lift gas used and minus lift gas options plus FG from FG generators.

        If ForecastProperties.Status <> NodeStates.Enabled Or Not Me.IsProducible Then Exit Sub
        ' The flag is recomputed from scratch on every call. Any child, lift-gas source, gas
        ' injection connector or gas-burning generator found below can set it again. It decides
        ' whether ProdGas is left as an empty placeholder and later replaced by TotalGas.
        Me.ProdGasIsIndeterminate = False

        ' Read once so the step-parent split below and the later constraint section both use the
        ' same option.
        Dim FractionOption As Choke.FractionToStepParentOptions = Me.EffectiveFractionToStepParentOption

        ' Clearing first keeps repeated calls in the same or a later time step from adding the
        ' children's terms on top of the previous ones.
        RateExpressions.Clear()
        ' Composition sets exist only when the model tracks composition, so every composition step
        ' in this sub is guarded by the same flag.
        If Me.ParentModel.TrackOilAndGasComposition Then Me.RateCompositionExpressions.Clear()

        ' Non-producible children add nothing. A child's contribution is whatever it left in
        ' RateToFromParentExpressions when this same sub ran on it, so the child must already be
        ' set up for this step.
        For Each childNode In Me.ChildNodes
            If childNode.IsProducible Then
                ' Coefficient 1 adds the child's whole to-parent set, which is what remains after
                ' its own step-parent share was removed.
                RateExpressions.AddToMe(1, childNode.RateToFromParentExpressions)
                If Me.ParentModel.TrackOilAndGasComposition Then RateCompositionExpressions.AddToMe(1, childNode.RateToFromParentCompositionExpressions)
                ' One child with indeterminate produced gas is enough to make this node's produced
                ' gas indeterminate too.
                If childNode.ProdGasIsIndeterminate Then Me.ProdGasIsIndeterminate = True
            End If
        Next
        ' Step children that built no step-parent expressions are skipped, so a null step-parent
        ' set is never added here.
        For Each steChild In Me.StepChildNodes
            If steChild.IsProducible AndAlso Not steChild.NoFlowExpressionsNeededToFromStepParent Then
                ' Adds the step child's share routed to this node as its step parent, the
                ' complement of what that child sends to its own parent.
                RateExpressions.AddToMe(1, steChild.RateToFromStepParentExpressions)
                If Me.ParentModel.TrackOilAndGasComposition Then RateCompositionExpressions.AddToMe(1, steChild.RateToFromStepParentCompositionExpresssions)
                ' Unlike ordinary children, a step child passes on indeterminacy only when its gas
                ' share to this node contains solver variables. A share built purely from fixed
                ' fractions of known terms leaves this node's produced gas determinate.
                If steChild.ProdGasIsIndeterminate AndAlso (steChild.RateToFromStepParentExpressions.TotalGas.VariableCoefficients.Count > 0) Then Me.ProdGasIsIndeterminate = True
            End If
        Next

        '*************** Creating the rate Expressions for each activity *************

        RateExpressions.PowerUsed = New LinearExpression(Name & " power used")
        ' Power and lift-gas-used expressions are rebuilt empty each call. Generator and fuel
        ' terms are added to them further down.
        RateExpressions.PowerGenerated = New LinearExpression(Name & " power generated")

        ' Only production networks get fresh injection expressions. Connectors in injection
        ' networks add to them later through RateToFromParentExpressions.
        If ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
            RateExpressions.InjectionGas = New LinearExpression(Name & " injection gas supplied")
            RateExpressions.InjectionWater = New LinearExpression(Name & " injection water supplied")
        End If
        ' Lift-gas used starts empty so that it holds only the allocation variables added in the
        ' loop below.
        RateExpressions.LiftGasUsed = New LinearExpression(Name & " lift-gas used")

        ' Each allocation variable enters with coefficient 1 in lift-gas used, lift gas and total
        ' gas. Lift gas put into wells therefore comes back up as part of this node's total gas.
        For Each gLAV As Variable In Me.GasLiftAllocationVariables
            RateExpressions.LiftGasUsed.AddNewVariable(1, gLAV)
            RateExpressions.LiftGas.AddNewVariable(1, gLAV)
            RateExpressions.TotalGas.AddNewVariable(1, gLAV)
        Next

        ' Transformation factors are applied at this point, after the children's sums and lift-gas
        ' allocations are in place. Terms added later in this sub (lift-gas source, connector
        ' supplies, generator fuel) are added after the call returns.
        If Me.ForecastProperties.UseTransformationFactors Then Me.ApplyTransformationFactorsToExpressions()

        ' A lift-gas provider must find the lift gas it hands out somewhere, so a source
        ' expression is built and charged against its total gas.
        If Me.ForecastProperties.IsLiftGasProvider Then
            'Account for the source of lift gas. 
            LiftGasSourceExpression = New LinearExpression(Name & " - lift-gas source expression. ")

            ' With no lift gas from a parent or step parent, the source equals this node's own
            ' lift-gas demand. Otherwise a separate source variable lets the solver choose the
            ' amount.
            If Me.NoLiftGasFromParentOrStepParent Then
                LiftGasSourceExpression.AddNewLinearExpression(1, RateExpressions.LiftGas)
            Else
                ' Using the source variable instead of the demand lets part of the lift gas arrive
                ' from elsewhere, through the parent lift-gas terms set later.
                LiftGasSourceExpression.AddNewVariable(1, Me.m_LiftGasSourceVariable)
            End If
            ' Once lift gas is taken out of total gas, produced gas can no longer be read straight
            ' from the summed expressions.
            Me.ProdGasIsIndeterminate = True

            'The lift gas supplied is deducted from the total gas of the nodes that provide lift-gas.
            RateExpressions.TotalGas.AddLinearExpression(-1, LiftGasSourceExpression)

        End If

        ' Only connectors whose source is this node add supply terms here. In non-production
        ' networks every connector is handled again further down, regardless of direction.
        For Each nConn As Connector In Me.Connectors
            If nConn.SourceNode Is Me Then
                If Not nConn.PowerSupplyVariable Is Nothing Then
                    ' Power sent out through the connector is recorded as power supplied by this
                    ' node.
                    RateExpressions.PowerSupplied.AddNewVariable(1, nConn.PowerSupplyVariable)
                End If
                If Not nConn.InjectionSupplyVariable Is Nothing Then
                    ' The receiving node's network type decides what is exported. Gas for a
                    ' gas-injection network is taken out of total gas, and anything else is taken
                    ' out of water.
                    If nConn.EndNode.ParentNetwork.NetworkType = Network.NetworkTypeList.ftGasInjection Then
                        ' Example: with 50 units sent to gas injection, total gas drops by 50 and
                        ' injection gas rises by 50, so the gas leaving through the connector is
                        ' counted once.
                        RateExpressions.TotalGas.AddNewVariable(-1, nConn.InjectionSupplyVariable)
                        RateExpressions.InjectionGas.AddNewVariable(1, nConn.InjectionSupplyVariable)
                        ' Exported gas comes out of total gas, so produced gas becomes
                        ' indeterminate, as with lift gas.
                        Me.ProdGasIsIndeterminate = True
                    Else
                        ' Injection supplied to any network other than gas injection is charged
                        ' against produced water.
                        RateExpressions.Water.AddNewVariable(-1, nConn.InjectionSupplyVariable)
                        RateExpressions.InjectionWater.AddNewVariable(1, nConn.InjectionSupplyVariable)
                    End If
                End If

            End If
        Next

        'subtract the fuel needed for the ghg sources from the hydrocarbon production
        If Me.ForecastProperties.IsGhgSource Then Me.SetUpGhgSourceExpression()

        'Link power generated to power used. 
        Me.SetUpPowerUsedExpression()

        'Fuel usage depends on the amount of power generated only. It does not depend on the power supplied to the node from offsite power generators.    
        If Me.ForecastProperties.IsPowerGenerator Then

            'first set power generated (defined as being able to supply power to other nodes or to other activities). 
            RateExpressions.PowerGenerated.AddNewVariable(1, Me.PowerGeneratorVariable)

            ' Fuel gas is only deducted when a positive rate per kW is set, so zero or negative
            ' values add no term and leave produced gas determinate.
            If Me.ForecastProperties.FuelGas_Per_kW > 0 Then
                ' Example: FuelGas_Per_kW = 0.2 and multiplier 1.5 give coefficient -0.3. At a
                ' generator output of 1000 kW, total gas falls by 300.
                RateExpressions.TotalGas.AddNewVariable(-ForecastProperties.FuelGas_Per_kW * Me.FuelConsumptionMultiplierAfterPlannedChanges, Me.PowerGeneratorVariable)
                ' Fuel burned from total gas makes produced gas indeterminate, like lift gas and
                ' exported gas.
                Me.ProdGasIsIndeterminate = True
            End If

            ' Fuel oil is handled like fuel gas but deducted from oil, and it does not affect
            ' produced gas determinacy.
            If Me.ForecastProperties.FuelOil_Per_kW > 0 Then
                RateExpressions.Oil.AddNewVariable(-ForecastProperties.FuelOil_Per_kW * Me.FuelConsumptionMultiplierAfterPlannedChanges, Me.PowerGeneratorVariable)
            End If
        End If

        ' The empty placeholder stops the step-parent split from using ProdGas while it is
        ' undetermined. It is replaced at the end of the sub by an expression equal to TotalGas.
        If Me.ProdGasIsIndeterminate Then
            RateExpressions.ProdGas = New LinearExpression(Name & " - produced gas (indeterminate)")
        End If

        '************ Flow to and from step parent ********************
        If Not Me.NoFlowExpressionsNeededToFromStepParent Then
            ' The step-parent sets are rebuilt every call. The parent split later subtracts this
            ' set from the node totals.
            RateToFromStepParentExpressions = New RateExpressionsSet
            If Me.ParentModel.TrackOilAndGasComposition Then RateToFromStepParentCompositionExpresssions = New CompositionExpressionsSet

            ' With no flow to the parent, the step parent takes everything, and the fraction
            ' options do not apply.
            If Me.NoFlowExpressionsNeededToFromParent Then
                RateToFromStepParentExpressions.AddToMe(1, RateExpressions)
                If Me.ParentModel.TrackOilAndGasComposition Then RateToFromStepParentCompositionExpresssions.AddToMe(1, RateCompositionExpressions)
            Else

                ' Called before the fraction option's terms are added to
                ' RateToFromStepParentExpressions below, so both end up in the same set.
                AddVariablesToFlowFromStepParentExpressions()

                Select Case FractionOption
                    ' Fixed fractions: the step parent gets (1 - carry-through factor) of each
                    ' phase, and the parent gets the rest through the subtraction further down.
                    ' Example: OilCarryThroughFactor 0.3 and oil 100 send 70 to the step parent
                    ' and 30 to the parent.
                    Case Choke.FractionToStepParentOptions.None

                        RateToFromStepParentExpressions.Oil.AddLinearExpression(1 - Me.ForecastProperties.TopChoke.OilCarryThroughFactor, RateExpressions.Oil)
                        RateToFromStepParentExpressions.TotalGas.AddLinearExpression(1 - Me.ForecastProperties.TopChoke.GasCarryThroughFactor, RateExpressions.TotalGas)
                        ' ProdGas is split only when determinate. Otherwise it is the empty
                        ' placeholder, and the step parent's share of gas is carried by TotalGas
                        ' alone.
                        If Not Me.ProdGasIsIndeterminate Then RateToFromStepParentExpressions.ProdGas.AddLinearExpression(1 - Me.ForecastProperties.TopChoke.GasCarryThroughFactor, RateExpressions.ProdGas)

                        ' Every gas component, and gas mass, uses the gas carry-through factor.
                        ' Oil mass uses the oil factor, so each component follows the phase that
                        ' carries it.
                        If Me.ParentModel.TrackOilAndGasComposition Then
                            RateToFromStepParentCompositionExpresssions.CO2.AddLinearExpression(1 - Me.ForecastProperties.TopChoke.GasCarryThroughFactor, Me.RateCompositionExpressions.CO2)
                            RateToFromStepParentCompositionExpresssions.H2S.AddLinearExpression(1 - Me.ForecastProperties.TopChoke.GasCarryThroughFactor, Me.RateCompositionExpressions.H2S)
                            RateToFromStepParentCompositionExpresssions.Other.AddLinearExpression(1 - Me.ForecastProperties.TopChoke.GasCarryThroughFactor, Me.RateCompositionExpressions.Other)
                            RateToFromStepParentCompositionExpresssions.C1.AddLinearExpression(1 - Me.ForecastProperties.TopChoke.GasCarryThroughFactor, Me.RateCompositionExpressions.C1)
                            RateToFromStepParentCompositionExpresssions.C2.AddLinearExpression(1 - Me.ForecastProperties.TopChoke.GasCarryThroughFactor, Me.RateCompositionExpressions.C2)
                            RateToFromStepParentCompositionExpresssions.C3.AddLinearExpression(1 - Me.ForecastProperties.TopChoke.GasCarryThroughFactor, Me.RateCompositionExpressions.C3)
                            RateToFromStepParentCompositionExpresssions.C4.AddLinearExpression(1 - Me.ForecastProperties.TopChoke.GasCarryThroughFactor, Me.RateCompositionExpressions.C4)
                            RateToFromStepParentCompositionExpresssions.C5.AddLinearExpression(1 - Me.ForecastProperties.TopChoke.GasCarryThroughFactor, Me.RateCompositionExpressions.C5)
                            RateToFromStepParentCompositionExpresssions.C6.AddLinearExpression(1 - Me.ForecastProperties.TopChoke.GasCarryThroughFactor, Me.RateCompositionExpressions.C6)
                            RateToFromStepParentCompositionExpresssions.C7.AddLinearExpression(1 - Me.ForecastProperties.TopChoke.GasCarryThroughFactor, Me.RateCompositionExpressions.C7)
                            RateToFromStepParentCompositionExpresssions.N2.AddLinearExpression(1 - Me.ForecastProperties.TopChoke.GasCarryThroughFactor, Me.RateCompositionExpressions.N2)
                            RateToFromStepParentCompositionExpresssions.GasMass.AddLinearExpression(1 - Me.ForecastProperties.TopChoke.GasCarryThroughFactor, Me.RateCompositionExpressions.GasMass)
                            RateToFromStepParentCompositionExpresssions.OilMass.AddLinearExpression(1 - Me.ForecastProperties.TopChoke.OilCarryThroughFactor, Me.RateCompositionExpressions.OilMass)
                        End If

                        ' Water and user-defined fluid each use their own carry-through factors in
                        ' the same way.
                        RateToFromStepParentExpressions.Water.AddLinearExpression(1 - Me.ForecastProperties.TopChoke.WaterCarryThroughFactor, RateExpressions.Water)
                        RateToFromStepParentExpressions.UserDefinedFluid.AddLinearExpression(1 - Me.ForecastProperties.TopChoke.UdfCarryThroughFactor, RateExpressions.UserDefinedFluid)

                        'add a constraint that prevents flow to a step parent that is not producible
                        If Not StepParentNode Is Nothing Then
                            ' A step parent that cannot produce must receive nothing, so the
                            ' combined oil, water and total gas sent to it is forced to exactly
                            ' zero.
                            If Not StepParentNode.IsProducible Then
                                Dim aCon As New Constraint(Me)
                                aCon.Name = Name & " - flow to Step-Parent = 0"
                                With aCon.ConstraintFunction
                                    .AddLinearExpression(1, RateToFromStepParentExpressions.Oil)
                                    .AddLinearExpression(1, RateToFromStepParentExpressions.Water)
                                    .AddLinearExpression(1, Me.RateToFromStepParentExpressions.TotalGas)
                                End With
                                aCon.ConstraintType = Constraint.ConstraintTypes.Equality
                                aCon.ValueofConstraint = 0
                                aCon.IsForReportingShadowPrices = False
                                ' Constraints are handed to the run's flow and pressure
                                ' calculation rather than kept on the node.
                                ' IsForReportingShadowPrices is False here and on every other
                                ' constraint built in this sub.
                                ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(aCon)
                            End If
                        End If

                    ' Case Else covers VariableFractions and every other non-None option. Any
                    ' option other than VariableFractions falls into the single-variable branch
                    ' below.
                    Case Else

                        ' With VariableFractions, each phase gets its own free split variable, so
                        ' the solver chooses the step-parent share phase by phase.
                        If FractionOption = Choke.FractionToStepParentOptions.VariableFractions Then

                            'add oil variables
                            If ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then

                                ' A variable is created only if the step parent can receive oil
                                ' and this node actually has an oil expression. Otherwise the
                                ' step-parent oil keeps only what was added before the Select
                                ' Case. In non-production networks, no split variables are added
                                ' in this branch.
                                If Me.StepParentNode.IsCapableOfReceivingFlow.Oil And Not RateExpressions.Oil.IsZero Then

                                    Dim aVar As New Variable(Name & " oil To Step parent")
                                    aVar.Tag = Me
                                    RateToFromStepParentExpressions.Oil.AddVariable(1, aVar)

                                    ' With reversible flow, a second variable with coefficient -1
                                    ' lets the net step-parent rate, To minus From, go negative.
                                    If Me.ForecastProperties.ReversibleStepParentFlow Then
                                        aVar = New Variable(Name & " oil From Step parent")
                                        aVar.Tag = Me
                                        RateToFromStepParentExpressions.Oil.AddVariable(-1, aVar)
                                    End If

                                End If

                                'add gas variables
                                If Me.StepParentNode.IsCapableOfReceivingFlow.TotalGas And Not RateExpressions.TotalGas.IsZero Then

                                    Dim aVar As New Variable(Name & " total gas To Step parent")
                                    aVar.Tag = Me
                                    RateToFromStepParentExpressions.TotalGas.AddVariable(1, aVar)

                                    If Me.ForecastProperties.ReversibleStepParentFlow Then
                                        aVar = New Variable(Name & " total gas From Step parent")
                                        aVar.Tag = Me
                                        RateToFromStepParentExpressions.TotalGas.AddVariable(-1, aVar)
                                    End If

                                End If

                                'add water variables
                                If Me.StepParentNode.IsCapableOfReceivingFlow.Water And Not RateExpressions.Water.IsZero Then

                                    Dim aVar As New Variable(Name & " water To Step parent")
                                    aVar.Tag = Me
                                    RateToFromStepParentExpressions.Water.AddVariable(1, aVar)

                                    If Me.ForecastProperties.ReversibleStepParentFlow Then
                                        aVar = New Variable(Name & " water From Step parent")
                                        aVar.Tag = Me
                                        RateToFromStepParentExpressions.Water.AddVariable(-1, aVar)
                                    End If

                                End If

                                'add user-defined fluid variables
                                If Me.StepParentNode.IsCapableOfReceivingFlow.UserDefinedFluid And Not RateExpressions.UserDefinedFluid.IsZero Then

                                    ' User-defined fluid gets a positive and a negative variable
                                    ' whether or not ReversibleStepParentFlow is set, so its net
                                    ' rate to the step parent can take either sign.
                                    Dim aVarP As New Variable(Name & " user-defined positive rate To Step parent")
                                    aVarP.Tag = Me
                                    RateToFromStepParentExpressions.UserDefinedFluid.AddVariable(1, aVarP)

                                    Dim aVar As New Variable(Name & " user-defined negative flow To Step parent")
                                    aVar.Tag = Me
                                    RateToFromStepParentExpressions.UserDefinedFluid.AddVariable(-1, aVar)

                                End If

                            End If

                        Else
                            'Single variable fraction: one split variable for all components, allocated by the last non-zero rates.
                            Dim FluidVar As New Variable(Name & " fluid To Step parent")
                            ' FluidVar is the one solver variable for the whole step-parent flow.
                            ' Each phase receives a fixed fraction of it, worked out below.
                            FluidVar.Tag = Me

                            ' All three factors start at 0 and stay 0 when no allocation basis is
                            ' found. In that case FluidVar enters only the water expression.
                            Dim Add2VarBent As Double 'allocation factor for oil
                            Dim Add2VarTotalBgas As Double 'allocation factor for total gas
                            Dim AddUdfTotalBgas As Double 'allocation factor for user-defined fluid

                            Dim TotalBoil As Double
                            Dim TotalBgas As Double
                            Dim TotalBwater As Double
                            Dim TotalBUdf As Double
                            Dim TotalParentOil As Double
                            Dim TotalParentGas As Double
                            Dim TotalParentWater As Double

                            Dim TotalWellOil As Double
                            Dim TotalWellGas As Double
                            Dim TotalWellWater As Double
                            Dim TotalWellUdf As Double
                            Dim TotalWellB As Double

                            ' The split is based on the last non-zero rates through this node and
                            ' the last non-zero rates it sent to its parent.
                            TotalBoil = Me.LastNonZeroRatesCD.Oil
                            TotalBgas = Me.LastNonZeroRatesCD.TotalGas
                            TotalBwater = Me.LastNonZeroRatesCD.Water
                            TotalBUdf = Me.LastNonZeroRatesCD.UserDefinedFluid
                            TotalParentOil = Me.LastNonZeroRatesToParentCD.Oil
                            TotalParentGas = Me.LastNonZeroRatesToParentCD.TotalGas
                            TotalParentWater = Me.LastNonZeroRatesToParentCD.Water

                            ' A phase this node cannot receive, or whose rate expression is zero,
                            ' is removed from the basis. These checks use this node's own
                            ' capability flags, not the step parent's.
                            If Not Me.IsCapableOfReceivingFlow.Oil Or Me.RateExpressions.Oil.IsZero Then
                                TotalBoil = 0
                                TotalParentOil = 0
                            End If

                            If Not Me.IsCapableOfReceivingFlow.TotalGas Or Me.RateExpressions.TotalGas.IsZero Then
                                TotalBgas = 0
                                TotalParentGas = 0
                            End If

                            If Not Me.IsCapableOfReceivingFlow.Water Or Me.RateExpressions.Water.IsZero Then
                                TotalBwater = 0
                                TotalParentWater = 0
                            End If

                            ' User-defined fluid has no parent carry-over term, so only its total
                            ' is cleared.
                            If Not Me.IsCapableOfReceivingFlow.UserDefinedFluid Or Me.RateExpressions.UserDefinedFluid.IsZero Then
                                TotalBUdf = 0
                            End If

                            ' The denominator uses oil, gas and water only. Example: oil 60, gas
                            ' 30, water 10 give factors 0.6 for oil and 0.3 for gas, and a
                            ' user-defined rate of 5 gives 0.05. Water's share is taken as the
                            ' remainder further down.
                            Dim OilUsed4Allocation As Double = TotalBoil + TotalBgas + TotalBwater

                            ' The part of the last rates that did not go to the parent, used only
                            ' by the negative-rate correction below.
                            Dim OilUsed4AllocationMinusCarryoverFromParent As Double = OilUsed4Allocation - (TotalParentOil + TotalParentWater + TotalParentGas)

                            ' With no usable history (a sum of zero or less), the fractions come
                            ' from the producible wells' maximum fluid rates instead.
                            If OilUsed4Allocation <= 0 Then
                                'allocate in accordance with the maximum fluid rate of the producible wells

                                For Each aWell In Me.ProducibleWellSegments
                                    ' Wells whose maximum fluid rate is NaN are left out, so one
                                    ' undefined well does not turn all the totals into NaN.
                                    If Not Double.IsNaN(aWell.MaxFluidRateCD) Then
                                        ' Each well's maximum rate is split by its oil, water and
                                        ' produced-gas fractions. User-defined fluid uses a
                                        ' weighted mix of the three fractions.
                                        TotalWellOil += aWell.MaxFluidRateCD * aWell.OFR
                                        TotalWellWater += aWell.MaxFluidRateCD * aWell.WFR
                                        TotalWellGas += aWell.MaxFluidRateCD * aWell.PGFR
                                        TotalWellUdf += aWell.MaxFluidRateCD * (aWell.OFR * aWell.ForecastProperties.UdfOilWeight + aWell.PGFR * aWell.ForecastProperties.UdfProdGasWeight + aWell.WFR * aWell.ForecastProperties.UdfWaterWeight)
                                    End If
                                Next

                                ' The same phase filter as on the history totals is applied to the
                                ' well totals.
                                If Not Me.IsCapableOfReceivingFlow.Oil Or Me.RateExpressions.Oil.IsZero Then
                                    TotalWellOil = 0
                                End If

                                If Not Me.IsCapableOfReceivingFlow.TotalGas Or Me.RateExpressions.TotalGas.IsZero Then
                                    TotalWellGas = 0
                                End If

                                If Not Me.IsCapableOfReceivingFlow.Water Or Me.RateExpressions.Water.IsZero Then
                                    TotalWellWater = 0
                                End If

                                If Not Me.IsCapableOfReceivingFlow.UserDefinedFluid Or Me.RateExpressions.UserDefinedFluid.IsZero Then
                                    TotalWellUdf = 0
                                End If

                                TotalWellB = TotalWellOil + TotalWellGas + TotalWellWater
                                ' If the wells give no oil, gas or water either, the factors stay
                                ' 0 and FluidVar falls entirely to water.
                                If TotalWellB > 0 Then
                                    Add2VarBent = TotalWellOil / TotalWellB
                                    Add2VarTotalBgas = TotalWellGas / TotalWellB
                                    AddUdfTotalBgas = TotalWellUdf / TotalWellB
                                End If
                            Else

                                ' Fractions of the last combined oil, gas and water rate. No
                                ' division by zero is possible, since this branch runs only when
                                ' the sum is positive.
                                Add2VarBent = TotalBoil / OilUsed4Allocation
                                Add2VarTotalBgas = TotalBgas / OilUsed4Allocation
                                AddUdfTotalBgas = TotalBUdf / OilUsed4Allocation

                            End If

                            'Now add the variable allocation and negative rate correction

                            If Add2VarBent > 0 Then
                                With RateToFromStepParentExpressions.Oil
                                    .AddNewVariable(Add2VarBent, FluidVar)

                                    ' The correction runs only with history and only if negative
                                    ' rates were recorded at the start of the current time step.
                                    ' Example: a sum of 100 with 40 carried to the parent gives
                                    ' 60. With a factor of 0.6, oil gains 0.6 × Oil − 0.36 × (Oil
                                    ' + Water + TotalGas).
                                    If OilUsed4Allocation > 0 And m_DateOfLastEncounterOfNegativeRatesInSingleVariableSplit = Me.ParentModel.MeAsForecastRun.Date_StartOfCurrentTimeStep Then
                                        ' The carry-over remainder scaled by this phase's
                                        ' allocation factor. Dividing by the last total turns it
                                        ' into the coefficient for the node's oil, water and gas
                                        ' expressions.
                                        Dim AddToNegativeOil As Double = OilUsed4AllocationMinusCarryoverFromParent * Add2VarBent
                                        .AddLinearExpression(OilUsed4AllocationMinusCarryoverFromParent / OilUsed4Allocation, RateExpressions.Oil)
                                        .AddLinearExpression(-AddToNegativeOil / OilUsed4Allocation, RateExpressions.Oil)
                                        .AddLinearExpression(-AddToNegativeOil / OilUsed4Allocation, RateExpressions.Water)
                                        .AddLinearExpression(-AddToNegativeOil / OilUsed4Allocation, RateExpressions.TotalGas)
                                    End If
                                End With
                            End If

                            ' Gas follows the same pattern as oil, with its own factor and its own
                            ' correction terms.
                            If Add2VarTotalBgas > 0 Then
                                With RateToFromStepParentExpressions.TotalGas
                                    .AddNewVariable(Add2VarTotalBgas, FluidVar)

                                    ' The gas correction is guarded by the same history and
                                    ' negative-rate date test as the oil correction.
                                    If OilUsed4Allocation > 0 And m_DateOfLastEncounterOfNegativeRatesInSingleVariableSplit = Me.ParentModel.MeAsForecastRun.Date_StartOfCurrentTimeStep Then
                                        Dim AddToNegativeGas As Double = OilUsed4AllocationMinusCarryoverFromParent * Add2VarTotalBgas
                                        .AddLinearExpression(OilUsed4AllocationMinusCarryoverFromParent / OilUsed4Allocation, RateExpressions.TotalGas)
                                        .AddLinearExpression(-AddToNegativeGas / OilUsed4Allocation, RateExpressions.Oil)
                                        .AddLinearExpression(-AddToNegativeGas / OilUsed4Allocation, RateExpressions.Water)
                                        .AddLinearExpression(-AddToNegativeGas / OilUsed4Allocation, RateExpressions.TotalGas)
                                    End If
                                End With
                            End If

                            ' User-defined fluid takes a share of FluidVar and a correction in the
                            ' same way. It is not subtracted from water below, so it falls outside
                            ' the oil, gas and water total.
                            If AddUdfTotalBgas > 0 Then
                                With RateToFromStepParentExpressions.UserDefinedFluid
                                    .AddNewVariable(AddUdfTotalBgas, FluidVar)

                                    ' The user-defined correction is guarded by the same test as
                                    ' the oil and gas corrections.
                                    If OilUsed4Allocation > 0 And m_DateOfLastEncounterOfNegativeRatesInSingleVariableSplit = Me.ParentModel.MeAsForecastRun.Date_StartOfCurrentTimeStep Then
                                        Dim AddToNegativeUdf As Double = OilUsed4AllocationMinusCarryoverFromParent * AddUdfTotalBgas
                                        .AddLinearExpression(OilUsed4AllocationMinusCarryoverFromParent / OilUsed4Allocation, RateExpressions.UserDefinedFluid)
                                        .AddLinearExpression(-AddToNegativeUdf / OilUsed4Allocation, RateExpressions.Oil)
                                        .AddLinearExpression(-AddToNegativeUdf / OilUsed4Allocation, RateExpressions.Water)
                                        .AddLinearExpression(-AddToNegativeUdf / OilUsed4Allocation, RateExpressions.TotalGas)
                                    End If
                                End With
                            End If

                            'water gets what is not allocated to oil and gas
                            With Me.RateToFromStepParentExpressions
                                ' Water = FluidVar − oil − gas, corrections included. This keeps
                                ' oil + gas + water to the step parent exactly equal to FluidVar.
                                .Water.AddNewVariable(1, FluidVar)
                                .Water.AddLinearExpression(-1, .Oil)
                                .Water.AddLinearExpression(-1, .TotalGas)
                            End With

                        End If

                        '** Adjust for composition 
                        SetUpGasComponentExpressionsInVariableSplit()
                        ' The composition split runs after the phase split is complete, so it sees
                        ' the final oil and gas step-parent expressions.
                        SetUpOilMassExpressionsInVariableSplit()

                End Select
            End If
        End If 'end of FlowToFromStepParent

        '******** Flow to and from the parent node (the following is all the same regardless of the fraction Option for flow to and from the step parent).
        RateToFromParentExpressions = New RateExpressionsSet
        ' The parent receives everything not sent to the step parent. With the None option and
        ' carry-through 0.3, that is 30 of 100 units of oil.
        RateToFromParentExpressions.AddToMe(1, RateExpressions)
        ' This subtraction makes the parent and step-parent sets add up to RateExpressions for
        ' every phase.
        RateToFromParentExpressions.AddToMe(-1, RateToFromStepParentExpressions)

        ' Composition uses the same complement rule, but the step-parent part is subtracted only
        ' if a step-parent composition set was built.
        If Me.ParentModel.TrackOilAndGasComposition Then
            RateToFromParentCompositionExpressions = New CompositionExpressionsSet
            RateToFromParentCompositionExpressions.AddToMe(1, RateCompositionExpressions)
            ' RateToFromStepParentCompositionExpresssions is built only when step-parent flow
            ' expressions are needed, so it is checked before being subtracted.
            If Not RateToFromStepParentCompositionExpresssions Is Nothing Then
                RateToFromParentCompositionExpressions.AddToMe(-1, RateToFromStepParentCompositionExpresssions)
            End If
        End If

        'Include the lift-gas that comes from the source and the power generated.  
        If Me.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
            ' Lift gas this node sources is taken out of its lift-gas exchange with the parent, so
            ' that gas is not also requested from the parent.
            If Not Object.ReferenceEquals(LiftGasSourceExpression, Nothing) Then
                RateToFromParentExpressions.LiftGas.AddLinearExpression(-1, LiftGasSourceExpression)
            End If
            ' Generated power reduces the power drawn from the parent. A negative result means
            ' power is exported.
            If Not Me.PowerGeneratorVariable Is Nothing Then
                RateToFromParentExpressions.PowerSupplied.AddVariable(-1, Me.PowerGeneratorVariable)
            End If
        Else
            ' In injection and other non-production networks, every connector's supply variable
            ' counts as received from the parent, whichever end this node is on.
            For Each nConn As Connector In Me.Connectors
                If Not nConn.PowerSupplyVariable Is Nothing Then
                    RateToFromParentExpressions.PowerSupplied.AddVariable(-1, nConn.PowerSupplyVariable)
                End If
                If Not nConn.InjectionSupplyVariable Is Nothing Then
                    ' The node's own network type decides whether the connector's injection supply
                    ' is booked as water or as gas.
                    If Me.ParentNetwork.NetworkType = Network.NetworkTypeList.ftWaterInjection Then
                        RateToFromParentExpressions.InjectionWater.AddVariable(-1, nConn.InjectionSupplyVariable)
                    Else
                        RateToFromParentExpressions.InjectionGas.AddVariable(-1, nConn.InjectionSupplyVariable)
                    End If
                End If
            Next
        End If
        '***** Add Constraints
        'These flags record which phases already have a constraint on the flow to parent, so that it is not added twice below.  
        Dim totalgasToParentConstraintAdded As Boolean = False
        ' These flags let the head-node and supplier checks below skip a phase that already has a
        ' to-parent constraint.
        Dim OilToParentConstraintAdded As Boolean = False
        Dim WaterToParentConstraintAdded As Boolean = False

        ' Split-variable options can push the parent's share below zero, so non-negative to-parent
        ' rates are enforced here for those options only.
        If Not Me.NoFlowExpressionsNeededToFromStepParent AndAlso (Not FractionOption = Choke.FractionToStepParentOptions.None) Then
            Dim RateFractionForParentCon As Double
            ' The single-variable split allows a small negative rate, -0.1, to the parent. The
            ' variable-fraction option uses exactly 0.
            If FractionOption = Choke.FractionToStepParentOptions.SingleVariableFraction Then
                'In single variable fraction the constraint is relaxed to allow the rate to be slightly negative. 
                RateFractionForParentCon = -0.1
            Else
                RateFractionForParentCon = 0
            End If

            Dim aNewCon As Constraint
            ' Each phase is constrained only if the step parent can receive that phase and flow to
            ' the parent is not reversible.
            If Me.StepParentNode.IsCapableOfReceivingFlow.Oil And Not Me.ForecastProperties.ReversibleParentFlow Then
                aNewCon = New Constraint(Me)
                aNewCon.Name = Name & " - oil To parent >= 0"
                With aNewCon.ConstraintFunction
                    .AddLinearExpression(1, RateToFromParentExpressions.Oil)
                End With
                aNewCon.ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
                aNewCon.ValueofConstraint = RateFractionForParentCon
                aNewCon.IsForReportingShadowPrices = False
                ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(aNewCon)
                ' Recording that the constraint exists stops the oil check further down from
                ' adding a second one for the same phase.
                OilToParentConstraintAdded = True
            End If

            If (Me.StepParentNode.IsCapableOfReceivingFlow.TotalGas) And Not Me.ForecastProperties.ReversibleParentFlow Then
                aNewCon = New Constraint(Me)
                aNewCon.Name = Name & " - total gas To parent >= 0"
                With aNewCon.ConstraintFunction
                    .AddLinearExpression(1, RateToFromParentExpressions.TotalGas)
                End With

                aNewCon.ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
                aNewCon.ValueofConstraint = RateFractionForParentCon
                aNewCon.IsForReportingShadowPrices = False
                ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(aNewCon)
                ' Recording that the constraint exists stops the total-gas check further down from
                ' adding a second one.
                totalgasToParentConstraintAdded = True
            End If

            If Me.StepParentNode.IsCapableOfReceivingFlow.Water And Not Me.ForecastProperties.ReversibleParentFlow Then
                aNewCon = New Constraint(Me)
                aNewCon.Name = Name & " - water To parent >= 0"
                With aNewCon.ConstraintFunction
                    .AddLinearExpression(1, RateToFromParentExpressions.Water)
                End With
                aNewCon.ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
                aNewCon.ValueofConstraint = RateFractionForParentCon
                aNewCon.IsForReportingShadowPrices = False
                ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(aNewCon)
                ' Recording that the constraint exists stops the water check further down from
                ' adding a second one.
                WaterToParentConstraintAdded = True
            End If
        End If

        Dim aConstraint As Constraint
        ' True when reversed flow from child nodes into this node must be kept from passing on up
        ' to the parent. It adds every non-negativity constraint below.
        Dim NeedsNoHPFlowConstraint As Boolean = IsNeedingPreventionOfReversedFlowToParentFromReversedChild 'is true if there are child nodes with reversed flow into this node. 
        ' Head nodes, lift-gas providers, gas-injection suppliers and gas-burning generators take
        ' gas out of total gas. Requiring their gas to the parent to be zero or above makes
        ' production cover those demands.
        If Me.IsHeadNode Or Me.ForecastProperties.IsLiftGasProvider Or Me.IsSupplierOfInjectionGas Or (Me.ForecastProperties.IsPowerGenerator And Me.ForecastProperties.FuelGas_Per_kW > 0) Or NeedsNoHPFlowConstraint Then
            'Total gas rate to parent 0 or above. This is equivalent to setting the ProdGas rate >= the lift gas, fuel gas and injection gas demands imposed on this node. 
            If Not totalgasToParentConstraintAdded And Not Me.ForecastProperties.ReversibleParentFlow Then
                aConstraint = New Constraint(Me)
                aConstraint.Name = Name & " - total gas To parent >= 0"
                With aConstraint.ConstraintFunction
                    .AddLinearExpression(1, RateToFromParentExpressions.TotalGas)
                End With
                aConstraint.ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
                aConstraint.ValueofConstraint = 0
                aConstraint.IsForReportingShadowPrices = False
                ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(aConstraint)
            End If
        End If

        ' Oil to the parent is held non-negative for head nodes and for generators burning oil, so
        ' oil production covers fuel oil.
        If Me.IsHeadNode Or (Me.ForecastProperties.IsPowerGenerator And Me.ForecastProperties.FuelOil_Per_kW > 0) Or NeedsNoHPFlowConstraint Then
            'Oil rate to parent 0 or above. This is equivalent to setting the oil production rate >= the fuel oil demand imposed on this node.
            If Not OilToParentConstraintAdded And Not Me.ForecastProperties.ReversibleParentFlow Then
                aConstraint = New Constraint(Me)
                aConstraint.Name = Name & " - oil To parent >= 0"
                With aConstraint.ConstraintFunction
                    .AddLinearExpression(1, RateToFromParentExpressions.Oil)
                End With
                aConstraint.ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
                aConstraint.ValueofConstraint = 0
                aConstraint.IsForReportingShadowPrices = False
                ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(aConstraint)
            End If
        End If

        ' Water to the parent is held non-negative for head nodes and water-injection suppliers,
        ' so produced water covers injection demand.
        If Me.IsHeadNode Or Me.IsSupplierOfInjectionWater Or NeedsNoHPFlowConstraint Then
            'Water rate to parent 0 or above. This is equivalent to setting the water production rate >= the injection water demand imposed on this node.
            If Not WaterToParentConstraintAdded And Not Me.ForecastProperties.ReversibleParentFlow Then
                aConstraint = New Constraint(Me)
                aConstraint.Name = Name & " - water To parent >= 0"
                With aConstraint.ConstraintFunction
                    .AddLinearExpression(1, RateToFromParentExpressions.Water)
                End With
                aConstraint.ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
                aConstraint.ValueofConstraint = 0
                aConstraint.IsForReportingShadowPrices = False
                ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(aConstraint)
            End If
        End If


        'Constraint that assures that the lift-gas supplier child nodes supply the lift gas and reduce their total gas rate accordingly. 
        If Me.ForecastProperties.IsLiftGasProvider And Not Me.ForecastProperties.IsLiftGasSupply Then

            ' For a provider that is not itself a lift-gas supply, the total gas of its qualifying
            ' children and step children must be at least the lift gas sourced here.
            Dim aConstr As New Constraint(Me)
            aConstr.Name = Name & " - lift-gas Is supplied from child HP nodes"
            aConstr.ConstraintType = FUTURE.Constraint.ConstraintTypes.MoreThanOrEquals

            For Each aChNode In Me.ChildNodes
                ' Only producible children flagged as lift-gas suppliers to their parent
                ' contribute. If none qualify, the constraint reduces to the lift-gas source being
                ' zero or less.
                If aChNode.IsProducible And aChNode.ForecastProperties.IsLiftGasSupplierToParentProvider Then
                    aConstr.ConstraintFunction.AddLinearExpression(1, aChNode.RateExpressions.TotalGas)
                End If
            Next

            For Each aSCNode As Node In Me.StepChildNodes
                If aSCNode.IsProducible And aSCNode.ForecastProperties.IsLiftGasSupplierToParentProvider Then
                    aConstr.ConstraintFunction.AddLinearExpression(1, aSCNode.RateExpressions.TotalGas)
                End If
            Next
            ' The source expression goes in with -1, so the constraint reads: children's gas minus
            ' lift gas sourced is zero or above.
            aConstr.ConstraintFunction.AddLinearExpression(-1, Me.LiftGasSourceExpression)
            aConstr.ValueofConstraint = 0
            aConstr.IsForReportingShadowPrices = False
            ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(aConstr)

        End If

        '****** Constraints inferred from node type not flow
        'Constraint that assures Lift gas coming from parent or step parent is greater than zero. 
        If Not Me.ForecastProperties.ReversibleParentFlow And (Not Object.ReferenceEquals(Me.LiftGasSourceExpression, Nothing) Or Not Me.LiftGasFromStepParentVariable Is Nothing Or NeedsNoHPFlowConstraint) Then
            ' The lift gas this node takes from its parent must not be negative. This applies when
            ' the node has a lift-gas source or a lift-gas variable from its step parent, or when
            ' reversed child flow must be blocked.
            Dim liftGasCon As New Constraint(Me)
            liftGasCon.Name = Name & " - lift-gas from parent >= 0"
            liftGasCon.ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
            liftGasCon.ConstraintFunction.AddLinearExpression(1, Me.RateToFromParentExpressions.LiftGas)
            liftGasCon.ValueofConstraint = 0
            liftGasCon.IsForReportingShadowPrices = False
            ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(liftGasCon)
        End If

        'Constraint that ensures injection gas from parent is >= 0.
        If Me.ParentNetwork.NetworkType = Network.NetworkTypeList.ftGasInjection AndAlso (Not Me.ForecastProperties.ReversibleParentFlow And (NeedsNoHPFlowConstraint Or Me.HasInjectionConnector Or Not Me.InjectionGasFromStepParentVariable Is Nothing)) Then
            ' Injection gas from the parent is held non-negative only in gas-injection networks,
            ' when flow to the parent is not reversible and an injection connector, a step-parent
            ' injection variable or reversed child flow is present.
            Dim injectionGasCon As New Constraint(Me)
            injectionGasCon.Name = Name & " - InjectionGas from parent >= 0"
            injectionGasCon.ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
            injectionGasCon.ConstraintFunction.AddLinearExpression(1, Me.RateToFromParentExpressions.InjectionGas)
            injectionGasCon.ValueofConstraint = 0
            injectionGasCon.IsForReportingShadowPrices = False
            ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(injectionGasCon)
        End If

        'Constraint that ensures injection water from parent is >= 0.
        If Me.ParentNetwork.NetworkType = Network.NetworkTypeList.ftWaterInjection AndAlso (Not Me.ForecastProperties.ReversibleParentFlow And (NeedsNoHPFlowConstraint Or Me.HasInjectionConnector Or Not Me.InjectionWaterFromStepParentVariable Is Nothing)) Then
            ' The water-injection counterpart of the previous constraint, using the injection
            ' water terms and the step-parent water variable.
            Dim injectionWaterCon As New Constraint(Me)
            injectionWaterCon.Name = Name & " - InjectionWater from parent >= 0"
            injectionWaterCon.ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
            injectionWaterCon.ConstraintFunction.AddLinearExpression(1, Me.RateToFromParentExpressions.InjectionWater)
            injectionWaterCon.ValueofConstraint = 0
            injectionWaterCon.IsForReportingShadowPrices = False
            ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(injectionWaterCon)
        End If

        'constraint that assures that power supplied from parent is greater than zero.
        If Not Me.ForecastProperties.ReversibleParentFlow And (NeedsNoHPFlowConstraint Or Not Me.PowerGeneratorVariable Is Nothing Or Not Me.PowerFromStepParentVariable Is Nothing Or Me.HasPowerConnector) Then
            ' Power from the parent is held non-negative when the node generates power, takes it
            ' from a step parent, has a power connector, or must block reversed child flow.
            Dim powerCon As New Constraint(Me)
            powerCon.Name = Name & " - Power supplied from parent >= 0"
            powerCon.ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
            powerCon.ConstraintFunction.AddLinearExpression(1, Me.RateToFromParentExpressions.PowerSupplied)
            powerCon.ValueofConstraint = 0
            powerCon.IsForReportingShadowPrices = False
            ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(powerCon)
        End If

        'make ProdGas equal to Total gas if it is indeterminate
        If Me.ProdGasIsIndeterminate Then
            ' Produced gas is now set equal to total gas, replacing the empty placeholder, so it
            ' includes every lift-gas, injection and fuel deduction made above.
            RateExpressions.ProdGas = New LinearExpression(Name & " - Produced Gas (indeterminate)", 1, RateExpressions.TotalGas)
        End If

    End Sub

#End Region

End Class
