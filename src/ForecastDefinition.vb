' Defines one forecast case in a model: which project groups and ungrouped projects it includes,
' each with an optional individual scenario, plus its default scenario, stochastic sum
' probabilities and output flags. Its links to other forecasts (variant of a standard forecast,
' roll-up tranches, difference forecasts, spreadsheet exports) are not stored as lists. They are
' found by scanning the parent model's collections, so the order of
' ParentModel.ForecastDefinitions matters: a standard forecast belongs to the nearest roll-up
' above it. Calculate creates a ForecastRun on first use and runs it. It then queues the run for
' roll-up, or deletes it in the background when nothing else needs it. Persistence writes one
' Cases row and one CaseMembers row per member, and reading restores both.
Option Explicit On

Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Threading
Imports System.Threading.Tasks
Imports FUTUREUtilities.Utilities

''' <summary>
''' Implementing IForecastCalculation lets the model's calculation queue run this forecast through
''' ExecuteCalculationQueueAction, which just calls Calculate.
''' </summary>
Public Class ForecastDefinition : Inherits EntityInModel : Implements IForecastCalculation

    ' ----------------------------------------------------------------------------------
#Region "Variables"

    Private m_Description As String = ""
    ''' <summary>
    ''' A key is an included group; its value is the group's individual Scenario, or Nothing when
    ''' none is set. Nothing is written as an empty IndividualScenario and read back as Nothing.
    ''' </summary>
    Private m_ProjectGroups As New Dictionary(Of ProjectGroup, Scenario)
    ''' <summary>
    ''' Same shape as m_ProjectGroups, but for projects that are included on their own rather than
    ''' through a group.
    ''' </summary>
    Private m_UngroupedProjects As New Dictionary(Of Project, Scenario)
    ''' <summary>
    ''' Set to the model's first scenario by the two-argument constructor; the ScenarioRun getter
    ''' throws while this is Nothing.
    ''' </summary>
    Private m_ScenarioRun As Scenario
    Private m_Enabled As Boolean = True
    Private m_IsRollup As Boolean = False
    Public IgnoreNodeConstraints As Boolean = False 'whether to ignore node constraints in this Forecast (updates made to the InitialisingForeast should ensure all Forecasts are using the same value)
    Public IgnorePowerAndGhg As Boolean = False 'whether to ignore power and ghg in this Forecast (updates made to the InitialisingForeast should ensure all Forecasts are using the same value)
    Public ReportImpactsFlag As Boolean = True 'whether to report impacts for this Forecast (affects only whether or not a consesus (P50) impact profile is reported.

    Public AllowIndividualScenarios As Boolean = False 'whether this Forecast allows individual Scenarios to be specified, on a Well-by-Well or Project-by-Project basis
    Friend ForGenerationOfInputProfiles As Boolean = False 'whether this Forecast is to be used purely for generating Input Profiles for another Model. If trie then a much reduced set of outputs is written to the database.
    Friend WriteResultsToDbFlag As Boolean = True 'are results to be written to the database. A temporary SQLite database is used when this is false.

    ''' <summary>
    ''' Filled only by Calculate, and only when ForGenerationOfInputProfiles is true; otherwise it
    ''' stays Nothing.
    ''' </summary>
    Private m_InputProfilesGenerated As List(Of DatabaseProductionProfile)

    Friend ReadOnly Property InputProfilesGenerated() As List(Of DatabaseProductionProfile)
        Get
            Return m_InputProfilesGenerated
        End Get
    End Property

    ''' <summary>
    ''' Created on first need by SetUpForecastRunIfNecessary and cleared atomically by
    ''' DeleteForecastRun, so it can be Nothing between calculations.
    ''' </summary>
    Private m_ForecastRun As ForecastRun

    ''' <summary>
    ''' NaN is the "not used" value. The property setters clamp numbers to 0..1 but let NaN through,
    ''' because both comparisons with NaN are false.
    ''' </summary>
    Private m_DurationsSumProbability As Double = Double.NaN
    Private m_ReservesSumProbability As Double = Double.NaN
    Private m_RatesSumProbability As Double = Double.NaN

    ''' <summary>
    ''' A Forecast can be a Variant to a Standard Forecast (the latter being the Parent).
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ParentStandardForecast As ForecastDefinition

    ''' <summary>
    ''' Cleared at the end of Calculate once the run has finished calculating.
    ''' </summary>
    Friend AwaitingCompletionOfCalculations As Boolean = False
    Public IncrementalProfilesOutput As Boolean = False

#End Region
    ' ----------------------------------------------------------------------------------
#Region "Construction"

    ''' <summary>
    ''' This constructor leaves m_ScenarioRun as Nothing, so ScenarioRun throws until it is
    ''' assigned, for example by ReadPropertiesFromRecordSet.
    ''' </summary>
    Public Sub New()

    End Sub

    ' ----------------------------------------------------------------------------------
#End Region

    ' ----------------------------------------------------------------------------------
#Region "Forecast RollUp Design Considerations and Performance Considerations"

    ''' <summary>
    ''' Checks that no Well included in the base Forecast of the roll-up is excluded from this Forecast,
    ''' and that this Forecast includes at least one Well that the base Forecast does not.
    ''' </summary>
    Friend Sub VerifyRollupSetup()

        ' Stays True only while every Well included here is also in the base forecast. A single
        ' Well new to this forecast, or having no base forecast at all, turns it False.
        Dim WholeTrancheEqual As Boolean = True

        For Each Reservoir As Reservoir In ParentModel.Reservoirs

            For Each Well As Well In Reservoir.WellSegments

                ' Wells are tested against this forecast first; only included Wells can prove the
                ' tranche adds something new.
                If Well.IsIncludedInSpecifiedForecast(Me) Then

                    If WholeTrancheEqual Then
                        ' Once the flag is False there is no need to keep testing included Wells
                        ' against the base.
                        If m_BaseForecastDefinitionInRollUp_USE_ONLY_IN_FORECASTING Is Nothing OrElse Not Well.IsIncludedInSpecifiedForecast(m_BaseForecastDefinitionInRollUp_USE_ONLY_IN_FORECASTING) Then
                            WholeTrancheEqual = False
                        End If
                    End If

                Else

                    ' A Well in the base but not in this forecast breaks the roll-up nesting, so
                    ' the check stops at once with an exception.
                    If m_BaseForecastDefinitionInRollUp_USE_ONLY_IN_FORECASTING IsNot Nothing AndAlso Well.IsIncludedInSpecifiedForecast(m_BaseForecastDefinitionInRollUp_USE_ONLY_IN_FORECASTING) Then

                        Throw New ApplicationException(Me.Name & " forecast roll-up incorrectly defined because Well '" & Well.Name & "' was included in the lower Forecast '" & m_BaseForecastDefinitionInRollUp_USE_ONLY_IN_FORECASTING.Name & "' but was excluded from the higher Forecast '" & Me.Name & "'")

                    End If
                End If
            Next
        Next

        ' Example: base includes W1 and W2 and this forecast includes W1 and W2, so this throws;
        ' adding W3 here passes. A forecast including no Wells at all also leaves the flag True
        ' and throws.
        If WholeTrancheEqual Then

            Throw New ApplicationException(Me.Name & " forecast roll-up incorrectly defined because there are no new Wells in the tranche. If the tranche consists only of facility projects, please create a suitable pseudo-well.")

        End If
    End Sub

    ''' <summary>
    ''' Sum probabilities used for stochastic calculations. Values are limited to the range 0 to 1; NaN means the probability is not used.
    ''' </summary>
    Public Property DurationsSumProbability() As Double
        Get
            Return m_DurationsSumProbability
        End Get
        Set(ByVal value As Double)
            ' Example: 1.3 is stored as 1 and -0.2 as 0, while NaN is kept as NaN.
            If value < 0 Then value = 0
            If value > 1 Then value = 1
            m_DurationsSumProbability = value
        End Set
    End Property
    Public Property ReservesSumProbability() As Double
        Get
            Return m_ReservesSumProbability
        End Get
        Set(ByVal value As Double)
            ' Same clamping rule as DurationsSumProbability.
            If value < 0 Then value = 0
            If value > 1 Then value = 1
            m_ReservesSumProbability = value
        End Set
    End Property
    Public Property RatesSumProbability() As Double
        Get
            Return m_RatesSumProbability
        End Get
        Set(ByVal value As Double)
            ' Same clamping rule as DurationsSumProbability.
            If value < 0 Then value = 0
            If value > 1 Then value = 1
            m_RatesSumProbability = value
        End Set
    End Property

