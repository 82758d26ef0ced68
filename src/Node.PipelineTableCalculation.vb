' Builds and evaluates a linear model of a node's manifold (bottom-hole) pressure from a pipeline
' or lift table, alongside a comparer, two enums and a paste helper for Node.
' PipelineTable_Calculation keeps a linearisation point (the _lm values) in table coordinates:
' flow rate, gas fraction, water fraction, lift quantity, plus THP. UpdateLinearConstants moves
' that point using the node's latest simplex rates and then rebuilds slopes in oil, gas, water and
' THP, a list of piecewise lift-gas slopes, and a constant. ManifoldPressure_LinearApproximation
' evaluates the model from those fields, so UpdateLinearConstants has to run first on each pass.
' The _ocf fields carry the rates seen on one call into the next, and the _niocf fields keep the
' set before the last pressure change.
Imports System.ComponentModel
Partial Public Class Node

    Inherits Activity
    Implements IEntityWithGUI, IEntityWithPrimaryDiagram

    ''' <summary>
    ''' Orders nodes by how many producible well segments they have, smallest first.
    ''' </summary>
    Friend Class ComparerByProducibleWellCount
        Inherits Comparer(Of Node)

        ''' <summary>
        ''' A node that is not in a forecast run, or is not producible, counts as zero wells. Equal
        ''' counts return 0, so their order is left to the sort.
        ''' </summary>
        Public Overrides Function Compare(ByVal x As Node, ByVal y As Node) As Integer
            Dim retVal As Integer = 0
            Dim xNumnberOfWells As Integer
            If x.ParentModel.MeAsForecastRun IsNot Nothing And x.IsProducible Then
                xNumnberOfWells = x.ProducibleWellSegments.Count
            End If
            Dim yNumberOfWells As Integer
            If y.ParentModel.MeAsForecastRun IsNot Nothing And y.IsProducible Then
                yNumberOfWells = y.ProducibleWellSegments.Count
            End If
            If xNumnberOfWells < yNumberOfWells Then
                retVal = -1
            ElseIf xNumnberOfWells > yNumberOfWells Then
                retVal = 1
            End If
            Return retVal

        End Function
    End Class

    ''' <summary>
    ''' The Description attributes come from System.ComponentModel and give each member a display
    ''' text.
    ''' </summary>
    Public Enum SalesAllocationMethods
        <Description("Wellhead Rates")> WellHeadRates = 0
        <Description("Flow from Well to Node")> FlowFromWellToNode = 1
    End Enum

    Public Enum ConstraintsEffects
        Unknown = 0
        None = 1
        PotentialBottleneck = 2
        ActualBottleneck = 3
    End Enum
    ''' <summary>
    ''' Pairs a node with a name that could not be resolved while pasting.
    ''' </summary>
    Friend Class StepParentMissingDuringPaste
        Public ForNode As Node
        Public NameMissed As String
    End Class

    Partial Public Class PipelineTable_Calculation
        Inherits Node.PressureTable_Calculation

