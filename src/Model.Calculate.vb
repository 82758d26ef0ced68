' Runs a model's forecast calculation, moves to the next network, and saves historical aggregates
' or the whole model to the database. Calculate resets node constraint effects and puts enabled
' forecast definitions on a shared concurrent queue: plain forecasts first, then each rollup's
' tranches followed by the rollup, then variants. It then starts the worker threads and one
' difference-forecast thread, and polls them from the UI thread until all end or the user cancels.
' Afterwards it finishes rollups, prunes or drops runs, restores settings and reports the outcome.
' SaveRunToFile writes every entity, the scenarios, the run itself and its access list, counting
' failed writes rather than stopping.
Imports Microsoft.VisualBasic.ApplicationServices
Imports FutureUtilities
Imports System.Threading
Imports Devart.Data.Oracle
Imports System.Collections.Concurrent


Partial Public Class Model
    Inherits Run
    Implements IComparable


#Region "Calculate"


    ''' <summary>
    ''' starttime is used only to report the elapsed time at the end; any exception closes the
    ''' progress window and is rethrown to the caller.
    ''' </summary>
    Public Sub Calculate(ByVal starttime As DateTime)


        Try
            InitialiseForCalculation()

            ' New queues are made for each calculation, and the definitions queue is filled
            ' completely before any worker thread starts below.
            m_ForecastDefsAwaitingCalculation = New Concurrent.ConcurrentQueue(Of ForecastDefinition)
            m_ForecastsAwaitingRollup = New Concurrent.ConcurrentQueue(Of ForecastRun)

            ' Every thread started is kept here so the polling loop can check whether any is still
            ' alive.
            m_CalculationThreads = New List(Of Thread)

            If UseGUIs Then
                m_CalcProgress = New CalculationProgress(Me)
                m_CalcProgress.Show(fMainForm)
            End If

            ResetToZeroTimeSpentOnWritingToDatabase()

            ' Wells keep their constraint effect; every other node is set to Unknown so values
            ' left from an earlier calculation are not carried into this one.
            For Each Nw As Network In Networks
                For Each node As Node In Nw.Nodes
                    If Not (TypeOf node Is Well) Then
                        node.ConstraintsEffect = Node.ConstraintsEffects.Unknown
                    End If
                Next
            Next

            If UseGUIs Then fMainForm.UpdateStatusBarText("Calculating " & Name & "...")

            For Each Res As Reservoir In Reservoirs
                For Each Well As Well In Res.WellSegments
                    For Each Profile In Well.ScenarioEntities
                        ' Only table production models that are not adjustable are touched here.
                        If CType(Profile, WellProperties).ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Table And Not CType(Profile, WellProperties).ProductionModel.TableIsAdjustable Then
                            Try
                                ' Only the property read matters: its value is discarded, and any
                                ' exception from it is ignored, so one bad table does not stop the
                                ' calculation.
                                Dim n = CType(Profile, WellProperties).ProductionModel.Table.NoDataAvailable
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                Next
            Next

            ' Despite its name, PlainForecastsEnabled collects rollup forecasts; rollups and
            ' variants are held back so they are queued after the plain forecasts.
            Dim PlainForecastsEnabled As New List(Of ForecastDefinition)
            Dim VariantsEnabled As New List(Of ForecastDefinition)

            For Each Forecast As ForecastDefinition In ForecastDefinitions

                ' The previous run is deleted for every definition, whether it is enabled or not.
                Forecast.DeleteForecastRun()


                ' The order of tests matters: a rollup is never treated as a variant, and a
                ' forecast whose parent rollup is enabled is not queued here, because rollups
                ' queue their tranche forecasts below.
                If Forecast.Enabled Then
                    Forecast.AwaitingCompletionOfCalculations = True

                    If Forecast.IsRollup Then
                        PlainForecastsEnabled.Add(Forecast)
                    ElseIf Forecast.IsVariantForecast Then
                        VariantsEnabled.Add(Forecast)
                    ElseIf Forecast.ParentRollupForecastIfEnabled Is Nothing Then
                        m_ForecastDefsAwaitingCalculation.Enqueue(Forecast)

                    End If
                End If

            Next

            GC.Collect()

            ' Example of the final queue order: standalone A and B, rollup R with tranches T1 and
            ' T2, and variant V give A, B, T1, T2, R, V.
            For Each RollupForecast In PlainForecastsEnabled
                ' The rollup's run is created if needed before SetUpRollup is called on it, and
                ' before its tranches are queued.
                RollupForecast.SetUpForecastRunIfNecessary()
                RollupForecast.ForecastRun.SetUpRollup()
                For Each TrancheForecast In RollupForecast.GetRollupTrancheForecasts
                    m_ForecastDefsAwaitingCalculation.Enqueue(TrancheForecast)
                Next
                m_ForecastDefsAwaitingCalculation.Enqueue(RollupForecast)
            Next

            For Each VariantForecast In VariantsEnabled
                m_ForecastDefsAwaitingCalculation.Enqueue(VariantForecast)
            Next


            ' Every enabled rollup is queued itself, so the queue is empty only when no forecast
            ' is enabled; no thread has started yet, and the outer Catch closes the progress
            ' window.
            If m_ForecastDefsAwaitingCalculation.Count = 0 Then
                Throw New ApplicationException("All Forecasts are currently disabled")
            End If

            ' Every worker runs the same method over the shared queue; a count of zero starts
            ' none, and the loop then waits only on the difference thread.
            For i = 1 To NumberOfCalculationThreadsToBeUsed
                Dim calcThread As New Thread(AddressOf CalculateForecastsFromThoseAwaiting)

                m_CalculationThreads.Add(calcThread)
                calcThread.Start()
            Next


            ' Run information for enabled difference forecasts is written on this thread, before
            ' the difference thread starts.
            For Each DifferenceForecast In DifferenceForecasts

                If DifferenceForecast.Enabled Then
                    DifferenceForecast.WriteRunInformationToDatabase()
                End If
            Next

            ' This extra thread runs alongside the forecast workers; the incremental-sales part of
            ' difference forecasts is done later, only after all threads have ended.
            Dim DifferenceForecastCalcThread As New Thread(AddressOf CalculateDifferenceForecastsWithoutIncrementalSales)
            m_CalculationThreads.Add(DifferenceForecastCalcThread)

            DifferenceForecastCalcThread.Start()

            Dim AtLeastOneThreadIsAlive As Boolean

            ' The loop sleeps 100 ms, then pumps UI messages so the progress window and cancel
            ' stay responsive. It ends when no thread is alive or the cancel flag is set; it does
            ' not join or stop the threads.
            Do
                Thread.Sleep(100)
                My.Application.DoEvents()
                AtLeastOneThreadIsAlive = False
                For Each Thread As Thread In m_CalculationThreads
                    If Thread.IsAlive Then
                        AtLeastOneThreadIsAlive = True
                        Exit For
                    End If
                Next
            Loop While AtLeastOneThreadIsAlive And Not CalculationCancelledByUser

            m_CalculationThreads = Nothing

            m_ForecastDefsAwaitingCalculation = Nothing


            ' Post-processing runs only after a clean, uncancelled calculation; a failure here
            ' sets the error flag, so the report below shows errors.
            If Not CalculationCancelledByUser And Not ErrorEncounteredDuringCalculation Then

                WriteNodeConstraintsEffectsToDatabase()

                Try

                    ' The loop variable is named VariantForecast but walks the rollups; each is
                    ' finished only after every thread, including those for its tranches, has
                    ' stopped.
                    For Each VariantForecast In PlainForecastsEnabled
                        If VariantForecast.IsRollup And VariantForecast.Enabled Then
                            VariantForecast.ForecastRun.FinishRollUp()
                        End If
                    Next

                    CalculateDifferenceForecastsWithIncrementalSales()

                Catch ex As Exception
                    ErrorEncounteredDuringCalculation = True
                    ErrorsFromGUI(False, ex, "", Nothing)
                End Try
            End If

            ' This runs even after a cancel or error: with database-only output every forecast run
            ' is dropped from memory, otherwise only unneeded profiles are pruned.
            If ForecastOutputOption = ForecastOutputOptions.OnlyToDatabase Then
                For Each RollupForecast In ForecastDefinitions

                    RollupForecast.DeleteForecastRun()

                Next
            Else

                For Each VariantForecast In ForecastDefinitions

                    VariantForecast.DeleteUnneededProfiles()
                Next
            End If



            ' Each of the three scenario-order lists may already be Nothing, so each is checked
            ' before being cleared and released.
            If m_ScenariosInOrderOfIncreasingReservesProbability IsNot Nothing Then
                m_ScenariosInOrderOfIncreasingReservesProbability.Clear()
                m_ScenariosInOrderOfIncreasingReservesProbability = Nothing
            End If
            If m_ScenariosInOrderOfIncreasingDurationProbability IsNot Nothing Then
                m_ScenariosInOrderOfIncreasingDurationProbability.Clear()
                m_ScenariosInOrderOfIncreasingDurationProbability = Nothing
            End If
            If m_ScenariosInOrderOfIncreasingRatesProbability IsNot Nothing Then
                m_ScenariosInOrderOfIncreasingRatesProbability.Clear()
                m_ScenariosInOrderOfIncreasingRatesProbability = Nothing
            End If

            ' This user setting is restored from the saved value whatever the calculation's
            ' outcome.
            MyFutureUserSettings.AllowRateAndCutDeclinesToChangeEachOthersURs = m_cutAndRateDeclineSettingToRestore

            ' Forces a blocking, compacting collection of all generations, now that the queues,
            ' threads and scenario lists are released.
            GC.Collect(GC.MaxGeneration, GCCollectionMode.Forced, True, True)

            If UseGUIs Then

                ' make sure production constraints indicators (if any) are updated
                For Each Nw As Network In Networks
                    For Each node As Node In Nw.Nodes
                        node.NotifyPropertyChanged("ConstraintsEffect")
                    Next
                Next

                ' The user may have closed the progress window already, so it is closed only if
                ' not yet disposed.
                If Not m_CalcProgress.IsDisposed Then
                    m_CalcProgress.Close()
                End If

                Database.RaiseGuiNeedsUpdatingEvent(Me)
                m_CalcProgress = Nothing

                ' The severity is chosen in order: errors, then problems, then minor problems,
                ' then a clean run, and the first flag that is set wins. Only the first three
                ' refer to the log and ask Yes/No.
                If Not m_CalculationCancelledByUser Then
                    Dim text As String, ShortText As String, ConciseText As String
                    Dim ReferToLogFile As Boolean = False
                    Dim button As MsgBoxStyle
                    ' In the clean case LogEntryType is never assigned and keeps the enum's
                    ' default.
                    Dim LogEntryType As LogEntry.EntryTypes

                    Dim timetaken As TimeSpan = Now - starttime
                    Dim TimeText As String = "The total time taken was " & FutureApp.LongFormatTimeSpan(timetaken) & ". "

                    If ErrorEncounteredDuringCalculation Then
                        text = "Model calculations ended. Errors were encountered.  " & TimeText
                        ReferToLogFile = True
                        button = MsgBoxStyle.Critical Or MsgBoxStyle.YesNo
                        LogEntryType = LogEntry.EntryTypes.Calculation_Error
                    ElseIf ProblemsEncounteredDuringCalculation Then
                        text = "Model calculations completed, but encountered problems (e.g. network solution problems that needed nodes to be shut-in, or problems with the allocation of incremental sales)." & TimeText
                        ReferToLogFile = True
                        button = MsgBoxStyle.Question Or MsgBoxStyle.Critical Or MsgBoxStyle.YesNo
                        LogEntryType = LogEntry.EntryTypes.Calculation_Problem
                    ElseIf MinorProblemsEncounteredDuringCalculations Then
                        text = "Model calculations completed, with some minor calculation problems. " & TimeText
                        ReferToLogFile = True
                        button = MsgBoxStyle.Information Or MsgBoxStyle.YesNo
                        LogEntryType = LogEntry.EntryTypes.Calculation_Warning
                    Else
                        text = "Model calculations completed. " & TimeText
                        button = MsgBoxStyle.Information
                    End If

                    Dim LongTextOfLSUsed = LinearSolverToLongString & " linear solver was used. "

                    ConciseText = text & LongTextOfLSUsed

                    ' Example: a 90-second run puts the solver line in the dialog after a blank
                    ' line, while a 30-second run leaves it out; the log entry always includes it
                    ' through ConciseText.
                    If timetaken.TotalSeconds > 60 Then
                        ShortText = text & vbLf & vbLf & LongTextOfLSUsed
                    Else
                        ShortText = text
                    End If

                    Dim theentry As New LogEntry With {.AboutRun = Me, .EntryType = LogEntryType,
                                                       .TextOfEntry = ConciseText}
                    theentry.WriteAndClear()

                    Dim ReferenceToLogFile As String
                    If ReferToLogFile Then
                        ReferenceToLogFile = vbLf & vbLf & "Details of the problems are given in the session log.  " & vbLf &
                           vbLf & "Do you want to view the session log now? .  "
                    Else
                        ReferenceToLogFile = ""
                    End If

                    ' Answering Yes opens the session log modally, but only when a main form
                    ' exists.
                    If EvvezoTaskDialog.EvvezoMsgBox(ShortText & ReferenceToLogFile, button, "Evvezo FUTURES") = MsgBoxResult.Yes And fMainForm IsNot Nothing Then
                        Dim f As New LogOfCurrentSession
                        f.ReadLog(False)
                        f.ShowDialog(fMainForm)
                    End If

                Else
                    ' A cancellation is only logged, with no dialog.
                    Dim theentry As New LogEntry With {.AboutRun = Me, .TextOfEntry = "Calculations cancelled by user. "}
                    theentry.WriteAndClear()
                End If

            End If

        Catch ex As Exception
            ' On any failure the progress window is closed and released, then Throw rethrows the
            ' original exception with its stack.
            If m_CalcProgress IsNot Nothing Then
                If Not m_CalcProgress.IsDisposed Then
                    m_CalcProgress.Close()
                End If
                m_CalcProgress = Nothing
            End If
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' The active network moves to the next one in Networks, wrapping round. Example: with 3
    ''' networks and the active one at index 2, index becomes 3, which is past the end, so it wraps
    ''' to 0. With no active network nothing happens; an active network not in the list trips the
    ''' assertion.
    ''' </summary>
    Public Sub NextNetwork()

        If m_ActiveNetwork IsNot Nothing Then
            Dim index As Integer
            Dim found As Boolean = False
            For index = 0 To Networks.Count - 1
                If Networks.Item(index) Is m_ActiveNetwork Then
                    found = True
                    Exit For
                End If
            Next
            If found Then
                index = index + 1
                If index > Networks.Count - 1 Then
                    index = 0
                End If
                ActiveNetwork = Networks.Item(index)
            Else
                Trace.Assert(False, "Active Network does not belong to Run")
            End If
        End If
    End Sub