#End Region

    ' ----------------------------------------------------------------------------------
#Region "Cases"

    ''' <summary>
    ''' The model list this entity lives in; Index and the roll-up scans all rely on its order.
    ''' </summary>
    Friend Overrides ReadOnly Property CollectionOfParentModel() As System.Collections.IList
        Get
            Return ParentModel.ForecastDefinitions
        End Get
    End Property
    ''' <summary>
    ''' Column of the Cases table holding the forecast name, matching the CalculationCase field in
    ''' GetSqlInsertion.
    ''' </summary>
    Friend Overrides Function DatabaseFieldHoldingName() As String
        Return "CalculationCase"
    End Function
    Friend Overrides Function DatabaseTableName() As String
        Return "Cases"
    End Function

#End Region

    ' ----------------------------------------------------------------------------------
#Region "ForecastRun"

    Public ReadOnly Property ForecastRun() As ForecastRun
        Get
            Return m_ForecastRun
        End Get
    End Property


#End Region

    ' ----------------------------------------------------------------------------------
#Region "Forecast Property Methods"

    ''' <summary>
    ''' Get those forecasts defined as being variants to this Forecast
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetVariantForecasts() As List(Of ForecastDefinition)

        ' Linear scan of all forecasts; a forecast is a variant of this one when its
        ' ParentStandardForecast is this same instance, compared by reference.
        Dim VariantForecasts As New List(Of ForecastDefinition)

        For Each Forecast As ForecastDefinition In ParentModel.ForecastDefinitions

            If Forecast.ParentStandardForecast Is Me Then

                VariantForecasts.Add(Forecast)

            End If
        Next

        Return VariantForecasts

    End Function
    Public Property ParentStandardForecast() As ForecastDefinition
        Get
            Return m_ParentStandardForecast
        End Get
        Set(ByVal aForecast As ForecastDefinition)
            ' Assigning the current value is a no-op and skips the checks below.
            If aForecast IsNot m_ParentStandardForecast Then

                ' Clearing the parent (Nothing) is always allowed; only making this a variant is
                ' checked.
                If aForecast IsNot Nothing Then

                    ' A forecast cannot be both a roll-up and a variant; the IsRollup setter
                    ' enforces the same rule from the other side.
                    If Me.IsRollup Then
                        Throw New ApplicationException(Me.Name & " - cannot be set to be a Variant Forecast, since it is a Roll-up of other Standard Forecasts")
                    End If

                    ' Variants cannot themselves have variants, which keeps the variant
                    ' relationship to one level.
                    If Me.IsStandardOrRollupForecastsWithVariants Then
                        Throw New ApplicationException(Me.Name & " - cannot be set to be a Variant Forecast, since it has its own Variant forecasts")
                    End If

                End If

                m_ParentStandardForecast = aForecast
            End If
        End Set
    End Property

    Friend m_BaseForecastDefinitionInRollUp_USE_ONLY_IN_FORECASTING As ForecastDefinition 'The lower Forecast that forms the base of this roll-up.
    Friend m_ForecastDefinitionWithMeAsBaseInRollUp_USE_ONLY_IN_FORECASTING As ForecastDefinition 'The Forecast in which THIS Forecast is set to be the Base forecast.

    Public Property IsRollup() As Boolean
        Get
            Return m_IsRollup
        End Get
        Set(ByVal value As Boolean)
            ' Only switching roll-up on is checked; switching it off always succeeds.
            If value Then
                If Me.IsVariantForecast Then
                    Throw New ApplicationException(Name & " is a Variant Forecast and so cannot be set to be a roll-up of other (Standard) Forecasts.")
                Else
                    m_IsRollup = True
                End If
            Else
                m_IsRollup = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' This is the roll-up ForecastDefinition that is the closest ENABLED Forecast above this one.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ParentRollupForecastIfEnabled() As ForecastDefinition
        Get
            Dim R As ForecastDefinition

            ' Only the nearest roll-up is considered. Example: with [R1 disabled, S1], S1 gets
            ' Nothing here even though ParentRollupForecast returns R1; the code does not look
            ' further up.
            Dim aParentRollupForecast = ParentRollupForecast

            If aParentRollupForecast IsNot Nothing AndAlso aParentRollupForecast.Enabled Then

                R = aParentRollupForecast

            Else

                R = Nothing

            End If

            Return R

        End Get
    End Property
    ''' <summary>
    ''' This is the roll-up ForecastDefinition that is the closest Forecast above this one.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ParentRollupForecast() As ForecastDefinition
        Get
            Dim R As ForecastDefinition = Nothing

            ' Roll-ups and variants never have a parent roll-up, so they return Nothing.
            If Not (IsRollup Or IsVariantForecast) Then

                ' Walks the list from the top down to this forecast and keeps the last roll-up
                ' seen. Example: in [R1, S1, R2, S2], S1 gets R1 and S2 gets R2; a standard
                ' forecast above every roll-up gets Nothing.
                For Each aForecast In ParentModel.ForecastDefinitions

                    If aForecast Is Me Then Exit For

                    If aForecast.IsRollup Then

                        R = aForecast

                    End If

                Next

            End If

            Return R

        End Get
    End Property
    ''' <summary>
    ''' Returns the enabled Standard Forecasts below this roll-up Forecast, ordered by their number of projects.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRollupTrancheForecasts() As List(Of ForecastDefinition)
        With Me

            If Not .IsRollup Then Throw New ApplicationException("Only Roll-up Forecasts have Tranche Forecasts (these are lower Standard Forecasts that are to be rolled up for Project scaling).Please contact the support team - tel +44 20 7946 0000 or email support@vendor.example. ")

            ' False until this roll-up is reached in the list; forecasts above it are ignored.
            Dim AfterMe As Boolean

            Dim StandardForecastsEnabled As New List(Of ForecastDefinition)
            ' Collects the forecasts that sit after this roll-up and before the next one, keeping
            ' only enabled, non-variant ones.
            For Each Forecast As ForecastDefinition In ParentModel.ForecastDefinitions

                If AfterMe Then

                    If Forecast.IsRollup Then

                        Exit For

                    ElseIf Forecast.Enabled And Not Forecast.IsVariantForecast Then
                        ' Insertion sort by project count (groups plus ungrouped projects).
                        ' Insertion happens before the first entry with a strictly larger count,
                        ' so equal counts keep list order. Example: counts [2,5] with new 5 gives
                        ' [2,5,5]; new 3 gives [2,3,5].
                        Dim NumProjs = Forecast.ProjectGroups.Count + Forecast.UngroupedProjects.Count
                        Dim isInserted As Boolean = False
                        For t = 0 To StandardForecastsEnabled.Count - 1
                            If NumProjs < StandardForecastsEnabled(t).ProjectGroups.Count + StandardForecastsEnabled(t).UngroupedProjects.Count Then
                                StandardForecastsEnabled.Insert(t, Forecast)
                                isInserted = True
                                Exit For
                            End If
                        Next
                        If isInserted = False Then StandardForecastsEnabled.Add(Forecast)
                    End If

                ElseIf Forecast Is Me Then

                    AfterMe = True

                End If


            Next

            Return StandardForecastsEnabled

        End With
    End Function

    ''' <summary>
    ''' A forecast is a variant exactly when a parent standard forecast is set.
    ''' </summary>
    Public ReadOnly Property IsVariantForecast() As Boolean
        Get
            If Me.ParentStandardForecast Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property
    Public ReadOnly Property IsStandardOrRollupForecastsWithVariants() As Boolean
        Get
            ' Variants are excluded first; otherwise true when any forecast in the model names
            ' this one as its parent.
            If IsVariantForecast Then Return False
            For Each Forecast As ForecastDefinition In ParentModel.ForecastDefinitions
                If Forecast.ParentStandardForecast Is Me Then Return True
            Next
            Return False
        End Get
    End Property
    Public ReadOnly Property IsUsingStochasticDurations() As Boolean
        Get
            ' Both the forecast's sum probability and the scenario's probability must be non-NaN.
            ' Because And evaluates both sides, ScenarioRun is read even when the sum is NaN, so
            ' this throws when no scenario is set.
            If Not Double.IsNaN(DurationsSumProbability) And Not Double.IsNaN(ScenarioRun.DurationsProbability) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property IsUsingStochasticRates() As Boolean
        Get
            ' Same rule as IsUsingStochasticDurations, applied to rates.
            If Not Double.IsNaN(RatesSumProbability) And Not Double.IsNaN(ScenarioRun.RatesProbability) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property IsUsingStochasticReserves() As Boolean
        Get
            ' Same rule as IsUsingStochasticDurations, applied to reserves.
            If Not Double.IsNaN(ReservesSumProbability) And Not Double.IsNaN(ScenarioRun.ReservesProbability) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property IsUsingStochasticCalculations() As Boolean
        Get
            ' True when at least one of the three dimensions is stochastic; Or evaluates all
            ' three, so each reads ScenarioRun.
            Return IsUsingStochasticDurations Or IsUsingStochasticRates Or IsUsingStochasticReserves
        End Get
    End Property

