' Represents one node in a network tree, with links to a parent, an optional step parent, child
' and step-child nodes and connectors, and holds the per-fluid flags that decide whether flow can
' reach it. SetUp_IsCapableOfReceivingFlow must run before CheckProducibility, which reads the
' parent's and step parent's flags, so a parent must be checked before its children.
' CheckForAProducibleLowerDestination then reads the children's results, so it is meaningful only
' after they are checked. For multi-completion wells, reservoir inflow and the pipeline table are
' combined to solve for a bottom-hole pressure. Sales allocation settings, a lazily built per-well
' rate cache and pictogram-backed GUI coordinates complete the class.
Option Strict On
Imports FutureUtilities

Partial Public Class Node
    Inherits Activity
    Implements IEntityWithGUI
    Implements IEntityWithPrimaryDiagram


#Region "Friend variables"

    ''' <summary>
    ''' In CheckProducibility, when the forecast ignores node constraints, a zero maximum rate still
    ''' blocks a fluid only on a node with this flag set.
    ''' </summary>
    Public KeyNode As Boolean

    Private m_LockOnAllLowerNodesHashSet As New Object
    Private m_LockOnAllUpperNodesHashSet As New Object
    Private m_LockOnDirectLowerNodesHashSet As New Object
    Private m_LockOnDirectUpperNodesHashSet As New Object

    ''' <summary>
    ''' True while the node is able to pass flow in the current calculation.
    ''' </summary>
    Friend m_IsProducible As Boolean = True

    ''' <summary>
    ''' For each fluid, whether the node is able to receive flow.
    ''' </summary>
    Protected m_IsCapableOfReceivingFlow As FluidSet(Of Boolean)


    ''' <summary>
    ''' Created together with m_IsCapableOfReceivingFlow in SetUp_IsCapableOfReceivingFlow, over
    ''' that same set.
    ''' </summary>
    Private m_IsCapableOfReceivingFlow_ReadOnlyWrapper As ReadOnlyWrapperForFluidSet(Of Boolean)

    Public ManifoldPressure As Double
    Public OutletPressure As Double
    Public ReportFlowPressureRelationFlag As Boolean = True

    ''' <summary>
    ''' Nothing means the node belongs to no network; then IsHeadNode is False and the add and
    ''' remove methods do nothing.
    ''' </summary>
    Private m_ParentNetwork As Network

    Private m_PipelineTableCalculation As PipelineTable_Calculation
    Private m_CompressorTableCalculation As CompressorTable_Calculation
    Private m_PumpTableCalculation As PumpTable_Calculation
#End Region

#Region "Constants and rates"



    Friend LiftGasFromParentRateCD As Double

    ''' <summary>
    ''' Rates to the parent node by category
    ''' </summary>
    Public RatesToParentCD As New DoubleFluidSet
    Friend LastNonZeroRatesCD As New DoubleFluidSet
    Friend LastNonZeroRatesToParentCD As New DoubleFluidSet
    Friend CO2ToParentCD As Double
    Friend H2SToParentCD As Double


    Public Const CO2_PER_KSCF_C1 As Double = 0.051
    Public Const CO2_PER_KSCF As Double = 0.0587
    Public Const CO2_PER_STB As Double = 0.417

    Private m_ProdGasIsIndeterminate As Boolean

    Private m_NetworkIndexNumber As Short


    Private m_ConstraintsEffect As ConstraintsEffects = ConstraintsEffects.Unknown


    Private m_AllLowerNodes As HashSet(Of Node)

    Private m_AllUpperNodes As HashSet(Of Node)

    Private m_DirectLowerNodes As HashSet(Of Node)

    Private m_DirectUpperNodes As HashSet(Of Node)

    Protected m_ProducibleWellSegments As List(Of Well)


    Private m_OutsideTableBoundsWarningGiven As Boolean


#End Region

    Private n_ShutInAsCauseOfNoFeasibleSolution As Integer

    Private graphicsReady As Boolean = False

#Region "Coordinates, Categories for Subtotalling Flows"

    Public XCoordinate As Double = Double.NaN
    Public YCoordinate As Double = Double.NaN

#End Region


    ''' <summary>
    ''' If True, then the Node is a Sales Point.
    ''' </summary>
    Public IsSalesPoint As Boolean = False


#Region "Allocation Methods for Sales Points"
    Public SalesAllocationMethod As SalesAllocationMethods = SalesAllocationMethods.WellHeadRates
