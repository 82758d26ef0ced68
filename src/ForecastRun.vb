Imports System.Collections.ObjectModel


Public Class ForecastRun
    Inherits Model
    Implements IForecastCalculation

#Region "074_Model_Class/I_Runs/Run_Class.vb"

    Private m_ParentScenario As Scenario
    Private m_OtherScenarioForBracketInReservesProbability As Scenario
    Private m_ForecastDefinition As ForecastDefinition
    Private m_CurbsActiveInCurrentForecastSolution As List(Of Curb) = New List(Of Curb)
    Private m_NonNodesWithConstraintsInCurrentForecastSolution As HashSet(Of EntityInModelWithForecastProfile) = New HashSet(Of EntityInModelWithForecastProfile)
    Private m_AllEntityInModelWithForecastProfiles As List(Of EntityInModelWithForecastProfile)
    Private m_TimeStepArray As DateTime()
    Private m_TotalDaysInCurrentTimeStep As Double
    Private m_ReportStepArray As DateTime()
    Private m_ReportStepFlags As Boolean()
    Private m_IsInRollUp As Boolean = False
    Private m_IsCalculatingImpacts As Boolean = False
    Friend HasNodesAbandonedInImpactCalculation As Boolean = False
    Private OriginalReportStepFlags As Boolean()
    Private m_CurrentTimeStepIndex As Integer
    Private m_LastCompletedTimeStepIndex As Integer