#End Region

    ' ----------------------------------------------------------------------------------
#Region "Methods"

    Friend Sub DeleteForecastRun()
        ' Interlocked.Exchange takes the run and clears the field in one atomic step. Of two
        ' concurrent callers only one gets the run, so it is deleted once. The task is not
        ' awaited, so this returns before deletion ends and any exception from Delete is not seen
        ' here.
        Dim FRunToDelete As ForecastRun = Interlocked.Exchange(m_ForecastRun, Nothing)   'make thread-safe
        If FRunToDelete IsNot Nothing Then
            'deletion can take a long time to run, so delete in background
            Dim DeleteForecastRunTask = Task.Run(AddressOf FRunToDelete.Delete)
        End If
    End Sub
    Friend Sub DeleteUnneededProfiles()
        ' Runs on a thread-pool task that is not awaited; the caller continues while the profiles
        ' are removed.
        If Me.ForecastRun IsNot Nothing Then
            'since this method can take a long time to run, get it to run in background
            Dim DeleteUnneededProfilesTask = Task.Run(AddressOf Me.ForecastRun.DeleteUnneededProfiles)
        End If
    End Sub
    ''' <summary>
    ''' Common setup method shared by Forecast options
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub SetUpForecastRunIfNecessary()

        ' An existing run is reused, so SetupFromParentModel runs only when the run is created,
        ' not on every calculation.
        If m_ForecastRun Is Nothing Then
            m_ForecastRun = New ForecastRun(Me)
            m_ForecastRun.SetupFromParentModel()
        End If

    End Sub
    ''' <summary>
    ''' Helper method to set a forecast run
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function API_SetUpForecastRun() As ForecastRun

        ' The model is initialised before the run is created, so the run sets itself up from a
        ' prepared model. The run's properties are then saved and the model folder is flagged to
        ' refresh its contents.
        ParentModel.InitialiseForCalculation()
        Me.SetUpForecastRunIfNecessary()
        m_ForecastRun.WritePropertiesToDatabase(m_ForecastRun.ID, Me.m_ForecastRun.Name, ParentModel.FolderID, Nothing)
        ParentModel.Database.DatabaseFolderFromId(ParentModel.FolderID).RequireRefreshOfContents()
        Return Me.m_ForecastRun

    End Function
    Friend Sub Calculate()

        ' Ensures a run exists and its properties are saved before calculating it.
        SetUpForecastRunIfNecessary()
        m_ForecastRun.WritePropertiesToDatabase(m_ForecastRun.ID, m_ForecastRun.Name, ParentModel.FolderID, Nothing)
        m_ForecastRun.CalculateSingleCase(#1/1/9999#)
        ' Input profiles are collected only for forecasts used to generate inputs for another
        ' model.
        If ForGenerationOfInputProfiles Then m_InputProfilesGenerated = m_ForecastRun.GetDatabaseProductionProfilesForAllWells()
        AwaitingCompletionOfCalculations = False
        ' A roll-up forecast, or one taking part in a roll-up, is handed to the model's roll-up
        ' queue unless the user cancelled. Otherwise the run may be discarded.
        If (Me.IsRollup Or ForecastRun.IsInRollUp) And Not ParentModel.CalculationCancelledByUser Then
            'the Forecast results are not complete. A higher Forecast should be calculated that includes this forecast in its roll-up.
            ParentModel.AddForecastToQueueForRollUp(ForecastRun)
        ElseIf ParentModel.ForecastOutputOption = Model.ForecastOutputOptions.OnlyToDatabase AndAlso
               (GetEnabledDifferenceForecastsThatUseMe().Count = 0 And Not Me.IsStandardOrRollupForecastsWithVariants Or
               ParentModel.CalculationCancelledByUser) Then

            'There are no difference Forecasts that use this Forecast so can remove the ForecastRun if it exists if only ForecastRun impacts are being shown.
            DeleteForecastRun()

        End If

    End Sub
    ''' <summary>
    ''' Queue hook for IForecastCalculation; all queued work goes through Calculate.
    ''' </summary>
    Private Sub ExecuteCalculationQueueAction() Implements IForecastCalculation.ExecuteCalculationQueueAction
        Calculate()
    End Sub

    ''' <summary>
    ''' Check admin Enabled and the recursive enablement of the Parent Standard Forecast
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Enabled() As Boolean
        Get
            ' The effective value is the own flag combined with the parent standard forecast's
            ' effective Enabled. Example: own flag True and parent disabled gives False, even
            ' right after setting True, because the setter stores only the own flag.
            Dim R = m_Enabled
            If m_Enabled Then
                If Me.ParentStandardForecast IsNot Nothing Then
                    If Not Me.ParentStandardForecast.Enabled Then
                        R = False
                    End If
                End If
            End If
            Return R
        End Get
        Set(ByVal value As Boolean)
            m_Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Forecast definitions carry no per-scenario properties, so this always returns False.
    ''' </summary>
    Friend Overrides ReadOnly Property HasScenarioProperties() As Boolean
        Get
            Return False
        End Get
    End Property

#End Region

    ' ----------------------------------------------------------------------------------
#Region "Construction"

    Public Sub New(ByVal ParentRun As FUTURE.Model, ByVal CaseName As String)
        MyBase.New(ParentRun, CaseName)
        ' Defaults to the model's first scenario, so the model must already hold at least one
        ' Scenario.
        m_ScenarioRun = ParentRun.Scenarios(0)
    End Sub

#End Region

    ' ----------------------------------------------------------------------------------
#Region "Properties"

    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal aDescription As String)
            m_Description = aDescription
        End Set
    End Property
    Public Property ScenarioRun() As Scenario
        Get
            ' Throws rather than returning Nothing, so every caller reading ScenarioRun (the
            ' stochastic checks, persistence) fails loudly when no scenario is set.
            If m_ScenarioRun Is Nothing Then
                Throw New ApplicationException("Scenario not found for the Forecast '" & Me.Name & "'")
            Else
                Return m_ScenarioRun
            End If
        End Get
        Set(ByVal aScenario As Scenario)
            m_ScenarioRun = aScenario
        End Set
    End Property
    Public ReadOnly Property SpreadsheetExports() As System.Collections.ObjectModel.ReadOnlyCollection(Of SpreadsheetExport)
        Get
            ' Builds a new list on each call, so later changes to the model's exports are not
            ' reflected in a collection already returned.
            Dim R As New List(Of SpreadsheetExport)
            For Each anSE As SpreadsheetExport In ParentModel.SpreadsheetExports
                If anSE.ParentForecast Is Me Then R.Add(anSE)
            Next
            Return R.AsReadOnly
        End Get
    End Property