#End Region

    ''' <summary>
    ''' The target must be a HistoricalSpectre run. Profiles of all non-well entities are deleted
    ''' first, then rewritten, so saving again replaces them; the returned value sums what each
    ''' write returns.
    ''' </summary>
    Friend Function SaveHistoricalAggragatesToSpectre(ToSpectre As DatabaseRun) As Integer
        If ToSpectre.RunType <> DatabaseRun.RunTypes.HistoricalSpectre Then
            Throw New ApplicationException("Historical aggregate profiles (for reservoirs, nodes etc) cannot be saved in a " & ToSpectre.RunType.ToString & ". It is recommended you save the aggregate profiles under a new name.")
        End If
        Dim allEntities = GetAllEntityInModelWithForecastProfile
        For Each Entity In allEntities
            If Not TypeOf Entity Is Well Then ToSpectre.DeleteProfiles(Entity.Name)
        Next

        Dim count As Integer
        For Each Entity In allEntities

            If Not TypeOf Entity Is Well Then 'Wells profiles don't change at the moment
                count += Entity.HistoricalProductionProfile.WriteToDatabaseRunWithTimeStepMerging(ToSpectre, 0)
            End If

        Next Entity
        Return count
    End Function

    ''' <summary>
    ''' Checks run before any write: the run must not be deleted, a licence must be held, and the
    ''' name must not clash. Each writer then returns a problem count that is added up and reported
    ''' at the end, instead of stopping the save.
    ''' </summary>
    Friend Overridable Sub SaveRunToFile()

        If m_IsDeleted Then
            Throw New ApplicationException("FUTURES is trying to save a run, '" & Name & "', that has already been deleted. Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ")
        End If

        If FutureApp.LicenceLevelHeld = FUTUREApplication.LicenceLevels.None Then
            Throw New ApplicationException("Invalid license. Save operation has been cancelled. Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ")
        End If


        Dim SamenameReplace As Boolean

        Dim Folder As String = FolderID

        Dim TypeOfDatabase = Database.DatabaseType
        Dim ExistingRun As DatabaseRun = DatabaseRunOpenedFrom
        Dim FolderToPutRunsIn As Folder = Database.DatabaseFolderFromId(FolderID)
        If FolderToPutRunsIn Is Nothing Then FolderToPutRunsIn = Database.HeadFolder

        If DatabaseRunOpenedFrom IsNot Nothing Then
            With DatabaseRunOpenedFrom
                ' The same folder and name means replacing the opened run, which is refused while
                ' other runs use it as input; saving elsewhere or under a new name gives the copy
                ' a new creation date.
                If .ParentFolder.ID = Folder And .Name = Name Then 'Same name- replace.
                    If .IsUsedAsInputToOtherRuns Then 'there are other models that are using this model as input.
                        Throw New FUTUREException(Name & " cannot be saved under the existing name, since one or more of its current Forecasts are used as input by other Models. You will need to save under a new name (or rename or move the original Model). ")
                    Else
                        SamenameReplace = True
                    End If
                Else
                    'Define new creation date if you are using the open run as a template
                    'and open it in a differnt folder
                    DateCreated_Set(Now)
                End If
            End With
        End If



        'check that the run does not already exist, unless this is the same run copied in a different folder

        Dim RunWithSameName = FolderToPutRunsIn.DatabaseRunFromName(Name)

        ' A run with the same name in the target folder is allowed only if it is the run this
        ' model was opened from. Example: opened from X in folder F and saved to F as X passes;
        ' saved to F as Y when Y exists fails.
        If RunWithSameName IsNot Nothing Then
            If DatabaseRunOpenedFrom Is Nothing OrElse RunWithSameName.ID <> DatabaseRunOpenedFrom.ID Then
                Throw New ApplicationException("There Is an existing Model With the same name In the same folder.")
            End If
        End If


        'Set the time for the last computation
        DateOfLastComputation = Now

        Dim NumberOfProblems As Integer = 0

        For Each Field As HCField In HCFields
            NumberOfProblems += Field.WritePropertiesAndScenarioPropertiesToDatabase
        Next

        For Each res In Reservoirs
            NumberOfProblems += res.WritePropertiesAndScenarioPropertiesToDatabase
        Next

        NumberOfProblems += MyReservoirsContainer.WritePropertiesAndScenarioPropertiesToDatabase

        For Each nw In Networks
            NumberOfProblems += nw.WritePropertiesAndScenarioPropertiesToDatabase
        Next


        For Each Res In Reservoirs   'need to do all reservoir first, so that all wells can be saved
            For Each well As Well In Res.WellSegments
                Dim r = well.HistoricalProductionProfile   'Need to call this historical profile to make sure it is written to the database.
                NumberOfProblems += well.WritePropertiesAndScenarioPropertiesToDatabase
            Next
        Next

        For Each nw As Network In Networks
            For Each node In nw.Nodes
                ' Base-type nodes are not written.
                If node.NodeTypeIsBase = False Then
                    NumberOfProblems += node.WritePropertiesAndScenarioPropertiesToDatabase
                End If
            Next
        Next

        For Each PC In PlannedChanges
            NumberOfProblems += PC.WritePropertiesAndScenarioPropertiesToDatabase
        Next

        For Each Curb In Curbs
            NumberOfProblems += Curb.WritePropertiesAndScenarioPropertiesToDatabase
        Next

        For Each ActGrp In ActivityGroups
            NumberOfProblems += ActGrp.WritePropertiesAndScenarioPropertiesToDatabase
        Next

        For Each REP In RecurrentPayments
            NumberOfProblems += REP.WritePropertiesAndScenarioPropertiesToDatabase
        Next

        For Each RepGrp In ReportingGroups
            NumberOfProblems += RepGrp.WritePropertiesAndScenarioPropertiesToDatabase
        Next

        For Each Cls In Categorisations
            NumberOfProblems += Cls.WritePropertiesAndScenarioPropertiesToDatabase
        Next

        For Each Cls In Categories
            NumberOfProblems += Cls.WritePropertiesAndScenarioPropertiesToDatabase
        Next


        For Each Flw In InterTankFlows
            NumberOfProblems += Flw.WritePropertiesAndScenarioPropertiesToDatabase
        Next

        For Each Cnctr In Connectors
            NumberOfProblems += Cnctr.WritePropertiesAndScenarioPropertiesToDatabase
        Next

        For Each wksq In WorkSequences
            NumberOfProblems += wksq.WritePropertiesAndScenarioPropertiesToDatabase
        Next


        For Each Proj In m_Projects
            NumberOfProblems += Proj.WritePropertiesAndScenarioPropertiesToDatabase
        Next

        For Each PrjGrp In m_ProjectGroups
            NumberOfProblems += PrjGrp.WritePropertiesAndScenarioPropertiesToDatabase
        Next

        For Each VariantforecastDef In m_Forecasts
            NumberOfProblems += VariantforecastDef.WritePropertiesAndScenarioPropertiesToDatabase
        Next


        For Each DifferenceForecastDef In DifferenceForecasts
            NumberOfProblems += DifferenceForecastDef.WritePropertiesAndScenarioPropertiesToDatabase
        Next

        ' Each spreadsheet calculation is written, then its inputs or exports, then its outputs.
        For Each SSC In SpreadsheetCalculations
            NumberOfProblems +=
                SSC.WritePropertiesAndScenarioPropertiesToDatabase
            For Each SSEI As SpreadsheetInput In SSC.SpreadsheetInputOrExports
                NumberOfProblems += SSEI.WritePropertiesAndScenarioPropertiesToDatabase
            Next

            For Each SSO In SSC.SpreadsheetOutputs
                NumberOfProblems += SSO.WritePropertiesAndScenarioPropertiesToDatabase
            Next


        Next

        For Each SSExport In SpreadsheetExports
            NumberOfProblems +=
                SSExport.WritePropertiesAndScenarioPropertiesToDatabase
        Next


        WriteProfileEntityTypesToDatabase()

        ' Queued insertions are submitted after every entity write and before the existing run is
        ' unlocked or backed up.
        Database.SubmitAllSqlInsertions()

        If ExistingRun IsNot Nothing Then

            ' The old run's lock is removed only when this session holds it.
            If ExistingRun.Locked And ExistingRun.IDofSessionLockingRun = SessionRunID Then
                ExistingRun.RemoveLock(False)
            End If

            ' The old run is moved to backup only when it is being replaced under the same name.
            If SamenameReplace Then ExistingRun.MoveToBackup()

            Try
                CreatePreviousVersionsList(ExistingRun)
            Catch ex As Exception
                ErrorsFromGUI(False, ex, "", Nothing)
                NumberOfProblems += 1
            End Try

        End If

        For Each DbScenario In Scenarios
            DbScenario.DateOfLastComputation = Now

            ' A failed scenario write is counted and reported; the save goes on.
            ' Like the forecast runs, the scenario run is named from the model ("Alpha_Base"), as
            ' DatabaseRun.Rename expects.
            Try
                DbScenario.WritePropertiesToDatabase(DbScenario.ID, Name & "_" & DbScenario.Name_ReadOnly, Folder, Nothing)
            Catch ex As Exception
                ErrorsFromGUI(False, ex, "", Nothing)
                NumberOfProblems += 1
            End Try

            DbScenario.DatabaseRunOpenedFromID = DbScenario.ID

        Next

        ' The run's own properties are written last, after its entities and scenarios, and the
        ' model then refers to its own ID.
        WritePropertiesToDatabase(Me.ID, Name, Folder, Nothing)
        DatabaseRunOpenedFromID = ID

        MyFutureUserSettings.MostRecentDatabase = Database.Address
        MyFutureUserSettings.MostRecentRun = DatabaseRunOpenedFrom.LongName

        ' Only models that are not forecast runs are added to the most-recent list.
        If Not fMainForm Is Nothing And MeAsForecastRun Is Nothing Then
            fMainForm.AddDBRunToMRU(DatabaseRunOpenedFrom)
        End If

        ' The saved run is locked for this session.
        DatabaseRunOpenedFrom.SetLock(SessionRunID)

        ' Forecast runs skip the access list, the unsaved flag, the completion command and the log
        ' entry.
        If MeAsForecastRun Is Nothing Then

            ' Access rows are written only when someone is listed. Readers get WritePermission
            ' False, the current user always gets a True row, and writers keep True from the
            ' ChangeValue call; names are compared case-insensitively. Example: readers {u1, ME},
            ' writers {u2} and user "me" give (u1, False), (me, True), (u2, True).
            If UsersWithReadPermission.Count + UsersWithWritePermission.Count > 0 Then


                Dim ThisUser As String = FutureApp.UserName

                Dim InsertionWithGroupOfAccessList As New SqlInsertion(Database)

                With InsertionWithGroupOfAccessList
                    .TableName = "RunAccessLists"
                    .AddField("Run", ID, FutureDataType.ftString)
                    .AddField("WritePermission", False, FutureDataType.ftBoolean)
                    .AddField("FutureUser", Nothing, FutureDataType.ftString)
                    For Each newuser In UsersWithReadPermission
                        If ThisUser.ToUpper <> newuser.ToUpper Then
                            .ChangeValue("FutureUser", newuser)
                            .SubmitCurrentValuesToGroup()
                        End If
                    Next
                    .ChangeValue("WritePermission", True)
                    .ChangeValue("FutureUser", ThisUser)
                    .SubmitCurrentValuesToGroup()
                    For Each newuser In UsersWithWritePermission
                        If ThisUser.ToUpper <> newuser.ToUpper Then
                            .ChangeValue("FutureUser", newuser)
                            .SubmitCurrentValuesToGroup()
                        End If
                    Next
                    .SubmitGroup()
                End With


            End If


            ChangesMadeButNotSaved = False

            DatabaseRunOpenedFrom.SubmitPropsWriteCompleteCommand()

            Dim AlsoWriteStausBar As Boolean = True
            Call New LogEntry With {.AboutRun = Me, .AlsoWriteStatusBar = AlsoWriteStausBar, .TextOfEntry = "Model  saved In " & Database.Address}.WriteAndClear

            ' A dialog appears only when a write failed and the GUI is in use; failures are
            ' otherwise only logged.
            If NumberOfProblems > 0 And FutureApp.UseGUI Then
                EvvezoTaskDialog.EvvezoMsgBox("Number Of errors encounted When saving Model = " & NumberOfProblems.ToString & ". See session log For details." & vbLf &
                              "Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ",
                              MsgBoxStyle.Critical, "Errors When saving Model")
            End If

        End If


    End Sub



End Class
