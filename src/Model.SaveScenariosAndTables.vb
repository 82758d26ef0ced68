' Saves a model to a chosen database and folder, and holds the model's scenario lookups, thread
' counts and background loading of data. FileSaveFromGUI settles the target database, then the
' folder and run name, and resolves a clash with a run already stored there before SaveRunToFile
' writes the model. DeleteFromGUISubjectToConfirmation can call that save before the model is
' deleted. ReadWellHistoricalsFromDatabase_Async starts a background thread and keeps it in
' m_ThreadForReadingWellHistoricals. PopulateTablesFromDatabase joins that thread before it
' touches tables, so historicals are always read first. Both background readers stop early once
' the model is closing or deleted.
Imports System.ComponentModel
Imports System.IO

Partial Public Class Model
    Inherits Run
    Implements IComparable

#Region "Fields"
    'there are problems that arise with the UseGUIs flag when it is reset to False inside a model that is on a thread. To handle this,
    'we run a second model, that is not connected to a GUI and which can run on a thread without upsetting the GUI of the main model.

    Public Event ActiveScenarioChanged As ActiveScenarioChangedEventHandler
    ''' <summary>
    ''' ActiveScenarioChanging is raised with a CancelEventArgs before the active scenario is
    ''' replaced, and a handler can veto the change; ActiveScenarioChanged is raised only after the
    ''' new value is stored.
    ''' </summary>
    Public Event ActiveScenarioChanging As ActiveScenarioChangingEventHandler
#End Region   'fields

#Region "FileSave"
    ''' <summary>
    ''' Returns True only when the run was written; a user cancelling any dialog returns False, and
    ''' any exception (including the Err.Raise below) is passed to ErrorsFromGUI and also gives
    ''' False. newDBAddress, when not blank, stands in for the file dialog, but only when a database
    ''' prompt would otherwise be shown.
    ''' </summary>
    Friend Overloads Function FileSaveFromGUI(ByVal AlwaysPromptForFileLocationFlag As Boolean, AlwaysPromptForRunLocationFlag As Boolean, Optional newDBAddress As String = "") As Boolean
        Try
            ' The case-mismatch warning is shown once and the flag is then cleared, so later saves
            ' in the session do not repeat it.
            If GiveWarningAboutWellCaseMismatch Then
                Call EvvezoTaskDialog.EvvezoMsgBox("Warning - For some wells, there are differences in case (upper or lower) between the name in the Model and the name in the historical or well-test spectre. This may give problems later on if the Model is moved to a case-sensitive database (ORACLE or .ftrs file). See Session Log for more details.", vbExclamation, "Evvezo FUTURES")
                GiveWarningAboutWellCaseMismatch = False
            End If

            Dim SaveDatabaseAddress As String
            Dim SaveDatabase As FUTUREDatabase
            Dim DatabaseRunInDestinationDatabaseFolder As DatabaseRun
            Dim rename_Dialog As ReplaceOrRenameModelForm
            Dim RunAlreadyHasResults As Boolean
            Dim DatabaseRunInDatabaseHasBeenModifiedSinceItWasFirstOpened As Boolean
            Dim DatabaseRunModificationUser As String
            Dim DatabaseRunModificationDate As Date
            Dim DatabaseRunBeingReplacedIsLocked As Boolean
            Dim FileSaveAsExplorer As frmSaveAsExplorer
            SetMicePointers(Cursors.WaitCursor)
            Dim pathToDb As String
            ' Both variables start at the current database; SaveDatabaseAddress changes only if
            ' the user is prompted, and otherwise the run is saved back where it came from.
            pathToDb = Database.Address
            SaveDatabaseAddress = Database.Address
            'always prompt the user if it is database being overwritten from GUI, but not if it is a model running on a thread
            If File.Exists(pathToDb) = False Or AlwaysPromptForFileLocationFlag Or SaveDatabaseAddress = FutureApp.DBForNewRuns.Address Then

                If String.IsNullOrWhiteSpace(newDBAddress) Then

                    Dim dialog As New SaveFileDialog
                    dialog.FileName = ""
                    dialog.Title = "Select Database (each can hold multiple Models)"
                    dialog.OverwritePrompt = False
                    dialog.Filter = FutureOpenFileDialog.FilterStringForFutureDatabases
                    dialog.CheckPathExists = True
                    dialog.CheckFileExists = False
                    Call dialog.ShowDialog(fMainForm)
                    ' An empty FileName after ShowDialog means the dialog was cancelled, so the
                    ' save stops with the cursor restored.
                    If Len(dialog.FileName) = 0 Then
                        SetMicePointers(Cursors.Default)
                        Return False
                    End If
                    SaveDatabaseAddress = Trim(dialog.FileName)
                    dialog = Nothing
                Else
                    SaveDatabaseAddress = newDBAddress
                End If

                ' Only a new file needs preparing; an existing path is opened as it stands.
                If File.Exists(SaveDatabaseAddress) = False Then

                    ' InStr starts at Len - 6, so only the last seven characters are searched for
                    ' the extension. A ".ftrl" address gets a login specification dialog instead
                    ' of a created file, and cancelling that dialog ends the save.
                    If (InStr(Len(SaveDatabaseAddress) - 6, SaveDatabaseAddress.ToLower(), ".ftrl") > 0) Then
                        Using DbLoginWindow As New DbLoginSpecificationForm(SaveDatabaseAddress)
                            DbLoginWindow.ShowDialog()
                            If DbLoginWindow.DialogResult = DialogResult.Cancel Then
                                SetMicePointers(Cursors.Default)
                                Return False
                            End If
                        End Using
                    Else
                        ' Any other new address is treated as a file database: for example
                        ' "C:\data\models" has no ".ftrs" in its last seven characters, so it
                        ' becomes "C:\data\models.ftrs" before the file is created.
                        If InStr(Len(SaveDatabaseAddress) - 6, SaveDatabaseAddress.ToLower(), ".ftrs") <= 0 Then SaveDatabaseAddress = SaveDatabaseAddress + ".ftrs"
                        FutureApp.CreateFtrsDatabase(SaveDatabaseAddress)
                    End If


                End If

            End If

            SaveDatabase = FutureApp.FutureDatabaseFromAddress(SaveDatabaseAddress)
            ' Raising here lands in this function's Catch block, so the user sees the error
            ' through ErrorsFromGUI and the function returns False.
            If SaveDatabase Is Nothing Then Err.Raise(7010, "FUTURES FileSaveFromGUI", "Unable to connect to file " & SaveDatabaseAddress)
            SaveDatabase.CheckIfFoldersAndRunsNeedRefreshing(True)

            ' The explorer picks both the run name and the target folder; its result of 1 (OK) is
            ' the only way to go on, and any other result abandons the save.
            If AlwaysPromptForRunLocationFlag = True Then
                FileSaveAsExplorer = New frmSaveAsExplorer(SaveDatabaseAddress, FUTUREDatabase.RecentFolderTypes.SaveRun)
                With FileSaveAsExplorer
                    .NameTextBox.Text = Name
                    .TypeComboBox.Enabled = False
                    Call .ShowDialog(fMainForm)
                    If .DialogResult = 1 Then
                        Name = .NewItemName
                        FolderID = .TargetFolderID
                    Else
                        FileSaveAsExplorer.Close()
                        FileSaveAsExplorer = Nothing
                        SaveDatabase = Nothing
                        SetMicePointers(Cursors.Default)
                        Return False
                    End If
                End With
                FileSaveAsExplorer.Close()
                FileSaveAsExplorer = Nothing
            End If


            ' Repeats until the chosen name is free in the target folder, or the existing run can
            ' simply be overwritten, or the user picks Replace. Choosing Rename sets a new Name
            ' and goes round again, so the new name is checked the same way.
            Do
                ' The three flags are reset on every pass, because a renamed run is compared
                ' afresh against a different stored run.
                RunAlreadyHasResults = False
                DatabaseRunBeingReplacedIsLocked = False
                DatabaseRunInDatabaseHasBeenModifiedSinceItWasFirstOpened = False
                ' The folder list is refreshed on each pass so that runs saved by others since the
                ' database was opened are seen.
                Dim TargetFolder As Folder = SaveDatabase.Folders(FolderID.ToString)
                TargetFolder.RefreshDbRuns()
                DatabaseRunInDestinationDatabaseFolder = TargetFolder.DatabaseRunFromName(Name)
                If Not (DatabaseRunInDestinationDatabaseFolder Is Nothing) Then
                    ' A stored run with the same name but a different ID from the run this model
                    ' was opened from counts as a clash.
                    If DatabaseRunOpenedFromID <> DatabaseRunInDestinationDatabaseFolder.ID Then RunAlreadyHasResults = True
                    ' A lock only blocks the save when it is held by a different session; a lock
                    ' held by this session's run is ignored.
                    If DatabaseRunInDestinationDatabaseFolder.IDofSessionLockingRun <> SessionRunID And DatabaseRunInDestinationDatabaseFolder.Locked Then DatabaseRunBeingReplacedIsLocked = True

                    ' A stored run saved more than one second after this model's last computation
                    ' counts as newer; for example stored at 10:00:05 against a computation at
                    ' 10:00:03 gives 2 seconds and sets the flag, while a gap of 0.5 seconds does
                    ' not.
                    If (DatabaseRunInDestinationDatabaseFolder.DateLastModified - DateOfLastComputation).TotalSeconds > 1 Then
                        DatabaseRunInDatabaseHasBeenModifiedSinceItWasFirstOpened = True
                        DatabaseRunModificationUser = DatabaseRunInDestinationDatabaseFolder.LastModifiedBy
                        DatabaseRunModificationDate = DatabaseRunInDestinationDatabaseFolder.DateLastModified

                    End If
                    ' With none of these four conditions the stored run is overwritten without
                    ' asking; any one of them brings up the replace-or-rename dialog.
                    If (RunAlreadyHasResults Or Not DatabaseRunInDestinationDatabaseFolder.WritePermission Or DatabaseRunInDatabaseHasBeenModifiedSinceItWasFirstOpened Or DatabaseRunBeingReplacedIsLocked) Then

                        rename_Dialog = New ReplaceOrRenameModelForm
                        With rename_Dialog

                            .Label1.Text = .Label1.Text & Name & ". "
                            ' The rename box is pre-filled with a suggested new name so that
                            ' accepting Rename gives a different name straight away.
                            .newNameBox.Text = NameIncrementedByOne(Name)
                            If DatabaseRunInDatabaseHasBeenModifiedSinceItWasFirstOpened = True Then
                                .Label1.Text = .Label1.Text & "It was last saved by " & DatabaseRunModificationUser & " at " & DatabaseRunModificationDate & " and so is more recent than the version you opened."
                            End If
                            If DatabaseRunBeingReplacedIsLocked = True Then .Label1.Text = .Label1.Text & "It has been locked by " & DatabaseRunInDestinationDatabaseFolder.NameOfUserLockingRun & " since " & DatabaseRunInDestinationDatabaseFolder.DateTimeRunLocked

                            If Not DatabaseRunInDestinationDatabaseFolder.WritePermission Or DatabaseRunBeingReplacedIsLocked = True Then
                                .Label1.Text = .Label1.Text & " You do not have permission to over-write it."
                                If DatabaseRunInDestinationDatabaseFolder.Frozen = True Then .Label1.Text = .Label1.Text & " (The run has been frozen)."

                                ' An administrator keeps the Replace option, relabelled, unless
                                ' the run is frozen; everyone else has Replace and Rename hidden
                                ' and Rename forced on, so the only way on is a new name.
                                If SaveDatabase.Administrator And Not DatabaseRunInDestinationDatabaseFolder.Frozen Then
                                    .ReplaceOption.Text = "Use your administrator privileges to give yourself permission to over-write"
                                Else
                                    .Label2.Text = "It is necessary to save the run under a new name."
                                    .ReplaceOption.Enabled = False
                                    .ReplaceOption.Visible = False
                                    .RenameOption.Checked = True
                                    .RenameOption.Visible = False
                                End If
                            End If
                        End With
                        rename_Dialog.ShowDialog(fMainForm)

                        If rename_Dialog.Cancelled = True Then
                            FileSaveFromGUI = False
                            SaveDatabase = Nothing
                            SetMicePointers(Cursors.Default)
                            Return False
                        Else
                            SetMicePointers(Cursors.WaitCursor) '(because dialog was changed)
                        End If
                        ' Rename closes the dialog and loops to check the new name, while Replace
                        ' leaves the dialog open so the block after the loop can read its
                        ' ReplaceOption state.
                        If rename_Dialog.RenameOption.Checked = True Then
                            Me.Name = rename_Dialog.newNameBox.Text
                            rename_Dialog.Close()
                            rename_Dialog = Nothing
                        Else
                            Exit Do
                        End If

                    Else

                        Exit Do

                    End If

                Else
                    Exit Do

                End If

            Loop
            'at this point, the user will have been asked the run name (which he may or may not have changed and will not be locked, will have been asked if he wants to replace or rename the old run if there is one. If Replace and the old run is locked, he will already have been asked if he wants to replace the lock and add an extra comment (and if he said no, we won't get here)
            If rename_Dialog IsNot Nothing AndAlso rename_Dialog.ReplaceOption.Checked = True Then
                ' The old run's lock, frozen state and write permission are relaxed first, and
                ' only then is the old run deleted, so the delete acts on a run that is no longer
                ' locked, frozen or write-protected.
                If DatabaseRunBeingReplacedIsLocked = True Then
                    DatabaseRunInDestinationDatabaseFolder.RemoveLock(False)
                End If
                If DatabaseRunInDestinationDatabaseFolder.Frozen = True Then DatabaseRunInDestinationDatabaseFolder.Unfreeze("")
                If DatabaseRunInDestinationDatabaseFolder.WritePermission = False Then DatabaseRunInDestinationDatabaseFolder.WritePermissionRule = DatabaseItem.RunPermissionRules.ftPublic

                DatabaseRunInDestinationDatabaseFolder.DeleteFromDatabase()
                rename_Dialog.Close()
                rename_Dialog = Nothing
            End If

            SaveDatabase = Nothing
            SetMicePointers(Cursors.WaitCursor)
            ' The model is rebound to the target database and given a new ID before SaveRunToFile
            ' writes it, so the run is saved as a new entry and not as an update of the record
            ' just deleted.
            SetDatabase(FutureApp.FutureDatabaseFromAddress(SaveDatabaseAddress))
            SetNewID()

            SaveRunToFile()

            SetMicePointers(Cursors.Default)
            Return True
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' If the model's IsDeleted property is false and the user has not chosen to delete the model, this command asks the user for
    ''' permission to delete it. If the user gives permission, the model's IsDeleted property is set to true. The function returns
    ''' true if the model's IsDeleted property is set to true either by this function or if it was true the calling function.  
    ''' </summary>
    ''' <param name="AsPartOfExit">Only relevant if changes have been made but the model has not yet been saved - in this case, the user
    ''' will be asked if he wants to save the model. If AsPartOfEx is True, then the user will be asked in a particular way. If
    ''' AsPartOfExit is false, then he will also be asked if he wants to delete the model.
    ''' </param>
    ''' <returns>'Returns true is the model is deleted and false if the user chooses against and we therefore do not want to proceed with program.</returns>
    ''' <remarks></remarks>
    Public Function DeleteFromGUISubjectToConfirmation(ByVal AsPartOfExit As Boolean) As Boolean

        ' Reached only when a GUI is in use and the model is still open; a prompt appears only if
        ' there are unsaved changes, otherwise the model is deleted straight away.
        If UseGUIs = False Then Return True 'no guis are involved, so don't worry
        If IsClosing Or IsDeleted Then Return True 'if the program is closing down or the model has already been closed then there is no need to change anything

        Dim ToEnd As Boolean
        If ChangesMadeButNotSaved = True Then
            Dim Choice As EvvezoTaskDialog.TaskDialogResult = EvvezoTaskDialog.ShowModelClosingConfirmationDialog(fMainForm, Name, AsPartOfExit)

            Select Case Choice
                Case EvvezoTaskDialog.TaskDialogResult.CalculateAndSave
                    ' Calculate-and-save counts as done only when the calculation dialog returns
                    ' OK.
                    If fMainForm.ShowCalculateModelDialog(Me) = DialogResult.OK Then
                        ToEnd = True
                    Else
                        ToEnd = False 'user clicked cancel - in which case we want to return false anyway
                    End If
                Case EvvezoTaskDialog.TaskDialogResult.Save
                    ' Passing False for both flags means the save only prompts for a location when
                    ' the database file is missing or is the default database for new runs, and a
                    ' failed or cancelled save leaves the model undeleted.
                    ToEnd = Me.FileSaveFromGUI(False, False, "")
                Case EvvezoTaskDialog.TaskDialogResult.DoNotSave
                    ToEnd = True 'we do not want to change database to default database, it would(?) introduce crashes
                Case EvvezoTaskDialog.TaskDialogResult.Cancel
                    Return False 'do not remove model
            End Select

        Else
            ToEnd = True
        End If

        If ToEnd = True Then
            ' After Delete, a full blocking and compacting collection of every generation is
            ' forced so that the deleted model's memory is reclaimed at once.
            Me.Delete()
            GC.Collect(GC.MaxGeneration, GCCollectionMode.Forced, True, True)
        End If
        Return ToEnd

    End Function