#End Region

    ' ----------------------------------------------------------------------------------
#Region "Project Groups"

    Public ReadOnly Property ProjectGroups() As Dictionary(Of ProjectGroup, Scenario)
        Get
            ' Returns the live dictionary; membership is changed by mutating it directly, as
            ' ReadCaseMemberFromRecordSet does.
            Return m_ProjectGroups
        End Get
    End Property

#End Region

    ' ----------------------------------------------------------------------------------
#Region "Case Members"

    Public ReadOnly Property UngroupedProjects() As Dictionary(Of Project, Scenario)
        Get
            Return m_UngroupedProjects
        End Get
    End Property

    ' ----------------------------------------------------------------------------------
#Region "Scenario of a WorkItem in a WorkSequence in a project you wish to run"

    ''' <summary>
    ''' Get the names of all WorkItems in the specified Forecast that have no reference to any ActivityBaseProperties (or Project).
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NamesOfOtherWorkItems() As StringCollection
        Get
            Dim NamesOfWorkItems As New StringCollection
            ' Each WorkSequence is indexed by ScenarioRun to get its scenario-specific properties.
            ' Items with neither ActivityBaseProps nor Project are collected, and duplicate names
            ' are kept.
            For Each WS As WorkSequence In Me.ScenarioRun.ParentModel.WorkSequences
                With CType(WS(Me.ScenarioRun), WorkSequenceProperties)
                    For Each WI As WorkItem In .WorkItems
                        If WI.ActivityBaseProps Is Nothing AndAlso WI.Project Is Nothing Then
                            NamesOfWorkItems.Add(WI.Name)
                        End If
                    Next
                End With
            Next
            Return NamesOfWorkItems
        End Get
    End Property