#Region "Variables to hold properties with bounding to table limits, properties overridden from PipelineTable_Calculation"

        ''' <summary>
        ''' The _ocf values hold what the previous UpdateLinearConstants call saw: simplex rates
        ''' with the multiplier removed, plus pressures. All start as NaN until the first call.
        ''' </summary>
        Friend m_bhp_ocf As Double = Double.NaN
        Friend m_gas_ocf As Double = Double.NaN
        Friend m_thp_ocf As Double = Double.NaN
        Friend m_thpBeyondChoke_ocf As Double = Double.NaN
        Friend m_oil_ocf As Double = Double.NaN
        Friend m_water_ocf As Double = Double.NaN
        Friend m_liftGas_ocf As Double = Double.NaN
        ''' <summary>
        ''' The _niocf values are copies of the _ocf values, taken only when the node's manifold
        ''' pressure has moved since the call that recorded them.
        ''' </summary>
        Friend m_bhp_niocf As Double = Double.NaN
        Friend m_gas_niocf As Double = Double.NaN
        Friend m_thp_niocf As Double = Double.NaN
        Friend m_oil_niocf As Double = Double.NaN
        Friend m_water_niocf As Double = Double.NaN
        Friend m_liftGas_niocf As Double = Double.NaN

        ''' <summary>
        ''' The rate of liquid mixture (oil+water) linearly adjusted from the simplex solution
        ''' </summary>
        ''' <value></value>
        ''' <returns>Presently linearly adjusted liquid rate </returns>
        ''' <remarks></remarks>
        Private m_FLO_lm As Double = Double.NaN
        ''' <summary>
        ''' THP_lm and BHP_lm are the tubing-head and bottom-hole pressures at the linearisation
        ''' point. The other _lm fields hold the point in table coordinates and are written through
        ''' bounded properties.
        ''' </summary>
        Friend THP_lm As Double = Double.NaN
        Friend BHP_lm As Double = Double.NaN
        Private m_GFR_lm As Double = Double.NaN
        Private m_WFR_lm As Double = Double.NaN
        Private m_ALQ_lm As Double = Double.NaN
#End Region

#Region "New"
        ''' <summary>
        ''' Chooses between two table objects. If this node's top pipeline id matches the
        ''' counterpart node's id for the scenario being run, the counterpart's table is used.
        ''' Otherwise the node's own forecast table is used. The lift quantity starts at the table's
        ''' maximum.
        ''' </summary>
        Public Sub New(ByVal ForNode As Node)
            MyBase.New(ForNode)
            ' MeAsForecastRun is dereferenced here without a check, so this constructor needs a
            ' node whose parent model is a forecast run.
            Dim aNode As Node = ForNode.MeInParentModel_ForEntityInForecastRun
            Dim ForScenario As Scenario = ForNode.ParentModel.MeAsForecastRun.Forecast.ScenarioRun
            Dim aNodeProperties As NodeProperties = aNode.ForecastProperties(ForScenario)
            If ForNode.ForecastProperties.TopPipelineId = aNodeProperties.TopPipelineId Then
                m_Pipeline_Table = aNodeProperties.TopPipeline
            Else
                m_Pipeline_Table = ForNode.ForecastProperties.TopPipeline
            End If
            ALQ_lm = Me.Pipeline_Table.MaxALQ
        End Sub
#End Region

        ''' <summary>
        ''' Each of the four rate properties calls RatesFromTableParameters again at the current
        ''' point. Indices 0 to 3 of the result are oil, gas, water and lift gas.
        ''' </summary>
        Friend ReadOnly Property Oil_lm As Double
            Get
                Dim modelValues() As Double = Pipeline_Table.RatesFromTableParameters(FLO_lm, GFR_lm, WFR_lm, ALQ_lm)
                Return modelValues(0)
            End Get
        End Property

        Friend ReadOnly Property Gas_lm As Double
            Get
                Dim modelValues() As Double = Pipeline_Table.RatesFromTableParameters(FLO_lm, GFR_lm, WFR_lm, ALQ_lm)
                Return modelValues(1)
            End Get
        End Property

        Friend ReadOnly Property Water_lm As Double
            Get
                Dim modelValues() As Double = Pipeline_Table.RatesFromTableParameters(FLO_lm, GFR_lm, WFR_lm, ALQ_lm)
                Return modelValues(2)
            End Get
        End Property

        Friend ReadOnly Property LiftGas_lm As Double
            Get
                Dim modelValues() As Double = Pipeline_Table.RatesFromTableParameters(FLO_lm, GFR_lm, WFR_lm, ALQ_lm)
                Return modelValues(3)
            End Get
        End Property

#Region "Properties derived from lm values, bounded by table values"
        ''' <summary>
        ''' The setter runs the value through ApplyLowerAndUpperBounds, with the first and last
        ''' entries of SetOfValuesArrays(0) as bounds. For a FLO axis running from 100 to 5000, a
        ''' value of 6000 is bounded to 5000. Assign through this property rather than m_FLO_lm so
        ''' the point stays on the table.
        ''' </summary>
        Friend Property FLO_lm As Double
            Get
                Return m_FLO_lm
            End Get
            Set(value As Double)
                With Pipeline_Table
                    m_FLO_lm = ApplyLowerAndUpperBounds(value, .SetOfValuesArrays(0)(0), .SetOfValuesArrays(0)(Pipeline_Table.NFLO - 1))
                End With
            End Set
        End Property

        ''' <summary>
        ''' GFR uses SetOfValuesArrays(3) and NGFR. The axis index differs from the order of the
        ''' arguments to RatesFromTableParameters.
        ''' </summary>
        Friend Property GFR_lm As Double
            Get
                Return m_GFR_lm
            End Get
            Set(value As Double)
                With Pipeline_Table
                    m_GFR_lm = ApplyLowerAndUpperBounds(value, .SetOfValuesArrays(3)(0), .SetOfValuesArrays(3)(Pipeline_Table.NGFR - 1))
                End With
            End Set
        End Property

        ''' <summary>
        ''' WFR uses SetOfValuesArrays(2) and NWFR.
        ''' </summary>
        Friend Property WFR_lm As Double
            Get
                Return m_WFR_lm
            End Get
            Set(value As Double)
                With Pipeline_Table
                    m_WFR_lm = ApplyLowerAndUpperBounds(value, .SetOfValuesArrays(2)(0), .SetOfValuesArrays(2)(Pipeline_Table.NWFR - 1))
                End With
            End Set
        End Property

        ''' <summary>
        ''' ALQ is bounded by MinALQ and MaxALQ, not by an axis array.
        ''' </summary>
        Friend Property ALQ_lm As Double
            Get
                Return m_ALQ_lm
            End Get
            Set(value As Double)
                With Pipeline_Table
                    m_ALQ_lm = ApplyLowerAndUpperBounds(value, .MinALQ, .MaxALQ)
                End With
            End Set
        End Property

        ReadOnly Property Pipeline_Table As PipelineTable
            Get
                Return m_Pipeline_Table
            End Get
        End Property

        ''' <summary>
        ''' Treats the simplex result as all zero when every rate is within 1e-6 of zero.
        ''' </summary>
        Private ReadOnly Property AllZeroRatesToParentFromSimplex As Boolean
            Get
                Const tol As Double = 0.000001
                Return Me.Node.RatesToParentCD.IsAllZero(tol)
            End Get
        End Property

        ''' <summary>
        ''' Converts the simplex oil rate to the pipeline basis: calendar day with multiplier
        ''' becomes operating day without multiplier. If the simplex gave no flow, the result is 1%
        ''' above the table oil rate at the linearisation point, so the value stored in m_oil_ocf
        ''' stays non-zero.
        ''' </summary>
        Private ReadOnly Property OilRateFromSimplexWithMultiplierRemoved As Double
            Get
                If Not AllZeroRatesToParentFromSimplex Then
                    Return Me.Node.RatesToParentCD.Oil * Me.Node.FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier
                Else
                    Return 1.01 * Oil_lm
                End If
            End Get
        End Property

        Private ReadOnly Property WaterRateFromSimplexWithMultiplierRemoved As Double
            Get
                If Not AllZeroRatesToParentFromSimplex Then
                    Return Me.Node.RatesToParentCD.Water * Me.Node.FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier
                Else
                    Return 1.01 * Water_lm
                End If
            End Get
        End Property

        ''' <summary>
        ''' Lift gas is read from RatesCD, not from RatesToParentCD.
        ''' </summary>
        Private ReadOnly Property LiftGasRateFromSimplexWithMultiplierRemoved As Double
            Get
                If Not AllZeroRatesToParentFromSimplex Then
                    Return Me.Node.RatesCD.LiftGas * Me.Node.FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier
                Else
                    Return 1.01 * LiftGas_lm
                End If
            End Get
        End Property

        ''' <summary>
        ''' Subtracts the converted lift-gas rate from total gas, leaving the gas that does not come
        ''' from lift.
        ''' </summary>
        Private ReadOnly Property GasRateFromSimplexWithMultiplierRemoved As Double
            Get
                If Not AllZeroRatesToParentFromSimplex Then
                    Return Me.Node.RatesCD.TotalGas * Me.Node.FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier - LiftGasRateFromSimplexWithMultiplierRemoved
                Else
                    Return 1.01 * Gas_lm
                End If
            End Get
        End Property


#End Region

#Region "UpdateLinearConstants"

        ''' <summary>
        ''' Sets the linearisation point for a node with several completions. It takes THP and ALQ,
        ''' solves for a common BHP, shuts in children that cannot flow at that BHP, and then turns
        ''' the summed reservoir rates into FLO, GFR and WFR. The node is shut in if no BHP is found
        ''' or the flow falls below the table's range.
        ''' </summary>
        Private Sub UpdatePointForLinearConstantsForMultiCompletionWell()
            With Me.Node
                Dim thp_ForBhp As Double = .OutletPressureBeyondChoke
                ' An outlet pressure that is NaN, 0 or 1 is treated as having no usable value, and
                ' the rate-limiting THP bound is used in its place.
                If Double.IsNaN(thp_ForBhp) Or thp_ForBhp = 1 Or thp_ForBhp = 0 Then
                    thp_ForBhp = .RateLimitingBoundOnThpIncorporatingParentManifoldBound()
                End If
                ' WeightedUpdate blends the previous point with the new value, using 0.4 here and
                ' in the other blends below.
                THP_lm = WeightedUpdate(THP_lm, thp_ForBhp, 0.4)
                If .HasZeroLiftGasConstraint Then
                    ALQ_lm = 0
                ElseIf m_oil_ocf <> 0 Or m_gas_ocf <> 0 Then
                    Dim modelParameters() As Double = Pipeline_Table.TableParametersFromRates(m_oil_ocf, m_gas_ocf, m_water_ocf, m_liftGas_ocf)
                    Dim model_ALQ_OCF As Double = modelParameters(3)
                    ALQ_lm = WeightedUpdate(ALQ_lm, model_ALQ_OCF / Me.Node.RateMultiplierInCurrentTimeStep, 0.4)
                Else
                    ALQ_lm = ((Pipeline_Table.MinALQ + Pipeline_Table.MaxALQ) * 0.5)
                End If

                Dim model_BHP_ForSetOfChildNodeRates As Double
                model_BHP_ForSetOfChildNodeRates = .FindLocalSolutionForBhpInMultiCompletionWell()
                ' If no BHP solution exists at this lift quantity, one retry is made at the
                ' maximum lift quantity before giving up.
                If Double.IsNaN(model_BHP_ForSetOfChildNodeRates) And ALQ_lm < Pipeline_Table.MaxALQ Then
                    ALQ_lm = Pipeline_Table.MaxALQ
                    model_BHP_ForSetOfChildNodeRates = .FindLocalSolutionForBhpInMultiCompletionWell()
                End If
                If Double.IsNaN(model_BHP_ForSetOfChildNodeRates) Then
                    .ShutInForCurrentTimeStep()
                    Exit Sub
                End If
                Dim FloD_MinusSign_GreaterPressureFct_LowerPressureFct As Double
                ' The sign is +1 for production networks and -1 otherwise. This lets one
                ' comparison below serve both flow directions.
                If Me.Node.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                    FloD_MinusSign_GreaterPressureFct_LowerPressureFct = 1.0
                Else
                    FloD_MinusSign_GreaterPressureFct_LowerPressureFct = -1.0
                End If
                Dim Child_ReservoirPressure As Double
                For Each aChildNode As Node In .ChildNodes
                    If aChildNode.ForecastProperties.Status = NodeStates.Enabled Then
                        Dim aChildWell As Well = aChildNode
                        Child_ReservoirPressure = aChildWell.CurrentLocalReservoirPressure
                        ' Production: a child with reservoir pressure at or below BHP (for example
                        ' 200 against 250) is shut in. Injection: a child with reservoir pressure
                        ' at or above BHP is shut in.
                        If FloD_MinusSign_GreaterPressureFct_LowerPressureFct * Child_ReservoirPressure <= FloD_MinusSign_GreaterPressureFct_LowerPressureFct * model_BHP_ForSetOfChildNodeRates Then
                            aChildWell.ShutInForCurrentTimeStep()
                        End If
                    End If
                Next
                Dim wellRates() As Double = .ReservoirRatesForMultiCompletionWell(model_BHP_ForSetOfChildNodeRates)
                ' Lift gas is passed as 0, so only the first three parameters are used.
                Dim modelParameters_WellRates() As Double = Pipeline_Table.TableParametersFromRates(wellRates(0), wellRates(1), wellRates(2), 0)
                ' Pipeline_Table(0) and Pipeline_Table(NFLO - 1) are used across this class as the
                ' ends of the FLO range. A flow below the first value shuts the node in.
                If modelParameters_WellRates(0) >= Pipeline_Table(0) Then
                    FLO_lm = modelParameters_WellRates(0)
                    GFR_lm = modelParameters_WellRates(1)
                    WFR_lm = modelParameters_WellRates(2)
                    BHP_lm = model_BHP_ForSetOfChildNodeRates
                Else
                    Me.Node.ShutInForCurrentTimeStep()
                End If
            End With
        End Sub

        ''' <summary>
        ''' Sets the linearisation point for a single well segment. GFR and WFR come from the well's
        ''' own ratios, and ALQ is blended from the previous rates. FLO is then replaced by the
        ''' local solution at the current FLO, and BHP_lm is taken from the well's inflow for the
        ''' table rates at that point.
        ''' </summary>
        Private Sub UpdatePointForLinearConstantsForWells()
            Dim aWellSegment As Well = Me.Node.AsWellSegment
            With aWellSegment
                ' ALQ is left unchanged when the previous call saw no oil or gas.
                If m_oil_ocf <> 0 Or m_gas_ocf <> 0 Then
                    Dim modelParameters() As Double = Pipeline_Table.TableParametersFromRates(m_oil_ocf, m_gas_ocf, m_water_ocf, m_liftGas_ocf)
                    Dim model_ALQ_OCF As Double = modelParameters(3)
                    ALQ_lm = WeightedUpdate(ALQ_lm, model_ALQ_OCF / Me.Node.RateMultiplierInCurrentTimeStep, 0.4)
                End If
                Dim modelParameters_WellRates() As Double = Pipeline_Table.TableParametersFromRates(aWellSegment.OFR, aWellSegment.PGFR, aWellSegment.WFR, 0.0)
                GFR_lm = modelParameters_WellRates(1)
                WFR_lm = modelParameters_WellRates(2)
                '  Update THP_LM
                Dim thp_ForBhp As Double = .OutletPressureBeyondChoke
                ' Unlike the other two routines, THP_lm stays as it was when the outlet pressure
                ' is NaN, 0 or 1.
                If Not (Double.IsNaN(thp_ForBhp) Or thp_ForBhp = 1 Or thp_ForBhp = 0) Then
                    THP_lm = WeightedUpdate(THP_lm, thp_ForBhp, 0.4)
                End If
                '  Set FLO_lm, which requires first finding its range of values
                If Double.IsNaN(FLO_lm) Then '  This will only be at the beginning 
                    FLO_lm = (Pipeline_Table(0) + Pipeline_Table(Pipeline_Table.NFLO - 1)) * 0.5
                End If

                Dim model_BHP As Double
                model_BHP = aWellSegment.FindLocalSolutionForFloVal(FLO_lm)
                ' One retry at maximum ALQ, as in the multi-completion case.
                If Double.IsNaN(model_BHP) And ALQ_lm < Pipeline_Table.MaxALQ Then
                    ALQ_lm = Pipeline_Table.MaxALQ
                    model_BHP = aWellSegment.FindLocalSolutionForFloVal(FLO_lm)
                End If

                ' A NaN result, or one below the first FLO value, shuts the segment in, and the
                ' linear constants keep their previous values.
                If Double.IsNaN(model_BHP) Or model_BHP < Pipeline_Table(0) Then
                    Me.Node.ShutInForCurrentTimeStep()
                    Exit Sub
                Else
                    FLO_lm = model_BHP
                End If

                Dim modelValues As Double() = Pipeline_Table.RatesFromTableParameters(FLO_lm, GFR_lm, WFR_lm, ALQ_lm)
                ' Adds the oil, gas and water rates from the table at the new point into one fluid
                ' rate for BhpFromFluidRate.
                Dim bph As Double = modelValues(0) + modelValues(1) + modelValues(2)
                BHP_lm = aWellSegment.BhpFromFluidRate(bph)
            End With
        End Sub

        ''' <summary>
        ''' Sets the linearisation point for a node that is not a well. It takes a pseudo THP from
        ''' the node, its parent or the network, then blends FLO, GFR and WFR toward the table
        ''' coordinates of the node's simplex rates to its parent.
        ''' </summary>
        Private Sub UpdatePointForLinearConstantsForNonWellNode()
            With Me.Node
                Dim thp_ForBhp As Double = .OutletPressureBeyondChoke ' For a network, where THP is meaningless, this will represent some form of pseudo THP
                If Double.IsNaN(thp_ForBhp) Or thp_ForBhp = 1 Or thp_ForBhp = 0 Then
                    ' A head node, or a parent with no manifold pressure limit, falls back to the
                    ' network boundary pressure.
                    If .IsHeadNode OrElse Double.IsNaN(.ParentNode.ForecastProperties.ManifoldPressureLimit) Then
                        thp_ForBhp = .ParentNetwork.ForecastProperties.BoundaryPressure
                    Else
                        '  Use the parent use pressure as a kind of THP for the tubing - only one tubing has effect at a time, so it might make sense 
                        '  except that this is only used when there's no deliverability value for the tubing. 
                        thp_ForBhp = .ParentNode.ForecastProperties.ManifoldPressureLimit
                    End If
                End If
                THP_lm = WeightedUpdate(THP_lm, thp_ForBhp, 0.4)

                '  Weighted update to use trial FLO_lm from simplex
                '  get oil, water and gas rates
                Dim oilplusWater As Double
                ' Despite its name, this total includes gas as well as oil and water. It is used
                ' below as the denominator for the phase fractions.
                oilplusWater = (.RatesToParentCD.Oil + .RatesToParentCD.Water + .RatesToParentCD.TotalGas) * .FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier
                Dim oilFraction As Double
                Dim waterFraction As Double
                Dim gasFraction As Double
                ' With no positive flow, the point is only set the first time: 30% of the way
                ' along the FLO range, with the first GFR and WFR values. Later calls keep the
                ' existing point.
                If oilplusWater <= 0 Then
                    If Double.IsNaN(m_FLO_lm) Then
                        FLO_lm = 0.3 * Pipeline_Table(0) + 0.7 * Pipeline_Table(Pipeline_Table.NFLO - 1)
                        GFR_lm = Pipeline_Table.GfrVals(0)
                        WFR_lm = Pipeline_Table.WfrVals(0)
                    Else
                        '  Dont change FLO_lm, GFR_lm, WFR_lm
                    End If
                Else
                    oilFraction = .RatesToParentCD.Oil * .FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier / oilplusWater
                    waterFraction = .RatesToParentCD.Water * .FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier / oilplusWater
                    ' Fractions are clamped so that oil lies in [0, 1], water is non-negative, and
                    ' oil plus water is at most 1, with any excess taken from water. Gas takes the
                    ' remainder. For example, 600 oil, 300 water and 100 gas give 0.6, 0.3 and
                    ' 0.1.
                    If oilFraction < 0 Then oilFraction = 0
                    If oilFraction > 1 Then oilFraction = 1
                    If waterFraction < 0 Then waterFraction = 0
                    If oilFraction + waterFraction > 1 Then
                        waterFraction = 1 - oilFraction
                    End If
                    gasFraction = 1 - oilFraction - waterFraction

                    Dim modelParameters_NodeProduction() As Double = Pipeline_Table.TableParametersFromRates(oilplusWater * oilFraction, oilplusWater * gasFraction, oilplusWater * waterFraction, 0)
                    FLO_lm = WeightedUpdate(FLO_lm, modelParameters_NodeProduction(0), 0.4)
                    GFR_lm = WeightedUpdate(GFR_lm, modelParameters_NodeProduction(1), 0.4)
                    WFR_lm = WeightedUpdate(WFR_lm, modelParameters_NodeProduction(2), 0.4)
                End If
            End With
        End Sub


        ''' <summary>
        ''' Rebuilds the linear model of the table at a new linearisation point. It checks the table
        ''' type against the network, seeds the point on the first call, and moves it with the
        ''' routine for the node's kind. It then chains table derivatives into rate slopes, builds
        ''' lift-gas slopes for each quantum, sets the constant, and records the simplex rates for
        ''' the next call. It returns early, leaving the constants unchanged, for shut-in nodes,
        ''' wrong table types, or non-numeric slopes.
        ''' </summary>
        Friend Overrides Sub UpdateLinearConstants()
            If Me.Node.ForecastProperties.Status = NodeStates.ShutInForCurrentTimestep Then
                Exit Sub
            End If
            If Me.Node.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                ' A production network needs a production table and any other network needs an
                ' injection table. A mismatch abandons the node.
                If Pipeline_Table.TableType = DatabasePipeline.VFPTableTypes.Inj Then
                    Me.Node.Abandon("An injection lift table has been assigned, instead of a production lift table. ")
                    Exit Sub
                End If
            Else
                If Pipeline_Table.TableType = DatabasePipeline.VFPTableTypes.Prod Then
                    Me.Node.Abandon("A production lift table has been assigned, instead of an injection lift table. ")
                    Exit Sub
                End If
            End If
            Dim Indx_LiftQuantum, MaxLiftQuant As Integer
            MaxLiftQuant = Me.Node.ForecastProperties.NumberOfGasLiftAllocationVariables
            ' One lift-gas slope per allocation variable. With zero variables the array is empty.
            ReDim m_dBhp_dLiftGas(MaxLiftQuant - 1)

            ' On the first call only, the point starts at the middle of the FLO range, the first
            ' GFR and WFR values, the rate-limiting THP bound, and zero ALQ or mid-range ALQ.
            If Not m_HadInitialEstimateOfLinearisationPoint Then
                FLO_lm = 0.5 * (Pipeline_Table(0) + Pipeline_Table(Pipeline_Table.NFLO - 1))
                GFR_lm = Pipeline_Table.GfrVals(0)
                WFR_lm = Pipeline_Table.WfrVals(0)
                THP_lm = Me.Node.RateLimitingBoundOnThpIncorporatingParentManifoldBound()
                If Me.Node.HasZeroLiftGasConstraint Then
                    ALQ_lm = 0
                Else
                    ALQ_lm = ((Pipeline_Table.MinALQ + Pipeline_Table.MaxALQ) * 0.5)
                End If
            End If
            If Me.Node.NodeTypeIsBase Then
                UpdatePointForLinearConstantsForWells()
            ElseIf Me.Node.ForecastProperties.IsMultiCompletionWell Then
                UpdatePointForLinearConstantsForMultiCompletionWell()
            Else
                UpdatePointForLinearConstantsForNonWellNode()
            End If
            m_HadInitialEstimateOfLinearisationPoint = True

            Dim deriv() As Double
            ' The derivative array is indexed as follows: 0 is FLO, 1 is THP, 2 is WFR, 3 is GFR,
            ' 4 is ALQ. Element 5 is the value that the linear model is made to match at the
            ' point.
            deriv = Pipeline_Table.ManifoldPressureAndDerivatives(Oil_lm, Gas_lm, Water_lm, THP_lm, LiftGas_lm)

            Dim dBhp_dLiftGas_Full As Double

            Dim liquidRate As Double = Oil_lm + Water_lm
            Dim dBhp_dFLO As Double
            Dim dBhp_dGFR As Double

            Dim dFLO_dOil, dFLO_dGas, dFLO_dWater As Double ' relationships from FLO to oil, water, gas
            Dim dBhp_dWFR As Double
            Dim dBhp_d_oilorWater_ratio, dBhp_d_water_ratio As Double
            Dim dBhp_d_gasColumnVal, dBhp_d_water_gas_ratio, dBhp_d_oil_gas_ratio As Double
            Dim dBhp_d_gas_liquid_ratio As Double
            Dim dBhp_d_individual_LiftGas_variable As Double
            Dim dBhp_d_LiftGas_ForRateThatGasLiftContributes, dBhp_d_LiftGas_ForRateThatGasLiftContributes_ForIncreasingIGLR As Double
            Dim netFLO_dOil As PipelineTable.FLO_Setting
            '  conversion factors from oil or water to FLO
            ''  determine dFLO_dOil and so on.
            '  Lots of choices of how it might be represented (FLO from simplex, oil and water rates, FLO from pipeline table , gas from simplex, ...)
            '  At this time there is no choice - set them equal to 1 and try it
            netFLO_dOil = Pipeline_Table.FLO
            ' FLO is a sum of one or two phases, so each factor is 1 for a phase that FLO counts
            ' and 0 otherwise. LIQUID, for example, counts oil and water.
            Select Case netFLO_dOil
                Case PipelineTable.FLO_Setting.OIL
                    dFLO_dOil = 1
                Case PipelineTable.FLO_Setting.GAS
                    dFLO_dGas = 1
                Case PipelineTable.FLO_Setting.LIQUID
                    dFLO_dOil = 1
                    dFLO_dWater = 1
                Case PipelineTable.FLO_Setting.WATER
                    dFLO_dWater = 1
                Case Else
                    Throw New ApplicationException("Unexpected flow rate variable, '" & Pipeline_Table.FLO.ToString & "' in the pipeline table of " & Me.Node.Name & ". Please contact Support - tel 555 0100 or email support@vendor.example. ")
            End Select

            ' These are partial derivatives of the water-fraction definition with respect to each
            ' rate. WOR = W/O gives -W/O² for oil and 1/O for water. WCT = W/(O+W) gives O/L² for
            ' water and -W/L² for oil. A zero denominator leaves the terms at 0.
            Select Case Pipeline_Table.WFR
                Case PipelineTable.WFR_Setting.WOR
                    If Oil_lm > 0 Then
                        dBhp_d_oilorWater_ratio = -Water_lm / (Oil_lm * Oil_lm)
                        dBhp_d_water_ratio = 1 / Oil_lm
                    End If
                Case PipelineTable.WFR_Setting.WGR
                    If Gas_lm > 0 Then
                        dBhp_d_water_gas_ratio = -Water_lm / (Gas_lm * Gas_lm)
                        dBhp_d_water_ratio = 1 / Gas_lm
                    End If
                Case PipelineTable.WFR_Setting.WCT
                    If liquidRate > 0 Then
                        dBhp_d_water_ratio = Oil_lm / (liquidRate * liquidRate)
                        dBhp_d_oilorWater_ratio = -Water_lm / (liquidRate * liquidRate)
                    End If
                Case PipelineTable.WFR_Setting.NONE
                Case Else
                    Throw New ApplicationException("Unexpected water fraction variable, '" & Pipeline_Table.WFR & "' in the pipeline table of " & Me.Node.Name & ". Please contact Support - tel 555 0100 or email support@vendor.example. ")
            End Select
            'dBhp_dGFR 
            Select Case Pipeline_Table.GFR
                ' GLR = G/L: d/dG = 1/L, and d/dO = d/dW = -G/L². OGR = O/G: d/dO = 1/G, and d/dG
                ' = -O/G². GOR = G/O: d/dO = -G/O², and d/dG = 1/O. LGR = L/G: d/dO = d/dW = 1/G,
                ' and d/dG = -L/G².
                Case PipelineTable.GFR_Setting.GLR
                    If liquidRate > 0 Then
                        dBhp_d_gasColumnVal = 1 / liquidRate
                        dBhp_d_oil_gas_ratio = -Gas_lm / (liquidRate * liquidRate)
                        dBhp_d_gas_liquid_ratio = dBhp_d_oil_gas_ratio
                    End If
                Case PipelineTable.GFR_Setting.OGR
                    If Gas_lm > 0 Then
                        dBhp_d_oil_gas_ratio = 1 / Gas_lm
                        dBhp_d_gasColumnVal = -Oil_lm / (Gas_lm * Gas_lm)
                    End If
                Case PipelineTable.GFR_Setting.GOR
                    If Oil_lm > 0 Then
                        dBhp_d_oil_gas_ratio = -Gas_lm / (Oil_lm * Oil_lm)
                        dBhp_d_gasColumnVal = 1 / Oil_lm
                    End If
                Case PipelineTable.GFR_Setting.LGR
                    If Gas_lm > 0 Then
                        dBhp_d_oil_gas_ratio = 1 / Gas_lm
                        dBhp_d_gas_liquid_ratio = dBhp_d_oil_gas_ratio
                        dBhp_d_gasColumnVal = -liquidRate / (Gas_lm * Gas_lm)
                    End If
                Case PipelineTable.GFR_Setting.NONE

                Case Else
                    Throw New ApplicationException("Unexpected gas fraction variable, '" & Pipeline_Table.GFR & "' in the pipeline table of " & Me.Node.Name & ". Please contact Support - tel 555 0100 or email support@vendor.example. ")
            End Select
            ' For IGLR = lift gas / L, both liquid phases get -LG/L². For TGLR = (LG + G)/L,
            ' liquid gets -(LG + G)/L² and gas gets 1/L. Other ALQ settings contribute no rate
            ' terms.
            Select Case Pipeline_Table.ALQ
                Case PipelineTable.ALQ_Setting.IGLR
                    '  + d_bhp/dLiftGas * d_LiftGas/dAlq
                    If liquidRate <> 0 Then
                        dBhp_d_individual_LiftGas_variable = -LiftGas_lm / (liquidRate * liquidRate)
                        dBhp_d_LiftGas_ForRateThatGasLiftContributes = dBhp_d_individual_LiftGas_variable
                    End If
                Case PipelineTable.ALQ_Setting.TGLR
                    If liquidRate <> 0 Then
                        dBhp_d_individual_LiftGas_variable = -(LiftGas_lm + Gas_lm) / (liquidRate * liquidRate)
                        dBhp_d_LiftGas_ForRateThatGasLiftContributes = dBhp_d_individual_LiftGas_variable
                        dBhp_d_LiftGas_ForRateThatGasLiftContributes_ForIncreasingIGLR = 1 / liquidRate
                    End If
            End Select

            '  Construct linear constants
            dBhp_dFLO = deriv(0)
            ' For nodes that are neither base wells nor multi-completion wells, the FLO slope is
            ' bounded by sign. In production it is not allowed below zero. In injection it is not
            ' allowed above zero.
            If Not Me.Node.NodeTypeIsBase And Not Me.Node.ForecastProperties.IsMultiCompletionWell Then
                If Me.Node.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                    If dBhp_dFLO < 0 Then dBhp_dFLO = 0
                Else
                    If dBhp_dFLO > 0 Then dBhp_dFLO = 0
                End If
            End If
            dBhp_dWFR = deriv(2)
            dBhp_dGFR = deriv(3)
            ' Each rate slope adds the FLO, WFR and GFR paths by the chain rule. The lift-gas path
            ' is added only when the table has an ALQ axis.
            If Pipeline_Table.NALQ = 0 Then
                m_dBhp_dOil = dBhp_dFLO * dFLO_dOil + dBhp_dWFR * dBhp_d_oilorWater_ratio + dBhp_dGFR * dBhp_d_oil_gas_ratio
                m_dBhp_dWater = dBhp_dFLO * dFLO_dWater + dBhp_dWFR * dBhp_d_water_ratio + dBhp_dGFR * dBhp_d_gas_liquid_ratio
                m_dBhp_dGas = dBhp_dFLO * dFLO_dGas + dBhp_dWFR * dBhp_d_water_gas_ratio + dBhp_dGFR * dBhp_d_gasColumnVal
            Else
                dBhp_dLiftGas_Full = deriv(4)
                m_dBhp_dOil = dBhp_dFLO * dFLO_dOil + dBhp_dWFR * dBhp_d_oilorWater_ratio + dBhp_dGFR * dBhp_d_oil_gas_ratio + dBhp_dLiftGas_Full * dBhp_d_individual_LiftGas_variable
                m_dBhp_dWater = dBhp_dFLO * dFLO_dWater + dBhp_dWFR * dBhp_d_water_ratio + dBhp_dGFR * dBhp_d_gas_liquid_ratio + dBhp_dLiftGas_Full * dBhp_d_LiftGas_ForRateThatGasLiftContributes
                m_dBhp_dGas = dBhp_dFLO * dFLO_dGas + dBhp_dWFR * dBhp_d_water_gas_ratio + dBhp_dGFR * dBhp_d_gasColumnVal + dBhp_dLiftGas_Full * dBhp_d_LiftGas_ForRateThatGasLiftContributes_ForIncreasingIGLR

            End If
            ' A table with a single THP value gives no THP derivative, so 1 is used. The result is
            ' then floored at MINIMUM_DBHP_DTHP.
            If Pipeline_Table.NTHP > 1 Then
                m_dBhp_dThp = deriv(1)
            Else
                m_dBhp_dThp = 1
            End If
            If m_dBhp_dThp < MINIMUM_DBHP_DTHP Then
                m_dBhp_dThp = MINIMUM_DBHP_DTHP
            End If
            Dim m As Double
            ' The six values are multiplied so that one test finds any NaN or infinity among them.
            ' A product that overflows also trips the test and abandons the node.
            m = m_dBhp_dOil * m_dBhp_dGas * m_dBhp_dWater * dBhp_dLiftGas_Full * dBhp_dFLO * m_dBhp_dThp
            Dim sNaNOrInfinity As String
            If Double.IsNaN(m) Or Double.IsInfinity(m) Then
                sNaNOrInfinity = "Non-numeric or infinite value encountered when linearising pipeline/tubing '" & Pipeline_Table.DatabaseLongName & "'"
                Dim buffer As New LogEntry With {.AboutEntity = Me.Node, .EntryType = LogEntry.EntryTypes.Calculation_Problem, .TextOfEntry = sNaNOrInfinity}
                buffer.WriteAndClear()
                Me.Node.Abandon(sNaNOrInfinity)
                Exit Sub
            End If
            Dim bhp_NoLiftGas_1 As Double
            Dim bhp_NoLiftGas_2 As Double
            With Me.Node
                Dim liftGasWeCanAddPerLimb As Double
                If MaxLiftQuant > 0 Then
                    ' The maximum lift gas is split into equal quanta. When the maximum is NaN, a
                    ' total of 5000 is split instead. For example, a maximum of 10000 with 4
                    ' quanta gives 2500 per quantum.
                    liftGasWeCanAddPerLimb = .MaxLiftGasRateInCalculations(False) * .FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier
                    If Double.IsNaN(liftGasWeCanAddPerLimb) Then
                        liftGasWeCanAddPerLimb = 5000
                    End If
                    liftGasWeCanAddPerLimb = liftGasWeCanAddPerLimb / MaxLiftQuant
                    If liftGasWeCanAddPerLimb > 0 Then
                        ' This is the quantum holding the current lift-gas rate. 6000 / 2500 = 2.4
                        ' gives quantum 2. An exact 5000 gives 1.99999999, so quantum 1, because
                        ' the small offset places an exact boundary in the lower quantum.
                        Dim largestLiftGasQuantumWithNonZeroRate As Integer = CInt(Fix(Me.Node.RatesCD.LiftGas * .FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier / liftGasWeCanAddPerLimb - 0.00000001))
                        If largestLiftGasQuantumWithNonZeroRate >= MaxLiftQuant Then
                            largestLiftGasQuantumWithNonZeroRate = MaxLiftQuant - 1
                        End If
                        bhp_NoLiftGas_1 = Pipeline_Table.ManifoldPressure(Oil_lm, Gas_lm, Water_lm, THP_lm, 0)
                        ' Each slope is the secant of the exact table pressure across one quantum,
                        ' from k·q to (k+1)·q of lift gas, at the current oil, gas, water and THP.
                        For Indx_LiftQuantum = 1 To MaxLiftQuant
                            bhp_NoLiftGas_2 = Pipeline_Table.ManifoldPressure(Oil_lm, Gas_lm, Water_lm, THP_lm, Indx_LiftQuantum * liftGasWeCanAddPerLimb)
                            m_dBhp_dLiftGas(Indx_LiftQuantum - 1) = (bhp_NoLiftGas_2 - bhp_NoLiftGas_1) / liftGasWeCanAddPerLimb
                            bhp_NoLiftGas_1 = bhp_NoLiftGas_2
                        Next Indx_LiftQuantum
                        ' Moving down from the current quantum, each slope is capped at the one
                        ' above it. Moving up, each slope is raised to at least the one below it.
                        ' The current quantum's slope is unchanged and the array ends up
                        ' non-decreasing, so filling quanta in order never meets a smaller slope.
                        For Indx_LiftQuantum = largestLiftGasQuantumWithNonZeroRate - 1 To 0 Step -1
                            If m_dBhp_dLiftGas(Indx_LiftQuantum) > m_dBhp_dLiftGas(Indx_LiftQuantum + 1) Then
                                m_dBhp_dLiftGas(Indx_LiftQuantum) = m_dBhp_dLiftGas(Indx_LiftQuantum + 1)
                            End If
                        Next Indx_LiftQuantum
                        For Indx_LiftQuantum = largestLiftGasQuantumWithNonZeroRate + 1 To MaxLiftQuant - 1
                            If m_dBhp_dLiftGas(Indx_LiftQuantum) < m_dBhp_dLiftGas(Indx_LiftQuantum - 1) Then
                                m_dBhp_dLiftGas(Indx_LiftQuantum) = m_dBhp_dLiftGas(Indx_LiftQuantum - 1)
                            End If
                        Next Indx_LiftQuantum
                    End If
                End If
            End With
            ' The linear approximation here still contains the old constant, so subtracting it and
            ' adding the old constant back leaves a constant that makes the new model equal
            ' deriv(5) at the linearisation point.
            m_BhpConstant = deriv(5) - ManifoldPressure_LinearApproximation(Oil_lm, Gas_lm, Water_lm, THP_lm, LiftGas_lm) + m_BhpConstant
            ' When the manifold pressure has moved since the last call, the previous call's values
            ' are kept as the _niocf set before being overwritten.
            If m_bhp_ocf <> Me.Node.ManifoldPressure Then
                m_oil_niocf = m_oil_ocf
                m_water_niocf = m_water_ocf
                m_gas_niocf = m_gas_ocf
                m_bhp_niocf = m_bhp_ocf
                m_thp_niocf = m_thp_ocf
                m_liftGas_niocf = m_liftGas_ocf
            End If
            m_oil_ocf = OilRateFromSimplexWithMultiplierRemoved
            m_water_ocf = WaterRateFromSimplexWithMultiplierRemoved
            m_gas_ocf = GasRateFromSimplexWithMultiplierRemoved
            m_bhp_ocf = Me.Node.ManifoldPressure
            m_thp_ocf = Me.Node.OutletPressure
            m_thpBeyondChoke_ocf = Me.Node.OutletPressureBeyondChoke
            m_liftGas_ocf = LiftGasRateFromSimplexWithMultiplierRemoved
        End Sub

