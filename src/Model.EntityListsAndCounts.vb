' Keeps the model's in-memory collections of reservoirs, networks, projects, categorisations,
' modifications and related items, and answers counts and combined lists built from them. Several
' members walk the same containment path: each reservoir's well segments, each network's nodes,
' and each planned change and curb. The refresh routines spread a change in a data source, or in a
' project-group setting, down to every affected entity or production model. The constructor
' registers the model, seeds currencies, cash-flow types and permissions, and gives a plain Model
' a default time span; SetUpScenarioNetworkEtcForNewRun and AddNewScenario then fill in the
' starting contents.
Imports FutureUtilities
Imports System.Math
Imports Syncfusion.XlsIO
Imports SystemGlobal

Partial Public Class Model
    Inherits Run : Implements IComparable
    ''' <summary>
    ''' The two conversion defaults are reciprocals (10 kscf per boe, 0.1 boe per kscf, and 10 × 0.1
    ''' = 1), so if one is changed the other has to change with it.
    ''' </summary>
    Private m_KscfGasPerBoe As Double = 10
    Private m_BoePerKscfProdGas As Double = 0.1
    Private m_OmitChecks As Boolean = False
    Private m_ErrorEncounteredDuringCalculation As Boolean = False
    Private m_ProblemsEncounteredDuringCalculation As Boolean = False
    Private m_MinorProblemsEncounteredDuringCalculations As Boolean = False
    Friend HasHadComparisonCheckOnStartDateAndEndOfHistoricalData As Boolean = False

    Private m_Reservoirs As New List(Of Reservoir)
    Private m_HCFields As New List(Of HCField)
    Private m_Networks As New List(Of Network)

    Private m_NonbaseNodes As New List(Of Node)
    Private m_WellElements As New List(Of Well)
    Private m_Categorisations As New List(Of Categorisation)
    Private m_Categories As New List(Of Category)
    Private m_InterTankFlows As New List(Of InterTankFlow)
    Private m_Connectors As New List(Of Connector)
    Private m_DateCreated As Date = Now
    ''' <summary>
    ''' RefreshDataFromUpdatedSpectre compares these two identifiers with the ID of an updated
    ''' source to decide whether every historical or well-test profile must be refreshed.
    ''' </summary>
    Private m_HistoricalSpectreID As String = "HISTORICAL"
    Private m_WellTestSpectreID As String = "WELLTEST"
    Private m_PlannedChanges As New List(Of PlannedChange)

    ''' <summary>
    ''' Builds a new list on each call, in a fixed order: fields, reservoirs, nodes network by
    ''' network, reporting groups, projects, project groups, then categories. Each query casts its
    ''' elements to EntityInModelWithForecastProfile, so callers get one flat list to iterate
    ''' whatever the underlying type.
    ''' </summary>
    Public ReadOnly Property GetAllEntityInModelWithControllableForecastProfile As List(Of EntityInModelWithForecastProfile)
        Get
            Dim result As New List(Of EntityInModelWithForecastProfile)
            '1.adding EntantyWithProfile to 'HCField'
            result.AddRange(From a As EntityInModelWithForecastProfile In HCFields)
            '2.adding EntantyWithProfile to 'Reservoir'
            result.AddRange(From a As EntityInModelWithForecastProfile In Reservoirs)
            '3.adding EntantyWithProfile to 'Node'
            For Each net As Network In Networks
                result.AddRange(From a As EntityInModelWithForecastProfile In net.Nodes)
            Next
            '4.adding EntantyWithProfile to 'Report/Additional profile'
            result.AddRange(From a As EntityInModelWithForecastProfile In ReportingGroups)
            result.AddRange(From a As EntityInModelWithForecastProfile In Projects)
            result.AddRange(From a As EntityInModelWithForecastProfile In ProjectGroups)
            '5.adding EntantyWithProfile to 'Category' 
            result.AddRange(From a As EntityInModelWithForecastProfile In Categories)

            Return result
        End Get
    End Property
    Public ReadOnly Property ReportingGroups As List(Of ReportingGroup)
        Get
            Return m_ReportingGroups
        End Get
    End Property
    Private m_ReportingGroups As New List(Of ReportingGroup)

    Public ReadOnly Property RecurrentPayments As List(Of RecurrentPayment)
        Get
            Return m_RecurrentPayments
        End Get
    End Property
    Private m_RecurrentPayments As New List(Of RecurrentPayment)
    Private m_SpreadsheetCalculations As New List(Of SpreadsheetCalculation)
    Private m_InternalSpreadsheetInputs As New List(Of SpreadsheetInput)
    Private m_ExternalSpreadsheetInputs As New List(Of SpreadsheetExport)
    Private m_SpreadsheetOutputs As New List(Of SpreadsheetOutput)
    Private m_Curbs As New List(Of Curb)
    Private m_ActivityGroups As New List(Of ActivityGroup)

    Friend Entities As New KeyedCollectionOfEntities(Of EntityInModel)
    Friend OtherWorkItems As New KeyedCollectionOfWorkItems

    Friend EntitiesByLowerCaseIds As New Dictionary(Of String, EntityInModel)
    Public ReportingYearStartMonth As Integer = 1
    Public ReportingYearStartDayInMonth As Integer = 1


    ''' <summary>
    ''' A matching historical or well-test ID marks all such profiles for refresh. After that, every
    ''' reservoir's and well's scenario production model is given the ID, whether or not it matched,
    ''' and decides for itself whether that source concerns it.
    ''' </summary>
    Friend Sub RefreshDataFromUpdatedSpectre(IdOfUpdatedSpectre As String)
        If HistoricalSpectreID = IdOfUpdatedSpectre Then RequireRefreshOfAllHistoricalProfiles()
        If WellTestSpectreID = IdOfUpdatedSpectre Then RequireRefreshOfAllWellTestProfiles()
        For Each r As Reservoir In Reservoirs
            For Each y As ReservoirProperties In r.ScenarioEntities
                y.ProductionModel.RefreshDataFromUpdatedSpectreIfNecessary(IdOfUpdatedSpectre)
            Next
            For Each w As Well In r.WellSegments
                For Each y As WellProperties In w.ScenarioEntities
                    y.ProductionModel.RefreshDataFromUpdatedSpectreIfNecessary(IdOfUpdatedSpectre)
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Passes False to each entity, so each one is only flagged for refresh; no recalculation is
    ''' requested from here.
    ''' </summary>
    Friend Sub RequireRefreshOfAllHistoricalProfiles()
        For Each entity As EntityInModelWithForecastProfile In GetAllEntityInModelWithForecastProfile
            entity.RequireRefreshOfHistoricalProfileAndWeightedNodesList(False)
        Next
    End Sub
    Friend Sub RequireRefreshOfAllWellTestProfiles()
        For Each r As Reservoir In Reservoirs
            For Each w As Well In r.WellSegments
                w.RequireRefreshOfWellTestProfile()
            Next
        Next
    End Sub
    ''' <summary>
    ''' Walks wells through reservoir well segments, not through WellElements, so only wells that
    ''' belong to a reservoir have their start-date-derived data reread.
    ''' </summary>
    Friend Sub RereadDataDeducedFromStartDate()
        For Each r As Reservoir In Reservoirs
            For Each w As Well In r.WellSegments
                w.RereadDataDeducedFromMeasuredProfilesAndStartDate()
            Next
        Next
    End Sub
    Friend Sub RequireRefreshOfHistoricalDataUsedForCorrelations()
        For Each entity As EntityInModelWithForecastProfile In GetAllEntityInModelWithForecastProfile
            entity.RequireRefreshOfHistoricalDataUsedForCorrelations()
        Next
    End Sub

    ''' <summary>
    ''' The getter falls back to the first network when none has been set, so at least one network
    ''' must exist by then. The setter silently ignores a network whose ParentModel is another
    ''' model, leaving the current choice unchanged.
    ''' </summary>
    Public Property ActiveNetwork As Network
        Get
            If m_ActiveNetwork Is Nothing Then
                m_ActiveNetwork = Networks(0)
            End If
            Return m_ActiveNetwork
        End Get
        Set(value As Network)
            If value.ParentModel Is Me Then m_ActiveNetwork = value
        End Set
    End Property
    Private m_UseProjectGroupOverriding As Boolean = False
    Private m_WorkSequences As New List(Of WorkSequence)


    Public CalculationInProgress As Boolean = True
    Friend ForecastOutputOption As ForecastOutputOptions = ForecastOutputOptions.ToDatabaseAndMemory
    Private m_CalculationCancelledByUser As Boolean = False
    Friend SpreadsheetExportsLock As New Object
    Private m_ExecuteSpreadsheetExportsFlag As Boolean = False
    Private m_IsReportingDiagnostics As Boolean = False
    Private m_Units_Label As New UnitsLabel(False)
    Private m_CurrencyString As String = "USD"
    Private m_Currencies As New List(Of String)
    Private m_CashFlows As New List(Of String)
    Private m_UdfName As String = "UserDefinedFluid"

    Public UdfType As UdfTypes = UdfTypes.Gas
    Public LinearSolver As LinearSolvers = LinearSolvers.EvvezoSimplex

    Private m_UsersWithReadPermission As New System.Collections.Specialized.StringCollection
    Private m_UsersWithWritePermission As New System.Collections.Specialized.StringCollection
    Private m_UseExactDatesForNewWellsEtc As Boolean = True
    Public UseCompressedProfiles As Boolean = True
    Private m_ShowWellTestsInDeclineCharts As Boolean = True
    Friend UserInputsDeclineRateNotUR As Boolean = False ' 07/02/2011. Further consideration needed before setting this to be 'True'.

    Private m_Projects As New List(Of Project)
    Private m_ProjectGroups As New List(Of ProjectGroup)
    Private m_UseProjectGroups As Boolean = True

    Private m_Forecasts As New List(Of ForecastDefinition)
    Private m_DifferenceForecasts As New List(Of DifferenceForecast)

    Public Scenarios As New List(Of Scenario)

    Public UseScenarioMappingForGUICopy As Boolean = False

    ''' <summary>
    ''' Turning this off deletes every existing project group through RemoveAllProjectGroups.
    ''' Turning it back on does not bring them back.
    ''' </summary>
    Public Property UseProjectGroups As Boolean
        Get
            Return m_UseProjectGroups
        End Get
        Set(value As Boolean)
            m_UseProjectGroups = value
            If Not m_UseProjectGroups Then
                RemoveAllProjectGroups()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A refresh is only needed on the change from True to False: True then False flags every
    ''' project group's historical profile for refresh. False then True, or setting the same value
    ''' again, does nothing beyond storing it.
    ''' </summary>
    Public Property UseProjectGroupsOverriding As Boolean
        Get
            Return m_UseProjectGroupOverriding
        End Get
        Set(value As Boolean)
            Dim refreshRequired As Boolean = False
            If m_UseProjectGroupOverriding And Not value Then
                refreshRequired = True
            End If
            m_UseProjectGroupOverriding = value
            If refreshRequired Then
                For Each pg As ProjectGroup In ProjectGroups
                    pg.RequireRefreshOfHistoricalProfileAndWeightedNodesList(False)
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' Uses the non-short-circuit And, so all three conditions are evaluated every time. The result
    ''' is True only when groups are enabled, at least one group exists and overriding is on.
    ''' </summary>
    Public ReadOnly Property ShowProjectGroupOverridingControlsToUser As Boolean
        Get
            Return UseProjectGroups And ProjectGroups.Count > 0 And UseProjectGroupsOverriding
        End Get
    End Property

    ''' <summary>
    ''' Returns a new list of the projects whose ProjectGroup is Nothing, in their order in
    ''' m_Projects; changing that list does not change the model.
    ''' </summary>
    Public ReadOnly Property UngroupedProjects As List(Of Project)
        Get
            Dim result As New List(Of Project)
            result.Clear()
            For Each p As Project In m_Projects
                If p.ProjectGroup Is Nothing Then
                    result.Add(p)
                End If
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property ForecastDefinitions As List(Of ForecastDefinition)
        Get
            Return m_Forecasts
        End Get
    End Property

    Public ReadOnly Property DifferenceForecasts As List(Of DifferenceForecast)
        Get
            Return m_DifferenceForecasts
        End Get
    End Property

    Public ReadOnly Property Projects As List(Of Project)
        Get
            Return m_Projects
        End Get
    End Property

    Public ReadOnly Property ProjectGroups As List(Of ProjectGroup)
        Get
            Return m_ProjectGroups
        End Get
    End Property

    ''' <summary>
    ''' Every counter is zeroed before tallying; without that first pass, the counts from earlier
    ''' calls would pile up. A well or modification adds one to its own project and one to its
    ''' resultant group, so it can count twice. For example, two wells and one curb in project P
    ''' give P.WellElementCountWhenLastChecked = 2 and P.ModificationCountWhenLastChecked = 1.
    ''' </summary>
    Friend Sub GetAllProjectEtcWellAndModificationCounts()
        For Each x As Project In Projects
            x.WellElementCountWhenLastChecked = 0
            x.ModificationCountWhenLastChecked = 0
        Next
        For Each y As ProjectGroup In ProjectGroups
            y.WellElementCountWhenLastChecked = 0
            y.ModificationCountWhenLastChecked = 0
        Next
        For Each r As Reservoir In Reservoirs
            For Each w As Well In r.WellSegments
                Dim wellProject As Project = w.Project
                If wellProject IsNot Nothing Then
                    wellProject.WellElementCountWhenLastChecked += 1
                End If
                Dim wellProjectGroup As ProjectGroup = w.ProjectGroupResultant
                If wellProjectGroup IsNot Nothing Then
                    wellProjectGroup.WellElementCountWhenLastChecked += 1
                End If
            Next
        Next
        For Each modification As Modification In GetAllModifications()
            Dim modProject As Project = modification.Project
            If modProject IsNot Nothing Then
                modProject.ModificationCountWhenLastChecked += 1
            End If
            Dim modProjectGroup As ProjectGroup = modification.ProjectGroupResultant
            If modProjectGroup IsNot Nothing Then
                modProjectGroup.ModificationCountWhenLastChecked += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Counts every categorisation that is in the approval manager, whatever type it applies to.
    ''' </summary>
    Public ReadOnly Property NumberOfCategorisationsInWellApprovalManager As Integer
        Get
            Dim count As Integer
            For Each cat As Categorisation In Categorisations
                If cat.IsInApprovalManager Then
                    count += 1
                End If
            Next
            Return count
        End Get
    End Property

    Public ReadOnly Property NumberOfCategorisationsInNodeApprovalManager As Integer
        Get
            Dim count As Integer
            For Each cat As Categorisation In Categorisations
                ' The match is on the exact type Node, so a categorisation that applies to any
                ' other type, subclasses included, is not counted.
                If cat.IsInApprovalManager And cat.AppliesToType Is GetType(Node) Then
                    count += 1
                End If
            Next
            Return count
        End Get
    End Property

    ''' <summary>
    ''' Returns a read-only snapshot of the categorisations whose AppliesToType equals the given
    ''' Type exactly. A categorisation for a subclass of that type is not included.
    ''' </summary>
    Default Public ReadOnly Property CategorisationsApplyingToType(EntityType As Type) As System.Collections.ObjectModel.ReadOnlyCollection(Of Categorisation)
        Get
            Dim result As New List(Of Categorisation)
            For Each cat As Categorisation In Categorisations
                If cat.AppliesToType = EntityType Then
                    result.Add(cat)
                End If
            Next
            Return result.AsReadOnly()
        End Get
    End Property

    ''' <summary>
    ''' model(False) is the database run the model was opened from (Run.DatabaseRunOpenedFrom).
    ''' </summary>
    Default Public ReadOnly Property CategorisationsApplyingToType(RefreshOnlyInBackground As Boolean) As DatabaseRun
        Get
            Return DatabaseRunOpenedFrom(RefreshOnlyInBackground)
        End Get
    End Property

    Public ReadOnly Property InterTankFlows As List(Of InterTankFlow)
        Get
            Return m_InterTankFlows
        End Get
    End Property

    Public ReadOnly Property Connectors As List(Of Connector)
        Get
            Return m_Connectors
        End Get
    End Property

    Public ReadOnly Property Categorisations As List(Of Categorisation)
        Get
            Return m_Categorisations
        End Get
    End Property

    Public ReadOnly Property Categories As List(Of Category)
        Get
            Return m_Categories
        End Get
    End Property

    ''' <summary>
    ''' Loops over an array copy, so Delete can change ProjectGroups without breaking the loop.
    ''' </summary>
    Public Sub RemoveAllProjectGroups()
        For Each pg As ProjectGroup In ProjectGroups.ToArray()
            pg.Delete(Nothing)
        Next
    End Sub

    ''' <summary>
    ''' Counts only wells reached through reservoir well segments, which are not the same list as
    ''' WellElements.
    ''' </summary>
    Public Function WellCountByApprovalStatus(approvalState As EntityInModel.ApprovalStates) As Integer
        Dim r As Reservoir
        Dim count As Integer = 0
        For Each r In Reservoirs
            For Each w As Well In r.WellSegments
                If w.ApprovalStatus = approvalState Then
                    count += 1
                End If
            Next
        Next
        Return count
    End Function

    Public Function NodeCountByApprovalStatus(approvalState As EntityInModel.ApprovalStates) As Integer
        Dim count As Integer = 0
        For Each net As Network In Networks
            For Each n As Node In net.Nodes
                ' Base node types are left out, whatever their approval status.
                If Not n.NodeTypeIsBase And n.ApprovalStatus = approvalState Then
                    count += 1
                End If
            Next
        Next
        Return count
    End Function

    Public Function CurbCountByApprovalStatus(approvalState As EntityInModel.ApprovalStates) As Integer
        Dim count As Integer = 0
        For Each c As Curb In Curbs
            If c.ApprovalStatus = approvalState Then
                count += 1
            End If
        Next
        Return count
    End Function

    Public Function PlannedChangeCountByApprovalStatus(approvalState As EntityInModel.ApprovalStates) As Integer
        Dim count As Integer = 0
        For Each pc As PlannedChange In PlannedChanges
            If pc.ApprovalStatus = approvalState Then
                count += 1
            End If
        Next
        Return count
    End Function

    ''' <summary>
    ''' Adds up the sizes of the separate non-base-node and well-element lists; network node lists
    ''' are not used.
    ''' </summary>
    Public Function NumberOfNodes() As Integer
        Return NonBaseNodes().Count + WellElements().Count
    End Function

    Public Function NumberOfModifications() As Integer
        Return PlannedChanges.Count + Curbs.Count
    End Function

    Public Function WellElements() As List(Of Well)
        Return m_WellElements
    End Function

    Public Function NonBaseNodes() As List(Of Node)
        Return m_NonbaseNodes
    End Function

    ''' <summary>
    ''' Takes every entry of each network's Nodes with no filter, so base nodes are included here,
    ''' unlike in NodeCountByApprovalStatus.
    ''' </summary>
    Public Function GetAllNodesAndWells() As List(Of Node)
        Dim result As New List(Of Node)
        For Each net As Network In Networks
            result.AddRange(net.Nodes)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Returns a new list, planned changes first and then curbs; adding or removing items in it
    ''' leaves PlannedChanges and Curbs unchanged.
    ''' </summary>
    Public Function GetAllModifications() As List(Of Modification)
        Dim result As New List(Of Modification)
        result.AddRange(PlannedChanges)
        result.AddRange(Curbs)
        Return result
    End Function

    ''' <summary>
    ''' Created on first access, so StartDate, EndDate and the constructor can use TimeSteps without
    ''' checking it for Nothing.
    ''' </summary>
    Public Overridable ReadOnly Property TimeSteps As SetOfTimeStepsSpecifications
        Get
            If m_TimeSteps Is Nothing Then
                m_TimeSteps = New SetOfTimeStepsSpecifications()
            End If
            Return m_TimeSteps
        End Get
    End Property

    Friend ReadOnly Property CalculationCancelledByUser As Boolean
        Get
            Return m_CalculationCancelledByUser
        End Get
    End Property

    ''' <summary>
    ''' Only sets the flag that CalculationCancelledByUser exposes.
    ''' </summary>
    Friend Sub CancelCalculationsInProgress()
        m_CalculationCancelledByUser = True
    End Sub

    Public Overrides ReadOnly Property StartDate As Date
        Get
            Return TimeSteps.StartDate
        End Get
    End Property

    Public Overrides ReadOnly Property EndDate As Date
        Get
            Return TimeSteps.EndDate
        End Get
    End Property

    ''' <summary>
    ''' A ForecastRun is not added to FutureApp.Models. Any other model is added first, so its name
    ''' uses the new count: the first model becomes Model_1. A ForecastRun takes the current count
    ''' instead.
    ''' </summary>
    Public Sub New(UseGui As Boolean)
        MyBase.New(UseGui)
        UseGUIs = UseGui
        If Not TypeOf Me Is ForecastRun Then
            FutureApp.Models.Add(Me)
        End If
        m_ReservoirsContainer = New ReservoirsContainer(Me)
        Name = "Model_" & CStr(FutureApp.Models.Count)
        With m_Currencies
            .Add("$ MM")
            .Add("£ MM")
            .Add("€ MM")
            .Add("USD")
            .Add("DKK")
            .Add("GBP")
            .Add("EUR")
        End With
        With m_CashFlows
            .Add("CAPEX")
            .Add("OPEX")
            .Add("REVENUE")
        End With
        SetFieldUnits()
        m_ReadPermissionRule = DatabaseItem.RunPermissionRules.ftPublic
        m_WritePermissionRule = DatabaseItem.RunPermissionRules.ftPublic
        ' Only an exact Model, not a subclass, gets a default span. The start is the first day of
        ' the current month, and a specification ends 15 years later. For example, a model built
        ' during March of year Y runs from 1 March Y to 1 March Y+15.
        If Me.GetType() Is GetType(Model) Then
            Dim firstOfMonth As New Date(Today.Year, Today.Month, 1)
            TimeSteps.StartDate = firstOfMonth
            Dim spec As New SetOfTimeStepsSpecifications.TimeStepsSpecification(TimeSteps)
            spec.EndDate = DateAdd(DateInterval.Year, 15, firstOfMonth)
        End If
    End Sub

    Public ReadOnly Property MyReservoirsContainer As ReservoirsContainer
        Get
            Return m_ReservoirsContainer
        End Get
    End Property

    ''' <summary>
    ''' The head node has to be created and named before the well, because the well's constructor
    ''' takes net.HeadNode. Every object is given this model, directly or through the head node, and
    ''' is not stored in any list here.
    ''' </summary>
    Public Sub SetUpScenarioNetworkEtcForNewRun()
        Dim baseScenario As New Scenario(Me)
        baseScenario.ScenarioName = "Base"
        Dim net As New Network(Me, "Production Network 1", Network.NetworkTypeList.ftProduction)
        net.CreateHeadNode()
        CType(net.HeadNode, EntityInModelWithForecastProfile).Name = "Head Node"
        Dim res As Reservoir
        res = New Reservoir(Me, "Reservoir 1")
        Dim newWell As New Well(net.HeadNode, res, "NewWell_1")
        Dim newForecast As New ForecastDefinition(Me, "BaseCase")
    End Sub

    ''' <summary>
    ''' The duplicate-name check runs before anything is built, so a clash throws without creating a
    ''' scenario. A blank or whitespace name keeps the scenario's default name. Settings are copied
    ''' from the given base scenario if there is one, otherwise from the first existing scenario,
    ''' and otherwise nothing is copied.
    ''' </summary>
    Public Function AddNewScenario(nameToApply As String, Optional ScenarioUsedAsBase As Scenario = Nothing) As Scenario
        If ScenarioFoundFromName(nameToApply) IsNot Nothing Then Throw New ApplicationException("A scenario named '" & Trim(nameToApply) & "' already exists in " & Name & ".")
        Dim newScenario As New Scenario(Me)
        If Not String.IsNullOrWhiteSpace(nameToApply) Then
            newScenario.ScenarioName = nameToApply
        End If
        If ScenarioUsedAsBase IsNot Nothing Then
            ScenarioUsedAsBase.CopySettingsTo(newScenario)
        ElseIf Scenarios.Any() Then
            Scenarios.First().CopySettingsTo(newScenario)
        End If
        Return newScenario
    End Function

End Class