#End Region

#End Region

    ' ----------------------------------------------------------------------------------
#Region "Other Properties"

    Public ReadOnly Property WellNames() As StringCollection
        Get
            Dim R As New StringCollection
            For Each reservoir In ParentModel.Reservoirs
                For Each aWell In reservoir.WellSegments
                    ' A Well with a resultant project group counts only if that group is a key in
                    ' ProjectGroups. Otherwise it counts if it has no project or its project is in
                    ' UngroupedProjects. Individual scenario values play no part.
                    Dim ProjGroup = aWell.ProjectGroupResultant
                    Dim ProjAndGroupIncludedInCase As Boolean = False
                    If ProjGroup IsNot Nothing Then
                        If ProjectGroups.ContainsKey(ProjGroup) Then
                            ProjAndGroupIncludedInCase = True
                        Else
                            'the group is not included in the specific Run - not needed then
                        End If
                    Else
                        If aWell.Project Is Nothing OrElse UngroupedProjects.ContainsKey(aWell.Project) Then
                            ProjAndGroupIncludedInCase = True
                        Else
                            'the Project is not included in the specific Run - not needed then
                        End If
                    End If
                    If ProjAndGroupIncludedInCase Then R.Add(aWell.Name)
                Next
            Next
            Return R
        End Get
    End Property

    ''' <summary>
    ''' Get the names of all PlannedChanges in the specified Forecast.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PlannedChangeNames() As StringCollection
        Get
            Dim R As New StringCollection
            For Each PC As PlannedChange In ParentModel.PlannedChanges
                ' Same inclusion rule as WellNames, applied to planned changes.
                Dim ProjGroup = PC.ProjectGroupResultant
                Dim ProjAndGroupIncludedInCase As Boolean = False
                If ProjGroup IsNot Nothing Then
                    If ProjectGroups.ContainsKey(ProjGroup) Then
                        ProjAndGroupIncludedInCase = True
                    Else
                        'the group is not included in the specific Run - not needed then
                    End If
                Else
                    If PC.Project Is Nothing OrElse UngroupedProjects.ContainsKey(PC.Project) Then
                        ProjAndGroupIncludedInCase = True
                    Else
                        'the Project is not included in the specific Run - not needed then
                    End If
                End If
                If ProjAndGroupIncludedInCase Then R.Add(PC.Name)
            Next
            Return R
        End Get
    End Property
    ''' <summary>
    ''' Get the names of all Curbs in the specified Forecast.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CurbNames() As StringCollection
        Get
            Dim R As New StringCollection
            For Each aCurb As Curb In ParentModel.Curbs
                ' Same inclusion rule as WellNames, applied to curbs.
                Dim ProjGroup = aCurb.ProjectGroupResultant
                Dim ProjAndGroupIncludedInCase As Boolean = False
                If ProjGroup IsNot Nothing Then
                    If ProjectGroups.ContainsKey(ProjGroup) Then
                        ProjAndGroupIncludedInCase = True
                    Else
                        'the group is not included in the specific Run - not needed then
                    End If
                Else
                    If aCurb.Project Is Nothing OrElse UngroupedProjects.ContainsKey(aCurb.Project) Then
                        ProjAndGroupIncludedInCase = True
                    Else
                        'the Project is not included in the specific Run - not needed then
                    End If
                End If
                If ProjAndGroupIncludedInCase Then R.Add(aCurb.Name)
            Next
            Return R
        End Get
    End Property