#End Region

#Region "Calls that pass on to Pipeline_Table"
        Friend Overrides ReadOnly Property ManifoldPressure_Exact(ByVal OilRate As Double, ByVal GasRate As Double, ByVal WaterRate As Double, ByVal THP As Double, Optional ByVal LiftGasRate As Double = 0.0) As Double
            Get
                Return Pipeline_Table.ManifoldPressure(OilRate, GasRate, WaterRate, THP, LiftGasRate)
            End Get

        End Property

        ''' <summary>
        ''' Adds the constant and the oil, gas, water and THP slopes. Lift gas then fills quanta in
        ''' order at each quantum's slope. For example, with q = 2500 and 6000 of lift gas, the sum
        ''' is 2500·s0 + 2500·s1 + 1000·s2. Lift gas beyond the last quantum adds nothing.
        ''' </summary>
        Friend Overrides ReadOnly Property ManifoldPressure_LinearApproximation(ByVal OilRate As Double, ByVal GasRate As Double, ByVal WaterRate As Double, ByVal THP As Double, Optional ByVal LiftGasRate As Double = 0.0) As Double
            Get
                Dim bhp As Double = m_BhpConstant + OilRate * m_dBhp_dOil + GasRate * m_dBhp_dGas + WaterRate * m_dBhp_dWater + THP * m_dBhp_dThp
                If LiftGasRate > 0.0 And Me.Node.ForecastProperties.NumberOfGasLiftAllocationVariables > 0 Then
                    With Me.Node.ForecastProperties
                        '  Gas lift rate limit on each node is always in Cal/day. So bound by Multiplier along with other rate calculations
                        Dim gasLiftLimit As Double = Me.Node.MaxLiftGasRateInCalculations(False) * Me.Node.FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier
                        Dim quantumOfLiftGas As Double
                        If Not Double.IsNaN(gasLiftLimit) Then
                            quantumOfLiftGas = gasLiftLimit / .NumberOfGasLiftAllocationVariables
                        Else
                            quantumOfLiftGas = 5000 / .NumberOfGasLiftAllocationVariables
                        End If
                        Dim remainingGasLift As Double = LiftGasRate
                        Dim Indx_LiftGasQuantum As Integer = 0
                        Do While remainingGasLift > 0.0 And Indx_LiftGasQuantum < Me.Node.ForecastProperties.NumberOfGasLiftAllocationVariables
                            If remainingGasLift > quantumOfLiftGas Then
                                bhp += quantumOfLiftGas * m_dBhp_dLiftGas(Indx_LiftGasQuantum)
                                remainingGasLift -= quantumOfLiftGas
                            Else
                                bhp += remainingGasLift * m_dBhp_dLiftGas(Indx_LiftGasQuantum)
                                remainingGasLift = 0.0
                            End If
                            Indx_LiftGasQuantum += 1
                        Loop
                    End With
                End If
                Return bhp
            End Get

        End Property

#End Region


        ''' <summary>
        ''' Index runs from 0 to the number of gas-lift allocation variables minus 1, as sized in
        ''' UpdateLinearConstants.
        ''' </summary>
        Default Public ReadOnly Property dBhp_dLiftGas(ByVal LiftGasStep As Integer) As Double
            Get
                Return m_dBhp_dLiftGas(LiftGasStep)
            End Get
        End Property

    End Class

End Class