#End Region

    Private m_PathProfilesForWellsInTranche As Dictionary(Of Well, DatabaseProductionProfile)

    Private m_NameOfCategoryForSalesAllocation As String
    Private m_CategoryForSalesAllocation As Category

    Friend RateToFromParentExpressions As RateExpressionsSet
    Friend RateToFromStepParentExpressions As RateExpressionsSet

    ''' <summary>
    ''' History Match info
    ''' </summary>
    Private m_PriorEstOfPGTGR As Double
    Private m_PriorEstOfCO2TGR As Double
    Private m_PriorEstOfH2STGR As Double
    Private m_PriorEstOfOtherTGR As Double
    Private m_PriorEstOfCiTGR(7) As Double
    Private m_PriorEstOfN2TGR As Double
    Private m_PriorEstOfGasSpecificGravity As Double
    Private m_PriorEstOfTotalGasRate As Double
    Private m_PriorEstOfTotalGasToStepParentRate As Double
    Private m_FirstPriorEstimateHasBeenDone As Boolean


    Friend RateToFromParentCompositionExpressions As CompositionExpressionsSet
    Friend RateToFromStepParentCompositionExpresssions As CompositionExpressionsSet

    Friend MostRecentManifoldPressureForNonZeroRates As Double

    Private m_DateOfLastEncounterOfNegativeRatesInSingleVariableSplit As Date

    Friend SolutionValuesThatAreNotExpressionsHaveBeenReadFlag As Boolean

    Private m_ThpGVar As Variable

    Private m_ThpGwithoutTurndown As Variable

    Friend PipelineEndPressureExpression As LinearExpression

    Friend PipelineEndPressureWithoutTurndownExpression As LinearExpression

    Protected m_ManifoldPressureLinearExpression As LinearExpression


    Private m_GasLiftAllocationVariables As List(Of Variable)

    Private m_LiftGasSourceVariable As Variable

    Friend PowerGeneratorVariable As Variable
    Friend GhgMultiplierAfterPlannedChanges As Double = 1
    Friend PowerUsedMultiplierAfterPlannedChanges As Double = 1
    Friend FuelConsumptionMultiplierAfterPlannedChanges As Double = 1

    Private LiftGasSourceExpression As LinearExpression

    Friend LiftGasFromStepParentVariable As Variable

    Friend InjectionGasFromStepParentVariable As Variable
    Friend InjectionWaterFromStepParentVariable As Variable
    Friend PowerFromStepParentVariable As Variable

    Friend ReverseFlowLiftGasFromStepParentVariable As Variable
    Friend ReverseFlowInjectionGasFromStepParentVariable As Variable
    Friend ReverseFlowInjectionWaterFromStepParentVariable As Variable
    Friend ReverseFlowPowerFromStepParentVariable As Variable

    Private m_WeightedNodesForHistoricals As WeightedSet(Of Node)

    ''' <summary>
    ''' Lazily filled cache behind RatesCdByWell; SetAllRateTermsToNothing sets it back to Nothing
    ''' so the next read rebuilds it.
    ''' </summary>
    Protected m_RatesCdByWell As Dictionary(Of Well, DoubleFluidSet)


#Region "Tree #1: Parent-Child Tree Structure"

#Region "Tree #1 structure holding child objects, in order to be able to travel down the tree"

    Private m_ChildNodes As New List(Of Node)
    Private m_StepChildNodes As New List(Of Node)
    Private m_Connectors As New List(Of Connector)

    Private m_Curbs As New List(Of Curb)

    Private m_CurbsIndirectlySpecfied As New List(Of Curb)
    Private m_CurbsActiveInThisCalculation As New List(Of Curb)

    Private m_PlannedChanges As New List(Of PlannedChange)
    Private m_RecurrentPayments As New List(Of RecurrentPayment)


#End Region

#Region "References to Parents and StepParents"

    Private m_Parent As Node
    Private m_StepParent As Node
    Private m_IsSubHead As Boolean = False

#End Region

#End Region

    Private Const TRIVIAL_PRESSURE_DIFFERENCE As Double = 1

    Private WithEvents m_PictogramProps As PictogramModel

    Protected m_NodeStatusReadFromDatabase As String

    Private m_CollectiveStatus As CollectiveNodeStates = CollectiveNodeStates.NotInitialized

    Public Sub New()
    End Sub

    ''' <summary>
    ''' A node shown on a map gets its pictogram here; wells and copies made without GUIs have none.
    ''' </summary>
    Public Sub New(ByVal Parent_Model As Model, ByVal NameOfNode As String, ByVal HasPictogram As Boolean)
        ' Only nodes created with HasPictogram get a PictogramModel; without one, the GUI
        ' coordinate properties return 0 and the rotation setter is ignored.
        MyBase.New(Parent_Model, NameOfNode)
        If HasPictogram Then m_PictogramProps = New PictogramModel(Me)
    End Sub

    Protected Overrides ReadOnly Property IsAssignableToReportingGroup As Boolean
        Get
            Return True
        End Get
    End Property

    Friend Property ProdGasIsIndeterminate As Boolean
        Get
            Return m_ProdGasIsIndeterminate
        End Get
        Set(value As Boolean)
            m_ProdGasIsIndeterminate = value
        End Set
    End Property