#End Region

    ' ----------------------------------------------------------------------------------
#Region "DifferenceForecasts"

    Public Function GetDifferenceForecastsThatUseMe() As List(Of DifferenceForecast)
        Dim DifferenceForecastsThatUseMe As New List(Of DifferenceForecast)
        For Each DifferenceForecast In ParentModel.DifferenceForecasts
            ' A difference forecast is listed once even when this forecast is both its minuend and
            ' its subtrahend.
            If DifferenceForecast.MinuendForecast Is Me Or _
               DifferenceForecast.SubtrahendForecast Is Me Then
                DifferenceForecastsThatUseMe.Add(DifferenceForecast)
            End If
        Next
        Return DifferenceForecastsThatUseMe
    End Function

    Public Function GetEnabledDifferenceForecastsThatUseMe() As List(Of DifferenceForecast)
        Dim DifferenceForecastsThatUseMe As New List(Of DifferenceForecast)
        For Each DifferenceForecast In ParentModel.DifferenceForecasts
            ' Same as GetDifferenceForecastsThatUseMe, but disabled difference forecasts are
            ' skipped.
            If DifferenceForecast.Enabled And (DifferenceForecast.MinuendForecast Is Me Or _
               DifferenceForecast.SubtrahendForecast Is Me) Then
                DifferenceForecastsThatUseMe.Add(DifferenceForecast)
            End If
        Next
        Return DifferenceForecastsThatUseMe
    End Function

#End Region

    ' ----------------------------------------------------------------------------------
#Region "Delete"

    Protected Overrides Sub Delete_EntitySpecific()

        ' Dependents are deleted first, while membership and scenario are still set. The lists
        ' iterated are new lists built by the getters, so the model's collections can change
        ' during the loops.
        For Each aDif In GetDifferenceForecastsThatUseMe()
            aDif.Delete(Nothing)
        Next
        For Each aForecast In GetVariantForecasts()
            aForecast.Delete(Nothing)
        Next

        For Each anSE In SpreadsheetExports
            anSE.Delete(Nothing)
        Next

        ' After this, ProjectGroups, UngroupedProjects and the private scenario field hold
        ' Nothing, and ScenarioRun throws.
        m_ProjectGroups = Nothing
        m_UngroupedProjects = Nothing
        m_ScenarioRun = Nothing

        ' The run is cleared and its deletion continues in the background after this method
        ' returns.
        DeleteForecastRun()

    End Sub

#End Region

    ' ----------------------------------------------------------------------------------
