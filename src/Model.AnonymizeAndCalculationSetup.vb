' Prepares a model for sharing and for calculation. Anonymize renames fields, reservoirs, wells,
' networks, nodes, project groups and projects to numbered names. It scales volumes and rates by
' random factors, writes scaled copies of each well's historical and well-test profiles into newly
' created database runs, and deletes curbs, planned changes and categorisations.
' GetInputProductionProfilesForAllEnabledWells builds one input-profile forecast definition per
' scenario, hands them to worker threads through a shared concurrent queue and collects the
' profiles they generate. InitialiseForCalculation checks privileges, forecast definitions and
' licence limits, resets the problem flags and waits for the historical-reading thread before
' loading history-dependent data.
Imports System.Threading
Imports System.Collections.Concurrent
Imports System.Collections.ObjectModel

Partial Public Class Model
    Inherits Run
    Implements IComparable

    ''' <summary>
    ''' Runs in a fixed order: create the target runs, rename and scale per reservoir and per well,
    ''' finish the run headers, rename the remaining entities and delete unwritten objects. It then
    ''' waits for the profile writes before storing the run IDs and renaming the model. The random
    ''' factors are drawn fresh on every call, so two anonymizations of the same model give
    ''' different volumes.
    ''' </summary>
    Friend Sub Anonymize()

        Dim ReservoirRealTotalVolumeFactor As New Dictionary(Of Reservoir, Double)
        Dim WellRealRateFactor As New Dictionary(Of Well, Double)
        Dim RGen As New Random
        ' Model-wide factor 2^(2*(r-0.5)), with r from NextDouble in [0,1), so it lies in [0.5,
        ' 2); e.g. r = 0.75 gives 2^0.5 ≈ 1.41. Every reservoir and well factor below is built on
        ' top of it.
        Dim ScaleOilInitsFactor As Double = 2 ^ (2 * (RGen.NextDouble - 0.5))

        Dim AnHistoricals As DatabaseRun = Nothing
        Dim AnWellTests As DatabaseRun = Nothing
        Dim DbName As String
        Dim HistoricalSpectreFolderName As String
        Dim WellTestSpectreFolderName As String
        Dim ScaleWellVolumesByThisFactorForHistoricalSpectre As Double
        Dim ScaleWellVolumesByThisFactorForWellTestSpectre As Double
        Dim ExistingDbRunWithSameLongName As DatabaseRun
        Dim NoOfTimeStepsWrittenToHistoricalSpectre As Integer
        Dim NoOfTimeStepsWrittenToWellTestSpectre As Integer
        Dim OverallDateOfFirstHistoricalData As Date
        Dim OverallDateOfLastHistoricalData As Date
        Dim OverallDateOfFirstWellTestData As Date
        Dim OverallDateOfLastWellTestData As Date
        Dim CommentText As String
        Dim NetworkName As String
        Dim NodeName As String
        Dim GroupName As String
        Dim ProjectName As String

        If HistoricalSpectre IsNot Nothing Then
            'If there is no historical spectre, don't create AnHistoricals Run in the database at all. If this were not done, the Run would exist but "empty". This is not only of
            'no use, but it might lead to problems with 'AnHistoricals' vs 'AnWellTests' being the same unless they were both being written to.
            HistoricalSpectreFolderName = Me(False).ParentFolder.LongName & "\" & "AnonymizedHistoricals"
            ' Keeps incrementing the name until no database run has that long name, so the new run
            ' never takes over an existing one; each pass queries the database again.
            Do
                ExistingDbRunWithSameLongName = Database.DatabaseRunFromLongName(HistoricalSpectreFolderName)
                If ExistingDbRunWithSameLongName IsNot Nothing Then
                    HistoricalSpectreFolderName = Utilities.NameIncrementedByOne(HistoricalSpectreFolderName)
                End If
            Loop Until ExistingDbRunWithSameLongName Is Nothing

            ' The new run takes the compression setting of the source historical spectre, so the
            ' scaled copies are stored the same way.
            AnHistoricals = New DatabaseRun(Database, HistoricalSpectreFolderName)
            AnHistoricals.SetRunTypetoHistoricalSpectre()
            AnHistoricals.UseCompressedProfiles = HistoricalSpectre.UseCompressedProfiles
        End If

        If WellTestSpectre IsNot Nothing Then
            WellTestSpectreFolderName = Me(False).ParentFolder.LongName & "\" & "AnonymizedWellTests"
            ' Same unique-name search as for the historical run, under its own base name.
            Do
                ExistingDbRunWithSameLongName = Database.DatabaseRunFromLongName(WellTestSpectreFolderName)
                If ExistingDbRunWithSameLongName IsNot Nothing Then
                    WellTestSpectreFolderName = Utilities.NameIncrementedByOne(WellTestSpectreFolderName)
                End If
            Loop Until ExistingDbRunWithSameLongName Is Nothing

            AnWellTests = New DatabaseRun(Database, WellTestSpectreFolderName)
            AnWellTests.SetRunTypetoWellTestSpectre()
            AnWellTests.UseCompressedProfiles = WellTestSpectre.UseCompressedProfiles
        End If

        'if there is no historical spectre, don't create AnHistoricals DatabaseRun 

        ResetAllApprovalsToWorking()

        ' Renaming follows the enumeration order of HCFields, so the first field becomes Field_1
        ' and each later one takes the next incremented name; NameCheck is called with the
        ' candidate before each assignment.
        Dim HCFieldName As String = "Field_1"
        For Each HCF As HCField In HCFields
            NameCheck(HCFieldName, HCF, True)
            HCF.Name = HCFieldName
            HCFieldName = NameIncrementedByOne(HCFieldName)
        Next
        Dim ReservoirName As String = "Reservoir_1"
        Dim WellName As String = "Well_1"
        ' The start and end trackers begin at opposite extremes so that the first profile with
        ' data sets both. If no well has data, they stay at Date.MaxValue and Date.MinValue and
        ' are passed to the runs unchanged.
        OverallDateOfFirstHistoricalData = Date.MaxValue
        OverallDateOfLastHistoricalData = Date.MinValue
        OverallDateOfFirstWellTestData = Date.MaxValue
        OverallDateOfLastWellTestData = Date.MinValue
        For Each Res As Reservoir In Reservoirs
            NameCheck(ReservoirName, Res, True)
            Res.Name = ReservoirName
            ReservoirName = NameIncrementedByOne(ReservoirName)
            ' Per-reservoir factor: the model factor times 2^(r-0.5), an extra multiplier in
            ' [~0.71, ~1.41); e.g. model factor 1.41 and r = 0.25 gives 1.41 × 0.84 ≈ 1.19.
            ' Despite its name, it scales the reservoir's in-place volumes and is the base of each
            ' well factor.
            ScaleWellVolumesByThisFactorForHistoricalSpectre = ScaleOilInitsFactor * 2 ^ (RGen.NextDouble - 0.5)
            For Each ResProps As ReservoirProperties In Res.ScenarioEntities
                With ResProps.MaterialBalance
                    ' Only material balances used for reservoir pressure are rebuilt. STOIIP, GIIP
                    ' and WIIP are scaled, while temperature, pressures, FVF, GOR, CGR and
                    ' compressibilities are passed back unchanged.
                    If .UseForReservoirPressure Then
                        Dim FGLR As Double
                        If .FixedFGLR = True Then
                            FGLR = .EquilibriumFreeGasLiquidRatio
                        Else
                            FGLR = Double.NaN 'if it's calculated by FUTURES calculations, there is no need to worry about setting the FGLR to an "unadulterated" value
                        End If
                        .SetupOilGasWaterModel(
                            .STOIIP * ScaleWellVolumesByThisFactorForHistoricalSpectre,
                            .GIIP * ScaleWellVolumesByThisFactorForHistoricalSpectre,
                            .WIIP * ScaleWellVolumesByThisFactorForHistoricalSpectre,
                            .ResTemp, .InitResPress, .OilFVF, .InitialSolutionGOR, .InitialCGR,
                            .BubblePointPressure, .OilCompressibilityAboveBubblePt, .PoreCompressibility, FGLR)
                    End If
                End With
            Next

            ' ToArray gives a snapshot of the well segments to iterate, so changes made to wells
            ' inside the loop do not touch the enumeration itself.
            For Each Wll As Well In (Res.WellSegments.ToArray)
                ' Per-well factor: the reservoir factor times 2^(2*(r-0.5)), a further multiplier
                ' in [0.5, 2). The same value scales this well's historical profile, well-test
                ' profile and scenario production models, keeping them in proportion to each
                ' other.
                ScaleWellVolumesByThisFactorForWellTestSpectre = ScaleWellVolumesByThisFactorForHistoricalSpectre * 2 ^ (2 * (RGen.NextDouble - 0.5))
                ' WellName already holds the new name here. It is assigned to the well only after
                ' both profiles are written, but the profiles carry it as EntityName.
                NameCheck(WellName, Wll, True)
                If Wll.HistoricalProductionProfile IsNot Nothing Then
                    If Not Wll.HistoricalProductionProfile.NoDataFound Then
                        ' A new profile is sized to the source's upper bound and given its dates.
                        ' AddAnotherProfileToMe then adds the source values times the well factor
                        ' into it, giving a scaled copy while the well's own profile is left as it
                        ' was.
                        Dim ScaledHistoricalProductionProfile = New DatabaseProductionProfile
                        ScaledHistoricalProductionProfile.ReDimArrays(Wll.HistoricalProductionProfile.UpperBound, False)
                        Wll.HistoricalProductionProfile.DatesArray.CopyTo(ScaledHistoricalProductionProfile.DatesArray, 0)
                        ScaledHistoricalProductionProfile.AddAnotherProfileToMe(Wll.HistoricalProductionProfile, ScaleWellVolumesByThisFactorForWellTestSpectre)
                        ScaledHistoricalProductionProfile.EntityName = WellName
                        ' First and last data dates must be refreshed after the values are added
                        ' and before they are read into the overall range for the run.
                        ScaledHistoricalProductionProfile.UpdateDatesOfFirstAndLastData()
                        Dim DateOfFirstData As Date = ScaledHistoricalProductionProfile.DateOfFirstProductionOrInjectionData
                        Dim DateOfLastData As Date = ScaledHistoricalProductionProfile.DateOfLastProductionOrInjectionData
                        If DateOfFirstData < OverallDateOfFirstHistoricalData Then OverallDateOfFirstHistoricalData = DateOfFirstData
                        If DateOfLastData > OverallDateOfLastHistoricalData Then OverallDateOfLastHistoricalData = DateOfLastData
                        ScaledHistoricalProductionProfile.ParentRun = AnHistoricals
                        ' The value returned by the write is summed as the time-step count, which
                        ' is later stored as the size of the historical run.
                        NoOfTimeStepsWrittenToHistoricalSpectre += ScaledHistoricalProductionProfile.WriteToDatabaseRunWithTimeStepMerging(AnHistoricals, 0)
                    End If
                End If

                If Wll.WellTestProfile IsNot Nothing Then
                    If Not Wll.WellTestProfile.NoDataFound Then
                        Dim ScaledWellTestProfile As New DatabaseProductionProfile
                        ' Set before the arrays are sized and filled; the historical copy above
                        ' leaves this property as a new profile has it.
                        ScaledWellTestProfile.RatesCalculatedFromCumulatives = False
                        ScaledWellTestProfile.ReDimArrays(Wll.WellTestProfile.UpperBound, False)
                        Wll.WellTestProfile.DatesArray.CopyTo(ScaledWellTestProfile.DatesArray, 0)
                        ScaledWellTestProfile.AddAnotherProfileToMe(Wll.WellTestProfile, ScaleWellVolumesByThisFactorForWellTestSpectre)
                        ScaledWellTestProfile.EntityName = WellName
                        ScaledWellTestProfile.UpdateDatesOfFirstAndLastData()
                        Dim DateOfFirstData As Date = ScaledWellTestProfile.DateOfFirstProductionOrInjectionData
                        Dim DateOfLastData As Date = ScaledWellTestProfile.DateOfLastProductionOrInjectionData
                        If DateOfFirstData < OverallDateOfFirstWellTestData Then OverallDateOfFirstWellTestData = DateOfFirstData
                        If DateOfLastData > OverallDateOfLastWellTestData Then OverallDateOfLastWellTestData = DateOfLastData
                        ScaledWellTestProfile.ParentRun = AnWellTests
                        ' Written to the well-test run, with its time-step count summed separately
                        ' from the historical one.
                        NoOfTimeStepsWrittenToWellTestSpectre += ScaledWellTestProfile.WriteToDatabaseRunWithTimeStepMerging(AnWellTests, 0)
                    End If
                End If

                Wll.Name = WellName
                WellName = NameIncrementedByOne(WellName)
                'now scale the scenario entities data for this well
                For Each WllProps As WellProperties In Wll.ScenarioEntities
                    WllProps.ProductionModel.Annonymize(ScaleWellVolumesByThisFactorForWellTestSpectre)
                Next
            Next
        Next

        ' The run header is completed only after every well is processed, because the start and
        ' end dates and the time-step count are accumulated over all wells. The write-complete
        ' command is submitted here but waited on near the end.
        If AnHistoricals IsNot Nothing Then
            AnHistoricals.SetStartDate(OverallDateOfFirstHistoricalData)
            AnHistoricals.SetEndDate(OverallDateOfLastHistoricalData)
            CommentText = "Historical data anonymized on " & Format(Now, "d MMM yyyy")
            AnHistoricals.WriteSpectrePropertiesToDB(CommentText, "FUTURE.Model.Anonymize")
            AnHistoricals.UpdateSizeOfSpectreOrForecastToDB(NoOfTimeStepsWrittenToHistoricalSpectre)
            AnHistoricals.SubmitProfilesWriteCompleteCommand()
        End If

        If AnWellTests IsNot Nothing Then
            AnWellTests.SetStartDate(OverallDateOfFirstWellTestData)
            AnWellTests.SetEndDate(OverallDateOfLastWellTestData)
            CommentText = "Well-test data anonymized on " & Format(Now, "d MMM yyyy")
            AnWellTests.WriteSpectrePropertiesToDB(CommentText, "FUTURE.Model.Anonymize")
            AnWellTests.UpdateSizeOfSpectreOrForecastToDB(NoOfTimeStepsWrittenToWellTestSpectre)
            AnWellTests.SubmitProfilesWriteCompleteCommand()
        End If

        ' Node numbering runs across all networks rather than restarting per network. Base nodes
        ' keep their names and do not use up a number.
        NetworkName = "Network_1"
        NodeName = "Node_1"
        For Each Netwk As Network In Networks
            NameCheck(NetworkName, Netwk, True)
            Netwk.Name = NetworkName
            NetworkName = NameIncrementedByOne(NetworkName)
            For Each Nd As Node In Netwk.Nodes
                If Not Nd.NodeTypeIsBase Then
                    NameCheck(NodeName, Nd, True)
                    Nd.Name = NodeName
                    NodeName = NameIncrementedByOne(NodeName)
                End If
            Next
        Next

        GroupName = "ProjectGroup_1"
        For Each PrjGrp As ProjectGroup In ProjectGroups
            NameCheck(GroupName, PrjGrp, True)
            PrjGrp.Name = GroupName
            GroupName = NameIncrementedByOne(GroupName)
        Next

        ' GroupName is reused as the counter for projects, restarting at Project_1.
        GroupName = "Project_1"
        For Each Prj As Project In Projects
            NameCheck(GroupName, Prj, True)
            Prj.Name = GroupName
            GroupName = NameIncrementedByOne(GroupName)
        Next

        For Each Crb In Curbs.ToArray 'N.B. Curbs are not written to Database, want to avoid orphan profiles
            Crb.Delete(Nothing)
        Next

        ' Planned changes and categorisations are deleted the same way, over a copy of each
        ' collection, so the loop is unaffected if Delete removes the item from the collection.
        For Each PC As PlannedChange In PlannedChanges.ToArray
            PC.Delete(Nothing)
        Next

        For Each Cat In Categorisations.ToArray()
            Cat.Delete(Nothing)
        Next

        ' Waits for the submitted profile writes before storing the run ID on the model, so the
        ' model refers to the new run only after its profiles are written.
        If AnHistoricals IsNot Nothing Then
            AnHistoricals.PauseUntilProfilesWriteExecuted()
            HistoricalSpectreID = AnHistoricals.ID
        End If
        If AnWellTests IsNot Nothing Then
            AnWellTests.PauseUntilProfilesWriteExecuted()
            WellTestSpectreID = AnWellTests.ID
        End If

        Name = "Anonymized Model " & Now.ToString("yyyy-MM-dd")

    End Sub


    ''' <summary>
    ''' Holds the category/entity rows loaded by GetDataTableOfAllCategoryMembers. It is Nothing
    ''' until that is called and again after DisposeOfDataTableOfAllCategoryMembers.
    ''' </summary>
    Friend ReadOnly Property DataTableOfAllCategoryMembers As DataTable
        Get
            Return m_DataTableOfAllCategoryMembers
        End Get
    End Property

    Friend Sub GetDataTableOfAllCategoryMembers()
        ' Lists category memberships for the run this model was opened from, sorted by category so
        ' the rows for one category are adjacent. Single quotes in the run ID are doubled so that
        ' the value stays inside the SQL string literal.
        Dim SQLString As String = "SELECT Category, Entity FROM CategoryMembership WHERE  Run = '" & Replace(DatabaseRunOpenedFromID, "'", "''") & "' ORDER BY Category"
        m_DataTableOfAllCategoryMembers = Database.OpenDataTable(SQLString, Nothing)
    End Sub

    ''' <summary>
    ''' Must follow GetDataTableOfAllCategoryMembers: Dispose is called on the field directly, so
    ''' with no table loaded it throws a NullReferenceException.
    ''' </summary>
    Friend Sub DisposeOfDataTableOfAllCategoryMembers()
        m_DataTableOfAllCategoryMembers.Dispose()
        m_DataTableOfAllCategoryMembers = Nothing
    End Sub

    ''' <summary>
    ''' Runs each scenario as an input-profile forecast on worker threads and blocks until all of
    ''' them end. It returns every profile they generated, with dates copied out so the profiles
    ''' outlive their deleted forecast definitions.
    ''' </summary>
    Public Function GetInputProductionProfilesForAllEnabledWells() As ReadOnlyCollection(Of DatabaseProductionProfile)

        Dim AllInputProductionProfiles As New List(Of DatabaseProductionProfile)
        Dim AllHistoricalForecasts As New List(Of ForecastDefinition)
        ' The problem flags are cleared so the worker threads start with them unset, and the step
        ' date arrays are built before any forecast runs.
        ErrorEncounteredDuringCalculation = False
        ProblemsEncounteredDuringCalculation = False
        MinorProblemsEncounteredDuringCalculations = False
        TimeSteps.CreateArraysOfAllStepDates()

        m_ForecastDefsAwaitingCalculation = New ConcurrentQueue(Of ForecastDefinition)
        m_CalculationThreads = New List(Of Thread)
        Dim InputProductionForecastDefinition As ForecastDefinition
        For Each ScenarioRun As Scenario In Scenarios
            ' One definition per scenario, named after it with an _InputProfiles suffix, covering
            ' every project group and every ungrouped project, each added with Nothing as its
            ' value.
            InputProductionForecastDefinition = New ForecastDefinition(Me, ScenarioRun.ScenarioName & "_InputProfiles")
            InputProductionForecastDefinition.ScenarioRun = ScenarioRun
            For Each ProjectGroup As ProjectGroup In ProjectGroups
                InputProductionForecastDefinition.ProjectGroups.Add(ProjectGroup, Nothing)
            Next
            For Each Project As Project In UngroupedProjects
                InputProductionForecastDefinition.UngroupedProjects.Add(Project, Nothing)
            Next
            InputProductionForecastDefinition.IncrementalProfilesOutput = True 'this property will not survive in the database since the output will not be saved to the database, so I don't need to save this property in the database
            InputProductionForecastDefinition.ForGenerationOfInputProfiles = True 'this property will not survive in the database since the output will not be saved to the database, so I don't need to save this property in the database
            AllHistoricalForecasts.Add(InputProductionForecastDefinition)
            m_ForecastDefsAwaitingCalculation.Enqueue(InputProductionForecastDefinition)
        Next

        ' The queue is empty only when the model has no scenarios, since one definition is
        ' enqueued per scenario.
        If m_ForecastDefsAwaitingCalculation.Count = 0 Then
            Throw New ApplicationException("All calculation cases are currently disabled")
        End If

        ' Each thread runs CalculateForecastsFromThoseAwaiting and shares
        ' m_ForecastDefsAwaitingCalculation. If the configured count is zero or less, no thread
        ' starts and the wait loop below exits at once with no profiles generated.
        Dim NumberOfCalculationThreadsPossible As Integer = NumberOfCalculationThreadsToBeUsed
        For i = 1 To NumberOfCalculationThreadsPossible
            m_CalculationThreads.Add(New Thread(AddressOf CalculateForecastsFromThoseAwaiting))
            m_CalculationThreads.Item(m_CalculationThreads.Count - 1).Start()
        Next

        ' The calling thread polls until every worker has ended, calling DoEvents on each pass so
        ' the application keeps processing its message queue meanwhile.
        Do
            My.Application.DoEvents()
            Dim AtLeastOneThreadStillActive As Boolean = False
            For Each CalcThread In m_CalculationThreads
                If CalcThread.IsAlive = True Then
                    AtLeastOneThreadStillActive = True
                    Exit For
                End If
            Next
            If AtLeastOneThreadStillActive = False Then Exit Do
        Loop

        m_CalculationThreads = Nothing
        m_ForecastDefsAwaitingCalculation = Nothing
        m_ForecastDefsAwaitingCalculation = Nothing

        ' Profiles are collected only after all threads have finished, and each definition is
        ' deleted whether or not it produced profiles.
        For Each InputProductionForecastDefinition In AllHistoricalForecasts
            If InputProductionForecastDefinition.InputProfilesGenerated IsNot Nothing Then
                For Each Profile As DatabaseProductionProfile In InputProductionForecastDefinition.InputProfilesGenerated
                    Profile.CopyDatesArrayFromParentForecastRunTimeStepArray() 'preserving the profiles in AllInputProductionProfiles after the Forecast Definition gets deleted, which will wipe the ParentForecastRun and its dates
                    ' Cleared after the copy so the profile uses its own dates rather than the
                    ' parent run's time steps.
                    Profile.DatesTakenFromParentForecastRunTimeStepArray = False
                    AllInputProductionProfiles.Add(Profile)
                Next
            End If
            InputProductionForecastDefinition.Delete(Nothing)
        Next

        ' Callers get a read-only view of the list, but the profile objects inside it can still be
        ' changed.
        Return AllInputProductionProfiles.AsReadOnly

    End Function

    ''' <summary>
    ''' Worker threads of the current input-profile calculation; set in
    ''' GetInputProductionProfilesForAllEnabledWells and reset to Nothing once all have ended.
    ''' </summary>
    Private m_CalculationThreads As List(Of Thread)

    ''' <summary>
    ''' Definitions waiting for a worker thread; a ConcurrentQueue, so several threads can use it at
    ''' once without explicit locking.
    ''' </summary>
    Private m_ForecastDefsAwaitingCalculation As ConcurrentQueue(Of ForecastDefinition)
    Private m_ForecastsAwaitingRollup As ConcurrentQueue(Of ForecastRun)

    ''' <summary>
    ''' Enqueue is called on m_ForecastsAwaitingRollup directly, so that queue must already exist
    ''' when a forecast run is handed over for roll-up.
    ''' </summary>
    Friend Sub AddForecastToQueueForRollUp(ForecastRunToAdd As ForecastRun)
        m_ForecastsAwaitingRollup.Enqueue(ForecastRunToAdd)
    End Sub

    ''' <summary>
    ''' True only for a Professional licence when any one of wells, non-base nodes, reservoirs,
    ''' planned changes or curbs exceeds 25; e.g. 26 curbs is enough even with 3 wells. Any other
    ''' licence level returns False.
    ''' </summary>
    Private Function IsSubjectToProfessionalLicenceRestrictions() As Boolean
        Dim NotSuitableForProfessionalLicenceHolder As Boolean = False
        If FutureApp.LicenceLevelHeld = FUTUREApplication.LicenceLevels.Professional Then
            Dim MaxNoOfWellsPermittedPerModel As Integer = 25
            If WellElements.Count > MaxNoOfWellsPermittedPerModel _
                    Or NonBaseNodes.Count > MaxNoOfWellsPermittedPerModel _
                    Or Reservoirs.Count > MaxNoOfWellsPermittedPerModel _
                    Or PlannedChanges.Count > MaxNoOfWellsPermittedPerModel _
                    Or Curbs.Count > MaxNoOfWellsPermittedPerModel Then
                NotSuitableForProfessionalLicenceHolder = True
            End If
        End If
        Return NotSuitableForProfessionalLicenceHolder
    End Function

    Private Function ApplyProfessionalLicenceRestrictions() As Boolean
        'Returns False if the user chose to cancel the calculations because of the licence restrictions
        Dim ExitFlag As Boolean = True
        ' Set when any forecast definition uses stochastic calculations or roll-ups. Only if none
        ' does are all nodes and wells scanned for a pressure calculation in any scenario.
        Dim RequiredButNotAllowedFeaturesPresent As Boolean
        For Each FrcD In ForecastDefinitions
            If (FrcD.IsUsingStochasticCalculations = True) Or (FrcD.IsRollup = True) Then
                RequiredButNotAllowedFeaturesPresent = True
                Exit For
            End If
        Next
        'if no stochastic sim, negative urs etc features present scan wells for pressure calcs etc
        If RequiredButNotAllowedFeaturesPresent = False Then
            For Each Nd In GetAllNodesAndWells()
                For Each NdProps As NodeProperties In Nd.ScenarioEntities
                    If NdProps.IsCalculatingPressures Then
                        RequiredButNotAllowedFeaturesPresent = True
                        Exit For
                    End If
                Next
                If RequiredButNotAllowedFeaturesPresent = True Then Exit For
            Next
        End If
        If RequiredButNotAllowedFeaturesPresent = True Then
            ' Any answer other than No switches the features off for every forecast definition and
            ' every node and well. Roll-ups are disabled, the three probability values are set to
            ' NaN and the pressure calculation type becomes None. No returns False, so the caller
            ' abandons the calculation.
            If EvvezoTaskDialog.EvvezoMsgBox("You are using a 'Professional' licence, which does not cover the use of pressure, risk " _
            & "and incremental sales calculations in Models with more than 25 wells, nodes, reservoirs etc, but your Model has some of " _
            & "these calculations set up. " _
            & vbLf _
            & vbLf & "Do you want FUTURES to switch off these calculation settings and run the calculations? N.B. Clicking " _
            & "'No' cancels the current calculations. ", _
             vbYesNo + vbQuestion, "Licence restrictions") <> MsgBoxResult.No Then
                For Each FrcD In ForecastDefinitions
                    If FrcD.IsRollup Then FrcD.IsRollup = False 'switch off roll-ups if the user accepts the professional licence restrictions
                    If FrcD.IsUsingStochasticCalculations Then
                        FrcD.DurationsSumProbability = Double.NaN 'clear the probability test values if switching off stochastic calculations
                        FrcD.RatesSumProbability = Double.NaN 'clear the probability test values if switching off stochastic calculations
                        FrcD.ReservesSumProbability = Double.NaN 'clear the probability test values if switching off stochastic calculations
                    End If
                Next
                For Each Nd In GetAllNodesAndWells()
                    For Each NdProps As NodeProperties In Nd.ScenarioEntities
                        NdProps.PressureCalcType = NodeProperties.PressureCalcTypes.None
                    Next
                Next
            Else
                ExitFlag = False
            End If
        End If
        Return ExitFlag
    End Function

    ''' <summary>
    ''' Must run before a forecast calculation. It throws when the database denies calculation or
    ''' when no forecast definition exists. It returns early, with the later steps undone, if the
    ''' user declines the licence restrictions.
    ''' </summary>
    Friend Sub InitialiseForCalculation()

        If Not Database.CalculatePrivs Then
            Throw New ApplicationException("You do not have 'Calculate Forecasts' privileges in the database '" & Database.Address & "'. (For more information, click on Main Menu > Database > Users and Administrators).")
        End If

        If ForecastDefinitions.Count = 0 Then
            Throw New ApplicationException("You need to define at least one Forecast (click on Main Menu > Forecasts > Add/Edit Forecasts).")
        End If

        If IsSubjectToProfessionalLicenceRestrictions() = True Then
            If ApplyProfessionalLicenceRestrictions() = False Then
                Exit Sub
            End If
        End If
        ' The user's setting is kept in m_cutAndRateDeclineSettingToRestore before being forced to
        ' True for the calculation, so it can be put back afterwards.
        m_cutAndRateDeclineSettingToRestore = MyFutureUserSettings.AllowRateAndCutDeclinesToChangeEachOthersURs
        MyFutureUserSettings.AllowRateAndCutDeclinesToChangeEachOthersURs = True
        m_CalculationCancelledByUser = False
        ErrorEncounteredDuringCalculation = False
        ProblemsEncounteredDuringCalculation = False
        MinorProblemsEncounteredDuringCalculations = False
        TimeSteps.CreateArraysOfAllStepDates()
        ' Waits for the thread reading well historicals to finish, so the cumulatives and
        ' reservoir history read below see the loaded data.
        If m_ThreadForReadingWellHistoricals IsNot Nothing Then
            m_ThreadForReadingWellHistoricals.Join()
        End If
        ReadCumsAtPredStartFromHist() 'sets the cumulative gas and cumulative oil produced arrays at the start of historical data to the cumulative production at first data, it there is a LowerBound of historical data. 
        'For each reservoir, calling the reservoir HistoricalProductionProfile property gets the well's oil and gas production from the historical spectre.
        'This means that the first time through the Calc, this value is cached and the next time through it doesn't have to be read from the db i.e. only once per History file.
        For Each Rsvr In Reservoirs
            ' History is loaded only for reservoirs where the material balance of at least one
            ' scenario is used for reservoir pressure.
            Dim ThereIsAtLeastOneMatBalInThisReservoirUsedForReservoirPressure As Boolean = False
            For Each RsrvProp As ReservoirProperties In Rsvr.ScenarioEntities
                If RsrvProp.MaterialBalance.UseForReservoirPressure Then
                    ThereIsAtLeastOneMatBalInThisReservoirUsedForReservoirPressure = True
                    Exit For
                End If
            Next
            If ThereIsAtLeastOneMatBalInThisReservoirUsedForReservoirPressure = True Then
                Dim HistoricalProfile = Rsvr.HistoricalProductionProfile 'this calculates well contributions, which are used to calculate the pressure
            End If

        Next
    End Sub


End Class