#End Region

    Private m_HasBeenSolved As Boolean = False
    Friend ReadOnly Property HasBeenSolved As Boolean
        Get
            Return m_HasBeenSolved
        End Get
    End Property
    Private m_NumberOfCalculationSteps As Integer = -1
    Private m_PreviousReportStepIndex As Integer
    Private m_SqlInsertStringForProdProfile As SqlInsertStringForProductionProfile
    Private m_SqlInsertStringForProfileArrays As SqlInsertStringForProfileArray
    Private m_SqlInsertionForFPR As SqlInsertionForFlowPressureRelation
    Private m_SqlInsertionForPayments As SqlInsertionForPayments
    Private m_SqlInsertionForLogEntries As SqlInsertion
    Private m_SimplexEPS As Double = 0.0000000001 'used for tolerance for simplex calculations
    Private m_SimplexIteration As Integer 'number of SIMPLEX iterations run in current time step
    Private m_EncounteredCalculationExceptionInThisTimeStep As Boolean 'flags when exception encountered in this time step only
    Private m_RequiresIdentificationOfCauseOfCalculationException As Boolean 'flags that program should set up IDENTIFY cause of failure calculation
    Private m_IdentifyingCauseOfCalculationException As Boolean '<--success of SIMPLEX calculation following occurs when IDENTIFY process begins is notification of FOUND problem well
    Private m_WellNodesInOrWithImpossibleConstraints As HashSet(Of Node) = New HashSet(Of Node) 'list of well nodes with constraints found to be impossible
    Private m_NodesInOrWithImpossibleConstraints As HashSet(Of Node) = New HashSet(Of Node) 'list of nonwell nodes with constraints found to be impossible
    Private m_NonNodesWithImpossibleConstraints As List(Of EntityInModelWithForecastProfile) = New List(Of EntityInModelWithForecastProfile) 'list of nonnodes with constraints found to be impossible
    Private m_FlowAndPressureCalculation As SimplexMethodLinearOptimizationProblem 'defines linear optimisation problem for Flow and Pressure calculations
    Private PartitionOfConnectedReservoirsWithMaterialBalance As List(Of Reservoir.SetOfConnectedReservoirs) 'list of sets of connected reservoirs with material balance curves
    Public Const MaxAveragePressureResidualFraction As Double = 0.2 'ensures program does not converge unless final average pressure residual is within a given fraction of the average well pressure residual
    Public Const MaxSplitFractionResidual As Double = 0.2 'ensures program does not converge unless final split fraction residuals are within 20%
    Friend MaxNumberOfSimplexIterations As Integer = 3 'gives maximum number of simplex iterations

    Private m_SalesIncrementForecasts As List(Of ForecastOfIncrementalSales)
    Private m_DateOfEndOfDuplicationOfBaseForecast As Date = Date.MinValue
    Private m_nLinearSolutionsRun As Integer
    Private m_SumOfLinearSolverTime As TimeSpan
    Private m_SumOfVariableCounts As Integer
    Private m_SumOfConstraintCounts As Integer
    Private m_MinimumTimeStep As TimeSpan = TimeSpan.FromMinutes(1)
    Private ActiveProjects As List(Of Project)
    Private ActiveProjectGroups As List(Of ProjectGroup)
    Private m_SalesPointNodes As List(Of Node)
    Friend IsFinishedTimeStepping As Boolean = False
    Friend IsAwaitingCompletionOfRollupOfThisTranche As Boolean = False

    Private ReadOnly Property DateOfEndOfDuplicationOfBaseForecast As Date
        Get
            Return m_DateOfEndOfDuplicationOfBaseForecast
        End Get
    End Property
    Public ReadOnly Property MinimumTimeStep As TimeSpan
        Get
            Return m_MinimumTimeStep
        End Get
    End Property
    ''' <summary>
    ''' Variant forecasts take rates from volumetrics; all others take them from cumulative
    ''' differences.
    ''' </summary>
    Friend ReadOnly Property IsRatesCalculatedFromCumulatives As Boolean 'indicates if rates are calculated from cumulative differences or volumetrics
        Get
            Return Not Forecast.IsVariantForecast
        End Get
    End Property

    Friend ReadOnly Property IsUsingResultsFromBaseForecastInCurrentTimeStep As Boolean
        Get
            ' The comparison is strict: the step that starts on the duplication end date is
            ' calculated, not copied.
            Return Date_StartOfCurrentTimeStep < DateOfEndOfDuplicationOfBaseForecast
        End Get
    End Property

    ''' <summary>
    ''' Date.MinValue means no step reuses base results, and Date.MaxValue means every step does.
    ''' </summary>
    Private Sub SetDateOfEndOfDuplicationOfBaseForecast()
        'This sub is called at beginning of calculation of forecast. 
        'It determines date up to which differences in computed results between variant definitions and the base are zero. 
        'This is the date on which the earliest change part of the variant definition takes effect, or is the end of the forecast if no changes are made.
        m_DateOfEndOfDuplicationOfBaseForecast = Date.MinValue
        ' Reuse needs a base tranche on the same scenario, with individual scenarios off in both
        ' and the same stochastic setting. Otherwise the date stays MinValue.
        If Not IsInRollUp Then Exit Sub
        Dim BaseRun As ForecastRun = BaseForecastRunInRollup
        If BaseRun Is Nothing Then Exit Sub
        If Not BaseRun.Forecast.ScenarioRun Is Forecast.ScenarioRun Then Exit Sub
        If BaseRun.Forecast.AllowIndividualScenarios Or Forecast.AllowIndividualScenarios Then Exit Sub
        If Not BaseRun.Forecast.IsUsingStochasticCalculations = Forecast.IsUsingStochasticCalculations Then Exit Sub

        Dim DateAtEndOfCalculationToMatchBase As Date

        If Forecast.IsUsingStochasticCalculations Then
            With BaseRun.Forecast
                ' The three sum probabilities must match within 1e-12, with NaN matching NaN.
                If Not (IsWithinToleranceOrBothNaN(.DurationsSumProbability, Forecast.DurationsSumProbability, 1.0E-12) And
                        IsWithinToleranceOrBothNaN(.RatesSumProbability, Forecast.RatesSumProbability, 1.0E-12) And
                        IsWithinToleranceOrBothNaN(.ReservesSumProbability, Forecast.ReservesSumProbability, 1.0E-12)) Then
                    Exit Sub
                End If
            End With
        End If

        m_DateOfEndOfDuplicationOfBaseForecast = Date.MaxValue 'Default value
        ' Only activities included here but missing or excluded in the base bring the date
        ' forward. The earliest such impact start wins.
        For Each activity As Activity In GetActivities()
            If activity.IsIncludedInForecast Then
                If activity.ForecastProperties.ImpactStartDate < m_DateOfEndOfDuplicationOfBaseForecast Then
                    Dim BaseActivity As Activity = BaseRun.ActivityFoundFromName(activity.Name, False)
                    If BaseActivity Is Nothing OrElse Not BaseActivity.IsIncludedInForecast Then
                        m_DateOfEndOfDuplicationOfBaseForecast = activity.ForecastProperties.ImpactStartDate
                    End If
                End If
            End If
        Next
        ' The wait target is capped at EndDate, so a MaxValue date still lets the wait end once
        ' the base reaches the end.
        If m_DateOfEndOfDuplicationOfBaseForecast > EndDate Then DateAtEndOfCalculationToMatchBase = EndDate Else DateAtEndOfCalculationToMatchBase = m_DateOfEndOfDuplicationOfBaseForecast

        ' Polls every 100 ms until the base has started a step at or after the target, or has
        ' stopped calculating. This thread is blocked meanwhile.
        While BaseRun.Forecast.AwaitingCompletionOfCalculations AndAlso BaseRun.Date_StartOfCurrentTimeStep < DateAtEndOfCalculationToMatchBase
            System.Threading.Thread.Sleep(100)
        End While
        ' A failed base leaves nothing to copy, so every step is calculated.
        If BaseRun.ErrorEncounteredDuringCalculation Then m_DateOfEndOfDuplicationOfBaseForecast = Date.MinValue 'ensures run does not attempt to get results from run which failed.
    End Sub

    ''' <summary>
    ''' Pairs a wellhead well with the well that holds its sales increment profile.
    ''' </summary>
    Private Class WellRollUp
        Friend WellHeadWell As Well
        Friend SalesIncrementWell As Well
        Friend WellHeadQuantity As Double 'in rate units per day
        Friend SecondaryWellHeadQuantity As Double
        Friend WellHeadCumulativeAtFirstNonZeroDate As Double 'cumulative differences between secondaries and wellhead prior to its start date
        Friend SecondaryWellHeadCumulativeAtFirstNonZeroDate As Double 'cumulative differences between secondaries and wellhead prior to its start date
        ''' <summary>
        ''' Rate arrays hold one entry per period and cumulative arrays one per step date, so period
        ''' TimeIndex uses Array(TimeIndex-1) and Cumulative(TimeIndex). Requires TimeIndex &gt;= 1.
        ''' Example: a previous cumulative of 1000 plus 50 per day over 30 days gives 2500.
        ''' </summary>
        Friend Sub WriteScaledRate(ScaledRate As Double, TimeIndex As Integer, FluidIndex As Integer, CalDaysInPeriod As Double)
            'writes scaled rate to sales increment profile
            With SalesIncrementWell.ResultsProfileForReporting.RateAndCumulativeArrays(FluidIndex)
                .Array(TimeIndex - 1) = ScaledRate
                'corresponding cumulative value is recalculated as well
                .Cumulative(TimeIndex) = .Cumulative(TimeIndex - 1) + ScaledRate * CalDaysInPeriod
            End With
        End Sub
    End Class

    Private Class FluidRollUpSpec
        Friend SalesFluidIndex As Integer
        Friend WellFluidIndex As Integer
        Friend SecondaryWellFluidIndex As Integer
        Friend RemovedFluidIndex As Integer
        Public Sub New(SalesFluid As Integer, WellFluid As Integer, SecondaryWellFluid As Integer, RemovedFluid As Integer)
            SalesFluidIndex = SalesFluid
            ' A negative well fluid index means the well uses the sales fluid index.
            If WellFluid >= 0 Then
                WellFluidIndex = WellFluid
            Else
                WellFluidIndex = SalesFluid
            End If
            SecondaryWellFluidIndex = SecondaryWellFluid
            RemovedFluidIndex = RemovedFluid
        End Sub
    End Class

    Friend ReadOnly Property BaseForecastRunInRollup As ForecastRun
        Get
            If Forecast.m_BaseForecastDefinitionInRollUp_USE_ONLY_IN_FORECASTING IsNot Nothing Then Return Forecast.m_BaseForecastDefinitionInRollUp_USE_ONLY_IN_FORECASTING.ForecastRun
        End Get
    End Property

    Friend ReadOnly Property ForecastRunWithMeAsBaseInRollup As ForecastRun
        Get
            If Forecast.m_ForecastDefinitionWithMeAsBaseInRollUp_USE_ONLY_IN_FORECASTING IsNot Nothing Then Return Forecast.m_ForecastDefinitionWithMeAsBaseInRollUp_USE_ONLY_IN_FORECASTING.ForecastRun
        End Get
    End Property

    Friend ReadOnly Property IsInRollUp As Boolean
        Get
            Return m_IsInRollUp
        End Get
    End Property

    Friend ReadOnly Property IsCalculatingImpacts As Boolean
        Get
            Return m_IsCalculatingImpacts
        End Get
    End Property

    Friend Overridable ReadOnly Property ReportStepArray As Date()
        Get
            Return m_ReportStepArray
        End Get
    End Property

    Friend Overridable ReadOnly Property TimeStepArray() As Date()
        Get
            Return m_TimeStepArray
        End Get
    End Property

    'NETWORK CONCENTRATION
    Public ReadOnly Property SalesPointNodes As List(Of Node)
        Get
            ' Built once and cached, so later changes to sales-point flags are not picked up. With
            ' no sales point, every network's head node is used.
            If m_SalesPointNodes Is Nothing Then
                m_SalesPointNodes = New List(Of Node)
                For Each network As Network In Networks
                    For Each node As Node In network.Nodes
                        If node.IsSalesPoint Then m_SalesPointNodes.Add(node)
                    Next
                Next
                If m_SalesPointNodes.Count = 0 Then
                    For Each network As Network In Networks
                        m_SalesPointNodes.Add(network.HeadNode)
                    Next
                End If
            End If
            Return m_SalesPointNodes
        End Get
    End Property

    Public ReadOnly Property FlowAndPressureCalculation() As LinearOptimizationProblem
        Get
            Return m_FlowAndPressureCalculation
        End Get
    End Property

    Friend ReadOnly Property FlowAndPressureCalculationAsSimplexMethod() As SimplexMethodLinearOptimizationProblem
        Get
            Return CType(m_FlowAndPressureCalculation, SimplexMethodLinearOptimizationProblem)
        End Get
    End Property

    Friend ReadOnly Property SqlInsertion_For_Payments() As SqlInsertionForPayments
        Get
            If m_SqlInsertionForPayments Is Nothing Then m_SqlInsertionForPayments = New SqlInsertionForPayments(Database)
            Return m_SqlInsertionForPayments
        End Get
    End Property

    Friend ReadOnly Property SqlInsertionForFPR() As SqlInsertionForFlowPressureRelation
        Get
            If m_SqlInsertionForFPR Is Nothing Then m_SqlInsertionForFPR = New SqlInsertionForFlowPressureRelation(Database)
            Return m_SqlInsertionForFPR
        End Get
    End Property

    Friend ReadOnly Property SqlInsertStringForProfileArrays As SqlInsertStringForProfileArray
        Get
            ' The writer type is fixed on first access, so TrackOilAndGasComposition must already
            ' be set, as ReadPropertiesFromParentModel does.
            If m_SqlInsertStringForProfileArrays Is Nothing Then
                If TrackOilAndGasComposition Then
                    m_SqlInsertStringForProfileArrays = New SqlInsertStringForProfileAndCompositionArray(Database)
                Else
                    m_SqlInsertStringForProfileArrays = New SqlInsertStringForProfileArray(Database)
                End If
            End If
            Return m_SqlInsertStringForProfileArrays
        End Get
    End Property

    Friend ReadOnly Property SqlInsertStringForProdProfile As SqlInsertStringForProductionProfile
        Get
            If m_SqlInsertStringForProdProfile Is Nothing Then
                If TrackOilAndGasComposition Then
                    m_SqlInsertStringForProdProfile = New SqlInsertStringForProductionAndCompositionProfile(Database)
                Else
                    m_SqlInsertStringForProdProfile = New SqlInsertStringForProductionProfile(Database)
                End If
            End If
            Return m_SqlInsertStringForProdProfile
        End Get
    End Property

    Friend ReadOnly Property SqlInsertionForLogEntries As SqlInsertion
        Get
            If m_SqlInsertionForLogEntries Is Nothing Then m_SqlInsertionForLogEntries = Database.GetSqlInsertionForLogEntries
            Return m_SqlInsertionForLogEntries
        End Get
    End Property

    Friend Sub New(Forecast_Definition As ForecastDefinition)
        MyBase.New(False)
        m_ForecastDefinition = Forecast_Definition
    End Sub

    ''' <summary>
    ''' Copies the parent model into this run. Properties come first, then entities others refer to
    ''' by name, then cross-links, then the stochastic, repeat and time-step steps, whose order
    ''' matters.
    ''' </summary>
    Friend Sub SetupFromParentModel()
        ' Sets units, composition and exact-date flags that later steps and the lazily built
        ' writers read.
        ReadPropertiesFromParentModel()
        m_ParentScenario = Forecast.ScenarioRun
        'EXTRACT BASE INFO FROM MODEL AND CREATE EACH ENTITY
        'scenarios
        Dim NewScenario As New Scenario(Me)
        'scenarios
        With Forecast.ScenarioRun
            NewScenario.ScenarioName = Forecast.ScenarioRun.ScenarioName
            NewScenario.DurationsProbability = .DurationsProbability
            NewScenario.RatesProbability = .RatesProbability
            NewScenario.ReservesProbability = .ReservesProbability
        End With

        'Project Groups
        Dim ProjectGroup As ProjectGroup
        For Each ProjectGroupOld As ProjectGroup In ParentModel.ProjectGroups
            ProjectGroup = New ProjectGroup(Me, ProjectGroupOld.Name)
            ProjectGroupOld.CopySettingsTo(ProjectGroup)
        Next

        'Projects
        Dim project As Project
        For Each projectOld As Project In ParentModel.Projects
            project = New Project(Me, projectOld.Name)
            projectOld.CopySettingsTo(project)
        Next

        'activitygroups
        Dim ActivityGroup As ActivityGroup
        For Each ActivityGroupOld As ActivityGroup In ParentModel.ActivityGroups
            ActivityGroup = New ActivityGroup(Me, ActivityGroupOld.Name)
            ActivityGroupOld.CopySettingsTo(ActivityGroup)
        Next

        'categorisations
        Dim Categorisation As Categorisation
        Dim Category As Category
        For Each CategorisationOld As Categorisation In ParentModel.Categorisations
            Categorisation = New Categorisation(Me, CategorisationOld.Name)
            CategorisationOld.CopySettingsTo(Categorisation)
            For Each CategoryOld As Category In CategorisationOld.Categories
                Category = New Category(Categorisation, CategoryOld.Name)
            Next
        Next

        'fields
        Dim HCField As HCField
        For Each HCFieldOld As HCField In ParentModel.HCFields
            HCField = New HCField(Me, HCFieldOld.Name)
            HCFieldOld.CopySettingsTo(HCField)
        Next

        'reservoirs
        Dim Reservoir As Reservoir
        For Each ReservoirOld As Reservoir In ParentModel.Reservoirs
            Reservoir = New Reservoir(Me, ReservoirOld.Name)
            ReservoirOld.CopySettingsTo(Reservoir)
        Next

        'networks
        Dim Network As Network
        ' Production networks are copied first. Each head node exists before related entities are
        ' copied onto it.
        For Each NetworkOld As Network In ParentModel.GetNetworksWithProductionFirst
            Network = New Network(Me, NetworkOld.Name, NetworkOld.NetworkType)
            Network.CreateHeadNode()
            NetworkOld.CopySettingsAndRelatedEntitiesTo(Network)
        Next

        'connectors
        Dim Connector As Connector
        For Each ConnectorOld As Connector In ParentModel.Connectors
            Connector = New Connector(Me, ConnectorOld.Name)
            ConnectorOld.CopySettingsTo(Connector)
        Next

        'tie plannedchanges
        Dim PlannedChangeProperties As PlannedChangeProperties
        ' New parent nodes for planned changes are tied by name only after all networks exist. A
        ' parent already set in the copy is kept.
        For Each PlannedChangeOld As PlannedChange In ParentModel.PlannedChanges
            PlannedChangeProperties = PlannedChangeOld.EntityInSpecifiedScenario(m_ParentScenario)
            If Not PlannedChangeProperties.NewParentNode Is Nothing Then
                Dim PlannedChangeProperties2 As PlannedChangeProperties = PlannedChangeFoundFromName(PlannedChangeOld.Name, True).EntityInActiveScenario
                If PlannedChangeProperties2.NewParentNode Is Nothing Then PlannedChangeProperties2.NewParentNode = NodeFoundFromName(PlannedChangeProperties.NewParentNode.Name, True, True)
            End If
        Next

        'workSequences
        Dim workSequence As WorkSequence
        For Each workSequenceOld As WorkSequence In ParentModel.WorkSequences
            workSequence = New WorkSequence(Me, workSequenceOld.Name, False)
            workSequenceOld.CopySettingsTo(workSequence)
        Next

        'ReportingGroups
        Dim ReportingGroup As ReportingGroup
        For Each ReportingGroupOld As ReportingGroup In ParentModel.ReportingGroups
            ReportingGroup = New ReportingGroup(Me, ReportingGroupOld.Name)
            ReportingGroupOld.CopySettingsTo(ReportingGroup)
        Next

        'category memberships, once every member is copied
        For Each CategoryOld As Category In ParentModel.Categories
            For Each MemberOld As EntityInModelWithForecastProfile In CategoryOld.EntitiesWithMyValue
                Dim Member As EntityInModelWithForecastProfile = EntityWithProfileFoundFromName(MemberOld.Name)
                If Member IsNot Nothing Then Member.SetCategory(CategoryFoundFromName(CategoryOld.Name))
            Next
        Next

        'curbs that are not proforma curbs
        For Each CurbOld As Curb In ParentModel.Curbs
            ' Only curbs on aggregate entities are copied here. Their target is found by name in
            ' this run, so those entities must already exist.
            If CurbOld.NodeForModification Is Nothing Then
                Dim Curb As New Curb(Me, CurbOld.Name)
                CurbOld.CopySettingsTo(Curb)
                Curb.EntityForModification = EntityWithProfileFoundFromName(CurbOld.EntityForModification.Name)
            End If
        Next

        'InterTankFlows
        Dim InterTankFlow As InterTankFlow
        For Each InterTankFlowOld As InterTankFlow In ParentModel.InterTankFlows
            InterTankFlow = New InterTankFlow(Me, InterTankFlowOld.Name)
            InterTankFlowOld.CopySettingsTo(InterTankFlow)
        Next

        'spreadsheet calcs
        Dim SpreadsheetCalculation As SpreadsheetCalculation
        Dim SpreadsheetInput As SpreadsheetInput
        Dim SpreadsheetOutput As SpreadsheetOutput
        For Each SpreadsheetCalculationOld As SpreadsheetCalculation In ParentModel.SpreadsheetCalculations
            SpreadsheetCalculation = New SpreadsheetCalculation(Me, SpreadsheetCalculationOld.Name)
            SpreadsheetCalculationOld.CopySettingsTo(SpreadsheetCalculation)
            For Each SpreadsheetInputOld As SpreadsheetInput In SpreadsheetCalculationOld.SpreadsheetInputOrExports
                SpreadsheetInput = New SpreadsheetInput(SpreadsheetCalculation, SpreadsheetInputOld.Name)
                SpreadsheetInputOld.CopySettingsTo(SpreadsheetInput)
            Next
            For Each SpreadsheetOutputOld As SpreadsheetOutput In SpreadsheetCalculationOld.SpreadsheetOutputs
                SpreadsheetOutput = New SpreadsheetOutput(SpreadsheetCalculation, SpreadsheetOutputOld.Name)
                SpreadsheetOutputOld.CopySettingsTo(SpreadsheetOutput)
            Next
        Next

        'other spreadsheet exports
        Dim SpreadsheetExport0 As SpreadsheetExport
        For Each SpreadsheetExportOld In Forecast.SpreadsheetExports
            SpreadsheetExport0 = New SpreadsheetExport(Me, SpreadsheetExportOld.Name)
            SpreadsheetExportOld.CopySettingsTo(SpreadsheetExport0)
        Next

        'set up pressure table calculation objects if necessary
        For Each network In Networks
            For Each Node As Node In network.Nodes
                Node.SetUpPressureTableCalculationObjectIfToBeUsed()
            Next
        Next

        For Each reservoir In Reservoirs
            For Each well As Well In reservoir.WellSegments
                ' Excluded wells are disabled, and their work gets zero duration unless the
                ' sequence keeps its schedule, so they take no time in that sequence.
                If Not well.IsIncludedInForecast Then
                    well.ForecastProperties.Status = NodeStates.Disabled
                    If Not well.ForecastProperties.ImplementationWork Is Nothing Then
                        If Not well.ForecastProperties.ImplementationWork.ParentSequenceProperties.WorkSequence.KeepScheduleDuringCalculation Then well.ForecastProperties.ImplementationWork.Duration = 0
                    End If
                Else
                    well.SetUpSingleWellForIncAccFromNameIfNecessary()
                End If
            Next
        Next

        For Each Modification In GetModifications()
            If Not Modification.IsIncludedInForecast Then
                Dim Props As ModificationProperties = Modification.ScenarioEntities(0)
                If Not Props.ImplementationWork Is Nothing Then
                    If Not Props.ImplementationWork.ParentSequenceProperties.WorkSequence.KeepScheduleDuringCalculation Then Props.ImplementationWork.Duration = 0
                End If
            End If
        Next

        SetIsInRollUpFlag()

        ' Dates and multipliers change here, before repeats copy them and before the time-step
        ' array reads the dates.
        ApplyStochasticCalculationsForDurationsReservesRates()

        ' Repeats are made before the indirect-curb lists and the time-step array, so both include
        ' the copies.
        CreateModificationRepeats()

        SetUpNodeListsOfCurbsIndirectlySpecified()

        FinishSetupOfTimeStepArray()
    End Sub

    ''' <summary>
    ''' A forecast is in a rollup when it is the rollup itself, or a non-variant forecast with an
    ''' enabled parent rollup.
    ''' </summary>
    Private Sub SetIsInRollUpFlag()
        m_IsInRollUp = False
        IsAwaitingCompletionOfRollupOfThisTranche = False
        If Forecast.IsRollup Or (Not Forecast.IsVariantForecast And Forecast.ParentRollupForecastIfEnabled IsNot Nothing) Then
            m_IsInRollUp = True
            IsAwaitingCompletionOfRollupOfThisTranche = True
        End If
    End Sub

    Public ReadOnly Property ParentModel As Model
        Get
            If Forecast IsNot Nothing Then
                Return Forecast.ParentModel
            Else
                Return Nothing
            End If
        End Get
    End Property

    Friend Function WriteFlowPressureDataToDatabase() As Integer
        Dim writecount As Integer
        For Each network In Networks
            For Each Node In network.Nodes
                writecount += Node.WriteFlowPressureRelnsToDatabaseIfNecessary
            Next
        Next
        SqlInsertionForFPR.SubmitGroup()
        Return writecount
    End Function

    Friend Sub TrimReportingProfiles()
        For Each TheEntity In AllEntityInModelWithForecastProfile
            TheEntity.TrimReportingProfile()
        Next
    End Sub

    Private Sub WriteRecurrentPaymentsToDatabase()
        For Each RecurrentPayment In Me.RecurrentPayments
            RecurrentPayment.WritePaymentsToDatabase()
        Next
        SqlInsertion_For_Payments.SubmitGroup()
    End Sub

    Friend Sub UpdateReportingProfiles()
        'Update reporting profile for networks
        For Each Network In Networks
            'Node production profiles
            For Each Node In Network.Nodes
                Node.UpdateReportingProfile()
            Next
        Next
        'Update reporting group profiles
        For Each ReportingGroup In ReportingGroups
            ReportingGroup.UpdateReportingProfile()
        Next

        'Update Reservoir profiles
        For Each reservoir As Reservoir In Reservoirs
            reservoir.UpdateReportingProfile()
        Next

        'update HCField profiles - irrelevant in forecast though
        For Each HCField In HCFields
            HCField.UpdateReportingProfile()
        Next

        'Project profiles
        For Each project As Project In ActiveProjects
            project.UpdateReportingProfile()
        Next

        'Project Group profiles
        For Each projectgroup In ActiveProjectGroups
            projectgroup.UpdateReportingProfile()
        Next

        'Category profiles
        For Each Category In Categories
            Category.UpdateReportingProfile()
        Next

        'InterTankFlows
        For Each InterTankFlow As InterTankFlow In InterTankFlows
            InterTankFlow.UpdateReportingProfile()
        Next

        'Connector
        For Each Connector As Connector In Connectors
            Connector.UpdateReportingProfile()
        Next
    End Sub

    Friend Sub MergeCalculatedHistoryAndReportProfiles()
        'Update Reservoir profiles
        For Each reservoir As Reservoir In Reservoirs
            reservoir.MergeCalculatedHistoryAndReportProfiles()
        Next

        'InterTankFlows
        For Each InterTankFlow As InterTankFlow In InterTankFlows
            InterTankFlow.MergeCalculatedHistoryAndReportProfiles()
        Next

    End Sub

    Friend Function WriteResultsToDatabase_Compressed() As Integer
        Dim WrittenCount As Integer
        For Each Entity In AllEntityInModelWithForecastProfile
            If Not Entity.UsesSumOfWellsForProfiles Then
                Entity.WriteResultsToDatabase_Compressed()
                ' Adds 20 per entity, against 1 per entity in the uncompressed writer. The total
                ' feeds the run size stored at the end. Entities that sum their wells are skipped.
                WrittenCount += 20
            End If
        Next
        SqlInsertStringForProfileArrays.SubmitGroup()
        Return WrittenCount
    End Function

    Friend Function WriteResultsToDatabase_Uncompressed() As Integer
        Dim WrittenCount As Integer
        For Each Entity In AllEntityInModelWithForecastProfile
            If Not Entity.UsesSumOfWellsForProfiles Then
                Entity.WriteResultsToDatabase_Uncompressed()
                WrittenCount += 1
            End If
        Next
        SqlInsertStringForProdProfile.SubmitGroup()
        Return WrittenCount
    End Function

    Public ReadOnly Property NumberOfCalculationSteps As Integer
        Get
            ' The field is -1 before the time-step array is set up, which is reported as 0.
            If m_NumberOfCalculationSteps <= 0 Then
                Return 0
            Else
                Return m_NumberOfCalculationSteps
            End If
        End Get
    End Property

    Public Overridable ReadOnly Property NumberOfReportingSteps As Integer
        Get
            ' This is the upper bound, i.e. the count of report dates minus one.
            Return m_ReportStepArray.GetUpperBound(0)
        End Get
    End Property

    Friend ReadOnly Property PreviousReportStepIndex As Integer
        Get
            Return m_PreviousReportStepIndex
        End Get
    End Property

    Public ReadOnly Property CurrentTimeStepIndex As Integer
        Get
            Return m_CurrentTimeStepIndex
        End Get
    End Property

    Public ReadOnly Property LastCompletedTimeStepIndex As Integer
        Get
            Return m_LastCompletedTimeStepIndex
        End Get
    End Property

    ''' <summary>
    ''' Must run after the stochastic and repeat adjustments. The termination and implementation
    ''' dates read here decide which extra steps get inserted.
    ''' </summary>
    Friend Sub FinishSetupOfTimeStepArray()
        Dim TimeSteps As SetOfTimeStepsSpecifications = ParentModel.TimeSteps
        ReDim m_TimeStepArray(TimeSteps.NumberOfAllSteps)
        ' The arrays are copied so that steps inserted for this run leave the parent model's
        ' time-step arrays unchanged.
        Array.Copy(TimeSteps.DatesOfAllSteps, TimeStepArray, TimeSteps.NumberOfAllSteps + 1) 'Creates duplicate array
        ReDim m_ReportStepFlags(TimeSteps.NumberOfAllSteps)
        Array.Copy(TimeSteps.ThisStepInAllStepsIsPrimary, m_ReportStepFlags, TimeSteps.NumberOfAllSteps + 1) 'Creates duplicate array
        ReDim OriginalReportStepFlags(TimeSteps.NumberOfAllSteps)
        Array.Copy(TimeSteps.ThisStepInAllStepsIsPrimary, OriginalReportStepFlags, TimeSteps.NumberOfAllSteps + 1) 'Creates duplicate array
        TimeSteps = Nothing

        ' This is the upper index, so the step count excludes the start date held at index 0.
        m_NumberOfCalculationSteps = TimeStepArray.GetUpperBound(0)

        'now add steps for well starts etc
        If UseExactDatesForNewWellsEtc Then

            'for wells
            For Each reservoir As Reservoir In Reservoirs
                For Each well As Well In reservoir.WellSegments
                    If well.IsIncludedInForecast Then AddDateToTimeStepArray(well.ForecastProperties.TerminationDate)
                Next
            Next

            'for plannedchanges
            For Each PlannedChange As PlannedChange In PlannedChanges
                If PlannedChange.IsIncludedInForecast Then AddDateToTimeStepArray(PlannedChange.ForecastProperties.TerminationDate)
            Next

            'Curbify transition steps too
            For Each Curb As Curb In Curbs
                If Curb.IsIncludedInForecast Then
                    With Curb.ForecastProperties
                        AddDateToTimeStepArray(.ImplementationDate)
                        AddDateToTimeStepArray(.TerminationDate)
                    End With
                End If
            Next
        End If

        'NOW SET UP CALCULATION ARRAYS
        Dim nCalcSteps As Integer = -1
        ' The report array keeps only flagged steps, in order. Example: flags True, False, True,
        ' True give three report dates and NumberOfReportingSteps = 2. With no flag set the array
        ' ends empty and NumberOfReportingSteps is -1.
        ReDim m_ReportStepArray(m_NumberOfCalculationSteps)
        Dim Index As Integer
        For Index = 0 To m_NumberOfCalculationSteps
            If m_ReportStepFlags(Index) Then
                nCalcSteps += 1
                m_ReportStepArray(nCalcSteps) = TimeStepArray(Index)
            End If
        Next
        ReDim Preserve m_ReportStepArray(nCalcSteps)
    End Sub

    ''' <summary>
    ''' Requires TimeStepArray sorted ascending. The date array, both flag arrays and
    ''' m_NumberOfCalculationSteps grow together and must keep matching lengths. The ByRef argument
    ''' is never written.
    ''' </summary>
    Friend Sub AddDateToTimeStepArray(ByRef DateToAdd As Date)
        'Sets TimeStepArray to contain date specified as DateToAdd. If DateToAdd is not in the array, then the array is lengthened and DateToAdd added. Otherwise, nothing happens.
        Dim lb As Integer, ub As Integer, i As Integer
        Select Case DateToAdd
            ' Dates on or before the first step, or on or after EndDate, are ignored, so the
            ' search below never has to insert at either end.
            Case Is <= TimeStepArray(0), Is >= EndDate
                Exit Sub 'if the date is outside range then no need to modify the array. 
            Case Else
                lb = 0 'lowerbound for search
                ub = NumberOfCalculationSteps 'upper bound for search
                ' Invariant: TimeStepArray(lb) <= DateToAdd < TimeStepArray(ub). The loop stops
                ' with lb and ub adjacent, so the new date belongs between them.
                While ub > lb + 1 'Binary search begins here
                    i = Int((ub + lb) / 2)
                    If TimeStepArray(i) > DateToAdd Then
                        ub = i
                    Else
                        lb = i
                    End If
                End While 'End of binary search 
                ' Dates within MinimumTimeStep (one minute) of either neighbour are dropped. This
                ' also drops exact duplicates and avoids near-zero-length steps.
                If (TimeStepArray(lb) - DateToAdd).Duration < MinimumTimeStep Then Exit Sub 'Added date within MinimumTimeStep of last time step which is less
                If (TimeStepArray(ub) - DateToAdd).Duration < MinimumTimeStep Then Exit Sub 'Added date within MinimumTimeStep of last time step which is more
                'Now need to add DateToAdd to Array as element lb+1
                m_NumberOfCalculationSteps += 1
                ' ReDim Preserve keeps existing entries. The loop below then moves everything
                ' after lb up by one place.
                ReDim Preserve m_TimeStepArray(NumberOfCalculationSteps)
                ReDim Preserve m_ReportStepFlags(NumberOfCalculationSteps)
                ReDim Preserve OriginalReportStepFlags(NumberOfCalculationSteps)
                ' Runs from the top down so that no entry is overwritten before it has been moved.
                For i = NumberOfCalculationSteps - 1 To lb + 1 Step -1
                    TimeStepArray(i + 1) = TimeStepArray(i)
                    m_ReportStepFlags(i + 1) = m_ReportStepFlags(i)
                    OriginalReportStepFlags(i + 1) = OriginalReportStepFlags(i)
                Next
                TimeStepArray(lb + 1) = DateToAdd
                ' An inserted step becomes a report step only when UseReportStepsForNewWellsEtc is
                ' set.
                m_ReportStepFlags(lb + 1) = UseReportStepsForNewWellsEtc
                ' The original flag stays False, so CalculateSingleCase raises its
                ' report-step-started event only for steps from the model's own time-step
                ' specification.
                OriginalReportStepFlags(lb + 1) = False
        End Select
    End Sub

    Public ReadOnly Property Date_StartOfCurrentReportingYear As Date
        Get
            ' Example: with a reporting year starting on day 1 of month 4 and a step starting in
            ' month 2, the result is day 1 of month 4 of the previous year.
            Dim Test As Date = DateSerial(Date_StartOfCurrentTimeStep.Year, ReportingYearStartMonth, ReportingYearStartDayInMonth)
            If Test > Date_StartOfCurrentTimeStep Then Test = Test.AddYears(-1) 'in case Test has not happened this calendar year, start of current reporting year was the year before. 
            Return Test
        End Get
    End Property

    Public ReadOnly Property Date_EndOfCurrentTimeStep() As Date
        Get
            Return TimeStepArray(m_CurrentTimeStepIndex)
        End Get
    End Property

    Public ReadOnly Property Date_StartOfCurrentTimeStep() As Date
        Get
            ' At step index 0 the start is the model StartDate.
            If m_CurrentTimeStepIndex > 0 Then Return TimeStepArray(m_CurrentTimeStepIndex - 1) Else Return StartDate
        End Get
    End Property

    Public ReadOnly Property LengthOfCurrentTimeStep() As TimeSpan
        Get
            Return Date_EndOfCurrentTimeStep - Date_StartOfCurrentTimeStep
        End Get
    End Property

    Friend Overrides ReadOnly Property TotalDaysInCurrentTimeStep As Double
        Get
            Return m_TotalDaysInCurrentTimeStep
        End Get
    End Property

    Private Sub ExecuteSpreadsheetExports()
        ' Locks on the parent model's export lock, so exports from concurrent forecasts run one at
        ' a time.
        SyncLock ParentModel.SpreadsheetExportsLock
            Dim SpreadsheetExportsList As New List(Of SpreadsheetExport)
            Dim SpreadsheetCalculationList As New List(Of SpreadsheetCalculation)
            'Establish list of enabled spreadsheet exports
            For Each export As SpreadsheetExport In SpreadsheetExports
                If export.Enabled Then SpreadsheetExportsList.Add(export)
            Next
            ' Exports with the same file address and date range are merged into one calculation,
            ' so each sheet is written and read once.
            While SpreadsheetExportsList.Count > 0

                'Set up next spreadsheet calculation
                Dim ThisSpreadsheetExport As SpreadsheetExport = SpreadsheetExportsList(0)
                SpreadsheetExportsList.RemoveAt(0)
                Dim SpreadsheetCalculation As New SpreadsheetCalculation(Me, "FUTURE-generated Spreadsheet Calculation for " & ThisSpreadsheetExport.Name & " etc " & Now.ToShortTimeString)
                SpreadsheetCalculationList.Add(SpreadsheetCalculation)
                ThisSpreadsheetExport.ParentCalculation = SpreadsheetCalculation

                With SpreadsheetCalculation
                    .SpreadsheetInputOrExports.Add(ThisSpreadsheetExport)
                    .DatesForWriteRead = SpreadsheetCalculation.DatesForWriteReadOptions.FromExcelRange
                    .DateRange = ThisSpreadsheetExport.DateRange
                    .UsesSuccessiveRowsOrColumns = True
                    .SetFileAddress(ThisSpreadsheetExport.SpreadsheetAddress)
                    .SaveAtEndOfCalculationFlag = True
                End With

                Dim SpreadsheetExportsToRemove As New List(Of SpreadsheetExport)
                For Each SubsequentExport As SpreadsheetExport In SpreadsheetExportsList
                    If SubsequentExport.SpreadsheetAddress = ThisSpreadsheetExport.SpreadsheetAddress And ThisSpreadsheetExport.DateRange = SubsequentExport.DateRange Then
                        'for spreadsheet exports with too many outputs to be written and read at one time, carry out write and read calculation when all outputs from a spreadsheet are complete and the Export Output Rows/Columns sheet can be erased to the end in one operation - for efficient execution.
                        SpreadsheetExportsToRemove.Add(SubsequentExport)
                        SpreadsheetCalculation.SpreadsheetInputOrExports.Add(SubsequentExport)
                        SubsequentExport.ParentCalculation = SpreadsheetCalculation
                    End If
                Next
                For Each SubsequentExportToRemove In SpreadsheetExportsToRemove
                    SpreadsheetExportsList.Remove(SubsequentExportToRemove)
                Next
            End While

            'Update SpreadsheetCalculation objects adding spreadsheet input and output objects to spreadsheet input update range lists
            For Each SpreadsheetCalculation In SpreadsheetCalculationList
                ' The workbook is released before use and again after saving.
                SpreadsheetCalculation.DisposeOfSsgWorkbook()
                Dim rng As SpreadsheetGear.IRange = SpreadsheetCalculation(SpreadsheetCalculation.DateRange, False)
                ' A range with several rows, or a single column, holds its dates down a column. A
                ' single row with several columns holds a row of dates.
                If rng.RowCount > 1 Or rng.ColumnCount = 1 Then SpreadsheetCalculation.Uses_A_RowOfDates = False Else SpreadsheetCalculation.Uses_A_RowOfDates = True
                SpreadsheetCalculation.WriteAndReadForAllDates()
                SpreadsheetCalculation.SaveSpreadsheet()
                SpreadsheetCalculation.DisposeOfSsgWorkbook()
                SpreadsheetCalculation = Nothing
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' Each curb on an aggregate entity is registered on every weighted node of that aggregate.
    ''' </summary>
    Private Sub SetUpNodeListsOfCurbsIndirectlySpecified()
        'for use in list node constraints - curbify, re-open or renew opportunities that would happen is maximum well count constraint would no longer be hit do not pass if a curb is applied elsewhere. 
        For Each Curb As Curb In Curbs 'goes through all curbs
            If Curb.NodeForModification Is Nothing Then ' but only those that have aggregate entity for modification
                For Each NodeOfAggregate In Curb.EntityForModification.WeightedNodes.InternalDictionary
                    NodeOfAggregate.Key.CurbsIndirectlySpecified.Add(Curb) 'adds individual curb to list of curbs that are indirectly (due to  a group) applied in the individual node
                Next
            End If
        Next
    End Sub

    Private Sub ApplyStochasticCalculationsForDurationsReservesRates()
        'Note that, if stochastic calculation, cumulative probability PossibleDuration is added to each work sequence and WorkItem, but in such a way that resulting implementation date for each item is equal to the overall cumulative probability for the entire forecast.
        If Forecast.IsUsingStochasticDurations Then
            Dim DurationsDistributions As New List(Of RandomVariable)
            Dim ProductDurationsDistributions As List(Of RandomVariable)
            Dim SumOfWIMeans, SumOfWISds As Double
            For Each workSequence As WorkSequence In WorkSequences
                'individual work sequences
                ProductDurationsDistributions = New List(Of RandomVariable)
                'individual work items:
                For Each WorkItem As WorkItem In workSequence.ForecastProperties.WorkItems
                    If WorkItem.SetUpDurationDistribution() Then
                        ProductDurationsDistributions.Add(WorkItem.DurationDistribution)
                        'add to aggregating normal distribution parameters
                        SumOfWIMeans += WorkItem.DurationDistribution.Mean
                        SumOfWISds += WorkItem.DurationDistribution.SD
                    End If
                Next workitem

                If ProductDurationsDistributions.Count > 0 Then
                    Dim ProductDurationsDistribution As New RandomVariable
                    ProductDurationsDistribution.DefineAsSumOfRandomVariables(ProductDurationsDistributions, EntityTimeCorrelation)
                    DurationsDistributions.Add(ProductDurationsDistribution)
                End If
            Next

            'for individual activity specifications also
            For Each ActivityProperties In AllEntityInModelWithForecastProfile
                Dim CurbsActedOn As List(Of Curb) = ActivityProperties.GetCurbsActingOnMe
                If CurbsActedOn.Count > 0 Then
                    Dim ProductDurationsDistributions1 As New List(Of RandomVariable)
                    For Each curb As Curb In CurbsActedOn
                        'use all curbs which implementation dates are not specified using work items
                        If curb.IsSuitableForStochasticStartCalculation Then
                            If curb.ForecastProperties.ImplementationWork Is Nothing Then
                                If curb.SetUpDurationsDistribution() Then
                                    ProductDurationsDistributions1.Add(curb.DurationDistribution)
                                    'add to aggregating normal distribution parameters
                                    SumOfWIMeans += curb.DurationDistribution.Mean
                                    SumOfWISds += curb.DurationDistribution.SD
                                End If
                            End If
                        End If
                    Next
                    Dim ProductDurationsDistribution2 As New RandomVariable
                    ProductDurationsDistribution2.DefineAsSumOfRandomVariables(ProductDurationsDistributions1, EntityTimeCorrelation)
                    DurationsDistributions.Add(ProductDurationsDistribution2)
                End If
            Next

            If DurationsDistributions.Count > 0 Then
                ' A zero, negative or NaN SD sum would make z infinite or NaN. So only a log entry
                ' is written, and all durations keep their deterministic values.
                If Not SumOfWISds > 0 Then
                    Dim TempLogEntry As New Utilities.LogEntry With {.AboutRun = Me, .TextOfEntry = "Durations stochastic calculation  has an anomalous value (" & SumOfWISds.ToString & ") for the sum of the well standard deviations. "}
                    TempLogEntry.WriteAndClear()
                Else
                    Dim TotalRV As New RandomVariable
                    TotalRV.DefineAsSumOfRandomVariables(DurationsDistributions, TopGroupTimeCorrelation)
                    ' Every item shares this standard-normal score z and takes Mean + z*SD, so the
                    ' items' durations sum to SumOfWIMeans + z*SumOfWISds. That sum equals the
                    ' total distribution's value at DurationsSumProbability. Example: two items
                    ' with means 10 and 20 days and SDs 2 and 3, and a total InvCDF of 35, give z
                    ' = (35-30)/5 = 1. The durations become 12 and 23, which sum to 35.
                    Dim CalculationCumulativeProbability As Double = (TotalRV.InvCDF(Forecast.DurationsSumProbability) - SumOfWIMeans) / SumOfWISds
                    ' Used only in the log text. It is the per-item cumulative probability
                    ' matching z under a standard normal, e.g. z = 1 gives about 0.841.
                    Dim TotalCumulativeProb As Double = MathNet.Numerics.Distributions.Normal.CDF(0, 1, CalculationCumulativeProbability)

                    Dim TempLogEntry1 As New Utilities.LogEntry
                    TempLogEntry1.AboutRun = Me
                    TempLogEntry1.TextOfEntry = "Durations stochastic calculations - individual Work-Item and Curb " & TotalCumulativeProb.ToString("G3") & " cumulative probability values sum to give the required aggregate duration " & Forecast.DurationsSumProbability.ToString("G3") & " cumulative probability value."
                    TempLogEntry1.WriteAndClear()

                    'Now apply stochastic calculations to individual work sequences, work items and curbs in turn:
                    For Each WorkSequence In WorkSequences
                        'individual work items:
                        For Each WorkItem In WorkSequence.ForecastProperties.WorkItems
                            If Not WorkItem.DurationDistribution Is Nothing Then
                                ' Work item durations take the shared z directly and are not
                                ' clamped here, unlike the curb durations below.
                                WorkItem.Duration = WorkItem.DurationDistribution.Mean + CalculationCumulativeProbability * WorkItem.DurationDistribution.SD
                            End If
                        Next
                    Next
                    For Each Curb As Curb In Curbs
                        If Not Curb.DurationDistribution Is Nothing Then
                            Dim Duration As Double = Curb.DurationDistribution.Mean + CalculationCumulativeProbability * Curb.DurationDistribution.SD
                            ' A large negative z can give a negative duration. Clamping keeps each
                            ' curb's termination date on or after its implementation date.
                            If Duration < 0 Then Duration = 0
                            Curb.ForecastProperties.TerminationDate = Curb.ForecastProperties.ImplementationDate.AddDays(Duration)
                        End If
                    Next
                End If
            End If
        End If

        'start of well calculations
        If Forecast.IsUsingStochasticDurations Then
            Dim InitialStartDistributions As New List(Of RandomVariable)
            Dim SumOfInitialStartMeans As Double
            Dim SumOfInitialStartSds As Double
            'perform calculations as above, applied to well start variables:
            For Each Field As HCField In HCFields
                Dim ProductStartDistributions1 As New List(Of RandomVariable)
                For Each reservoir As Reservoir In Field.Reservoirs
                    Dim ProductStartDistributions2 As New List(Of RandomVariable)
                    For Each Well As Well In reservoir.WellSegments
                        If Well.IsSuitableForStochasticStartCalculation Then
                            If Well.SetUpStartDistribution() Then
                                ProductStartDistributions2.Add(Well.StartDistribution)
                                'add to aggregating normal distribution parameters
                                SumOfInitialStartMeans += Well.StartDistribution.Mean
                                SumOfInitialStartSds += Well.StartDistribution.SD
                            End If
                        End If
                    Next
                    Dim ProductStartDistribution As New RandomVariable
                    ProductStartDistribution.DefineAsSumOfRandomVariables(ProductStartDistributions2, EntityTimeCorrelation)
                    ProductStartDistributions1.Add(ProductStartDistribution)
                Next
                Dim FieldDistribution As New RandomVariable
                FieldDistribution.DefineAsSumOfRandomVariables(ProductStartDistributions1, LowerGroupTimeCorrelation)
                InitialStartDistributions.Add(FieldDistribution)
            Next
            'repeat above for wells not associated with an Hcfield
            For Each reservoir As Reservoir In Reservoirs
                If reservoir.HCField Is Nothing Then
                    Dim ProductStartDistributions1 As New List(Of RandomVariable)
                    For Each Well As Well In reservoir.WellSegments
                        If Well.IsSuitableForStochasticStartCalculation Then
                            If Well.SetUpStartDistribution() Then
                                ProductStartDistributions1.Add(Well.StartDistribution)
                                'add to aggregating normal distribution parameters
                                SumOfInitialStartMeans += Well.StartDistribution.Mean
                                SumOfInitialStartSds += Well.StartDistribution.SD
                            End If
                        End If
                    Next
                    Dim ProductStartDistribution As New RandomVariable
                    ProductStartDistribution.DefineAsSumOfRandomVariables(ProductStartDistributions1, EntityTimeCorrelation)
                    InitialStartDistributions.Add(ProductStartDistribution)
                End If
            Next
            ' Planned changes, curbs and activity groups form one extra top-level group alongside
            ' the field and reservoir groups. Their means and SDs feed the shared z, but in this
            ' method z is applied only to well start dates.
            Dim ModificationsToSwitchProxiesOnOffList As New List(Of ActivityBase)
            ModificationsToSwitchProxiesOnOffList.AddRange(PlannedChanges)
            ModificationsToSwitchProxiesOnOffList.AddRange(Curbs)
            ModificationsToSwitchProxiesOnOffList.AddRange(ActivityGroups)
            Dim ProxySwitchDistribution As New RandomVariable
            Dim ProxySwitchDistributionComponents As New List(Of RandomVariable)
            For Each ModificationToSwitchProxiesOnOff As ActivityBase In ModificationsToSwitchProxiesOnOffList
                If ModificationToSwitchProxiesOnOff.IsSuitableForStochasticStartCalculation Then
                    If ModificationToSwitchProxiesOnOff.SetUpStartDistribution Then
                        ProxySwitchDistributionComponents.Add(ModificationToSwitchProxiesOnOff.StartDistribution)
                        SumOfInitialStartMeans += ModificationToSwitchProxiesOnOff.StartDistribution.Mean
                        SumOfInitialStartSds += ModificationToSwitchProxiesOnOff.StartDistribution.SD
                    End If
                End If
            Next
            ProxySwitchDistribution.DefineAsSumOfRandomVariables(ProxySwitchDistributionComponents, EntityTimeCorrelation)
            InitialStartDistributions.Add(ProxySwitchDistribution)

            ' When the SD sum is not positive, well start dates are left unchanged and nothing is
            ' logged. The rates and reserves branches throw in the same case.
            If SumOfInitialStartSds > 0 Then
                Dim TotalRV As New RandomVariable
                TotalRV.DefineAsSumOfRandomVariables(InitialStartDistributions, TopGroupTimeCorrelation)
                Dim CalculationCumulativeProbability As Double = (TotalRV.InvCDF(Forecast.DurationsSumProbability) - SumOfInitialStartMeans) / SumOfInitialStartSds
                Dim TotalCumulativeProb As Double = MathNet.Numerics.Distributions.Normal.CDF(0, 1, CalculationCumulativeProbability)

                Dim TempLogEntry As New Utilities.LogEntry
                TempLogEntry.AboutRun = Me
                TempLogEntry.TextOfEntry = "Well start stochastic calculations - individual well " & TotalCumulativeProb.ToString("G3") & " cumulative probability values sum to give the required aggregate initial start " & Forecast.DurationsSumProbability.ToString("G3") & " cumulative probability value."
                TempLogEntry.WriteAndClear()

                'Now apply stochastic calculations to individual wells
                For Each reservoir In Reservoirs
                    For Each Well In reservoir.WellSegments
                        If Well.IsSuitableForStochasticStartCalculation And Not Well.StartDistribution Is Nothing Then
                            ' The start distributions work in OLE Automation day numbers, which is
                            ' why FromOADate converts the result. Rounding places each start on a
                            ' whole day at midnight.
                            Dim TerminationDate As Double = Well.StartDistribution.Mean + CalculationCumulativeProbability * Well.StartDistribution.SD
                            Well.ForecastProperties.TerminationDate = Date.FromOADate(Math.Round(TerminationDate))
                        End If
                    Next
                Next

            End If
        End If

        'well rates calculations
        If Forecast.IsUsingStochasticRates Then
            Dim RatesDistributions As New List(Of RandomVariable)
            Dim SetOfWellRatesVariables As New SetOfRandomVariables("Well rates")
            Dim SumOfRatesMeans As Double
            Dim SumOfRatesSds As Double
            For Each Field As HCField In HCFields
                Dim FieldRatesDistributions As New List(Of RandomVariable)
                For Each reservoir As Reservoir In Field.Reservoirs
                    Dim ReservoirRatesDistributions As New List(Of RandomVariable)
                    For Each Well As Well In reservoir.WellSegments
                        If Well.IsSuitableForStochasticRatesCalculation Then
                            If Well.SetUpRatesDistribution() Then
                                ReservoirRatesDistributions.Add(Well.RatesDistribution)
                                SetOfWellRatesVariables.IndividualRVs.Add(Well.RatesDistribution)
                                'add to aggregating normal distribution parameters
                                SumOfRatesMeans += Well.RatesDistribution.Mean
                                SumOfRatesSds += Well.RatesDistribution.SD
                            End If
                        End If
                    Next
                    Dim ReservoirDistribution As New RandomVariable
                    ReservoirDistribution.DefineAsSumOfRandomVariables(ReservoirRatesDistributions, EntityRatesCorrelation)
                    FieldRatesDistributions.Add(ReservoirDistribution)
                Next
                Dim FieldDistribution As New RandomVariable
                FieldDistribution.DefineAsSumOfRandomVariables(FieldRatesDistributions, LowerGroupRatesCorrelation)
                RatesDistributions.Add(FieldDistribution)
            Next
            'repeat above for wells not associated with an Hcfield
            For Each reservoir As Reservoir In Reservoirs
                If reservoir.HCField Is Nothing Then
                    Dim ReservoirRatesDistributions As New List(Of RandomVariable)
                    For Each Well As Well In reservoir.WellSegments
                        If Well.IsSuitableForStochasticRatesCalculation Then
                            If Well.SetUpRatesDistribution() Then
                                ReservoirRatesDistributions.Add(Well.RatesDistribution)
                                SetOfWellRatesVariables.IndividualRVs.Add(Well.RatesDistribution)
                                SumOfRatesMeans += Well.RatesDistribution.Mean
                                SumOfRatesSds += Well.RatesDistribution.SD
                            End If
                        End If
                    Next
                    Dim ReservoirDistribution As New RandomVariable
                    ReservoirDistribution.DefineAsSumOfRandomVariables(ReservoirRatesDistributions, EntityRatesCorrelation)
                    RatesDistributions.Add(ReservoirDistribution)
                End If
            Next

            ' An SD sum that is not positive stops setup with an exception instead of leaving
            ' rates deterministic as the durations branch does.
            If Not SumOfRatesSds > 0 Then
                Throw New ApplicationException("Stochastic rates calculation has an anomalous value (" & SumOfRatesSds.ToString & ") for the sum of the well standard deviations. ")
            End If
            Dim TotalRV As New RandomVariable
            TotalRV.DefineAsSumOfRandomVariables(RatesDistributions, TopGroupRatesCorrelation)
            Dim RequiredSumOfRates As Double = TotalRV.InvCDF(Forecast.RatesSumProbability)
            ' RequiredSumOfRates is the aggregate rate at the requested probability.
            ' CumProbForSumOfRVs turns it into the single cumulative probability at which every
            ' suitable well is evaluated below.
            Dim TotalCumulativeProb As Double = SetOfWellRatesVariables.CumProbForSumOfRVs(RequiredSumOfRates)

            Dim TempLogEntry As New Utilities.LogEntry
            TempLogEntry.AboutRun = Me
            TempLogEntry.TextOfEntry = "Rates stochastic calculations - individual well " & TotalCumulativeProb.ToString("G3") & " cumulative probability values sum to give the required aggregate initial rate " & Forecast.RatesSumProbability.ToString("G3") & " cumulative probability value."
            TempLogEntry.WriteAndClear()

            'Now apply stochastic calculations to individual wells
            For Each reservoir In Reservoirs
                For Each Well In reservoir.WellSegments
                    If Well.IsSuitableForStochasticRatesCalculation And Not Well.RatesDistribution Is Nothing Then
                        Dim NewRate As Double = Well.RatesDistribution.InvCDF(TotalCumulativeProb)
                        Dim PotentialRate As Double = Well.ForecastProperties.BoePotentialRateAtPredictionStart
                        ' Example: a NewRate of 600 against a potential of 100 gives 6, which is
                        ' capped to 5. A potential of 0 gives infinity or NaN, which the guard
                        ' below refuses to apply.
                        Dim Multiplier As Double = NewRate / PotentialRate
                        If Multiplier > 5 Then
                            Multiplier = 5
                        ElseIf Multiplier < 0.2 Then
                            Multiplier = 0.2
                        End If
                        ' Both tests are needed. A zero potential would otherwise pass as the
                        ' capped value 5, and NaN passes through the caps unchanged because every
                        ' comparison with NaN is false.
                        If PotentialRate > 0 And Not Double.IsNaN(Multiplier) Then
                            ' The multiplier compounds with any RateMultiplier already on the well
                            ' rather than replacing it.
                            Well.ForecastProperties.RateMultiplier *= Multiplier
                        End If
                    End If
                Next
            Next
            SetOfWellRatesVariables.Delete()
        End If

        'well reserves calculations
        If Forecast.IsUsingStochasticReserves Then
            Dim ReservesDistributions As New List(Of RandomVariable)
            Dim SetOfWellReservesVariables As New SetOfRandomVariables("Well reserves")
            Dim SumOfReservesMeans As Double
            Dim SumOfReservesSds As Double
            For Each Field As HCField In HCFields
                Dim FieldReservesDistributions As New List(Of RandomVariable)
                For Each reservoir As Reservoir In Field.Reservoirs
                    Dim ReservoirReservesDistributions As New List(Of RandomVariable)
                    For Each Well As Well In reservoir.WellSegments
                        If Well.IsSuitableForStochasticReservesCalculation Then
                            If Well.SetUpReservesDistribution() Then
                                ReservoirReservesDistributions.Add(Well.ReservesDistribution)
                                SetOfWellReservesVariables.IndividualRVs.Add(Well.ReservesDistribution)
                                'add to aggregating normal distribution parameters
                                SumOfReservesMeans += Well.ReservesDistribution.Mean
                                SumOfReservesSds += Well.ReservesDistribution.SD
                            End If
                        End If
                    Next
                    If ReservoirReservesDistributions.Count > 0 Then
                        Dim ReservoirDistribution As New RandomVariable
                        ReservoirDistribution.DefineAsSumOfRandomVariables(ReservoirReservesDistributions, EntityReservesCorrelation)
                        FieldReservesDistributions.Add(ReservoirDistribution)
                    End If
                Next
                If FieldReservesDistributions.Count > 0 Then
                    Dim FieldDistribution As New RandomVariable
                    FieldDistribution.DefineAsSumOfRandomVariables(FieldReservesDistributions, LowerGroupReservesCorrelation)
                    ReservesDistributions.Add(FieldDistribution)
                End If
            Next
            'repeat above for wells not associated with an Hcfield
            For Each reservoir As Reservoir In Reservoirs
                If reservoir.HCField Is Nothing Then
                    Dim ReservoirReservesDistributions As New List(Of RandomVariable)
                    For Each Well As Well In reservoir.WellSegments
                        If Well.IsSuitableForStochasticReservesCalculation Then
                            If Well.SetUpReservesDistribution() Then
                                ReservoirReservesDistributions.Add(Well.ReservesDistribution)
                                SetOfWellReservesVariables.IndividualRVs.Add(Well.ReservesDistribution)
                                SumOfReservesMeans += Well.ReservesDistribution.Mean
                                SumOfReservesSds += Well.ReservesDistribution.SD
                            End If
                        End If
                    Next
                    If ReservoirReservesDistributions.Count > 0 Then
                        Dim ReservoirDistribution As New RandomVariable
                        ReservoirDistribution.DefineAsSumOfRandomVariables(ReservoirReservesDistributions, EntityReservesCorrelation)
                        ReservesDistributions.Add(ReservoirDistribution)
                    End If
                End If
            Next

            If Not SumOfReservesSds > 0 Then
                Throw New ApplicationException("Stochastic reserves calculation has an anomalous value (" & SumOfReservesSds.ToString & ") for the sum of the well standard deviations. ")
            End If
            Dim TotalRV As New RandomVariable
            TotalRV.DefineAsSumOfRandomVariables(ReservesDistributions, TopGroupReservesCorrelation)
            Dim RequiredSumOfReserves As Double = TotalRV.InvCDF(Forecast.ReservesSumProbability)
            Dim TotalCumulativeProb As Double = SetOfWellReservesVariables.CumProbForSumOfRVs(RequiredSumOfReserves)

            Dim ReservesLogEntry As New Utilities.LogEntry
            ReservesLogEntry.AboutRun = Me
            ReservesLogEntry.TextOfEntry = "Reserves stochastic calculations - individual well " & TotalCumulativeProb.ToString("G3") & " cumulative probability values sum to give the required aggregate reserves " & Forecast.ReservesSumProbability.ToString("G3") & " cumulative probability value."
            ReservesLogEntry.WriteAndClear()

            ' The bracketing scenario is chosen from the same cumulative probability that the
            ' wells are scaled to below.
            GetOtherScenarioForBracketInReservesProbability(TotalCumulativeProb)

            'Now apply stochastic calculations to individual wells
            For Each reservoir In Reservoirs
                For Each Well In reservoir.WellSegments
                    If Well.IsSuitableForStochasticReservesCalculation And Not Well.ReservesDistribution Is Nothing Then
                        Dim NewReserves As Double = Well.ReservesDistribution.InvCDF(TotalCumulativeProb)
                        Dim BaseReserves As Double = Well.ForecastProperties.BoeReservesForStochasticCalculations
                        ' With BaseReserves = 0 the ratio is infinity or NaN. Infinity is capped
                        ' to 5 but recomputes NewReserves as 0, and the check further down then
                        ' declines to apply the multiplier.
                        Dim Multiplier As Double = NewReserves / BaseReserves
                        ' NewReserves is recomputed after capping, so the decline curvature is
                        ' scaled to the limited reserves, not the raw value.
                        If Multiplier > 5 Then
                            Dim TempLogEntry As New Utilities.LogEntry With {.AboutEntity = Well, .EntryType = Utilities.LogEntry.EntryTypes.Calculation_Warning}
                            TempLogEntry.TextOfEntry = "Reserves multiplier for stochastic calculations = " & Multiplier.ToString("G4") & " This will be limited to the maximum allowed =  " & (5.0).ToString("G4")
                            TempLogEntry.WriteAndClear()
                            Multiplier = 5
                            NewReserves = Multiplier * BaseReserves
                        ElseIf Multiplier < 0.2 Then
                            Dim TempLogEntry As New Utilities.LogEntry With {.AboutEntity = Well, .EntryType = Utilities.LogEntry.EntryTypes.Calculation_Warning}
                            TempLogEntry.TextOfEntry = "Reserves multiplier for stochastic calculations = " & Multiplier.ToString("G4") & " This will be limited to the minimum allowed =  " & (0.2).ToString("G4")
                            TempLogEntry.WriteAndClear()
                            Multiplier = 0.2
                            NewReserves = Multiplier * BaseReserves
                        End If
                        ' A scaling failure on one well is reported, and the loop carries on with
                        ' the remaining wells.
                        Try
                            Well.ScaleDeclineCurvature(NewReserves)
                        Catch ex As Exception
                            ErrorsFromGUI(False, ex, Well.Name & " - problem with scaling of decline curvature. Please contact Example Software - tel +00 00 0000 0000 or email support@software.example. ", Nothing)
                        End Try
                        ' ReservesMultiplier compounds with any existing value. When it cannot be
                        ' applied, only a warning is written and the well's multiplier is left
                        ' unchanged.
                        If BaseReserves > 0 And Not Double.IsNaN(Multiplier) Then
                            Well.ForecastProperties.ReservesMultiplier *= Multiplier
                        Else
                            Dim ErrorLogEntry As New Utilities.LogEntry With {.AboutEntity = Well, .EntryType = Utilities.LogEntry.EntryTypes.Calculation_Warning, .TextOfEntry = "Error in reserves multiplier used for stochastic calculations. "}
                            ErrorLogEntry.WriteAndClear()
                        End If
                    End If
                Next
            Next
            SetOfWellReservesVariables.Delete()
        End If

    End Sub

    Friend ReadOnly Property SimplexIteration As Integer
        Get
            Return m_SimplexIteration
        End Get
    End Property

    Public ReadOnly Property NumberOfNodesCalculatingPressuresAndWellsCalculatingThpInThisTimeStep() As Integer
        Get
            Dim Total As Integer
            For Each Network As Network In Networks
                Total += Network.NumberOfNodesCalculatingPressuresAndWellsCalculatingThpInThisTimeStep
            Next
            Return Total
        End Get
    End Property

    ''' <summary>
    ''' Set the ErrorEncounteredDuringCalculation flag and any parent models went they are set to True.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Overrides Property ErrorEncounteredDuringCalculation() As Boolean
        Set(ByVal Value As Boolean)
            ' Only True is passed to the parent, so clearing this run's flag leaves the parent's
            ' as it is.
            MyBase.ErrorEncounteredDuringCalculation() = Value
            If Value = True And Not ParentModel Is Nothing Then
                ParentModel.ErrorEncounteredDuringCalculation() = True
            End If
        End Set

        Get
            Return MyBase.ErrorEncounteredDuringCalculation()
        End Get
    End Property

    Friend Overrides Property ProblemsEncounteredDuringCalculation() As Boolean
        Set(Value As Boolean)
            MyBase.ProblemsEncounteredDuringCalculation() = Value
            If Value = True And Not ParentModel Is Nothing Then
                ParentModel.ProblemsEncounteredDuringCalculation() = True
            End If
        End Set

        Get
            Return MyBase.ProblemsEncounteredDuringCalculation()
        End Get
    End Property

    Friend Overrides Property MinorProblemsEncounteredDuringCalculations() As Boolean
        Set(Value As Boolean)
            MyBase.MinorProblemsEncounteredDuringCalculations() = Value
            If Value = True And Not ParentModel Is Nothing Then
                ParentModel.MinorProblemsEncounteredDuringCalculations = True
            End If
        End Set
        Get
            Return MyBase.MinorProblemsEncounteredDuringCalculations()
        End Get
    End Property

    ''' <summary>
    ''' Exits early when no node was abandoned during impact solves.
    ''' </summary>
    Friend Sub ReopenNodesAbandonedInImpactCalculations()
        If Not HasNodesAbandonedInImpactCalculation Then Exit Sub
        For Each network In Networks
            For Each node In network.Nodes
                If node.ForecastProperties.Status = NodeStates.AbandonedInImpactCalculation Then node.ForecastProperties.Status = NodeStates.Enabled
            Next
        Next
        HasNodesAbandonedInImpactCalculation = False
    End Sub

    ''' <summary>
    ''' Returns True after the loop ends, and False after any exception, which is logged and not
    ''' rethrown. In impact mode, failure analysis, iteration logging and constraint-hit checks are
    ''' skipped. Nodes abandoned during that solve are reopened before returning.
    ''' </summary>
    Public Function Solve() As Boolean
        'This routine solves the Flows and pressures through the system
        Try
            'first, set up arrays of connectors that impose constraints in current solution
            m_CurbsActiveInCurrentForecastSolution.Clear()
            m_NonNodesWithConstraintsInCurrentForecastSolution.Clear()
            For Each Curb As Curb In Curbs
                If Curb.IsActiveInCurrentForecastSolution Then
                    m_CurbsActiveInCurrentForecastSolution.Add(Curb)
                    If Not TypeOf Curb.EntityForModification Is Node Then m_NonNodesWithConstraintsInCurrentForecastSolution.Add(Curb.EntityForModification)
                End If
            Next

            m_SimplexIteration = 0 'count of SIMPLEX iterations is zero
            Dim NumberOfIterationsBeforeCheckAllIterationsForPressuresOrSplitFractions As Integer = 1
            ' Reset on every call, so the raised limit used for step 1 never carries over to later
            ' steps.
            MaxNumberOfSimplexIterations = 3 'ensures not too many iterations in normal circumstance. 
            If CurrentTimeStepIndex = 1 Then 'if time step is first time step, then reservoir pressures need to be set up
                If NumberOfNodesCalculatingPressuresAndWellsCalculatingThpInThisTimeStep > 0 Then  'reopen shut in nodes too
                    ' Both limits rise only for step 1, and only when some node calculates
                    ' pressures or some well calculates THP.
                    NumberOfIterationsBeforeCheckAllIterationsForPressuresOrSplitFractions = 3 'ensures not converged until after at least three simplex iterations following calculation of pressures
                    MaxNumberOfSimplexIterations = 6 'in case of first timestep, expand maximum iterations because arrears may have to be made up 
                End If
            End If

            Dim AllExpressionsSolved As Boolean 'used to show that no more trial Flows calculations are needed. 
            Dim SimplexConvergenceFlag As Boolean 'Used to flag SIMPLEX convergence
            Dim PressureResidualStatistics As Double() = Nothing 'stores average and maximum pressure residuals
            AllExpressionsSolved = False
            'loop which runs until no closing/reopening of opportunities occurs
            For Each Network As Network In Networks
                Network.ReopenShutinNodes()
            Next

            ' The loop exits only when the last solve succeeded (or impact mode is on), and either
            ' all residual checks passed after the minimum number of passes or the pass limit was
            ' reached. Outside impact mode a failing solve keeps looping past
            ' MaxNumberOfSimplexIterations. In that case the 200-pass guard below is the only hard
            ' stop.
            Do
                If SimplexIteration > 200 Then
                    'terminate if doing too many iterations. This should not occur. 
                    Throw New ApplicationException(Name + " - excessive number of Simplex iterations. Please contact Example Software - tel +00 00 0000 0000 or email support@software.example. ")
                End If
                m_SimplexIteration += 1
                ' Producible collections are rebuilt on each pass because the previous pass may
                ' have shut in or abandoned nodes.
                For Each Network As Network In GetNetworksWithProductionFirst()
                    Network.UpdateProduciblesCollections()
                Next
                SimplexConvergenceFlag = SolveSimplex()
                'now see if a problem has been encountered. 
                AllExpressionsSolved = True 'initialise expressions convergence flag
                If Not SimplexConvergenceFlag Then
                    'calculation failure
                    AllExpressionsSolved = False
                    ' Failure analysis shuts in the node found to cause the failure and refreshes
                    ' uptimes, so the next pass solves without it.
                    If m_RequiresIdentificationOfCauseOfCalculationException And Not IsCalculatingImpacts Then
                        'set up and run idenfication process if necessary. Skip if calculating impacts
                        IdentifyAndShutInLowestSingleNodeCausingCalculationException()
                        For Each network As Network In Networks
                            network.UpdateNodeUptimes()
                        Next
                    End If
                Else
                    'partial or full convergence
                    PressureResidualStatistics = GetPressureResidualStatistics()
                    ' Index 1 is the mean residual as a fraction of each node's allowed maximum,
                    ' and index 2 is the largest such fraction. Either being too large forces
                    ' another pass.
                    If PressureResidualStatistics(1) > MaxAveragePressureResidualFraction Or PressureResidualStatistics(2) > 1.0 Then
                        AllExpressionsSolved = False ' flag that should not converge if average or maximum pressure residual is too large
                    End If
                    If GetMaxCO2SplitResidualStatistics() > MaxSplitFractionResidual Or
                        GetMaxH2SSplitResidualStatistics() > MaxSplitFractionResidual Or
                        GetMaxProdGasSplitResidualStatistics() > MaxSplitFractionResidual Or
                        GetMaxSplitSingleVariableFractionResidualStatistics() > MaxSplitFractionResidual Then
                        AllExpressionsSolved = False
                    End If

                    'set status of wells delivering less than base potential to zero production. 
                    For Each network As Network In Networks
                        For Each Well As Well In network.ProducibleBaseNodes
                            ' A well shut in during the previous pass blocks convergence once
                            ' more, so the network is re-solved without it.
                            If Well.ForecastProperties.Status = NodeStates.ShutInForCurrentTimestep Then AllExpressionsSolved = False 'should not converge simplex if a well was shut in in the last iteration. 
                            ' A well whose solved rates are all zero within 1e-6 is shut in for
                            ' the rest of this step.
                            If Well.RatesCD.IsAllZero(0.000001) Then
                                Well.ShutInForCurrentTimeStep()
                            Else
                                ' A well that draws lift gas but produces no oil or gas is shut
                                ' in. Clearing the convergence flag forces another solve without
                                ' it.
                                If IsWithinTolerance(Well.RatesCD.Oil + Well.RatesCD.ProducedGas, 0, 0.000001) And (Not IsWithinTolerance(Well.RatesCD.LiftGas, 0, 0.000001)) Then
                                    Well.ShutInForCurrentTimeStep()
                                    SimplexConvergenceFlag = False
                                End If
                            End If
                        Next
                    Next
                End If
            Loop Until (SimplexConvergenceFlag = True Or IsCalculatingImpacts) And ((AllExpressionsSolved = True And SimplexIteration >= NumberOfIterationsBeforeCheckAllIterationsForPressuresOrSplitFractions) Or SimplexIteration >= MaxNumberOfSimplexIterations)

            If Not IsCalculatingImpacts Then
                ' Single-pass solves are not logged. PressureResidualStatistics is always set
                ' here, because leaving the loop outside impact mode requires a successful last
                ' pass.
                If SimplexIteration > 1 Then
                    Dim TempLogEntry As New Utilities.LogEntry With {.AboutRun = Me, .TextOfEntry = SimplexIteration.ToString & " iterations; " & PressureResidualStatistics(0).ToString("G4") & " psi average pressure difference between local exact and global linear solutions. "}
                    If AllExpressionsSolved = False Then
                        MinorProblemsEncounteredDuringCalculations = True
                        TempLogEntry.TextOfEntry += "Maximum number of iterations reached prior to full convergence. " & GetListingOfNodesWithLargePressureOrSplitResiduals()
                        TempLogEntry.EntryType = Utilities.LogEntry.EntryTypes.Calculation_Warning
                    End If
                    TempLogEntry.WriteAndClear()
                End If

                'CHECK IF CONSTRAINTS ARE HIT (in which case profile flags to this)
                For Each network As Network In Networks
                    For Each Node As Node In network.ProducibleNonbaseNodes
                        Node.CheckIfConstraintsHit()
                    Next
                Next
            End If
            ' Also set by impact-mode solves, which lets CalculateSingleCase skip its trial solve
            ' once any solve has run.
            m_HasBeenSolved = True
            If m_IsCalculatingImpacts Then
                ReopenNodesAbandonedInImpactCalculations()
            End If
            Return True
        Catch ex As Exception
            ErrorsFromGUI(False, ex, "", Nothing)
            Dim TempLogEntry As New Utilities.LogEntry With {.AboutRun = Me, .AlsoWriteStatusBar = True}
            If IsCalculatingImpacts Then TempLogEntry.EntryType = Utilities.LogEntry.EntryTypes.Calculation_Problem Else TempLogEntry.EntryType = Utilities.LogEntry.EntryTypes.Calculation_Error
            TempLogEntry.TextOfEntry = "Calculation failure or other error - see Session Log for details"
            TempLogEntry.WriteAndClear()
            If m_IsCalculatingImpacts Then ReopenNodesAbandonedInImpactCalculations()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds a fresh linear problem from the current node statuses on every call. Returns True
    ''' only on solver success, or when no well can produce. Failures fill the three
    ''' impossible-constraint lists and may set the flags that start failure analysis in Solve.
    ''' </summary>
    Friend Function SolveSimplex() As Boolean
        'Used to solve Flows and Pressures using the Simplex algorithm.
        'NOTE that, within simplex, ANY constraints that are between executions of SIMPLEX must already be set
        m_RequiresIdentificationOfCauseOfCalculationException = False
        ' These lists reflect only the latest solve, and failure analysis reads them straight
        ' after it.
        m_WellNodesInOrWithImpossibleConstraints.Clear()
        m_NodesInOrWithImpossibleConstraints.Clear()
        m_NonNodesWithImpossibleConstraints.Clear()

        Dim count As Integer
        For Each network As Network In Networks
            count += network.ProducibleBaseNodes.Count
        Next
        ' With no producible well the problem would be empty. Rates are zeroed and success is
        ' returned without calling the solver.
        If count = 0 Then 'if all wells have no production, set rates to zero and exit
            For Each nwk As Network In Networks
                For Each Node As Node In nwk.Nodes
                    Node.SetRatesAndVolumesInTimeStepToZero()
                Next
            Next
            Return True 'rates remain zero for all nodes, so return
        End If

        ' The previous problem is released first, so the run holds only one problem at a time.
        If Not m_FlowAndPressureCalculation Is Nothing Then m_FlowAndPressureCalculation.Delete()
        m_FlowAndPressureCalculation = New SimplexMethodLinearOptimizationProblem
        'Set Linear Solver in use here. Distinguish between linear solvers based on whether a numerical exception has been encountered in this timestep. Use the built-in simplex solver if exception has been encountered, to avoid time being wasted on HiGHS trying repeatedly
        If m_EncounteredCalculationExceptionInThisTimeStep Then m_FlowAndPressureCalculation.LinearSolverPreference = LinearSolvers.EvvezoSimplex Else m_FlowAndPressureCalculation.LinearSolverPreference = LinearSolver
        m_nLinearSolutionsRun += 1
        m_FlowAndPressureCalculation.ParentForecastRun = Me 'for use in warning messages

        For Each Connector As Connector In Connectors
            Connector.SetupVariables()
        Next

        'Get list of networks with production network first in case production network is needed to calculate lift gas. Get list so that list does not change during calculation. 
        Dim ListOfNetworksWithProductionFirst As List(Of Network) = GetNetworksWithProductionFirst()

        ' Variables for every node are created before any expression or constraint refers to them.
        For Each Network As Network In ListOfNetworksWithProductionFirst
            'Set up all expressions and variables for all producible nodes
            For Each Node As Node In Network.Nodes
                Node.SetAllRateTermsToNothing()
                Node.SetupVariables()
            Next

            'Set up rate expressions for all base nodes
            For Each Node As Well In Network.ProducibleBaseNodes
                Node.SetUpRateExpressions()
            Next
        Next

        For Each network In ListOfNetworksWithProductionFirst
            'set up incremental profile and outflows to allow initiation of ProrateFactor.
            For Each Node As Node In network.Nodes
                If Node.NodeTypeIsBase Then 'skip if node is multicompletion well - deal with below through completion
                    Dim Well As Well = Node
                    If Well.IsActiveIncrementalProfile Then 'Exit Sub if no incremental profile
                        Well.SetUpIncrementalProfileTerms() 'Set up incremental production terms. These must be set up first in case they are sales increments of a completion which is also completion of a multiocmpletion well. 
                    End If
                End If
            Next
            For Each Node As Well In network.ProducibleBaseNodes 'note that this includes multicompletion wells since these are made base nodes for the calculation. 
                Node.SetupFluidRateExpressionsAndFluidFractionsAfterIncrements() 'Sets up terms related to fluid rates and fluid fractions
            Next

            'run through all nodes and set up makeup of flows etc if not base node
            For NodeIndex = network.EnabledNonbaseNodesWithAncestorsPreceeding.Count - 1 To 0 Step -1
                ' The list holds ancestors before descendants. Walking it backwards sets up
                ' children first, so each parent's rate expression can use them.
                network.EnabledNonbaseNodesWithAncestorsPreceeding(NodeIndex).SetUpRateExpressions()
            Next

            ' During failure analysis no objective is added, so the solve only tests whether the
            ' constraints can all be met.
            If Not m_IdentifyingCauseOfCalculationException Then 'add well objective functions to OF for regular calculations
                'add objective functions and constraints to linear optimisation problem. 
                With FlowAndPressureCalculation.ObjectiveFunction
                    For Each Well As Node In network.ProducibleBaseNodes
                        .AddLinearExpression(1.0, Well.AsWellSegment.GetObjectiveFunctionTerm)
                    Next
                    For Each Node As Node In network.ProducibleNonbaseNodes
                        .AddLinearExpression(1.0, Node.GetObjectiveFunctionTerm)
                    Next
                End With
            End If

            ' Pressure expressions for wells and then for nonbase nodes all exist before any
            ' pressure constraint is added below.
            For Each Well As Well In network.ProducibleBaseNodes
                'NOW SET CONSTRAINTS
                Well.SetUpRateConstraints() 'set up rate constraint for base nodes
                Well.SetUpPressureExpressions()
            Next

            For Each Node As Node In network.EnabledNonbaseNodesWithAncestorsPreceeding
                Node.SetUpPressureExpressionsForNonBaseNode() 'this is only done for the nonbasenodes for efficiency. 
            Next

            For Each Node As Node In network.ProducibleNonbaseNodes
                Node.SetUpRateConstraints()
            Next

            For Each Node As Well In network.ProducibleBaseNodes
                Node.SetUpPressureConstraints()
            Next

            For Each Node As Node In network.ProducibleNonbaseNodes
                Node.SetUpPressureConstraints() 'this is only done for the nonbasenodes for efficiency.  
            Next
        Next

        'set up rate expressions and constraints for non-node entities with constraints in current solution
        For Each Entity As EntityInModelWithForecastProfile In m_NonNodesWithConstraintsInCurrentForecastSolution
            Entity.SetUpRateExpressions()
        Next

        'Only set up constraints for Curbs that need to be set up
        For Each Curb As Curb In m_CurbsActiveInCurrentForecastSolution
            Curb.SetUpRateConstraintsIfNecessary()
        Next

        'SOLVE
        Dim SimplexConvergenceFlag As Boolean = False

        ' These totals feed the average problem sizes in the end-of-run log.
        m_SumOfVariableCounts += FlowAndPressureCalculation.PrimalDecisionVariables.Count
        m_SumOfConstraintCounts += FlowAndPressureCalculation.Constraints.Count
        Dim LinearSolverTime As New Stopwatch
        LinearSolverTime.Start()
        FlowAndPressureCalculation.Solve()
        LinearSolverTime.Stop()
        m_SumOfLinearSolverTime += LinearSolverTime.Elapsed
        If Not String.IsNullOrEmpty(FlowAndPressureCalculation.WarningMessages) Then
            Dim TempLogEntry As New Utilities.LogEntry With {.AboutRun = Me, .EntryType = Utilities.LogEntry.EntryTypes.Calculation_Warning, .TextOfEntry = FlowAndPressureCalculation.WarningMessages}
            TempLogEntry.WriteAndClear()
        End If
        Select Case FlowAndPressureCalculation.SolutionResultType
            Case LinearOptimizationProblem.SolutionResultTypes.NoFeasibleSolution
                'SIMPLEX HAS NO FEASIBLE SOLUTION
                'So close impossible wells and repeat until a feasible solution is found
                Dim NumberOfWellsAbandonedForNoFeasibleSolution As Integer
                ' Each constraint the solver cannot honour is sorted by its constrained entity
                ' into one of three lists: wells and multi-completion wells, other nodes, and
                ' non-node entities.
                For Each Constraint As Constraint In FlowAndPressureCalculation.ConstraintsThatCannotBeHonoured
                    'find EntityConstraint relating to constraint, and shut it in
                    'find constraint that cannot be satisfied with the variables available and add node associated with var to list
                    Dim TameNode As Node
                    If TypeOf Constraint.EntityConstrained Is Node Then
                        TameNode = Constraint.EntityConstrained
                        If TameNode.NodeTypeIsBase Or TameNode.ForecastProperties.IsMultiCompletionWell Then
                            m_WellNodesInOrWithImpossibleConstraints.Add(TameNode)
                        Else
                            m_NodesInOrWithImpossibleConstraints.Add(TameNode)
                        End If
                    Else
                        TameNode = Nothing
                        m_NonNodesWithImpossibleConstraints.Add(Constraint.EntityConstrained)
                    End If
                    ' Outside failure analysis, a well on an impossible constraint is abandoned at
                    ' once. Any other entity only gets a warning.
                    If Not m_IdentifyingCauseOfCalculationException Then
                        'Give warning
                        Dim ErrorDescription As String = "Constraint '" & Constraint.Name & "' appears to be impossible to honour. Constraint Expression: " & Constraint.ToString
                        If Not TameNode Is Nothing AndAlso (TameNode.NodeTypeIsBase Or TameNode.ForecastProperties.IsMultiCompletionWell) Then
                            TameNode.Abandon(ErrorDescription)
                            NumberOfWellsAbandonedForNoFeasibleSolution += 1
                        Else
                            Dim TempLogEntry As New Utilities.LogEntry With {.AboutEntity = Constraint.EntityConstrained, .EntryType = Utilities.LogEntry.EntryTypes.Calculation_Warning, .TextOfEntry = ErrorDescription}
                            TempLogEntry.WriteAndClear()
                        End If
                    End If
                    'Also get list of all nodes contributing to such a constraint
                    For Each VariableCoefficient In Constraint.ConstraintFunction.VariableCoefficients
                        ' Any node tagged on a variable in the constraint is also listed, so nodes
                        ' feeding an impossible constraint become candidates too.
                        Dim Tag As Object = VariableCoefficient.Key.Tag
                        If Not Tag Is Nothing Then 'if tag is not nothing
                            If TypeOf Tag Is Node Then 'if tag is a Node, then add to list
                                Dim TempNode As Node = Tag
                                If TempNode.NodeTypeIsBase Or TempNode.ForecastProperties.IsMultiCompletionWell Then
                                    m_WellNodesInOrWithImpossibleConstraints.Add(TempNode)
                                Else
                                    m_NodesInOrWithImpossibleConstraints.Add(TempNode)
                                End If
                            End If
                        End If
                    Next
                Next

                ' If no well could be abandoned, failure analysis is requested only once the pass
                ' count exceeds the limit. Before that, Solve simply repeats.
                If Not (m_IdentifyingCauseOfCalculationException) And NumberOfWellsAbandonedForNoFeasibleSolution = 0 Then
                    If SimplexIteration > MaxNumberOfSimplexIterations Then ' Some problem with well shutins, as the calculation is already recursive, so just shut in the rest of the wells in the first network and see what comes out. 
                        'Running iteration without shutin to test whether it can finish in reasonable time length. ie infeasible solution is not the issue
                        m_EncounteredCalculationExceptionInThisTimeStep = True
                        m_RequiresIdentificationOfCauseOfCalculationException = True
                    End If
                End If

                SimplexConvergenceFlag = False 'simplex not converged on the option tested here. 

            Case LinearOptimizationProblem.SolutionResultTypes.UnboundSolution
                'Get runaway variables and set associated node rates to zero - should not occur - see message below (should not occur and needs to be treated). 
                Dim NumberOfVariablesThatAreUnbound As Integer
                ' Each unbound variable is traced to a node through its tag, or through the
                ' constraint it is a slack for, and that node is abandoned.
                For Each VarX As Variable In FlowAndPressureCalculation.VariablesThatMayBeUnbound
                    Dim TameNode As Node = VarX.Tag
                    Dim TempLogEntry As New Utilities.LogEntry With {.EntryType = Utilities.LogEntry.EntryTypes.Calculation_Problem}
                    If TameNode Is Nothing AndAlso VarX.IsSlackForConstraint IsNot Nothing AndAlso VarX.IsSlackForConstraint.EntityConstrained IsNot Nothing AndAlso TypeOf VarX.IsSlackForConstraint.EntityConstrained Is Node Then
                        TameNode = CType(VarX.IsSlackForConstraint.EntityConstrained, Node)
                    End If
                    If TameNode IsNot Nothing Then
                        TameNode.Abandon("Associated variable '" & VarX.Name & "' is unbound. Check well limits and node split values or contact Example Software for advice.") 'Sets nodes Q to zero and sets parent of a well to shutin
                        NumberOfVariablesThatAreUnbound += 1
                        TempLogEntry.AboutEntity = TameNode
                        TempLogEntry.TextOfEntry = "The network solver finds that it can increase associated variable '" & VarX.Name & "' without limit. This should not occur. Please contact Example Software - tel +00 00 0000 0000 or email support@software.example. "
                    Else
                        TempLogEntry.AboutRun = Me
                        TempLogEntry.TextOfEntry = "Unbound variable not directly associated with a well or node - " & VarX.Name & ". Please contact Example Software - tel +00 00 0000 0000 or email support@software.example. "
                    End If
                    TempLogEntry.WriteAndClear()
                Next

                ' When no unbound variable leads to a node, failure analysis is requested instead.
                If NumberOfVariablesThatAreUnbound = 0 Then
                    m_EncounteredCalculationExceptionInThisTimeStep = True
                    m_RequiresIdentificationOfCauseOfCalculationException = True
                End If
                SimplexConvergenceFlag = False 'Solution has not converged. 

            Case LinearOptimizationProblem.SolutionResultTypes.EncounteredNumericalProblem
                'set flags that SIMPLEX failed in this time step, and therefore set up search for single node shut-in causing failure.
                m_EncounteredCalculationExceptionInThisTimeStep = True
                m_RequiresIdentificationOfCauseOfCalculationException = True
                SimplexConvergenceFlag = False 'Solution has not converged. 
            Case LinearOptimizationProblem.SolutionResultTypes.SuccessfulSolution
                'FOR CONVERGED EQUATIONS, REPLACE WITH FINITE DIFFERENCED VALUES			
                For Each network In Networks
                    For Each Node As Node In network.Nodes
                        Node.ReadSolutionValuesFromVariablesAndExpressions()
                        Node.SolutionValuesThatAreNotExpressionsHaveBeenReadFlag = False
                    Next
                    'Get solution values assigned to head node
                    network.HeadNode.ReadSolutionValuesThatAreNotVariablesOrExpressions()
                Next
                SimplexConvergenceFlag = True 'SIMPLEX SOLUTION COMPLETE FROM HERE ON. 
            Case Else
                Throw New System.ApplicationException(Name + " - unexpected solution result =  " & FlowAndPressureCalculation.SolutionResultType.ToString & ". Please contact Example Software - tel +00 00 0000 0000 or email support@software.example. ")

        End Select
        ' Runs after every outcome, so rate terms of non-node entities never survive into the next
        ' build.
        SetRateTermsToNothingForNonNodesInCurrentForecastSolution()
        Return SimplexConvergenceFlag
    End Function

    Private Sub SetRateTermsToNothingForNonNodesInCurrentForecastSolution()
        For Each Entity As EntityInModelWithForecastProfile In m_NonNodesWithConstraintsInCurrentForecastSolution
            'from defined rate, give variables etc. making up rate variables with node
            Entity.SetAllRateTermsToNothing()
        Next
    End Sub

    ''' <summary>
    ''' Leaves m_IdentifyingCauseOfCalculationException set, and the caller clears it. Returns the
    ''' result of a fresh solve made after the shut-ins done here.
    ''' </summary>
    Private Function IdentifyCauseOfCalculationException_GivenEntitiesWithImpossibleConstraints() As Boolean
        'shuts in the branches that are causing simplex to fail after it has already been identified that certain nodes have impossible constraints. 
        'Returns true if success is identified on the current iteration. Otherwise it returns a flag indicating convergence of the recursive search for the SIMPLEX failure cause. 
        'Search for single nodes that fail SIMPLEX by shutting them in, otherwise run SIMPLEX iterations until SIMPLEX starts working
        m_IdentifyingCauseOfCalculationException = True
        Dim SimplexConvergenceFlag As Boolean = False

        'deal with wells with impossible constraints:
        Dim AffectedNodes As New List(Of Node) 'list of affected well nodes cumulative with the calculation in this sub
        Dim ListOfAllWellNodesInOrConnectedWithImpossibleConstraintList As New List(Of Node)
        ListOfAllWellNodesInOrConnectedWithImpossibleConstraintList.AddRange(m_WellNodesInOrWithImpossibleConstraints)
        ListOfAllWellNodesInOrConnectedWithImpossibleConstraintList.AddRange(m_NodesInOrWithImpossibleConstraints)
        ' Listed nodes are tested in turn. A node whose branch holds no cause is shut in for the
        ' step and remembered, so later tests run without it.
        For Each ImpossibleWellNode As Node In ListOfAllWellNodesInOrConnectedWithImpossibleConstraintList
            If ImpossibleWellNode.CheckIfBranchContainsACauseOfNoFeasibleSolution Then
                ' Once a branch with a cause is found, its network isolates the lowest failing
                ' node. Nodes shut in while searching are then enabled again.
                ImpossibleWellNode.ParentNetwork.IdentifyAndShutInLowestSingleNodeCausingCalculationException(ImpossibleWellNode)
                SimplexConvergenceFlag = True
                For Each node As Node In AffectedNodes
                    node.ForecastProperties.Status = NodeStates.Enabled
                Next
                Exit For
            Else
                ImpossibleWellNode.ForecastProperties.Status = NodeStates.ShutInForCurrentTimestep
                AffectedNodes.Add(ImpossibleWellNode)
                ImpossibleWellNode.ParentNetwork.UpdateProduciblesCollections()
            End If
        Next ImpossibleWellNode
        If Not SimplexConvergenceFlag Then 'if the node causing the issues has already been found and fixed, then skip this.
            'shutin all objects that make infeasible the constraints specified by the user in this iteration. 
            If m_NonNodesWithImpossibleConstraints.Count > 0 Then
                ' If no node branch held a cause, non-node entities with impossible constraints
                ' are shut in and the tested nodes restored. If there are no such entities, every
                ' tested node is shut in as a cause.
                For Each ImpossibleEntity As EntityInModelWithForecastProfile In m_NonNodesWithImpossibleConstraints
                    ImpossibleEntity.ShutInAsCauseOfNoFeasibleSolution()
                Next
                For Each node As Node In AffectedNodes
                    node.ForecastProperties.Status = NodeStates.Enabled
                Next
            Else
                For Each node As Node In AffectedNodes
                    node.ShutInAsCauseOfNoFeasibleSolution()
                Next
            End If
        End If

        For Each network In GetNetworksWithProductionFirst()
            network.UpdateProduciblesCollections()
        Next
        ' This solve refills the impossible-constraint lists that the caller's loop uses for its
        ' next attempt.
        SimplexConvergenceFlag = SolveSimplex()
        Return SimplexConvergenceFlag 'Set success flag if alredy reached convergence
    End Function

    Friend ReadOnly Property NumberOfEntitiesWithImpossibleConstraints As Integer
        Get
            Return m_WellNodesInOrWithImpossibleConstraints.Count + m_NodesInOrWithImpossibleConstraints.Count + m_NonNodesWithImpossibleConstraints.Count
        End Get
    End Property

    Private Sub IdentifyAndShutInLowestSingleNodeCausingCalculationException()
        'If immediate solve fails, then the following procedure is followed:
        'in each Network, determine which node has an impossible constraint, then solve recursively, working down that branch of the network until the bottom node causing the issue is found and isolated.

        Dim TempLogEntry As New Utilities.LogEntry With {.AboutRun = Me, .EntryType = Utilities.LogEntry.EntryTypes.Calculation_Warning, .AlsoWriteStatusBar = True, .TextOfEntry = "Analysing causes of calculation failure"}
        TempLogEntry.WriteAndClear()
        ' While this flag is set, solves omit the objective. The first retry is skipped when the
        ' configured solver is already the built-in simplex. Otherwise the exception flag set by
        ' the failing solve makes the retry use the built-in simplex.
        m_IdentifyingCauseOfCalculationException = True 'temporarily set this so that simplex is solved at each stage, not just when there is a feasible solution.
        'See if just solving it is OK
        If LinearSolver <> LinearSolvers.EvvezoSimplex AndAlso SolveSimplex() Then
            m_IdentifyingCauseOfCalculationException = False
            Exit Sub
        End If

        'If allowing interation to be stalled in current status is not feasible, then identify what is causing this by iteratively trying repeatedly  to cause iterations to proceeed past the current stall point and then shutting in the associated node:
        Dim NumberOfAttempts As Integer, MaxNumberOfAttempts As Integer = NumberOfEntitiesWithImpossibleConstraints + 10
        ' Attempts are capped at the starting entity count plus 10. The loop ends early when a
        ' solve leaves no impossible constraint.
        While NumberOfEntitiesWithImpossibleConstraints > 0 And NumberOfAttempts < MaxNumberOfAttempts
            NumberOfAttempts += 1
            If IdentifyCauseOfCalculationException_GivenEntitiesWithImpossibleConstraints() Then
                m_IdentifyingCauseOfCalculationException = False
                Exit Sub
            End If
        End While

        'If the branching down the network is not identified above, Then go down branching of each network:
        If Networks.Count > 1 Then
            ' With several networks, only a network whose head branch contains a cause is
            ' searched. If none does, the run fails with an exception.
            For Each network As Network In Networks
                If network.HeadNode.CheckIfBranchContainsACauseOfNoFeasibleSolution Then
                    network.IdentifyAndShutInLowestSingleNodeCausingCalculationException(Nothing)
                    m_IdentifyingCauseOfCalculationException = False
                    Exit Sub
                End If
            Next
            'otherwise cannot identify node causing calculation failure.
            Throw New System.ApplicationException("Unable To identify cause Of failure Of Simplex calculations In " + Name + ". ")
        Else
            ' A single network is searched from its head without a prior check.
            Networks(0).IdentifyAndShutInLowestSingleNodeCausingCalculationException(Nothing)
            m_IdentifyingCauseOfCalculationException = False
        End If
    End Sub

    Friend Function GetListingOfNodesWithLargePressureOrSplitResiduals() As String
        GetListingOfNodesWithLargePressureOrSplitResiduals = "List of Nodes and Wells with pressure residuals or ProdGas/CO2/H2S/SingleVariable split residuals greater than their allowed maximums - "
        Dim Count As Integer
        For Each network In Networks
            For Each Node In network.GetProducibleNodes
                If Node.ForecastProperties.IsCalculatingPressures AndAlso (Not Node.PressureTableCalculationInUse Is Nothing) Then
                    Dim PressureResidual As Double = Node.PressureResidual
                    If PressureResidual > Node.ForecastProperties.MaxPressureResidual Then
                        Count += 1
                        GetListingOfNodesWithLargePressureOrSplitResiduals += "'" & DirectCast(Node, EntityInModelWithForecastProfile).Name & "' (" & Round_Value(PressureResidual).ToString("G4") & " psi); "
                    End If
                End If
                If Not Node.NodeTypeIsBase Then 'don't include wells in next check as the statistic records nonwell nodes only. 
                    Dim CO2Residual As Double = Node.SplitCO2FractionResidual
                    If CO2Residual > MaxSplitFractionResidual Then
                        Count += 1
                        GetListingOfNodesWithLargePressureOrSplitResiduals += "'" & DirectCast(Node, EntityInModelWithForecastProfile).Name & "' (" & Round_Value(CO2Residual).ToString("G4") & " CO2 fraction split); "
                    End If

                    Dim H2SResidual As Double = Node.SplitH2SFractionResidual
                    If H2SResidual > MaxSplitFractionResidual Then
                        Count += 1
                        GetListingOfNodesWithLargePressureOrSplitResiduals += "'" & DirectCast(Node, EntityInModelWithForecastProfile).Name & "' (" & Round_Value(H2SResidual).ToString("G4") & " H2S fraction split); "
                    End If

                    Dim ProdGasResidual As Double = Node.SplitProdGasFractionResidual
                    If ProdGasResidual > MaxSplitFractionResidual Then
                        Count += 1
                        GetListingOfNodesWithLargePressureOrSplitResiduals += "'" & DirectCast(Node, EntityInModelWithForecastProfile).Name & "' (" & Round_Value(ProdGasResidual).ToString("G4") & " ProdGas fraction split); "
                    End If

                    Dim SingleVariableResidual As Double = Node.SplitSingleVariableFractionResidual
                    If SingleVariableResidual > MaxSplitFractionResidual Then
                        Count += 1
                        GetListingOfNodesWithLargePressureOrSplitResiduals += "'" & DirectCast(Node, EntityInModelWithForecastProfile).Name & "' (" & Round_Value(SingleVariableResidual).ToString("G4") & " Single Variable fraction split); "
                    End If

                End If
            Next
        Next
        If Count = 0 Then GetListingOfNodesWithLargePressureOrSplitResiduals = "No individual node or well has a pressure or ProdGas/CO2/H2S split residual greater than its maximum allowed."
    End Function

    ''' <summary>
    ''' Example: residuals of 2 and 6 psi on nodes allowing 10 psi give {4, 0.4, 0.6}. Solve
    ''' compares element 1 with 0.2 and element 2 with 1.0, so this case keeps iterating.
    ''' </summary>
    Friend Function GetPressureResidualStatistics() As Double()
        'return summary stats for pressure residuals
        'the double is an array containing mean of residuals, mean of residual fractions and max of residual fractions respectively. 
        Dim ResidualFractionsSum, ResidualFractionsMax As Double 'Parametres used for calculation
        Dim ResidualSum As Double
        Dim Count As Integer
        For Each network In Networks
            For Each Node In network.GetProducibleNodes
                ' Gas pseudo-pressure wells are counted even when they have no pressure table.
                If (Node.ForecastProperties.IsCalculatingPressures AndAlso (Not Node.PressureTableCalculationInUse Is Nothing)) Or (Node.NodeTypeIsBase AndAlso DirectCast(Node, Well).ForecastProperties.InflowEquation = WellProperties.InflowEquationTypes.GasPseudoPressure) Then
                    Count += 1
                    Dim Residual As Double = Node.PressureResidual
                    ResidualSum += Residual
                    Dim ResidualFraction As Double = Residual / Node.ForecastProperties.MaxPressureResidual
                    ResidualFractionsSum += ResidualFraction
                    If ResidualFractionsMax < ResidualFraction Then ResidualFractionsMax = ResidualFraction
                End If
            Next
        Next
        Dim PressureResidualSumDetails(2) As Double
        ' With no qualifying node all three values are zero, which never blocks convergence.
        If Count > 0 Then
            PressureResidualSumDetails(0) = ResidualSum / Count 'This is just to measure conditioning of the problem. 
            PressureResidualSumDetails(1) = ResidualFractionsSum / Count 'this is what matters for the error in the problem solution. 
            PressureResidualSumDetails(2) = ResidualFractionsMax
        Else
            PressureResidualSumDetails(0) = 0
            PressureResidualSumDetails(1) = 0
            PressureResidualSumDetails(2) = 0
        End If
        Return PressureResidualSumDetails
    End Function

    Friend Function GetMaxCO2SplitResidualStatistics() As Double
        'return Max of CO2 SplitResiduals for nonbase nodes, attempting to exclude undesired solutions (given that the simplex optimizes to find a max of CO2 for multiple solutions). 
        GetMaxCO2SplitResidualStatistics = 0
        ' CO2 and H2S residuals count only when composition is tracked. ProdGas and
        ' single-variable residuals are always checked.
        If TrackOilAndGasComposition Then
            For Each network In Networks
                For Each Node In network.ProducibleNonbaseNodes
                    Dim SplitFractionResidual As Double = Node.SplitCO2FractionResidual
                    If GetMaxCO2SplitResidualStatistics < SplitFractionResidual Then GetMaxCO2SplitResidualStatistics = SplitFractionResidual
                Next
            Next
        End If
    End Function

    Friend Function GetMaxH2SSplitResidualStatistics() As Double
        'return Max of H2S split residuals for nonbase nodes, attempting to exclude undesired solutions (given that the simplex optimizes to find a max of H2S for multiple solutions). 
        GetMaxH2SSplitResidualStatistics = 0
        If TrackOilAndGasComposition Then
            For Each network In Networks
                For Each Node In network.ProducibleNonbaseNodes
                    Dim SplitFractionResidual As Double = Node.SplitH2SFractionResidual
                    If GetMaxH2SSplitResidualStatistics < SplitFractionResidual Then GetMaxH2SSplitResidualStatistics = SplitFractionResidual
                Next
            Next
        End If
    End Function

    Friend Function GetMaxProdGasSplitResidualStatistics() As Double
        'return Max of ProdGas split residuals for nonbase nodes, attempting to exclude undesired solutions (given that the simplex optimizes to find a max of ProdGas for multiple solutions). 
        GetMaxProdGasSplitResidualStatistics = 0
        For Each network In Networks
            For Each Node In network.ProducibleNonbaseNodes
                Dim SplitFractionResidual As Double = Node.SplitProdGasFractionResidual
                If GetMaxProdGasSplitResidualStatistics < SplitFractionResidual Then GetMaxProdGasSplitResidualStatistics = SplitFractionResidual
            Next
        Next
    End Function

    Friend Function GetMaxSplitSingleVariableFractionResidualStatistics() As Double
        'return Max of single variable split residuals for nonbase nodes
        GetMaxSplitSingleVariableFractionResidualStatistics = 0
        For Each network In Networks
            For Each Node In network.ProducibleNonbaseNodes
                Dim SplitFractionResidual As Double = Node.SplitSingleVariableFractionResidual
                If GetMaxSplitSingleVariableFractionResidualStatistics < SplitFractionResidual Then GetMaxSplitSingleVariableFractionResidualStatistics = SplitFractionResidual
            Next
        Next
    End Function

    Friend ReadOnly Property SalesIncrementForecasts As ReadOnlyCollection(Of ForecastOfIncrementalSales)
        Get
            Dim ReadOnlySalesIncrementForecasts As ReadOnlyCollection(Of ForecastOfIncrementalSales) = Nothing
            If Not m_SalesIncrementForecasts Is Nothing Then ReadOnlySalesIncrementForecasts = m_SalesIncrementForecasts.AsReadOnly
            Return ReadOnlySalesIncrementForecasts
        End Get
    End Property

    ''' <summary>
    ''' Links the tranches into a chain. Each tranche's base is the previous one and the first has
    ''' none, while the rollup forecast takes the last tranche as its base.
    ''' </summary>
    Friend Sub SetUpRollup()
        m_SalesIncrementForecasts = New List(Of ForecastOfIncrementalSales)
        Dim PreviousForecastDefinition As ForecastDefinition = Nothing
        ' One incremental sales forecast is made for each sales point.
        For Each SalesPoint As Node In SalesPointNodes
            Dim SalesForecast As New ForecastOfIncrementalSales(SalesPoint)
            m_SalesIncrementForecasts.Add(SalesForecast)
        Next
        For Each TrancheForecast As ForecastDefinition In Forecast.GetRollupTrancheForecasts
            TrancheForecast.m_BaseForecastDefinitionInRollUp_USE_ONLY_IN_FORECASTING = PreviousForecastDefinition
            TrancheForecast.VerifyRollupSetup()
            If Not PreviousForecastDefinition Is Nothing Then PreviousForecastDefinition.m_ForecastDefinitionWithMeAsBaseInRollUp_USE_ONLY_IN_FORECASTING = TrancheForecast
            PreviousForecastDefinition = TrancheForecast
        Next
        Forecast.m_BaseForecastDefinitionInRollUp_USE_ONLY_IN_FORECASTING = PreviousForecastDefinition
        Forecast.VerifyRollupSetup()
    End Sub

    Friend Sub FinishRollUp()
        Dim xSalesForecasts As ReadOnlyCollection(Of ForecastOfIncrementalSales) = SalesIncrementForecasts
        ' Sales points are processed in parallel, so each sales forecast must touch only its own
        ' data.
        Parallel.ForEach(xSalesForecasts, Sub(xSalesForecast)
                                              xSalesForecast.CalculateIncrementalSalesReportingProfileFromWells()
                                              xSalesForecast.WritePropertiesAndIncrementalProfilesToDatabase()
                                          End Sub)
    End Sub

    ''' <summary>
    ''' With output only to the database, runs are freed as soon as possible. The base is deleted
    ''' once no difference forecast uses it and its own rollup is done. This run is deleted only
    ''' after the tranche using it as base has finished. Otherwise that tranche deletes this run
    ''' later as its base.
    ''' </summary>
    Friend Sub RollUpThisTranche()
        Dim BaseRun As ForecastRun = BaseForecastRunInRollup
        RollUpThisTranche_Execution()
        ' Cleared before the deletion checks, so the next tranche can see this one as finished.
        IsAwaitingCompletionOfRollupOfThisTranche = False
        SubmitLogMessages()
        If ParentModel.ForecastOutputOption = Model.ForecastOutputOptions.OnlyToDatabase Then
            'Deal with situation where computer RAM cannot hold all tranches of a rollup simultaneously, and therefore program has to calculate + write each tranche separately to the database, and then reload each one separately after 
            If Not BaseRun Is Nothing Then
                If BaseRun.Forecast.GetEnabledDifferenceForecastsThatUseMe.Count = 0 And Not BaseRun.IsAwaitingCompletionOfRollupOfThisTranche And Not BaseRun.Forecast.IsStandardOrRollupForecastsWithVariants Then
                    BaseRun.Forecast.DeleteForecastRun()
                End If
            End If
            If Not Forecast.IsRollup Then
                Dim RunWithMeAsBase As ForecastRun = ForecastRunWithMeAsBaseInRollup
                If Forecast.GetEnabledDifferenceForecastsThatUseMe.Count = 0 And Not Forecast.IsStandardOrRollupForecastsWithVariants Then
                    If Not RunWithMeAsBase Is Nothing Then
                        If Not RunWithMeAsBase.IsAwaitingCompletionOfRollupOfThisTranche Then
                            Forecast.DeleteForecastRun()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sales points allocating by flow from well to node gather their wells' path profiles during
    ''' the calculation; those allocating by wellhead rates get them here, shared from their own
    ''' sales, so that every sales point holds what each well of the tranche brings it.
    ''' </summary>
    Private Sub RollUpThisTranche_Execution()
        For Each SalesPoint As Node In SalesPointNodes
            If SalesPoint.SalesAllocationMethod = Node.SalesAllocationMethods.WellHeadRates Then
                Dim Wells As New List(Of Well)
                For Each Lower As Node In SalesPoint.AllLowerNodes
                    If TypeOf Lower Is Well AndAlso CType(Lower, Well).IsIncludedInForecast Then Wells.Add(CType(Lower, Well))
                Next
                SalesPoint.SetPathProfilesForWellsInTrancheFromWellheadRates(Wells)
            End If
        Next
    End Sub

    Private Sub ExecuteCalculationQueueAction() Implements IForecastCalculation.ExecuteCalculationQueueAction
        RollUpThisTranche()
    End Sub

    ''' <summary>
    ''' Material-balance reservoirs restart from their initial in-place volumes. They are then split
    ''' into connected groups, and each group is calculated through history.
    ''' </summary>
    Private Sub CalculatePressuresDuringHistory()
        PartitionOfConnectedReservoirsWithMaterialBalance = New List(Of Reservoir.SetOfConnectedReservoirs)
        Dim TemporaryListOfReservoirsWithMaterialBalance As New HashSet(Of Reservoir) 'used for dividing into separate sets of connected reservoirs
        For Each Reservoir As Reservoir In Reservoirs
            If Reservoir.ForecastProperties.MaterialBalance.UseForReservoirPressure Then
                'setup
                TemporaryListOfReservoirsWithMaterialBalance.Add(Reservoir) 'add reservoir to list
                'start from initial conditions (e.g. for HM curve). 
                With Reservoir.ForecastProperties.MaterialBalance
                    .OIP = .STOIIP
                    .GIP = .GIIP
                    .WIP = .WIIP
                    .Update()
                End With
            End If
        Next
        ' TakeGroupOfConnectedReservoirs must remove every reservoir it takes from the set, or
        ' this loop never ends.
        While TemporaryListOfReservoirsWithMaterialBalance.Count > 0
            'take a group of connected reservoirs off the list and add to a new setOfreservoirs which creates and opens in Navigator window
            Dim SetOfReservoirs As New Reservoir.SetOfConnectedReservoirs
            PartitionOfConnectedReservoirsWithMaterialBalance.Add(SetOfReservoirs)
            SetOfReservoirs.TakeGroupOfConnectedReservoirs(TemporaryListOfReservoirsWithMaterialBalance.First, TemporaryListOfReservoirsWithMaterialBalance)
        End While

        For Each Partition As Reservoir.SetOfConnectedReservoirs In PartitionOfConnectedReservoirsWithMaterialBalance
            Partition.CalculatePressuresDuringHistory()
        Next
    End Sub

    ''' <summary>
    ''' Can be called repeatedly with later UpToDate values. Each call resumes from
    ''' m_CurrentTimeStepIndex, and setup runs only while no step has completed. Results are written
    ''' and completion logged only once UpToDate reaches the model's EndDate.
    ''' </summary>
    Public Sub CalculateSingleCase(Optional UpToDate As DateTime = #1/1/9999#)
        Try
            'and plant modifications that might affect plant status or flow arrangement are set to happen

            Dim LinearEquationSolutionTime As New TimeSpan(0)
            Dim InitialisationTime As New TimeSpan(0)

            CalculationInProgress = True
            ErrorEncounteredDuringCalculation = False
            IsFinishedTimeStepping = False
            Dim Mark As Date = Now
            m_TimeSpentOnWritingToDatabase = New TimeSpan(0)
            Dim NewMark As Date
            Dim CumPressureValuesWrittenToDb As Integer

            'This sets up lists of activites for the forecast, rather than repeating functions to generate these multiple times during calculations which takes time.
            'SETUP CALCULATION
            If m_LastCompletedTimeStepIndex = 0 Then
                'this ensures start of calculation sub is only run once

                Dim StartLogEntry As New Utilities.LogEntry With {.AboutRun = Me, .TextOfEntry = "START Of CALCULATION For Forecast '" + Name + "'"}
                StartLogEntry.WriteAndClear()

                SetDateOfEndOfDuplicationOfBaseForecast() 'Determines if/when forecast starts differing from corresponding forecast in a rollup definition.

                For Each network In Networks
                    network.Initialise()
                Next

                Dim TotalWellCount As Integer
                For Each reservoir As Reservoir In Reservoirs
                    reservoir.Initialise()
                    TotalWellCount += reservoir.WellSegments.Count
                Next
                ' A model without wells stops here with error 5010, before any step runs.
                If TotalWellCount = 0 Then Err.Raise(5010, "FUTURE.Run.Calculate", "FUTURES - " & Name & ".Calculate - There are no wells In the current model.")

                For Each InterTankFlow In InterTankFlows
                    InterTankFlow.Initialise()
                Next

                For Each Connector As Connector In Connectors
                    Connector.Initialise()
                Next

                'Extend Reservoir pressures into history if necessary
                CalculatePressuresDuringHistory()

                'set up adjusted BHP linear tables and constant WHP for wells
                For Each HCField In HCFields
                    HCField.Initialise()
                Next

                'set defaultdatums for wells
                For Each reservoir As Reservoir In Reservoirs
                    For Each Well As Well In reservoir.WellSegments
                        Well.SetReservoirWellDatumShiftFactor()
                    Next
                Next

                'reporting groups
                For Each ReportingGroup In ReportingGroups
                    ReportingGroup.Initialise()
                Next

                'projects
                ActiveProjects = New List(Of Project)
                For Each project As Project In Projects
                    project.Initialise()
                    If project.IncludedInForecast Then ActiveProjects.Add(project)
                Next

                'project groups
                ActiveProjectGroups = New List(Of ProjectGroup)
                For Each projectgroup In ProjectGroups
                    projectgroup.Initialise()
                    If projectgroup.IncludedInForecast Then ActiveProjectGroups.Add(projectgroup)
                Next

                'spreadsheet outputs set to zero.
                For Each SpreadsheetCalculation In SpreadsheetCalculations
                    For Each output In SpreadsheetCalculation.SpreadsheetOutputs
                        output.Initialise()
                    Next
                Next

                'Categories
                For Each Category In Categories
                    Category.Initialise()
                Next

                'This ensures start of calculation ends here.
                NewMark = Now
                InitialisationTime = NewMark - Mark
                Mark = NewMark
            End If

            ' Fetched once per call, so the list used for impact writes below stays fixed during
            ' stepping.
            Dim ModificationList As ReadOnlyCollection(Of Activity) = GetActivities()

            'START CALCULATIONS
            While m_CurrentTimeStepIndex < NumberOfCalculationSteps AndAlso TimeStepArray(m_CurrentTimeStepIndex) < UpToDate
                'We need to know which implementations and terminations to do first and last. This sub does this thru the creation of 3 lists: OverwrittenPlannedChangesList, Curbs in weight order allowing changes of cumulative weight second and those with termination date overwriting, terminationsList containing terminations of individual plannedchanges and curbs in order.  
                'NOTE - modifications which come into effect at end of selected period are not carried out to ensure budget remains as originally agreed. In particular pressure budget in which no wells are shut in due to pressure cut off during the forecast period, yet should start to fall below cut off from the start of the next period


                'move the time index along and update pointer from Date() to time step
                m_CurrentTimeStepIndex += 1

                'NOTE THAT, ARRESTS CAUSED BY PRIMARY REPORT TIME STEPS WILL NOT BE TRIGGERED IN A SENSITIVITY OR OPTIMISATION RUN. 
                'FOR THIS REASON, ARRESTS ARE GENERALLY SEGREGATED AND CODED IN EACH CASE
                m_EncounteredCalculationExceptionInThisTimeStep = False
                ' Measured between array entries, so a step inserted at an exact date may cover a
                ' fractional number of days.
                m_TotalDaysInCurrentTimeStep = (TimeStepArray(m_CurrentTimeStepIndex) - TimeStepArray(m_CurrentTimeStepIndex - 1)).TotalDays
                ' Uses the original flags, so steps inserted for exact dates never raise this
                ' event.
                If OriginalReportStepFlags(m_CurrentTimeStepIndex) Then RaiseEventReportTimeStepStarted(New FutureEventArgs("(" & Date_EndOfCurrentTimeStep & ") - " & CaseName))

                'Set up List with all modifications that might affect calculation to set implementations first
                Dim ModificationsToImplement As New List(Of PlannedChange)
                Dim ModificationsToSkip As New List(Of PlannedChange)
                For Each Modification As PlannedChange In PlannedChanges
                    If Modification.WouldStartInThisCalculationStep Then
                        ModificationsToImplement.Add(Modification)
                    End If
                Next

                ' Changes run in order of TerminationDate, earliest first. Equal dates keep list
                ' order because the comparison is strict.
                While ModificationsToImplement.Count > 0
                    'Find modification with earliest date to then implement
                    Dim NextPlannedChangeToImplement As PlannedChange = ModificationsToImplement(0)
                    For Index = 1 To ModificationsToImplement.Count - 1
                        If ModificationsToImplement(Index).ForecastProperties.TerminationDate < NextPlannedChangeToImplement.ForecastProperties.TerminationDate Then NextPlannedChangeToImplement = ModificationsToImplement(Index)
                    Next
                    ' Excluded changes are not executed, but they still reach the skip list so
                    ' their impact can be calculated below.
                    If NextPlannedChangeToImplement.IsIncludedInForecast Then
                        ' The reverse change is prepared before execution so that the impact pass
                        ' can undo this change.
                        If Forecast.ReportImpactsFlag Then
                            NextPlannedChangeToImplement.SetupReverseChange()
                        End If
                        NextPlannedChangeToImplement.Exe_cute() 'this just implements the modification as scheduled without checking if any other modifications affect it. 
                        NextPlannedChangeToImplement.ExecuteMaxWellCountChange()
                    End If
                    ModificationsToImplement.Remove(NextPlannedChangeToImplement)
                    ' Inserting at the front leaves the list latest-first, so the impact pass
                    ' meets each node's last change first.
                    ModificationsToSkip.Insert(0, NextPlannedChangeToImplement)
                End While

                'Check if wellcount needs changing:
                For Each Curb As Curb In Curbs
                    Dim MaxWellCount As Double = Curb.ForecastProperties.MaxWellCount
                    ' NaN means the curb sets no well count limit.
                    If Not Double.IsNaN(MaxWellCount) AndAlso Curb.IsActiveInCurrentForecastSolution Then Curb.EntityForModification.ApplyMaxWellCount(MaxWellCount)
                Next

                For Each Network As Network In Networks
                    Network.ApplyMaxWellCounts()

                    'Changes may happen in this timestep to allow formerly shutin Wells to reopen, so now reopen Shutin nodes
                    Network.ReopenShutinNodes()
                    'update constraints files - needs to optimise the constraint updating process. 
                    For Each Node As Node In Network.Nodes
                        Node.UpdateActiveCurbsList()
                    Next
                    Network.UpdateNodeUptimes()
                    'NOTE that 'Hit Checks' 'are now done within the SIMPLEX procedure when required. 
                Next

                For Each reservoir As Reservoir In Reservoirs
                    reservoir.UpdatePotential()
                    For Each Well As Well In reservoir.WellSegments
                        Well.UpdateWellPotential()
                    Next
                Next

                ' Producibles are rebuilt after statuses and potentials change and before any
                ' solve.
                For Each Network As Network In GetNetworksWithProductionFirst()
                    Network.UpdateProduciblesCollections()
                Next

                For Each Network As Network In Networks
                    If Network.NetworkType = Network.NetworkTypeList.ftProduction Then
                        For Each Well As Well In Network.ProducibleBaseNodes
                            ' Infill acceleration is allocated once per well, in the first step in
                            ' which it is producible.
                            If Well.ProfileType = Well.ProfileTypes.Infill And Not Well.InfillAccelerationAllocated Then
                                Well.AllocateInfillAcceleratedUR()
                            End If
                        Next
                    End If
                Next

                'Perform calcs for Reserves impacts for wells drilled in this calculation step
                If Forecast.ReportImpactsFlag Then
                    ' While this is set, Solve skips failure analysis and constraint-hit checks.
                    m_IsCalculatingImpacts = True
                    For Each reservoir In Reservoirs
                        For Each Well In reservoir.WellSegments
                            If Well.WouldStartInThisCalculationStep And Not Well.OmitFromImpactReport Then
                                Dim NewStatus As NodeStates
                                ' The well's status is set opposite to its inclusion for the
                                ' reference solve, then restored. So the reference is the forecast
                                ' without an included well, or with an excluded one.
                                If Well.IsIncludedInForecast Then
                                    NewStatus = NodeStates.Enabled
                                    Well.ForecastProperties.Status = NodeStates.Disabled
                                Else
                                    NewStatus = NodeStates.Disabled
                                    Well.ForecastProperties.Status = NodeStates.Enabled
                                End If
                                Well.UpdateWellPotential()
                                Solve()
                                Well.TakeNoteOfReferenceNodesProduction()
                                Well.ForecastProperties.Status = NewStatus
                                Well.UpdateWellPotential()
                            End If
                        Next
                    Next

                    'Calc Reserves and well impact for Plannedchanges that do not alter the calculation dates of other plannedchanges. Those that do are skipped 
                    Dim ListOfNodesImpactFromBaseCalculated As New List(Of Node)
                    For Each PlannedChange As PlannedChange In ModificationsToSkip
                        If PlannedChange.OmitFromImpactReport Then Continue For
                        ' Only the first change per node in latest-first order gets an impact.
                        ' Later ones at the same node are marked overwritten and are not written
                        ' with the impacts.
                        If ListOfNodesImpactFromBaseCalculated.Contains(PlannedChange.NodeForModification) Then
                            PlannedChange.IsOverwrittenPlannedChange = True
                        Else
                            ListOfNodesImpactFromBaseCalculated.Add(PlannedChange.NodeForModification)
                            ' Included changes are reversed for the reference solve and re-applied
                            ' afterwards. Excluded ones are executed temporarily and then
                            ' reversed.
                            If PlannedChange.IsIncludedInForecast Then
                                PlannedChange.ApplyReverseChange()
                            Else
                                PlannedChange.SetupReverseChange()
                                PlannedChange.Exe_cute()
                            End If
                            PlannedChange.UpdateRelevantNodeUptimesAndWellPotentialsDuringImpactCalculations()
                            'temporarily switch on modification and solve:
                            Solve()
                            PlannedChange.TakeNoteOfReferenceNodesProduction()
                            If PlannedChange.IsIncludedInForecast Then
                                PlannedChange.Exe_cute()
                            Else
                                PlannedChange.ApplyReverseChange()
                            End If
                            PlannedChange.UpdateRelevantNodeUptimesAndWellPotentialsDuringImpactCalculations()
                        End If
                    Next
                    ListOfNodesImpactFromBaseCalculated.Clear()
                    ListOfNodesImpactFromBaseCalculated = Nothing

                    For Each Curb As Curb In Curbs
                        If Curb.WouldStartInThisCalculationStep Then
                            If Not Curb.OmitFromImpactReport Then
                                Dim NodeForModification As Node = Curb.NodeForModification
                                If Not NodeForModification Is Nothing Then
                                    ' Curbs on a node are toggled in that node's active list.
                                    ' Curbs on aggregates use IsInCalculationOfMyImpact instead.
                                    If Curb.IsIncludedInForecast Then
                                        NodeForModification.CurbsActiveThisCalculation.Remove(Curb)
                                    Else
                                        NodeForModification.CurbsActiveThisCalculation.Add(Curb)
                                    End If
                                    Curb.UpdateRelevantNodeUptimesAndWellPotentialsDuringImpactCalculations()
                                    Solve()
                                    Curb.TakeNoteOfReferenceNodesProduction()
                                    If Curb.IsIncludedInForecast Then
                                        NodeForModification.CurbsActiveThisCalculation.Add(Curb)
                                    Else
                                        NodeForModification.CurbsActiveThisCalculation.Remove(Curb)
                                    End If
                                    Curb.UpdateRelevantNodeUptimesAndWellPotentialsDuringImpactCalculations()
                                Else
                                    Curb.IsInCalculationOfMyImpact = True
                                    Curb.UpdateRelevantNodeUptimesAndWellPotentialsDuringImpactCalculations()
                                    Solve()
                                    Curb.TakeNoteOfReferenceNodesProduction()
                                    Curb.IsInCalculationOfMyImpact = False
                                    Curb.UpdateRelevantNodeUptimesAndWellPotentialsDuringImpactCalculations()
                                End If
                            End If
                        End If
                    Next
                    m_IsCalculatingImpacts = False
                End If

                'solve Flow and pressure using Simplex and checking for closing of Wells when needed.
                'If this timestep calculation is still to come, then get results from that calculation. 
                If IsUsingResultsFromBaseForecastInCurrentTimeStep Then
                    'get data from base model run:
                    Dim BaseForecastInRollUp As ForecastRun = BaseForecastRunInRollup

                    'These lines of 'hang on' are needed in case the base forecast has not yet finished running this step. NOTE that program would hang endlessy in this do loop in the percent calculation
                    While BaseForecastInRollUp.Forecast.AwaitingCompletionOfCalculations AndAlso Date_EndOfCurrentTimeStep > BaseForecastInRollUp.Date_StartOfCurrentTimeStep
                        ' Waits until the base has moved past this step's end, or has failed,
                        ' before its results are read.
                        System.Threading.Thread.Sleep(100)
                        If BaseForecastInRollUp.ErrorEncounteredDuringCalculation Then
                            Exit While
                        End If
                    End While

                    ' Profile rate arrays hold step 1 at index 0, hence the offset.
                    Dim BaseForecastTimestepIndex As Integer = CurrentTimeStepIndex - 1
                    For Each EntityWithProfile In AllEntityInModelWithForecastProfile
                        If Not EntityWithProfile.UsesSumOfWellsForProfiles Then
                            ' Entities are matched by name, since both runs are copies of the same
                            ' parent model.
                            Dim BaseEntityWithProfile As EntityInModelWithForecastProfile = BaseForecastInRollUp.EntityWithProfileFoundFromName(EntityWithProfile.Name)
                            EntityWithProfile.ReadSolutionValuesFromDatabaseProfile(BaseEntityWithProfile.ResultsProfile, BaseForecastTimestepIndex)
                        End If
                    Next

                    For Each Well As Well In WellElements()
                        Well.ReadResultsWithIncrementsSeparatedFromMeInBase(BaseForecastInRollUp, BaseForecastTimestepIndex)
                    Next
                Else
                    'calculate this calculation
                    If Not m_HasBeenSolved Then
                        ' The first solve of the run happens in impact mode, so a failure there is
                        ' neither analysed nor logged as an error.
                        m_IsCalculatingImpacts = True 'just to force it to calculate to check for convergence
                        Solve()
                        m_IsCalculatingImpacts = False
                    End If
                    ' A failed solve ends stepping. The code after the loop still trims profiles
                    ' and writes the completion log.
                    If Not Solve() Then 'check flag that simplex did converge: if so, carry on. If not exit the calculation. 
                        ErrorEncounteredDuringCalculation = True
                        Exit While
                    End If
                End If

                ' Flow-pressure relations are written only on report steps.
                If WriteResultsToDbFlag AndAlso m_ReportStepFlags(m_CurrentTimeStepIndex) Then
                    'Write database Flow and pressure data
                    NewMark = Now
                    LinearEquationSolutionTime = LinearEquationSolutionTime.Add(NewMark - Mark)
                    Mark = NewMark
                    CumPressureValuesWrittenToDb = CumPressureValuesWrittenToDb + WriteFlowPressureDataToDatabase()
                    NewMark = Now
                    AddToTimeSpentOnWritingToDatabase(NewMark - Mark)
                    Mark = NewMark
                End If

                If Forecast.IsVariantForecast Then
                    'ensures variant (which is not rollup) does not get too far ahead of base case for memory management purposes. 
                    Dim BaseCase As ForecastDefinition = Forecast.ParentStandardForecast
                    ' A variant waits until its standard forecast has started a step at or beyond
                    ' this step's end, so it never runs ahead of it.
                    While BaseCase.AwaitingCompletionOfCalculations AndAlso Date_EndOfCurrentTimeStep > BaseCase.ForecastRun.Date_StartOfCurrentTimeStep
                        System.Threading.Thread.Sleep(100)
                        If BaseCase.ForecastRun.ErrorEncounteredDuringCalculation() Then Exit While
                    End While
                End If

                'complete calculation
                'update cumulatives
                For Each Network As Network In Networks
                    For Each Node As Node In Network.Nodes
                        Node.UpdateCumulatives()
                    Next
                Next
                For Each ReportingGroup In ReportingGroups
                    ReportingGroup.UpdateCumulatives()
                Next

                'update material balance potentials
                For Each Reservoir As Reservoir In Reservoirs
                    Reservoir.UpdateCumulatives()
                Next

                'update material balance Pressures for reservoirs that are PressureTable reservoirs
                For Each Reservoir As Reservoir In Reservoirs
                    If Reservoir.ForecastProperties.MaterialBalance.UseForReservoirPressure Then
                        Reservoir.ForecastProperties.MaterialBalance.Update()
                    End If
                Next

                ' Inter-tank transfers are skipped for variant forecasts.
                If Not Forecast.IsVariantForecast Then
                    'transfers fluids over thruflows. Needs to divide time step into subintervals in case time step is long. 
                    'NOTE - THIS METHOD OF INTER-TANK FLOW CALCULATION OVER A TIME STEP DOES NOT APPLY FOR MODEL TIME STEPS OF LESS THAN 1 DAY - 
                    Dim NumberOfTanktransferIntervals As Integer
                    ' Assigning TotalDays to an Integer rounds to the nearest whole number, with
                    ' ties to even. Example: 30.4 days gives 30 intervals of about 1.013 days. 0.3
                    ' days gives 0, which is raised to 1 interval of 0.3 days.
                    NumberOfTanktransferIntervals = LengthOfCurrentTimeStep.TotalDays
                    If NumberOfTanktransferIntervals < 1 Then NumberOfTanktransferIntervals = 1
                    Dim DurationOfTankTransferInterval As Double
                    DurationOfTankTransferInterval = LengthOfCurrentTimeStep.TotalDays / NumberOfTanktransferIntervals
                    ' Flows for all tank pairs are computed before any tank is updated, so each
                    ' sub-interval starts from the same contents.
                    For SubintervalNumber As Integer = 1 To NumberOfTanktransferIntervals
                        'this is done unsteadily to ensure court is not exceeded without conditional testing on the size of tanks when calculated 
                        For Each InterTankFlow As InterTankFlow In InterTankFlows
                            InterTankFlow.CalculateFlowInCurrentStep(DurationOfTankTransferInterval)
                        Next

                        'update reservoir tanks
                        For Each InterTankFlow As InterTankFlow In InterTankFlows
                            InterTankFlow.UpdateTanksWithFlow()
                        Next

                    Next
                End If

                For Each InterTankFlow As InterTankFlow In InterTankFlows
                    InterTankFlow.UpdateCumulatives()
                Next

                For Each Connector As Connector In Connectors
                    Connector.UpdateCumulatives()
                Next

                For Each HCField In HCFields
                    HCField.UpdateCumulatives()
                Next

                For Each project As Project In ActiveProjects
                    project.UpdateCumulatives()
                Next

                For Each ProjectGroup As ProjectGroup In ActiveProjectGroups
                    ProjectGroup.UpdateCumulatives()
                Next

                For Each cat In Categories
                    cat.UpdateCumulatives()
                Next

                'Code to print impact calculations to database replaces, but retains, current 'committing function' in the forecast code to reduce connecting and disconnecting of database connection while retaining consistency with rest of code
                If Forecast.ReportImpactsFlag Then
                    Dim WellCalcTimeStepLength = (Date_EndOfCurrentTimeStep - Date_StartOfCurrentTimeStep).TotalDays
                    Dim CommandList As List(Of System.Data.IDbCommand)
                    For Each Modification As Activity In ModificationList
                        ' Overwritten and omitted modifications are not written.
                        If Modification.WouldStartInThisCalculationStep And Not Modification.IsOverwrittenPlannedChange And Not Modification.OmitFromImpactReport Then
                            If CommandList Is Nothing Then CommandList = New List(Of System.Data.IDbCommand)
                            Modification.WriteImpactToDatabase(CommandList)
                        End If
                    Next Modification
                    ' Commands go to the background writing queue, and nothing is queued when no
                    ' impact arose.
                    If CommandList IsNot Nothing Then
                        Database.SubmitToBackgroundWritingQueueIfPossible(CommandList, Nothing, Nothing, 0)
                    End If
                End If

                'change status of last completed calculation step
                m_LastCompletedTimeStepIndex = m_CurrentTimeStepIndex
                'Update spreadsheet calculations if they state that ouputs and inputs should be written straigh in after completion of every calculation step
                For Each SpreadsheetCalculation As SpreadsheetCalculation In SpreadsheetCalculations
                    If SpreadsheetCalculation.DatesForWriteRead = SpreadsheetCalculation.DatesForWriteReadOptions.FromExcelRange Then SpreadsheetCalculation.WriteAndReadNow()
                Next

                ' Reporting profiles are updated only on report steps. With compressed profiles,
                ' results reach the database only at the end.
                If m_ReportStepFlags(m_CurrentTimeStepIndex) Then
                    UpdateReportingProfiles()
                    If WriteResultsToDbFlag Then
                        WriteRecurrentPaymentsToDatabase()
                        If Not UseCompressedProfiles Then
                            NewMark = Now
                            LinearEquationSolutionTime = LinearEquationSolutionTime.Add(NewMark - Mark)
                            Mark = NewMark
                            CumPressureValuesWrittenToDb = CumPressureValuesWrittenToDb + WriteResultsToDatabase_Uncompressed()
                            NewMark = Now
                            AddToTimeSpentOnWritingToDatabase(NewMark - Mark)
                            Mark = NewMark
                        End If
                    End If
                    m_PreviousReportStepIndex = CurrentTimeStepIndex
                End If

                'Now check for in-flow opportunities shutting in
                For Each Network As Network In Networks
                    If Network.NetworkType = Network.NetworkTypeList.ftProduction Then
                        For Each Node As Node In Network.ProducibleNonbaseNodes
                            Node.CheckForAbandonment() 'Node is shut in is is flowing out of an abandoned node. 
                        Next
                        For Each Well As Well In Network.ProducibleBaseNodes
                            Well.CheckForAbandonment()
                        Next
                    End If
                Next

                NewMark = Now
                LinearEquationSolutionTime = LinearEquationSolutionTime.Add(NewMark - Mark)
                Mark = NewMark
                ' A cancellation leaves at once and skips the final writes and logs below.
                If ParentModel.CalculationCancelledByUser Then Exit Sub
            End While

            ' A partial run returns here with all state kept for the next call.
            If UpToDate < ParentModel.EndDate Then Exit Sub 'If we are still inside the range of the to up to date, then more calcualtions are still to come. No need to post results in database yet - do next lot of calculations first. 
            IsFinishedTimeStepping = True 'note that first, this denotes that the forecast is complete and does not require a rollup for this tranche
            ' Full output happens only when every step was calculated. After an early failure,
            ' only the profiles are trimmed.
            If m_CurrentTimeStepIndex = NumberOfCalculationSteps Then
                'Calculation completed	
                'Write outputs for spreadsheet calculations that output to to spreadsheet 		
                For Each SpreadsheetCalculation In SpreadsheetCalculations
                    If SpreadsheetCalculation.DatesForWriteRead = SpreadsheetCalculation.DatesForWriteReadOptions.FromExcelRange Then
                        For Each output In SpreadsheetCalculation.SpreadsheetOutputs
                            output.ReadFromSpreadsheet()
                        Next
                    Else 'else write and read for all dates lines following are needed to write and read all spreadsheetcalculations which output to same sheet. Many objects could be allocated in one go if they all write to a particular sheet and Output Row/Column.
                        SpreadsheetCalculation.WriteAndReadForAllDates()
                    End If
                Next

                m_CurrentTimeStepIndex = NumberOfCalculationSteps 'ensures index is set to the end of the time step array rather than one above the end now index is finalized. 

                'Final properties calculations as follows, every time step is a profile point, and calculation is complete. Update profiles and write to database.
                UpdateReportingProfiles()
                ' Merging and trimming run after the final reporting update and before any write.
                MergeCalculatedHistoryAndReportProfiles()
                TrimReportingProfiles()


                WriteRecurrentPaymentsToDatabase()
                'Write results that are to be exported to worksheet's to worksheet. 				
                For Each SpreadsheetCalculation In SpreadsheetCalculations
                    For Each output In SpreadsheetCalculation.SpreadsheetOutputs
                        output.ResultsProfile.RatesCalculatedFromCumulatives = True
                    Next
                    If SpreadsheetCalculation.SaveAtEndOfCalculationFlag Then SpreadsheetCalculation.SaveSpreadsheet()
                    SpreadsheetCalculation.DisposeOfSsgWorkbook()
                Next

                If WriteResultsToDbFlag Then
                    If UseCompressedProfiles Then
                        CumPressureValuesWrittenToDb = CumPressureValuesWrittenToDb + WriteResultsToDatabase_Compressed()

                    Else
                        CumPressureValuesWrittenToDb = CumPressureValuesWrittenToDb + WriteResultsToDatabase_Uncompressed()
                    End If
                    ' One-off costs are written once, at the end of the run.
                    WriteOneOffCostsToDatabase() 'one off costs are not written if run is sensitivity or optimisation

                    For Each SpreadsheetCalculation In SpreadsheetCalculations 'need to have only one spreadsheet calculation defined per output sheet. Relpace current double loop to include all outputs from all sample sizes at once.   
                        For Each Output In SpreadsheetCalculation.SpreadsheetOutputs
                            Output.WriteResultsToDatabase()
                        Next
                    Next
                    AddToTimeSpentOnWritingToDatabase(Now - Mark)
                End If


                If ExecuteSpreadsheetExportsFlag Then
                    ExecuteSpreadsheetExports()
                End If

            Else
                TrimReportingProfiles()
            End If


            'final calcs etc
            Dim CompletedLogEntry As New Utilities.LogEntry With {.AboutRun = Me, .AlsoWriteStatusBar = True, .TextOfEntry = "Forecast '" + Name + "' calculation completed."}
            CompletedLogEntry.WriteAndClear()

            Dim TempLogEntry As New Utilities.LogEntry
            TempLogEntry.AboutRun = Me
            ' If no linear solution was run, the averages show NaN, since Double division by zero
            ' does not throw.
            TempLogEntry.TextOfEntry = "Time spent on solver = " & FutureApp.LongFormatTimeSpan(m_SumOfLinearSolverTime) & " (" & m_nLinearSolutionsRun.ToString & " linear solutions run). Average # variables = " & CDbl(m_SumOfVariableCounts) / CDbl(m_nLinearSolutionsRun) & ". Average # constraints = " & CDbl(m_SumOfConstraintCounts) / CDbl(m_nLinearSolutionsRun) & ". Time spent on initialisation = " & FutureApp.LongFormatTimeSpan(InitialisationTime) & ". Time spent on calculation = " & FutureApp.LongFormatTimeSpan(LinearEquationSolutionTime) & ". Time spent on submitting results to database queue = " & FutureApp.LongFormatTimeSpan(TimeSpentOnWritingToDatabase)
            TempLogEntry.WriteAndClear()

            Dim ThisDatabaseRun As DatabaseRun = Database.DatabaseRunFromId(ID)
            ThisDatabaseRun.SubmitProfilesWriteCompleteCommand()

            If WriteResultsToDbFlag Then ThisDatabaseRun.UpdateSizeOfSpectreOrForecastToDB(CumPressureValuesWrittenToDb)
            ThisDatabaseRun = Nothing
            SubmitLogMessages()
            CalculationInProgress = False
        Catch ex As Exception

            CalculationInProgress = False
            ErrorEncounteredDuringCalculation = True

            ' On failure, compressed profiles are still trimmed and written so that partial
            ' results reach the database before the exception is rethrown.
            If UseCompressedProfiles Then
                TrimReportingProfiles()
                If WriteResultsToDbFlag Then
                    WriteResultsToDatabase_Compressed()
                End If
            End If
            SubmitLogMessages()
            Throw
        End Try
    End Sub

    Public Overrides Property ExecuteSpreadsheetExportsFlag As Boolean
        Get
            Return ParentModel.ExecuteSpreadsheetExportsFlag
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException("Currently, this property is designed to be set only at the Model level, not the Forecast level")
        End Set
    End Property

    Public Overrides Property IsReportingDiagnostics As Boolean
        Get
            Return ParentModel.IsReportingDiagnostics
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException("Currently, this property is designed to be set only at the Model level, not the Forecast level")
        End Set
    End Property

    Private Sub SubmitLogMessages()
        SqlInsertionForLogEntries.SubmitGroup()
    End Sub

    Friend Overrides ReadOnly Property WriteResultsToDbFlag As Boolean
        Get
            ' Results are written only when both the model and the forecast allow it.
            Return ParentModel.WriteResultsToDbFlag And Forecast.WriteResultsToDbFlag
        End Get
    End Property

    Public Function GetDatabaseProductionProfilesForAllWells() As List(Of DatabaseProductionProfile)
        Dim ListOfProfiles As New List(Of DatabaseProductionProfile)
        For Each Reservoir As Reservoir In Reservoirs
            For Each Well As Well In Reservoir.WellSegments
                If Well.ForecastProperties.Status <> NodeStates.Disabled And Not Well.ForecastProperties.Status = NodeStates.AncestorDisabled Then
                    ' The profile shares this run's TimeStepArray; arrays are references, so no
                    ' copy is made.
                    Well.ResultsProfileForReporting.DatesArray = TimeStepArray
                    ListOfProfiles.Add(Well.ResultsProfileForReporting)
                End If
            Next
        Next
        Return ListOfProfiles
    End Function

    Friend ReadOnly Property AllEntityInModelWithForecastProfile As List(Of EntityInModelWithForecastProfile)
        Get
            ' Built on first use and then cached.
            If m_AllEntityInModelWithForecastProfiles Is Nothing Then m_AllEntityInModelWithForecastProfiles = GetAllEntityInModelWithForecastProfile
            Return m_AllEntityInModelWithForecastProfiles
        End Get
    End Property

    Public Function GetWellsWithIncrementalProfilesSortedByDateOnProduction() As List(Of WellProperties)
        Dim ListOfIncrementalWellProperties As New List(Of WellProperties)
        For Each Reservoir As Reservoir In Reservoirs
            For Each Well As Well In Reservoir.WellSegments
                If Well.IsIncrementalProfile Then
                    If Well.ForecastProperties.Status = NodeStates.Enabled Then
                        ListOfIncrementalWellProperties.Add(Well.ForecastProperties)
                    End If
                End If
            Next
        Next
        ' The order relies on WellProperties' own comparison.
        ListOfIncrementalWellProperties.Sort()
        Return ListOfIncrementalWellProperties
    End Function

    Public Overrides ReadOnly Property TimeSteps As SetOfTimeStepsSpecifications
        Get
            If ParentModel IsNot Nothing Then Return ParentModel.TimeSteps Else Return MyBase.TimeSteps
        End Get
    End Property

    Friend Sub CreateModificationRepeats()
        'This sub checks if repeats have been requested for plannedchanges or curbs. The code then creates a new modification with a name equal to the origianl modification name, with daet appended. 
        'The new modification has all the properties of the original modification, with start dates the same as the end date adjusted by the repeat time unit, until the repeat end date specified is reached or passed. 
        Dim ModList As New List(Of Modification)
        For Each Mod0 As PlannedChange In PlannedChanges
            If Mod0.IsIncludedInForecast And Mod0.ForecastProperties.RepeatInterval > 0 Then ModList.Add(Mod0)
        Next
        For Each Mod0 As Curb In Curbs
            If Mod0.IsIncludedInForecast And Mod0.ForecastProperties.RepeatInterval > 0 Then ModList.Add(Mod0)
        Next

        ' ModList is built before any copy is made, so the copies are not repeated themselves.
        For Each Modification0 In ModList
            Dim i As Integer
            Dim NewDate As Date
            Dim DateIntervalSpec As String
            Dim ModProp As ModificationProperties
            Dim IsPlannedChange As Boolean
            If TypeOf Modification0 Is PlannedChange Then
                ModProp = DirectCast(Modification0, PlannedChange).ForecastProperties
                IsPlannedChange = True
            Else
                ModProp = DirectCast(Modification0, Curb).ForecastProperties
                Dim ModCurb As Curb = Modification0
                IsPlannedChange = False
            End If
            With ModProp
                Select Case .RepeatTimeUnit
                    Case DateInterval.Day : DateIntervalSpec = "d"
                    Case DateInterval.Month : DateIntervalSpec = "m"
                    Case DateInterval.Year : DateIntervalSpec = "yyyy"
                End Select
                i = 0
                Do
                    i += 1
                    If IsPlannedChange Then
                        ' Offsets are i*interval from the original date, not from the previous
                        ' copy, so month-end clamping does not build up. Example: start at month
                        ' 0, interval 3 months, end at month 9 gives copies at months 3 and 6.
                        ' Month 9 is not before the end, so it stops.
                        NewDate = DateAdd(DateIntervalSpec, i * .RepeatInterval, .TerminationDate)
                    Else
                        ' Planned changes repeat from their TerminationDate. Curbs repeat from
                        ' their ImplementationDate and keep their original duration.
                        NewDate = DateAdd(DateIntervalSpec, i * .RepeatInterval, .ImplementationDate)
                    End If
                    If NewDate < .RepeatEndDate Then
                        If IsPlannedChange Then
                            Dim NewPlannedChange As New PlannedChange(Me, Modification0.Name & "_" & ToFUTUREStoredDateAndTimeFormat(NewDate))
                            Modification0.CopySettingsTo(NewPlannedChange)
                            'remove activity group memberships
                            If Not NewPlannedChange.ActivityGroup Is Nothing Then NewPlannedChange.ActivityGroup = Nothing
                            NewPlannedChange.EntityForModification = Modification0.EntityForModification
                            NewPlannedChange.ForecastProperties.TerminationDate = NewDate
                        Else
                            Dim NewCurb As New Curb(Me, Modification0.Name & "_" & ToFUTUREStoredDateAndTimeFormat(NewDate))
                            Modification0.CopySettingsTo(NewCurb)
                            'remove activity group memberships
                            If Not NewCurb.ActivityGroup Is Nothing Then NewCurb.ActivityGroup = Nothing
                            ' Copies stay out of stochastic durations, so their dates remain
                            ' fixed.
                            NewCurb.InStochasticDurations = False
                            Dim TimeSpan As TimeSpan = NewCurb.ForecastProperties.TerminationDate - NewCurb.ForecastProperties.ImplementationDate
                            NewCurb.EntityForModification = Modification0.EntityForModification
                            NewCurb.ForecastProperties.ImplementationDate = NewDate
                            NewCurb.ForecastProperties.TerminationDate = NewDate.Add(TimeSpan)
                        End If
                    End If
                Loop Until NewDate >= .RepeatEndDate
            End With
        Next
    End Sub

    Public Overridable ReadOnly Property Forecast() As ForecastDefinition
        Get
            Return m_ForecastDefinition
        End Get
    End Property

    Friend Overrides Sub AddToTimeSpentOnWritingToDatabase(TimeSpanToAdd As TimeSpan)
        MyBase.AddToTimeSpentOnWritingToDatabase(TimeSpanToAdd)
        If Not ParentModel Is Nothing Then ParentModel.AddToTimeSpentOnWritingToDatabase(TimeSpanToAdd)
    End Sub

    Public Overrides Sub RaiseEventReportTimeStepStarted(CalcProgressEventArgs As FutureEventArgs)
        ParentModel.RaiseEventReportTimeStepStarted(CalcProgressEventArgs)
    End Sub

    ''' <summary>
    ''' Repeats the disabling of excluded wells and zeroing of their work that SetupFromParentModel
    ''' does, for runs opened from the database.
    ''' </summary>
    Public Overloads Sub OpenAndReadDbRun(ByVal DbRunToOpen As DatabaseRun, Case_Definition As ForecastDefinition)
        m_ForecastDefinition = Case_Definition
        m_ParentScenario = Case_Definition.ScenarioRun
        'Read in all properties for the run from the parent model
        OpenAndReadDbRun(DbRunToOpen, False)

        'copies description
        Description = Case_Definition.Description

        'Turn off wells which are turned off. - disabled wells are disabled FOR the forecast. 
        For Each reservoir As Reservoir In Reservoirs
            For Each well As Well In reservoir.WellSegments
                If Not well.IsIncludedInForecast Then
                    well.ForecastProperties.Status = NodeStates.Disabled
                    If Not well.ForecastProperties.ImplementationWork Is Nothing Then
                        If Not well.ForecastProperties.ImplementationWork.ParentSequenceProperties.WorkSequence.KeepScheduleDuringCalculation Then well.ForecastProperties.ImplementationWork.Duration = 0
                    End If
                End If
            Next
        Next

        For Each Modification In GetModifications()
            If Not Modification.IsIncludedInForecast Then
                Dim Props As ModificationProperties = Modification.ScenarioEntities(0)
                If Not Props.ImplementationWork Is Nothing Then
                    If Not Props.ImplementationWork.ParentSequenceProperties.WorkSequence.KeepScheduleDuringCalculation Then Props.ImplementationWork.Duration = 0
                End If

            End If
        Next
    End Sub  'OpenAndReadDbRun


    ''' <summary>
    ''' Create properties for the run: A Scenario object and Properties for all entities
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Function CreateScenariosOrForecastProperties() As Integer
        Dim TempScenario As New Scenario(Me)
        CreateScenariosOrForecastProperties = TempScenario.OpenAndReadDbRun(Forecast.ScenarioRun(False))
    End Function

    Public Overrides ReadOnly Property Database() As FUTUREDatabase
        Get
            If ParentModel IsNot Nothing Then Return ParentModel.Database Else Return Nothing
        End Get
    End Property

    Public Overridable ReadOnly Property CaseName() As String
        Get
            Return Forecast.Name
        End Get
    End Property

    Public Overrides ReadOnly Property RunTypeAsString() As String
        Get
            Return "Forecast"
        End Get
    End Property

    Public Overrides ReadOnly Property MeAsForecastRun As ForecastRun
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property ParentScenario As Scenario
        Get
            Return m_ParentScenario
        End Get
    End Property

    Public Sub GetOtherScenarioForBracketInReservesProbability(IndividualCumProb As Double)
        m_OtherScenarioForBracketInReservesProbability = Nothing
        Dim OtherScenarioForBracketInReservesProbability As Scenario = Nothing
        ' ThisCumProb is the signed distance of the target probability from this run's scenario.
        Dim ThisCumProb As Double = IndividualCumProb - ParentScenario.ReservesProbability
        Dim BestSoFar As Double = Double.MaxValue
        For Each Scenario As Scenario In ParentModel.ScenariosInOrderOfIncreasingReservesProbability
            If Not Scenario Is ParentScenario Then
                ' (S - target) * (target - this) is positive only when scenario S lies beyond the
                ' target on the far side from this scenario, so the two bracket it. The smallest
                ' positive product picks the nearest such S. Example: this scenario at 0.5, target
                ' 0.6, others at 0.7 and 0.9 give 0.01 and 0.03, so 0.7 is chosen.
                Dim CombinedCumProb As Double = (Scenario.ReservesProbability - IndividualCumProb) * ThisCumProb
                If CombinedCumProb > 0 And CombinedCumProb < BestSoFar Then
                    OtherScenarioForBracketInReservesProbability = Scenario
                    BestSoFar = CombinedCumProb
                End If
            End If
        Next
        ' Stays Nothing when the target equals this scenario's probability, since every product is
        ' then zero, or when no other scenario lies beyond the target.
        m_OtherScenarioForBracketInReservesProbability = OtherScenarioForBracketInReservesProbability
    End Sub

    Public ReadOnly Property OtherScenarioForBracketInReservesProbability As Scenario
        Get
            Return m_OtherScenarioForBracketInReservesProbability
        End Get
    End Property

    Public Overrides Property Name As String
        Get
            ' The run name is the parent model's name, then an underscore, then the case name. The
            ' setter ignores its value.
            If ParentModel IsNot Nothing Then Return ParentModel.Name + "_" + CaseName Else Return CaseName
        End Get
        Set(value As String)

        End Set
    End Property

    Friend Sub DeleteUnneededProfiles()
        For Each Entity In AllEntityInModelWithForecastProfile
            Entity.DeleteUnneededProfiles()
        Next
    End Sub

    ''' <summary>
    ''' The following is an overloaded deletion method used specifically for deleting Forecast copies in a Sensitivity. 
    ''' As this deletes all children and disposes of all other objects that are created by the calculations.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Delete()
        ' Sales forecasts are deleted before the base model deletion runs.
        m_ParentScenario = Nothing
        m_ForecastDefinition = Nothing
        If m_SalesIncrementForecasts IsNot Nothing Then
            For Each SalesForecast As ForecastOfIncrementalSales In m_SalesIncrementForecasts
                SalesForecast.Delete()
            Next
            m_SalesIncrementForecasts.Clear()
            m_SalesIncrementForecasts = Nothing
        End If

        MyBase.Delete()
    End Sub

    Friend Sub ReadPropertiesFromParentModel()
        ' read the ParentModel model's properties that are needed to set up a forecast
        'note - this is a distinction from the Model's own properties (e.g. NPV) which would want to be calculated for the forecast 
        Source = ParentModel.ID
        FolderID = ParentModel.FolderID
        If ParentModel.Units = "Metric" Then 'Set units for run 
            SetMetricUnits()
        End If
        SetCurrencyString(ParentModel.CurrencyString)
        SetTrackOilAndGasComposition(ParentModel.TrackOilAndGasComposition)
        SetUseProdPerCalDayInDeclineChart(ParentModel.UseProdPerCalDayInDeclineChart)
        SetUseExactDatesForNewWellsEtc(ParentModel.UseExactDatesForNewWellsEtc)
        UseReportStepsForNewWellsEtc = ParentModel.UseReportStepsForNewWellsEtc
        UseCompressedProfiles = ParentModel.UseCompressedProfiles
        AdjTableLinearInterpolationInLiquid = ParentModel.AdjTableLinearInterpolationInLiquid
        UseProjectGroups = ParentModel.UseProjectGroups
        UseProjectGroupsOverriding = ParentModel.UseProjectGroupsOverriding
        PrimaryWellControlIsAlwaysProdModelRates = ParentModel.PrimaryWellControlIsAlwaysProdModelRates
        HistoricalSpectreID = ParentModel.HistoricalSpectreID
        WellTestSpectreID = ParentModel.WellTestSpectreID
        EntityReservesCorrelation = ParentModel.EntityReservesCorrelation
        LowerGroupReservesCorrelation = ParentModel.LowerGroupReservesCorrelation
        TopGroupReservesCorrelation = ParentModel.TopGroupReservesCorrelation
        EntityRatesCorrelation = ParentModel.EntityRatesCorrelation
        LowerGroupRatesCorrelation = ParentModel.LowerGroupRatesCorrelation
        TopGroupRatesCorrelation = ParentModel.TopGroupRatesCorrelation
        EntityTimeCorrelation = ParentModel.EntityTimeCorrelation
        LowerGroupTimeCorrelation = ParentModel.LowerGroupTimeCorrelation
        TopGroupTimeCorrelation = ParentModel.TopGroupTimeCorrelation
        UdfName = ParentModel.UdfName
        UdfType = ParentModel.UdfType

        'note, for ref and temp RFTs, not needed as these values are needed only for input data. 
        KscfGasPerBoe = ParentModel.KscfGasPerBoe
        LinearSolver = ParentModel.LinearSolver
    End Sub

    Friend Sub WriteOneOffCostsToDatabase()
        'fixed costs are not written for optimisation or sensitivity runs:
        Dim SqlInsertionForPayments As New SqlInsertion(Database)
        ' Fields are declared once. Each row only changes values and adds them to the group, which
        ' is submitted once at the end.
        With SqlInsertionForPayments
            .TableName = "PaymentsMade"
            .AddField("Run", ID, FutureDataType.ftString)
            .AddField("PaymentName", Nothing, FutureDataType.ftString)
            .AddField("DatePoint", Nothing, FutureDataType.ftDate)
            .AddField("EntityName", Nothing, FutureDataType.ftString)
            .AddField("CashFlow", Nothing, FutureDataType.ftString)
            .AddField("CurrencyUnit", Nothing, FutureDataType.ftString)
            .AddField("CashAmount", Nothing, FutureDataType.ftdouble)
        End With


        For Each Activity In GetActivitiesAndActivityGroups()
            ' Writes included activities whose cost is nonzero and not NaN and whose termination
            ' date falls from StartDate to EndDate inclusive.
            If Activity.IsIncludedInForecast And Activity.ForecastProperties.TerminationDate <= EndDate And Activity.ForecastProperties.TerminationDate >= StartDate And Not Double.IsNaN(Activity.ForecastProperties.Cost) And Not Activity.ForecastProperties.Cost = 0 Then
                If Activity.Project Is Nothing Then
                    SqlInsertionForPayments.ChangeValue("PaymentName", "Project=Unassigned")
                Else
                    SqlInsertionForPayments.ChangeValue("PaymentName", Activity.Project.Name)
                End If
                SqlInsertionForPayments.ChangeValue("DatePoint", Activity.ForecastProperties.TerminationDate)
                SqlInsertionForPayments.ChangeValue("EntityName", Activity.Name)
                SqlInsertionForPayments.ChangeValue("CashFlow", Activity.ForecastProperties.CashFlowName)
                SqlInsertionForPayments.ChangeValue("CurrencyUnit", Activity.ForecastProperties.CurrencyUnit)
                SqlInsertionForPayments.ChangeValue("CashAmount", Activity.ForecastProperties.Cost)
                SqlInsertionForPayments.SubmitCurrentValuesToGroup()
            End If
        Next

        Dim namesofotherworkitems As Collections.Specialized.StringCollection = Forecast.NamesOfOtherWorkItems
        For Each WorkSequence In WorkSequences
            For Each WorkItem In WorkSequence.ForecastProperties.WorkItems
                ' A work item is written only when its name is in the forecast's list of other
                ' work items.
                If namesofotherworkitems.Contains(WorkItem.Name) Then
                    If WorkItem.FinishDate >= StartDate And WorkItem.FinishDate <= EndDate And Not Double.IsNaN(WorkItem.TotalCost) And Not WorkItem.TotalCost = 0 Then
                        Dim PaymentName As String
                        If WorkItem.Project Is Nothing Then PaymentName = "ItemFrom" & WorkSequence.Name Else PaymentName = WorkItem.Project.Name
                        SqlInsertionForPayments.ChangeValue("PaymentName", PaymentName)
                        SqlInsertionForPayments.ChangeValue("DatePoint", WorkItem.FinishDate)
                        SqlInsertionForPayments.ChangeValue("EntityName", WorkItem.Name)
                        SqlInsertionForPayments.ChangeValue("CashFlow", WorkSequence.CashFlowName)
                        SqlInsertionForPayments.ChangeValue("CurrencyUnit", WorkSequence.CurrencyUnit)
                        SqlInsertionForPayments.ChangeValue("CashAmount", WorkItem.TotalCost)
                        SqlInsertionForPayments.SubmitCurrentValuesToGroup()
                    End If
                End If
            Next
        Next

        SqlInsertionForPayments.SubmitGroup()

    End Sub

    Public Sub API_ResultsToDatabase()
        If UseCompressedProfiles Then WriteResultsToDatabase_Compressed()
    End Sub

    Friend Overrides Sub WritePropertiesToDatabase(
        ByVal ID As String,
        Optional RunNameToBeUsedInDB As String = "",
        Optional FolderIDtoUse As String = "",
        Optional xINSERTstr As SqlInsertion = Nothing)

        ' writes properties of a forecasts run to the database
        DateOfLastComputation = Now

        If xINSERTstr Is Nothing Then xINSERTstr = New SqlInsertion(Database)
        xINSERTstr.AddField("CaseName", CaseName, FutureDataType.ftString)
        xINSERTstr.AddField("ParentRun", ParentModel.ID, FutureDataType.ftString)
        xINSERTstr.AddField("ParentScenario", Forecast.ScenarioRun.ID, FutureDataType.ftString)
        xINSERTstr.AddField("IndexNumber", Forecast.Index, FutureDataType.ftInteger) 'Used to create Forecast name  and to identify individual forecasts which are linked to rollups. 
        xINSERTstr.AddField("ImpactsReported", Forecast.ReportImpactsFlag, FutureDataType.ftBoolean) 'used to save whether impacts were reported for this forecast. 
        MyBase.WritePropertiesToDatabase(ID, RunNameToBeUsedInDB, FolderIDtoUse, xINSERTstr)
    End Sub

    Public Sub ApplyRateAndReservesMultiplier(ByVal NameOfEntity As String, ByVal RateMultiplier As Double, ByVal ReservesMultiplier As Double)
        Throw New ApplicationException("Currently disabled. Please contact Example Software - tel +00 00 0000 0000 or email support@software.example. ")
    End Sub

    ''' <summary>
    ''' Checks are always omitted and NameCheck does nothing, so names copied from the parent are
    ''' taken as they are.
    ''' </summary>
    Friend Overrides Property OmitChecks As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)
        End Set
    End Property

    Public Overrides Sub NameCheck(ByRef NameToBeChecked As String, Optional ByVal ObjectToBeRenamed As Object = Nothing, Optional ByVal IncrementNameIfNotUnique As Boolean = False)
    End Sub


    Public Enum ForecastTypes
        StandardFlows
        VariantFlows
        IncrementalSales
        DifferentialSales
        FlowsDifference
        SalesDifference
    End Enum


End Class