#Region "Persistence"

    Protected Overrides Sub WritePropertiesToSqlInsertion(ByVal SharedSqlInsertion As SqlInsertion)

        ' The field names here must match those added in GetSqlInsertion.
        With SharedSqlInsertion
            .ChangeValue("CalculationCase", Me.Name)
            If Me.ParentStandardForecast IsNot Nothing Then
                .ChangeValue("ParentStandardForecast", Me.ParentStandardForecast.Name)
            Else
                ' Nothing marks a standard or roll-up forecast with no parent; on reading, a blank
                ' value leaves the parent unset.
                .ChangeValue("ParentStandardForecast", Nothing)
            End If
            .ChangeValue("IsRollup", Me.IsRollup)
            .ChangeValue("Description", Me.Description)
            .ChangeValue("DurationsSumProbability", DurationsSumProbability)
            .ChangeValue("ReservesSumProbability", ReservesSumProbability)
            .ChangeValue("RatesSumProbability", RatesSumProbability)
            ' Stores the effective Enabled, inverted. A variant whose parent is disabled is
            ' therefore saved as omitted, even when its own flag is on.
            .ChangeValue("OmitFromCalculations", Not Enabled)
            .ChangeValue("IgnoreNodeConstraints", Me.IgnoreNodeConstraints)
            .ChangeValue("IgnorePowerAndGhg", Me.IgnorePowerAndGhg)
            .ChangeValue("ReportImpactsFlag", Me.ReportImpactsFlag)
            .ChangeValue("IncrementalProfilesOutput", Me.IncrementalProfilesOutput)
            .ChangeValue("WriteResultsToDbFlag", Me.WriteResultsToDbFlag)
            .ChangeValue("AllowIndividualScenarios", Me.AllowIndividualScenarios)
            ' Goes through the ScenarioRun getter, so saving throws when no scenario is set.
            .ChangeValue("ScenarioRunName", Me.ScenarioRun.ScenarioName)

            ' Saves the forecast's current position in the model's list.
            .ChangeValue("IndexNumber", Me.ParentModel.ForecastDefinitions.IndexOf(Me))
        End With

    End Sub
    Friend Overrides Function GetSqlInsertion(ByVal Database As FUTURE.FUTUREDatabase) As SqlInsertion
        ' Defines the Cases columns and their types once; WritePropertiesToSqlInsertion later sets
        ' the values.
        Dim R As New SqlInsertion(Database)
        R.TableName = Me.DatabaseTableName
        R.AddField("Run", Nothing, FutureDataType.ftString)
        R.AddField("CalculationCase", Me.Name, FutureDataType.ftString)
        R.AddField("ParentStandardForecast", Nothing, FutureDataType.ftString)
        R.AddField("IsRollup", Nothing, FutureDataType.ftBoolean)
        R.AddField("Description", Nothing, FutureDataType.ftString)
        R.AddField("DurationsSumProbability", Nothing, FutureDataType.ftDouble)
        R.AddField("ReservesSumProbability", Nothing, FutureDataType.ftDouble)
        R.AddField("RatesSumProbability", Nothing, FutureDataType.ftDouble)
        R.AddField("OmitFromCalculations", Nothing, FutureDataType.ftBoolean)
        R.AddField("IgnoreNodeConstraints", Nothing, FutureDataType.ftBoolean)
        R.AddField("IgnorePowerAndGhg", Nothing, FutureDataType.ftBoolean)
        R.AddField("ReportImpactsFlag", Nothing, FutureDataType.ftBoolean)
        R.AddField("IncrementalProfilesOutput", Nothing, FutureDataType.ftBoolean)
        R.AddField("WriteResultsToDbFlag", Nothing, FutureDataType.ftBoolean)
        R.AddField("ScenarioRunName", Nothing, FutureDataType.ftString)
        R.AddField("AllowIndividualScenarios", Nothing, FutureDataType.ftBoolean)
        R.AddField("IndexNumber", Nothing, FutureDataType.ftInteger)
        Return R
    End Function
    Friend Overrides Sub WritePropertiesToDatabase(ByVal Database As FUTUREDatabase, ByVal RunID As String)

        ' The base class writes the Cases row first; the CaseMembers rows follow.
        MyBase.WritePropertiesToDatabase(Database, RunID)

        ' One shared insertion is reused for every member row, and values carry over between
        ' SubmitCurrentValuesToGroup calls. Each field must therefore be set or reset before each
        ' group of rows.
        With Database.SqlInsertionForMembershipOfForecast
            .ChangeValue("Run", RunID)
            .ChangeValue("CalculationCase", Me.Name)
            .ChangeValue("Project", Nothing) 'to avoid a 'cannot insert NULL values'
            For Each keyValuePair In ProjectGroups
                ' Only ProjectGroup, Project and IndividualScenario change per row; Run and
                ' CalculationCase stay as set above.
                .ChangeValue("ProjectGroup", keyValuePair.Key.Name)
                If keyValuePair.Value IsNot Nothing Then
                    .ChangeValue("IndividualScenario", keyValuePair.Value.ScenarioName)
                Else
                    ' An empty string stands for no individual scenario;
                    ' ReadCaseMemberFromRecordSet turns it back into Nothing.
                    .ChangeValue("IndividualScenario", "")
                End If
                .SubmitCurrentValuesToGroup()
            Next
            ' Clearing the group here means the project rows below carry only a Project name. When
            ' reading, a row with a non-empty ProjectGroup is treated as a group row.
            .ChangeValue("ProjectGroup", Nothing) 'to avoid a 'cannot insert NULL values'
            For Each keyValuePair In UngroupedProjects
                .ChangeValue("Project", keyValuePair.Key.Name)
                If keyValuePair.Value IsNot Nothing Then
                    .ChangeValue("IndividualScenario", keyValuePair.Value.ScenarioName)
                Else
                    .ChangeValue("IndividualScenario", "")
                End If
                .SubmitCurrentValuesToGroup()
            Next
        End With

    End Sub
    ''' <summary>
    ''' Shared factory for the CaseMembers layout: one row per included group or ungrouped project,
    ''' keyed by Run and CalculationCase.
    ''' </summary>
    Friend Shared Function GetSqlInsertionForMembershipOfForecast(ByVal ForDatabase As FUTUREDatabase) As SqlInsertion
        Dim R As New SqlInsertion(ForDatabase)
        R.TableName = "CaseMembers"
        R.AddField("Run", Nothing, FutureDataType.ftString)
        R.AddField("CalculationCase", Nothing, FutureDataType.ftString)
        R.AddField("ProjectGroup", Nothing, FutureDataType.ftString)
        R.AddField("Project", Nothing, FutureDataType.ftString)
        R.AddField("IndividualScenario", Nothing, FutureDataType.ftString)
        Return R
    End Function
    Friend Overrides Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet, ByVal RunID As String, ByVal DatabaseToRead As FUTUREDatabase)

        ' The scenario is set first so later reads of ScenarioRun have a value to return.
        Me.ScenarioRun = Me.ParentModel.ScenarioFoundFromName(CStr(RS.Fields("ScenarioRunName").Value))

        ' IsRollup is read before ParentStandardForecast, so its setter's variant check sees no
        ' parent yet. A saved variant that is also a roll-up would make the parent setter below
        ' throw instead.
        Me.IsRollup = Utilities.RemoveDBNullsFromBoolean(RS.Fields("IsRollup").Value, False)

        Me.Description = Utilities.RemoveDBNullsFromString(RS.Fields("Description").Value, "")
        ' A null column gives NaN, meaning not used; other values go through the clamping setters.
        DurationsSumProbability = Utilities.RemoveDBNulls(RS.Fields("DurationsSumProbability").Value, Double.NaN)
        RatesSumProbability = Utilities.RemoveDBNulls(RS.Fields("RatesSumProbability").Value, Double.NaN)
        ReservesSumProbability = Utilities.RemoveDBNulls(RS.Fields("ReservesSumProbability").Value, Double.NaN)

        ' The database stores the omit flag, so it is inverted back into the own Enabled flag.
        Me.Enabled = Not Utilities.RemoveDBNullsFromBoolean(RS.Fields("OmitFromCalculations").Value, False)

        Me.IgnoreNodeConstraints = Utilities.RemoveDBNullsFromBoolean(RS.Fields("IgnoreNodeConstraints").Value, False)
        Me.IgnorePowerAndGhg = Utilities.RemoveDBNullsFromBoolean(RS.Fields("IgnorePowerAndGhg").Value, False)
        Me.ReportImpactsFlag = Utilities.RemoveDBNullsFromBoolean(RS.Fields("ReportImpactsFlag").Value, False)
        Me.IncrementalProfilesOutput = Utilities.RemoveDBNullsFromBoolean(RS.Fields("IncrementalProfilesOutput").Value, False)

        Me.AllowIndividualScenarios = Utilities.RemoveDBNullsFromBoolean(RS.Fields("AllowIndividualScenarios").Value, False)
        Me.WriteResultsToDbFlag = Utilities.RemoveDBNullsFromBoolean(RS.Fields("WriteResultsToDbFlag").Value, True)

        Dim ParentStandardForecastName = Utilities.RemoveDBNullsFromString(RS.Fields("ParentStandardForecast").Value, "")
        ' A blank name leaves the parent unchanged. The lookup relies on the parent forecast
        ' already being present in the model.
        If Not String.IsNullOrWhiteSpace(ParentStandardForecastName) Then
            ParentStandardForecast = Me.ParentModel.ForecastFoundFromName(ParentStandardForecastName)
        End If

        ' Doubling single quotes keeps names with apostrophes inside the SQL string literals.
        Dim SQL As String = "SELECT * FROM CaseMembers WHERE  Run = '" & Replace(RunID, "'", "''") & "' AND CalculationCase = '" & Replace(Name, "'", "''") & "'"
        Dim RSCaseMembers As FutureRecordSet = DatabaseToRead.OpenReadOnlyRecordSet(SQL)
        ' Finally closes the record set even if reading one member throws.
        Try
            If Not RSCaseMembers.EOF Then
                RSCaseMembers.MoveFirst()
                While Not RSCaseMembers.EOF
                    ' Each row adds one entry to ProjectGroups or UngroupedProjects.
                    ReadCaseMemberFromRecordSet(RSCaseMembers)   ' Read the individual record members
                    RSCaseMembers.MoveNext()
                End While
            End If
        Finally
            RSCaseMembers.Close()
        End Try

    End Sub
    Private Sub ReadCaseMemberFromRecordSet(ByVal RS As FutureRecordSet)
        Dim ProjectGroupName As String = Utilities.RemoveDBNullsFromString(RS.Fields("ProjectGroup").Value, "")
        Dim IndividualScenarioName As String = Utilities.RemoveDBNullsFromString(RS.Fields("IndividualScenario").Value, "")
        Dim IndividualScenario As Scenario
        ' A blank or whitespace-only name means no individual scenario, stored as a Nothing value.
        If String.IsNullOrWhiteSpace(IndividualScenarioName) Then
            IndividualScenario = Nothing
        Else
            IndividualScenario = Me.ParentModel.ScenarioFoundFromName(IndividualScenarioName)
        End If
        ' Rows with a group name become group entries; all other rows are read as ungrouped
        ' project entries.
        If Len(ProjectGroupName) > 0 Then
            Dim Group As ProjectGroup = ParentModel.ProjectGroupFoundFromName(ProjectGroupName, False)
            ' Rows whose group or project lookup yields Nothing are skipped. Dictionary.Add throws
            ' on a duplicate key, so a repeated row for the same group or project fails the read.
            If Group IsNot Nothing Then
                ProjectGroups.Add(Group, IndividualScenario)
            End If
        Else
            Dim aProject As Project = Me.ParentModel.ProjectFoundFromName(Utilities.RemoveDBNullsFromString(RS.Fields("Project").Value, ""), False)
            If aProject IsNot Nothing Then
                UngroupedProjects.Add(aProject, IndividualScenario)
            End If
        End If
    End Sub

#End Region

    ' ----------------------------------------------------------------------------------
#Region "Index"

    ''' <summary>
    ''' Get or set the index number of the forecast definition
    ''' </summary>
    Public Property Index As Integer
        Get
            ' IndexOf returns -1 when the forecast is not in the model's list.
            Return Me.ParentModel.ForecastDefinitions.IndexOf(Me)
        End Get
        Set(value As Integer)
            Dim ForecastDefinitions As List(Of ForecastDefinition) = Me.ParentModel.ForecastDefinitions
            ' The index counts positions after this forecast is removed. For example, with [A,
            ' B, C], setting B.Index = 2 removes B to give [A, C], then inserts it to give [A,
            ' C, B]. Values below 0 or at or above Count are ignored without error.
            If value >= 0 AndAlso value < ForecastDefinitions.Count Then
                ' List.Remove returns False when the forecast is absent, and Insert then adds it
                ' at the given position.
                ForecastDefinitions.Remove(Me)
                ForecastDefinitions.Insert(value, Me)
            End If
        End Set
    End Property

#End Region

End Class