#End Region 'file related goings on

#Region "Scenario Proportions"


    ''' <summary>
    ''' Built on first use and cached; later calls return the same list until
    ''' m_ScenariosInOrderOfIncreasingReservesProbability is set back to Nothing. The other two
    ''' properties below follow the same pattern for their own fields.
    ''' </summary>
    Public ReadOnly Property ScenariosInOrderOfIncreasingReservesProbability() As List(Of Scenario)
        Get
            If m_ScenariosInOrderOfIncreasingReservesProbability Is Nothing Then
                ' The property is found by its name as a string, so renaming ReservesProbability
                ' on Scenario would leave GetProperty returning Nothing and make this getter fail
                ' at run time.
                m_ScenariosInOrderOfIncreasingReservesProbability = GetScenariosInOrderOfIncreasingProperty(GetType(Scenario).GetProperty("ReservesProbability"))
            End If
            Return m_ScenariosInOrderOfIncreasingReservesProbability
        End Get
    End Property

    Public ReadOnly Property ScenariosInOrderOfIncreasingRatesProbability() As List(Of Scenario)
        Get
            If m_ScenariosInOrderOfIncreasingRatesProbability Is Nothing Then
                m_ScenariosInOrderOfIncreasingRatesProbability = GetScenariosInOrderOfIncreasingProperty(GetType(Scenario).GetProperty("RatesProbability"))
            End If
            Return m_ScenariosInOrderOfIncreasingRatesProbability
        End Get
    End Property


    Public ReadOnly Property ScenariosInOrderOfIncreasingDurationsProbability() As List(Of Scenario)
        Get
            If m_ScenariosInOrderOfIncreasingDurationProbability Is Nothing Then
                m_ScenariosInOrderOfIncreasingDurationProbability = GetScenariosInOrderOfIncreasingProperty(GetType(Scenario).GetProperty("DurationsProbability"))
            End If
            Return m_ScenariosInOrderOfIncreasingDurationProbability
        End Get
    End Property



    ''' <summary>
    ''' Builds a list sorted by insertion: each scenario goes in front of the first entry with a
    ''' strictly greater value, otherwise at the end. Equal values therefore keep their order in
    ''' Scenarios, and NaN values are left out. For example, values 0.5, 0.2, 0.5 and NaN give 0.2
    ''' first, then the first 0.5 and then the second 0.5, with the NaN scenario dropped.
    ''' </summary>
    Private Function GetScenariosInOrderOfIncreasingProperty(ByVal ForProperty As System.Reflection.PropertyInfo) As List(Of Scenario)

        Dim TempScens As List(Of Scenario) = New List(Of Scenario)
        For Each scen In Scenarios
            ' GetValue returns an Object that is converted to Double here, so the property must
            ' hold a number.
            Dim s_p As Double = ForProperty.GetValue(scen)
            If Not Double.IsNaN(s_p) Then
                Dim Inserted As Boolean = False
                For i = 0 To TempScens.Count - 1
                    ' The value of the existing entry is read again on every comparison instead of
                    ' being cached, so each insertion costs one reflection call per entry it
                    ' passes.
                    If s_p < CDbl(ForProperty.GetValue(TempScens(i))) Then
                        TempScens.Insert(i, scen)
                        Inserted = True
                        Exit For
                    End If
                Next
                If Not Inserted Then TempScens.Add(scen)
            End If
        Next
        Return TempScens

    End Function

#End Region '   Scenario Proportions

#Region "Scenarios"
    ''' <summary>
    ''' Returns all of the model's scenarios whose IsEditable property is True.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetEditableScenarios() As List(Of Scenario)
        ' Scenarios are returned in their order within Scenarios.
        GetEditableScenarios = New List(Of Scenario) 'prevents warning when compiling
        For Each scen In Scenarios
            If scen.IsEditable = True Then GetEditableScenarios.Add(scen)
        Next
    End Function

    Friend ReadOnly Property CountOfEditableScenarios As Integer
        Get
            Dim Count As Integer
            For Each s In Scenarios
                If s.IsEditable Then Count += 1
            Next
            Return Count
        End Get
    End Property


    Public Function ScenarioFoundFromName(ByVal NameOfScenario As String) As Scenario
        ' Only the argument is trimmed; each stored ScenarioName is compared exactly as held, and
        ' the first match wins.
        NameOfScenario = Trim(NameOfScenario)
        For Each s In Scenarios
            If s.ScenarioName = NameOfScenario Then Return s
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds a scenario only when no scenario matches the trimmed name, so repeated calls with the
    ''' same name return the same Scenario.
    ''' </summary>
    Public Function FindOrCreateScenario(ByVal nameOfScenario As String) As Scenario
        Dim s As Scenario = ScenarioFoundFromName(nameOfScenario)
        If s Is Nothing Then
            s = AddNewScenario(nameOfScenario, Nothing)
        End If
        Return s
    End Function

    Public ReadOnly Property NumberOfForecastsReportingImpacts As Integer
        Get
            Dim Count As Integer
            For Each df In ForecastDefinitions
                If df.ReportImpactsFlag Then Count = Count + 1
            Next
            Return Count
        End Get
    End Property
#End Region

#Region "Calculations"

    ''' <summary>
    ''' Without background SQL threads this is always 1. Otherwise it is the user's thread limit, or
    ''' the processor count when that setting is zero or negative, capped at the number of forecast
    ''' definitions awaiting calculation; for example 8 processors and 3 waiting definitions give 3,
    ''' and no waiting definitions give 0.
    ''' </summary>
    Public ReadOnly Property NumberOfCalculationThreadsToBeUsed As Integer
        Get
            If Database.BackgroundSqlThreadsToBeUsed Then

                Dim NumberOfThreads As Integer
                If MyFutureUserSettings.MaxNumberOfCalculationThreads > 0 Then
                    NumberOfThreads = MyFutureUserSettings.MaxNumberOfCalculationThreads
                Else
                    'if -ve number, use no restriction on se of threads
                    NumberOfThreads = Environment.ProcessorCount
                End If

                If NumberOfThreads < m_ForecastDefsAwaitingCalculation.Count Then
                    Return NumberOfThreads
                Else
                    Return m_ForecastDefsAwaitingCalculation.Count
                End If

            Else

                Return 1

            End If

        End Get
    End Property

#End Region 'calculations

#Region "Active Scenario"
    ''' <summary>
    ''' The getter can change m_ActiveScenario itself without raising either event, whereas the
    ''' setter always goes through them.
    ''' </summary>
    Public Property ActiveScenario As Scenario
        Get
            'does not actually return Active Scenario - returns first EditableScenario (i.e. not a base case - OK, I
            'don't quite know what I'm doing, but I think this needs to return a member of the Scenarios list but who
            'decides which should have been edited last? The notion of an active scenario is a bit spurious, and as here,
            'not really used
            If m_ActiveScenario Is Nothing OrElse m_ActiveScenario.IsEditable = False Then
                ' A stored scenario that is no longer editable is dropped and replaced by the
                ' first editable scenario in Scenarios, or by Nothing if none is editable.
                m_ActiveScenario = Nothing
                For Each scen In Scenarios
                    If scen.IsEditable Then
                        m_ActiveScenario = scen
                        Exit For
                    End If
                Next
            End If
            Return m_ActiveScenario
        End Get
        Set(ByVal value As Scenario)
            Dim a As New CancelEventArgs
            ' Assigning the scenario that is already active raises no events; a handler of
            ' ActiveScenarioChanging can set Cancel to keep the old value.
            If Not (m_ActiveScenario Is value) Then

                RaiseEvent ActiveScenarioChanging(Me, a)
                If a.Cancel Then Exit Property
                m_ActiveScenario = value
                RaiseEvent ActiveScenarioChanged(Me, New System.EventArgs)
            End If

        End Set
    End Property

#End Region 'active scenario

    ''' <summary>
    ''' True when scenario mapping is in use for GUI copies, even if AnotherModel is Nothing;
    ''' otherwise the counts must be equal and each of this model's scenario names must be found in
    ''' the other model.
    ''' </summary>
    Public Function ScenarioNamesMatch(AnotherModel As Model) As Boolean

        If UseScenarioMappingForGUICopy Then Return True

        If AnotherModel Is Nothing Then Return False
        If AnotherModel Is Me Then Return True
        If Not AnotherModel.Scenarios.Count = Scenarios.Count Then Return False
        For Each SmmScenario In Scenarios
            If AnotherModel.ScenarioFoundFromName(SmmScenario.ScenarioName) Is Nothing Then Return False
        Next
        Return True

    End Function

    Friend Sub ReadWellHistoricalsFromDatabase_Async()
        ' The thread is kept in a field so that PopulateTablesFromDatabase can wait for it; as a
        ' background thread it does not keep the process running at exit.
        m_ThreadForReadingWellHistoricals = New Threading.Thread(AddressOf ReadWellHistoricalsFromDatabase)
        m_ThreadForReadingWellHistoricals.Name = "Reading well historicals for " & Name
        m_ThreadForReadingWellHistoricals.IsBackground = True
        Call m_ThreadForReadingWellHistoricals.Start()
    End Sub

    'Friend virtual required to overload in SmmHistoricalDataSource
    Friend Overridable Sub ReadWellHistoricalsFromDatabase()

        Try

            Dim WE As Well
            Dim ThreadShouldKillitself As Boolean

            ' Loops run over GetRange(0, Count) of each collection and not over the collection
            ' directly; the same pattern is used for every collection the background code walks.
            For Each r In Reservoirs.GetRange(0, Reservoirs.Count)

                For Each WE In r.WellSegments.GetRange(0, r.WellSegments.Count)

                    ' Closing or deleting the model stops the walk through wells, and the flag
                    ' carries the stop out of the reservoir loop too; the decline fitting below
                    ' still runs afterwards.
                    If IsClosing Or IsDeleted = True Then
                        ThreadShouldKillitself = True
                        Exit For
                    End If
                    ' The profile is read only for the effect of the property getter; the local is
                    ' never used.
                    Dim HistoricalProfile = WE.HistoricalProductionProfile

                Next
                If ThreadShouldKillitself Then Exit For
            Next

            For Each s In Scenarios
                Call s.AutoFitAllDeclineIfNecessary()
            Next

            ' The database connection is closed on both the normal and the error path, so the
            ' background thread does not leave it open.
            Database.CloseMainConnectionIfNotMainThread()

        Catch ex As Exception
            ' Errors are logged only if the main form is not closing, since during shutdown such
            ' failures are expected.
            If Not fMainForm.IsClosing Then Call WriteToLog("Error in background thread reading historical data. ", True, Me, LogEntry.EntryTypes.Calculation_Error)
            Database.CloseMainConnectionIfNotMainThread()
        Finally
            ' The field is cleared on every exit, so a later PopulateTablesFromDatabase finds
            ' Nothing and does not wait.
            m_ThreadForReadingWellHistoricals = Nothing
        End Try

    End Sub

    Friend Sub PopulateTablesFromDatabase_Async()
        Dim FromDatabaseReadThread As New Threading.Thread(AddressOf PopulateTablesFromDatabase)
        FromDatabaseReadThread.Name = "Populating tables " & Name
        FromDatabaseReadThread.IsBackground = True
        Call FromDatabaseReadThread.Start()
    End Sub

    'virtual required to overload in SmmHistoricalDataSource
    Friend Overridable Sub PopulateTablesFromDatabase()

        Try

            Dim ErrorLocationDescription As String = "Unknown"

            ' The field is copied to a local before the test, because the historicals thread
            ' clears the field in its Finally and could do so between the check and the Join.
            Dim HistoricalsThread As Threading.Thread = m_ThreadForReadingWellHistoricals
            If Not HistoricalsThread Is Nothing Then HistoricalsThread.Join()

            Dim ErrorOccurred As Boolean = False

            For Each r In Reservoirs.GetRange(0, Reservoirs.Count)
                ' The model is checked for closing or deletion before each reservoir and each
                ' well; on a stop the connection is closed before the early Exit Sub, since no
                ' Finally would do it.
                If IsClosing Or IsDeleted Then
                    Database.CloseMainConnectionIfNotMainThread()
                    Exit Sub
                End If

                For Each rs In r.ScenarioEntities.GetRange(0, r.ScenarioEntities.Count)

                    ' Each scenario entity is converted to ReservoirProperties here, so any other
                    ' kind of entity in this list raises an error that the outer Catch reports.
                    Dim rp As ReservoirProperties = rs
                    Dim pm As ProductionModel = rp.ProductionModel

                    ' Only fixed tables with a source run are touched; the two reads exist for
                    ' what their getters do, and the values are discarded.
                    If pm.ProductionModelType = ProductionModel.ProductionModelTypes.Table And pm.TableIsAdjustable = False Then
                        If Not pm.TableFromProfile.Run Is Nothing Then
                            ErrorLocationDescription = "Reservoir '" & r.Name & "'; Scenario '" & rp.ParentScenario.ScenarioName & "'"
                            Try
                                Dim a = pm.Table.NoDataAvailable
                                Dim b = pm.TableFromProfile.Run.EntitiesWithProfiles 'sets all flowing
                            Catch ex As Exception
                                ' Errors are counted and reported only while the model is not
                                ' closing; errors raised during shutdown are dropped silently.
                                If IsClosing = False Then
                                    ErrorsFromGUI(False, ex, "Error occurred in background thread reading table data for " & ErrorLocationDescription, Nothing)
                                    ErrorOccurred = True
                                End If
                            End Try
                        End If
                    End If
                    pm = Nothing
                Next

                For Each WE In r.WellSegments.GetRange(0, r.WellSegments.Count)
                    If IsClosing Or IsDeleted Then
                        Database.CloseMainConnectionIfNotMainThread()
                        Exit Sub
                    End If


                    For Each ScenEntity In WE.ScenarioEntities.GetRange(0, WE.ScenarioEntities.Count)

                        Dim wp As WellProperties = ScenEntity

                        Try

                            ErrorLocationDescription = "WellElement '" & WE.Name & "'; Scenario '" & wp.ParentScenario.ScenarioName & "'"

                            Dim pm As ProductionModel = wp.ProductionModel
                            ' Only the Table, Decline and GasOnly types get set-up work here; any
                            ' other type goes straight on to the pipeline table read.
                            Select Case pm.ProductionModelType

                                Case ProductionModel.ProductionModelTypes.Table

                                    If pm.TableIsAdjustable = False Then
                                        ' For a fixed table with data, the profile entities and
                                        ' the oil and produced-gas UR limits are read for their
                                        ' getters' effects only.
                                        If pm.Table.NoDataAvailable = False Then
                                            Dim a = pm.TableFromProfile.Run.EntitiesWithProfiles
                                            Dim roURLimit As Double = wp.OilUR_Limit
                                            Dim rwURLimit As Double = wp.ProducedGasUR_Limit
                                        End If
                                    End If

                                Case ProductionModel.ProductionModelTypes.Decline

                                    ' The oil and water decline values are set so they agree with
                                    ' the prediction start option; the gas decline is adjusted
                                    ' too, but only when gas uses the Decline option, and it is
                                    ' adjusted so the technical UR is kept.
                                    pm.OilWaterDeclineModel.SetAllValuesToHonorPredictionStartOptions()
                                    If pm.GasOptionWithDecline = ProductionModel.DeclineOptions.Decline Then
                                        pm.GasDeclineModel.Set_dQ_dX_ToHonorPredictionStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR)
                                    End If

                                Case ProductionModel.ProductionModelTypes.GasOnly

                                    ' A gas-only model has its rate, CGR and WGR set in turn so
                                    ' they agree with the prediction start option, each keeping
                                    ' the technical UR.
                                    pm.GasDeclineModel.Set_dQ_dX_ToHonorPredictionStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR)
                                    pm.GasDeclineModel.SetCgrToHonorPredictionStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR)
                                    pm.GasDeclineModel.SetWgrToHonorPredictionStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR)

                            End Select

                            pm = Nothing

                            ' The top pipeline table is read for its getter's effect after every
                            ' production model type, and a failure here is reported under the same
                            ' well and scenario.
                            Dim RefreshUtp As PipelineTable = wp.TopPipeline

                        Catch ex As Exception
                            If Not IsClosing Then
                                ErrorsFromGUI(False, ex, "Error occurred in setting up " & ErrorLocationDescription, Nothing)
                                ErrorOccurred = True
                            End If

                        End Try

                    Next

                Next

            Next

            For Each NW In Networks.GetRange(0, Networks.Count)

                Try
                    ' A failure building the head node's historicals is always reported, even
                    ' while closing, and it does not set ErrorOccurred, so it does not trigger the
                    ' summary box.
                    Dim HNH = NW.HeadNode.HistoricalProductionProfile
                Catch ex As Exception
                    ErrorsFromGUI(False, ex, "Error while generating historicals for head node of network '" & NW.Name & "'", Nothing)
                End Try

                For Each Nd In NW.Nodes
                    ' Base-type nodes are skipped; every other node has its top pipeline table
                    ' read for each scenario.
                    If Not Nd.NodeTypeIsBase Then
                        For Each ScenEntity In Nd.ScenarioEntities.GetRange(0, Nd.ScenarioEntities.Count)

                            Dim NdP As NodeProperties = ScenEntity

                            ErrorLocationDescription = "Node '" & Nd.Name & "'; Scenario '" & NdP.ParentScenario.ScenarioName & "'"

                            Try

                                Dim RefreshUtp As PipelineTable = NdP.TopPipeline

                            Catch ex As Exception
                                If Not IsClosing Then
                                    ErrorsFromGUI(False, ex, "Error occurred in setting up pipeline table for " & ErrorLocationDescription, Nothing)
                                    ErrorOccurred = True
                                End If

                            End Try

                        Next
                    End If

                Next

            Next
            ' One summary box is shown after the whole walk, however many errors occurred; the
            ' details of each error have already gone through ErrorsFromGUI.
            If ErrorOccurred Then EvvezoTaskDialog.EvvezoMsgBox("Error occurred in background thread reading tables and pipelines from database. See Session Log for details. ", MsgBoxStyle.Exclamation, "Error in background thread")
            Database.CloseMainConnectionIfNotMainThread()
        Catch ex As Exception
            ' An error outside the per-item Try blocks ends the walk; it is reported unless the
            ' model is closing, and the connection is closed either way.
            If IsClosing = False Then
                ErrorsFromGUI(False, ex, "Error occurred in background thread setting up tables and pipelines. ", Nothing)
            End If
            Database.CloseMainConnectionIfNotMainThread()

        End Try

    End Sub

    ''' <summary>
    ''' A plain wrapper over m_OmitChecks; it is Overridable so that a derived class can change what
    ''' it returns or stores.
    ''' </summary>
    Friend Overridable Property OmitChecks As Boolean
        Get
            Return m_OmitChecks
        End Get
        Set(value As Boolean)
            m_OmitChecks = value
        End Set
    End Property

End Class