#Region "Friend methods"

    Friend Function RateLimitingBoundOnManifoldPressure() As Double
        ' Double.NaN stands for "no bound". It is returned when pressures are not being
        ' calculated, when no limit is set, or when the limit is not flagged as rate-limiting;
        ' callers such as RateLimitingBoundOnThpIncorporatingParentManifoldBound test for NaN to
        ' fall back.
        If Not ForecastProperties.IsCalculatingPressures Then
            Return Double.NaN
        ElseIf Not Double.IsNaN(ForecastProperties.ManifoldPressureLimit) And ForecastProperties.ManifoldPressureConstraintIsRateLimiting Then
            Return ForecastProperties.ManifoldPressureLimit
        Else
            Return Double.NaN
        End If
    End Function

    ''' <summary>
    ''' Falls back in order: this node's own THP bound, then the parent's rate-limiting manifold
    ''' bound (head nodes skip this step), then a network default.
    ''' </summary>
    Friend Function RateLimitingBoundOnThpIncorporatingParentManifoldBound() As Double
        Dim bound As Double = RateLimitingBoundOnThp
        If Double.IsNaN(bound) And Not IsHeadNode Then
            bound = ParentNode.RateLimitingBoundOnManifoldPressure()
        End If
        ' With no bound found, network type 0 gets a fixed value, and other types use the boundary
        ' pressure raised to at least 500. For example, a boundary of 300 gives 500 and 800 gives
        ' 800. A NaN boundary fails the "< 500" test and is returned as NaN.
        If Double.IsNaN(bound) Then
            If ParentNetwork.NetworkType = 0 Then
                bound = 14.6959488
            Else
                bound = ParentNetwork.ForecastProperties.BoundaryPressure
                If bound < 500 Then
                    bound = 500
                End If
            End If
        End If
        Return bound
    End Function

    ''' <summary>
    ''' Sums oil, produced gas and water over the enabled children at one shared bottom-hole
    ''' pressure, casting each child to a well segment. The result is an array in the order oil,
    ''' produced gas, water, as TubingFlowBhpMinusReservoirFlowBhp expects.
    ''' </summary>
    Friend Function ReservoirRatesForMultiCompletionWell(Bhp As Double) As Double()
        Dim oilRate, producedGasRate, waterRate As Double
        For Each childNode As Node In ChildNodes
            If childNode.ForecastProperties.Status = NodeStates.Enabled Then
                Dim wellSegment As Well = childNode.AsWellSegment
                If wellSegment.MaxFluidRateIsNonZero Then
                    ' The rate at Bhp is scaled by the time-step multiplier and then capped by
                    ' MaxFluidRateCD divided by uptime. For example, a rate of 1000 with
                    ' MaxFluidRateCD 800 and uptime 1 is capped to 800; with uptime 0.8 the cap is
                    ' 1000, so the rate stays. Non-positive rates are left out of the sums.
                    Dim fluidRate As Double = wellSegment.FluidFlowRate(Bhp) * wellSegment.RateMultiplierInCurrentTimeStep
                    If Not Double.IsNaN(wellSegment.MaxFluidRateCD) Then
                        Dim maxFluidRate As Double = wellSegment.MaxFluidRateCD / wellSegment.ForecastProperties.Uptime
                        If fluidRate > maxFluidRate Then
                            fluidRate = maxFluidRate
                        End If
                    End If
                    If fluidRate > 0 Then
                        oilRate += wellSegment.OFR * fluidRate
                        producedGasRate += wellSegment.PGFR * fluidRate
                        waterRate += wellSegment.WFR * fluidRate
                    End If
                End If
            End If
        Next
        Return New Double() {oilRate, producedGasRate, waterRate}
    End Function

    ''' <summary>
    ''' Solves for the bottom-hole pressure at which the tubing curve and the combined reservoir
    ''' inflow agree, which is a root of TubingFlowBhpMinusReservoirFlowBhp. It brackets the root
    ''' and refines it by the secant method, returning NaN when no bracket is found.
    ''' </summary>
    Friend Function FindLocalSolutionForBhpInMultiCompletionWell() As Double
        Dim lowerBhp As Double
        Dim bhpWithNegativeDifference As Double
        Dim trialBhp As Double
        Dim found As Boolean
        Dim upperBhp As Double
        Dim stepSize As Double
        Dim minReservoirPressure As Double
        ' For network type 0 the search starts at the boundary pressure; otherwise it starts at
        ' the lowest reservoir pressure among the enabled children.
        If ParentNetwork.NetworkType = 0 Then
            lowerBhp = ParentNetwork.ForecastProperties.BoundaryPressure
        Else
            minReservoirPressure = Double.MaxValue
            For Each childNode As Node In ChildNodes
                If childNode.ForecastProperties.Status = NodeStates.Enabled Then
                    Dim reservoirPressure As Double = DirectCast(childNode, Well).CurrentLocalReservoirPressure
                    If minReservoirPressure > reservoirPressure Then
                        minReservoirPressure = reservoirPressure
                    End If
                End If
            Next
            lowerBhp = minReservoirPressure
        End If
        ' The difference must be non-negative at the lower end for a sign change to exist above
        ' it. A NaN result also fails this test and returns NaN.
        If Not (TubingFlowBhpMinusReservoirFlowBhp(lowerBhp) >= 0) Then
            Return Double.NaN
        End If
        found = False
        ' For type 0 the upper end is the highest reservoir pressure among the enabled children,
        ' starting from 0; for other types it is 5000 above the lower end. An empty or inverted
        ' range returns NaN.
        If ParentNetwork.NetworkType = 0 Then
            For Each childNode As Node In ChildNodes
                If childNode.ForecastProperties.Status = NodeStates.Enabled Then
                    Dim reservoirPressure As Double = DirectCast(childNode, Well).CurrentLocalReservoirPressure
                    If upperBhp < reservoirPressure Then
                        upperBhp = reservoirPressure
                    End If
                End If
            Next
        Else
            upperBhp = lowerBhp + 5000
        End If
        If upperBhp <= lowerBhp Then
            Return Double.NaN
        End If
        ' Scans upward in ten equal steps and stops at the first point where the difference turns
        ' negative. For example, lower 1000 and upper 3000 give trials at 1200, 1400 and so on up
        ' to 3000. That point and the lower end then bracket the secant search, which uses a
        ' tolerance of 0.00001.
        trialBhp = lowerBhp
        stepSize = (upperBhp - lowerBhp) / 10
        Do
            trialBhp += stepSize
            If TubingFlowBhpMinusReservoirFlowBhp(trialBhp) < 0 Then
                found = True
                bhpWithNegativeDifference = trialBhp
                Exit Do
            End If
        Loop While trialBhp < upperBhp - 0.000001
        If Not found Then
            Return Double.NaN
        Else
            Return Utilities.FindXsuchThatfxEqualsC_Secant(New Utilities.XtoYfunction(AddressOf TubingFlowBhpMinusReservoirFlowBhp), 0, lowerBhp, bhpWithNegativeDifference, 0.00001)
        End If
    End Function

    ''' <summary>
    ''' Takes the rates the reservoirs deliver at the trial pressure, asks the pipeline table what
    ''' bottom-hole pressure the tubing needs at the table's THP and ALQ, and returns that pressure
    ''' minus the trial value. A positive result means the tubing needs more than the trial
    ''' pressure.
    ''' </summary>
    Friend Function TubingFlowBhpMinusReservoirFlowBhp(ReservoirFlowBhp As Double) As Double
        Dim thp As Double = PipelineTableCalculation.THP_lm
        Dim rates() As Double = ReservoirRatesForMultiCompletionWell(ReservoirFlowBhp)
        Dim tableParams() As Double = PipelineTableCalculation.Pipeline_Table.TableParametersFromRates(rates(0), rates(1), rates(2), 0)
        ' The fourth table parameter is replaced by the table calculation's ALQ rather than the 0
        ' passed when converting rates.
        tableParams(3) = PipelineTableCalculation.ALQ_lm
        Return PipelineTableCalculation.Pipeline_Table.ManifoldPressureFromTableParams(tableParams(0), tableParams(1), tableParams(2), thp, tableParams(3)) - ReservoirFlowBhp
    End Function

    Friend ReadOnly Property HasZeroLiftGasConstraint As Boolean
        Get
            ' Reflects the lift-gas flag as last set, so it is meaningful only after
            ' CheckProducibility has run.
            Return Not IsCapableOfReceivingFlow.LiftGas
        End Get
    End Property

    ''' <summary>
    ''' Counts a power-supply connector in either direction; the IsSupplierOf properties below count
    ''' only connectors whose source is this node.
    ''' </summary>
    Public ReadOnly Property HasPowerConnector As Boolean
        Get
            For Each nodeConnector As Connector In Connectors
                If nodeConnector.ForecastProperties.IsPowerSupply Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    Public ReadOnly Property HasInjectionConnector As Boolean
        Get
            For Each nodeConnector As Connector In Connectors
                If nodeConnector.ForecastProperties.IsInjectionSupply Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    Public ReadOnly Property IsSupplierOfInjectionGas As Boolean
        Get
            For Each nodeConnector As Connector In Connectors
                ' An injection connector counts as a gas supply only when its end node's network
                ' is a gas-injection network; the water version below checks for a water-injection
                ' network instead.
                If nodeConnector.SourceNode Is Me And nodeConnector.ForecastProperties.IsInjectionSupply And nodeConnector.EndNode.ParentNetwork.NetworkType = Network.NetworkTypeList.ftGasInjection Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    Public ReadOnly Property IsSupplierOfInjectionWater As Boolean
        Get
            For Each nodeConnector As Connector In Connectors
                If nodeConnector.SourceNode Is Me And nodeConnector.ForecastProperties.IsInjectionSupply And nodeConnector.EndNode.ParentNetwork.NetworkType = Network.NetworkTypeList.ftWaterInjection Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    Public ReadOnly Property IsSupplierOfInjectionPower As Boolean
        Get
            For Each nodeConnector As Connector In Connectors
                If nodeConnector.SourceNode Is Me And nodeConnector.ForecastProperties.IsPowerSupply Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Every fluid starts as capable. CheckProducibility then clears entries and, for lift-gas
    ''' providers, re-sets the gas entries, so this must run before it for each calculation.
    ''' </summary>
    Friend Sub SetUp_IsCapableOfReceivingFlow()
        m_IsCapableOfReceivingFlow = New FluidSet(Of Boolean)(True)
        m_IsCapableOfReceivingFlow_ReadOnlyWrapper = New ReadOnlyWrapperForFluidSet(Of Boolean)(m_IsCapableOfReceivingFlow)
    End Sub

    ''' <summary>
    ''' Acts only on an enabled node with uptime above 0 that is a head node or has a producible
    ''' parent or step parent. If any of these gates fails, neither the capability flags nor
    ''' m_IsProducible are changed here.
    ''' </summary>
    Friend Overridable Sub CheckProducibility()
        Dim fluidIndex As Integer
        Dim anyCapable As Boolean
        If ForecastProperties.Status = NodeStates.Enabled Then
            If IsHeadNode OrElse (ParentNode.IsProducible Or (StepParentNode IsNot Nothing AndAlso StepParentNode.IsProducible)) Then
                If ForecastProperties.Uptime > 0 Then
                    For fluidIndex = 0 To 17
                        ' And binds tighter than Or, so a fluid is cleared when (its maximum rate
                        ' is 0 and constraints count for this node) or no guardian can receive it,
                        ' unless IsCapableOfFlowEvenWhenFlowToFromGuardiansIsZero exempts that
                        ' fluid.
                        If (MaxRateInCalculations(fluidIndex) = 0 And (Not ParentModel.MeAsForecastRun.Forecast.IgnoreNodeConstraints Or KeyNode) Or Not HasParentOrStepParentCapableOfFlow(fluidIndex)) And Not IsCapableOfFlowEvenWhenFlowToFromGuardiansIsZero(fluidIndex) Then
                            m_IsCapableOfReceivingFlow(fluidIndex) = False
                        End If
                    Next
                    If PressureTableCalculationInUse IsNot Nothing Then
                        PressureTableCalculationInUse.UpdateLinearConstants()
                    End If
                    If ForecastProperties.Status = NodeStates.Enabled Then
                        m_IsProducible = True
                        ' A lift-gas provider that can take lift gas is forced to accept total and
                        ' produced gas. Otherwise the two gas flags are kept equal by clearing
                        ' both when either is False.
                        If ForecastProperties.IsLiftGasProvider And IsCapableOfReceivingFlow.LiftGas Then
                            m_IsCapableOfReceivingFlow.TotalGas = True
                            m_IsCapableOfReceivingFlow.ProducedGas = True
                        ElseIf Not IsCapableOfReceivingFlow.TotalGas Or Not IsCapableOfReceivingFlow.ProducedGas Then
                            m_IsCapableOfReceivingFlow.ProducedGas = False
                            m_IsCapableOfReceivingFlow.TotalGas = False
                        End If
                        ' Read as "not Liquid, or neither Oil nor Water". For example, Oil False
                        ' with Water and Liquid True leaves all three unchanged, while Oil and
                        ' Water both False clears Liquid too.
                        If Not IsCapableOfReceivingFlow.Liquid Or Not IsCapableOfReceivingFlow.Oil And Not IsCapableOfReceivingFlow.Water Then
                            m_IsCapableOfReceivingFlow.Oil = False
                            m_IsCapableOfReceivingFlow.Water = False
                            m_IsCapableOfReceivingFlow.Liquid = False
                        End If
                        ' The node stays producible only if at least one of the 18 fluid flags
                        ' survived the checks above.
                        For checkIndex As Integer = 0 To 17
                            If IsCapableOfReceivingFlow(checkIndex) Then
                                anyCapable = True
                                Exit For
                            End If
                        Next
                        If Not anyCapable Then
                            m_IsProducible = False
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Can only clear m_IsProducible, never set it. It reads the children's results, so a parent
    ''' sees this node's change only if the parent is checked after it.
    ''' </summary>
    Friend Sub CheckForAProducibleLowerDestination()
        If IsProducible Then
            Dim hasProducibleDestination As Boolean = False
            For Each childNode As Node In ChildNodes
                If childNode.IsProducible Then
                    hasProducibleDestination = True
                    Exit For
                End If
            Next
            If Not hasProducibleDestination Then
                For Each stepChildNode As Node In StepChildNodes
                    If stepChildNode.IsProducible Then
                        hasProducibleDestination = True
                        Exit For
                    End If
                Next
            End If
            ' A node with no producible child or step child stays producible if it uses constant
            ' power or supplies injection gas, injection water or power.
            If Not hasProducibleDestination AndAlso (ForecastProperties.PowerUsedConstant > 0 Or IsSupplierOfInjectionGas Or IsSupplierOfInjectionWater Or IsSupplierOfInjectionPower) Then
                hasProducibleDestination = True
            End If
            If Not hasProducibleDestination Then
                m_IsProducible = False
            End If
        End If
    End Sub

    Friend Overrides ReadOnly Property EntityActedOn As EntityInModelWithForecastProfile
        Get
            Return Me
        End Get
    End Property

    Friend Overrides ReadOnly Property CollectionOfParentModel As IList
        Get
            Return ParentModel.NonBaseNodes()
        End Get
    End Property

    Public Sub AddMeToCollectionOfParentEntityWithMap()
        ' Adds or removes the node in the network's node list and raises the matching model event;
        ' a node without a network is skipped silently.
        If m_ParentNetwork IsNot Nothing Then
            m_ParentNetwork.Nodes.Add(Me)
            ParentModel.RaiseEntityAdded(New FutureEventArgs(Me))
        End If
    End Sub

    Public Sub RemoveMeFromCollectionOfParentEntityWithMap()
        If m_ParentNetwork IsNot Nothing Then
            m_ParentNetwork.Nodes.Remove(Me)
            ParentModel.RaiseEntityRemoved(New FutureEventArgs(Me))
        End If
    End Sub

    Public ReadOnly Property GasLiftAllocationVariables As List(Of Variable)
        Get
            Return m_GasLiftAllocationVariables
        End Get
    End Property

    Friend Overrides Function DatabaseFieldHoldingName() As String
        Return "Node"
    End Function

    Friend Overrides Function DatabaseTableName() As String
        Return "GUIPlatforms"
    End Function

    Friend Overrides Function AddNewScenarioEntity(ParentScenario As Scenario) As EntityInScenario
        Return New NodeProperties(ParentScenario, Me)
    End Function

    Public ReadOnly Property IsHeadNode As Boolean
        Get
            ' True only when the network's HeadNode is this very instance. Non-head nodes are
            ' assumed to have a ParentNode, which several members dereference without a check.
            If m_ParentNetwork IsNot Nothing AndAlso m_ParentNetwork.HeadNode Is Me Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Needed when this node's own flow to its parent is not reversible but some child may reverse
    ''' flow to its parent or some step child to its step parent. When this node's flow is
    ''' reversible the answer is False whatever the children do.
    ''' </summary>
    Friend ReadOnly Property IsNeedingPreventionOfReversedFlowToParentFromReversedChild As Boolean
        Get
            Dim isNeeding As Boolean = False
            If Not ForecastProperties.ReversibleParentFlow Then
                For Each childNode As Node In ChildNodes
                    If childNode.ForecastProperties.ReversibleParentFlow Then
                        isNeeding = True
                        Exit For
                    End If
                Next
                If Not isNeeding Then
                    For Each stepChildNode As Node In StepChildNodes
                        If stepChildNode.ForecastProperties.ReversibleStepParentFlow Then
                            isNeeding = True
                            Exit For
                        End If
                    Next
                End If
            End If
            Return isNeeding
        End Get
    End Property

    Public Property IsSubHead As Boolean
        Get
            Return m_IsSubHead
        End Get
        Set(value As Boolean)
            ' The setter always throws, so m_IsSubHead keeps its initial False unless it is set
            ' directly.
            Throw New NotImplementedException("Creation of submaps currently disabled")
        End Set
    End Property

    Friend ReadOnly Property ToolTipForLineToParent As String
        Get
            If IsHeadNode Then
                Return "Head of network"
            Else
                ' Non-head nodes need a ParentNode here; the step-parent tooltip below returns an
                ' empty string when there is no step parent.
                Return Name & " to " & ParentNode.Name
            End If
        End Get
    End Property

    Friend ReadOnly Property ToolTipForLineToStepParent As String
        Get
            If StepParentNode IsNot Nothing Then
                Return Name & " to " & StepParentNode.Name
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Friend ReadOnly Property HasModifications As Boolean
        Get
            ' Only planned changes and directly listed curbs count; indirectly specified curbs and
            ' recurrent payments do not.
            If PlannedChanges.Count > 0 OrElse Curbs.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Friend ReadOnly Property LineToStepParentIsActive As Boolean
        Get
            If StepParentNode IsNot Nothing Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Drops this node's solver expressions and the per-well rate cache so the next calculation
    ''' rebuilds them. Fields not listed here, such as PipelineEndPressureWithoutTurndownExpression
    ''' and m_ThpGwithoutTurndown, keep their values.
    ''' </summary>
    Friend Overrides Sub SetAllRateTermsToNothing()
        MyBase.SetAllRateTermsToNothing()
        RateToFromParentExpressions = Nothing
        RateToFromStepParentExpressions = Nothing
        m_ThpGVar = Nothing
        m_ManifoldPressureLinearExpression = Nothing
        PipelineEndPressureExpression = Nothing
        If m_RatesCdByWell IsNot Nothing Then
            m_RatesCdByWell.Clear()
            m_RatesCdByWell = Nothing
        End If
    End Sub

    Friend Property NameOfCategoryForSalesAllocation As String
        Get
            ' A resolved category's name takes precedence over the stored name.
            If m_CategoryForSalesAllocation IsNot Nothing Then
                Return m_CategoryForSalesAllocation.Name
            Else
                Return m_NameOfCategoryForSalesAllocation
            End If
        End Get
        Set(value As String)
            m_NameOfCategoryForSalesAllocation = value
            ' Re-resolution happens only when a category was already resolved under another name.
            ' Otherwise the new name is just stored and resolved lazily by
            ' CategoryForSalesAllocation; re-resolving can throw.
            If m_CategoryForSalesAllocation IsNot Nothing AndAlso m_CategoryForSalesAllocation.Name <> value Then
                SetUpCategoryForSalesAllocationFromNameIfNecessary()
            End If
        End Set
    End Property

    Friend Sub SetUpCategoryForSalesAllocationFromNameIfNecessary()
        ' Resolves only for sales points with a non-blank name, looking the name up in the model.
        If IsSalesPoint And Not String.IsNullOrWhiteSpace(m_NameOfCategoryForSalesAllocation) Then
            m_CategoryForSalesAllocation = ParentModel.CategoryFoundFromName(m_NameOfCategoryForSalesAllocation, False)
            ' The stored name is blanked before throwing, so the next read of
            ' CategoryForSalesAllocation finds a blank name and does not repeat the failed lookup
            ' and throw again.
            If m_CategoryForSalesAllocation Is Nothing Then
                Dim categoryName As String = m_NameOfCategoryForSalesAllocation
                m_NameOfCategoryForSalesAllocation = ""
                Throw New ApplicationException("Node '" & Name & "' - cannot find the Category for its sales allocation. Check the name of the Category (currently '" & categoryName & "').")
            End If
        End If
    End Sub

    Public Property CategoryForSalesAllocation As Category
        Get
            ' Non-sales points always get Nothing, even if a category was assigned. For sales
            ' points, the first read resolves the category from the stored name.
            If IsSalesPoint Then
                If m_CategoryForSalesAllocation Is Nothing And Not String.IsNullOrWhiteSpace(NameOfCategoryForSalesAllocation) Then
                    SetUpCategoryForSalesAllocationFromNameIfNecessary()
                End If
                Return m_CategoryForSalesAllocation
            Else
                Return Nothing
            End If
        End Get
        Set(value As Category)
            ' Keeps the stored name in step with the assigned category; assigning Nothing stores
            ' an empty name.
            m_CategoryForSalesAllocation = value
            If m_CategoryForSalesAllocation IsNot Nothing Then
                m_NameOfCategoryForSalesAllocation = m_CategoryForSalesAllocation.Name
            Else
                m_NameOfCategoryForSalesAllocation = ""
            End If
        End Set
    End Property

    Friend ReadOnly Property IsUsingWellPathRatesForSalesAllocation As Boolean
        Get
            ' And and AndAlso share precedence and evaluate left to right, so the roll-up flag is
            ' read only after the forecast run is known to exist.
            If IsSalesPoint And SalesAllocationMethod = SalesAllocationMethods.FlowFromWellToNode And ParentModel.MeAsForecastRun IsNot Nothing AndAlso ParentModel.MeAsForecastRun.IsInRollUp Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Friend ReadOnly Property ReferenceFluidPD As Double
        Get
            Dim uptime As Double = ForecastProperties.Uptime
            Dim referenceRate As Double
            ' Divides the reference fluid weight of RatesCD by uptime; zero or negative uptime
            ' gives 0. For example, a weight of 500 with uptime 0.5 gives 1000.
            If uptime > 0 Then
                referenceRate = RatesCD.ReferenceFluidWeight(ParentModel.BoePerKscfProdGas) / uptime
            End If
            Return referenceRate
        End Get
    End Property

    Friend ReadOnly Property RatesCdByWell As Dictionary(Of Well, DoubleFluidSet)
        Get
            ' The cache is built on first read and reused until SetAllRateTermsToNothing discards
            ' it.
            If m_RatesCdByWell Is Nothing Then
                GetRatesCdByWell()
            End If
            Return m_RatesCdByWell
        End Get
    End Property

    Protected Overridable Sub GetRatesCdByWell()
        ' A fresh dictionary is created before either builder runs. The transformation-factor
        ' builder replaces the simple one instead of adding to it.
        m_RatesCdByWell = New Dictionary(Of Well, DoubleFluidSet)
        If ForecastProperties.UseTransformationFactors Then
            GetRatesCdByWell_WithTransformationFactors()
            Return
        End If
        GetRatesCdByWell_Simple()
    End Sub

#End Region

#Region "  Private methods"

    ''' <summary>
    ''' Lists the fluids a node may still carry when neither guardian can receive them, mostly
    ''' because the node itself produces or consumes that fluid. Indices 12 and 15 are always
    ''' exempt, and indices not listed are never exempt.
    ''' </summary>
    Private Function IsCapableOfFlowEvenWhenFlowToFromGuardiansIsZero(ForFluidIndex As Integer) As Boolean
        Dim isCapable As Boolean = False
        Select Case ForFluidIndex
            Case 0
                ' And binds tighter than Or: exempt when transformation factors are used with a
                ' zero oil-to-oil factor, or when a power generator burns fuel oil.
                If ForecastProperties.UseTransformationFactors And ForecastProperties.OilToOilTransFactor = 0 Or ForecastProperties.IsPowerGenerator And ForecastProperties.FuelOil_Per_kW > 0 Then
                    isCapable = True
                End If
            Case 1, 3
                ' Exempt for a lift-gas provider, for transformation factors with a zero
                ' gas-to-gas factor, for an injection-gas supplier, or for a generator burning
                ' fuel gas.
                If ForecastProperties.IsLiftGasProvider Or ForecastProperties.UseTransformationFactors And ForecastProperties.GasToGasTransFactor = 0 Or IsSupplierOfInjectionGas Or ForecastProperties.IsPowerGenerator And ForecastProperties.FuelGas_Per_kW > 0 Then
                    isCapable = True
                End If
            Case 2
                If ForecastProperties.IsLiftGasProvider Then
                    isCapable = True
                End If
            Case 4
                If ForecastProperties.UseTransformationFactors And ForecastProperties.WaterToWaterTransFactor = 0 Or IsSupplierOfInjectionWater Then
                    isCapable = True
                End If
            Case 9
                If ForecastProperties.UseTransformationFactors Then
                    isCapable = True
                End If
            Case 11
                If ForecastProperties.IsPowerGenerator Then
                    isCapable = True
                End If
            Case 5, 6
                If HasInjectionConnector Then
                    isCapable = True
                End If
            Case 12, 15
                isCapable = True
        End Select
        Return isCapable
    End Function

    Private Function HasParentOrStepParentCapableOfFlow(ForFluidIndex As Integer) As Boolean
        Dim isCapable As Boolean
        ' A head node counts as having a capable guardian, except for lift gas, which it has
        ' only as a lift-gas provider.
        If IsHeadNode Then
            If ForFluidIndex = 2 Then
                isCapable = ForecastProperties.IsLiftGasProvider
            Else
                isCapable = True
            End If
        ElseIf ParentNode.IsCapableOfReceivingFlow(ForFluidIndex) Then
            isCapable = True
        ElseIf StepParentNode IsNot Nothing AndAlso StepParentNode.IsCapableOfReceivingFlow(ForFluidIndex) Then
            isCapable = True
        Else
            isCapable = False
        End If
        Return isCapable
    End Function

    Private Sub UpdatePage_GUINodeAndAllSubNodes()
    End Sub

#End Region


#Region "Implementations of IEntityWithGUI interface"

    ''' <summary>
    ''' These GUI coordinates come from the pictogram and are 0 for nodes created without one.
    ''' </summary>
    Private ReadOnly Property LeftCoordinate As Single Implements IEntityWithGUI.LeftCoordinate
        Get
            If PictogramProps IsNot Nothing Then
                Return PictogramProps.PictureBoxLeft
            Else
                Return 0
            End If
        End Get
    End Property

    Private ReadOnly Property TopCoordinate As Single Implements IEntityWithGUI.TopCoordinate
        Get
            If PictogramProps IsNot Nothing Then
                Return PictogramProps.PictureBoxTop
            Else
                Return 0
            End If
        End Get
    End Property

    Public Property RotationAngle As Single Implements IEntityWithGUI.RotationAngle
        Get
            If PictogramProps IsNot Nothing Then
                Return PictogramProps.RotationAngle
            Else
                Return 0
            End If
        End Get
        Set(value As Single)
            ' Without a pictogram the angle is not stored anywhere, so the getter keeps returning
            ' 0.
            If PictogramProps IsNot Nothing Then
                PictogramProps.RotationAngle = value
            End If
        End Set
    End Property

#End Region

End Class
