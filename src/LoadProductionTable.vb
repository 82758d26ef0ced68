' Imports well production histories into a named Spectre run of a database chosen on this modal
' form, and keeps the database, run and option controls consistent with what already exists there.
' The import button drives everything. It validates the entries, then finds or creates the run,
' reads the source, and clears old profiles when the run already exists. It then writes each
' profile and refreshes every open model that shares the database. Derived forms supply the
' reading step, either as a DataTable handled by ReadDataTableIntoProfiles or by filling
' DBProfiles directly, and they share m_DBProfiles and the negative-rate choice with this base.
Option Strict On
Option Explicit On
Option Infer Off

Friend Class LoadProductionTable
    Inherits FutureBaseModalForm

    ''' <summary>
    ''' Selects which read path ImportButton_Click takes: Simulation fills DBProfiles directly, and
    ''' every other value goes through a DataTable.
    ''' </summary>
    Public Enum DataSourceTypes
        Simulation
        ExcelFile
        DataTable
        Database
        Unknown
    End Enum

    ''' <summary>
    ''' Bit flags: each phase is a distinct power of two so values can be combined, and All (255) is
    ''' the sum of all eight flags.
    ''' </summary>
    Public Enum DBCumulativeTypes
        None = 0
        Oil = 1
        Gas = 2
        Water = 4
        LiftGas = 8
        InjectionGas = 16
        InjectionWater = 32
        OperatingDays = 64
        ProductionGas = 128
        All = 255
    End Enum

    ''' <summary>
    ''' How each source row is read. Cumulative means the running total to that date,
    ''' ProductionInTimePeriod means the amount produced between this row's date and the next, and
    ''' RatePerCalendarDay means a daily rate held over that same interval.
    ''' </summary>
    Public Enum ProductionDataTypes
        Cumulative
        ProductionInTimePeriod
        RatePerCalendarDay
    End Enum

    ''' <summary>
    ''' Column names the source DataTable must use; Name and DatePoint are also written literally in
    ''' the DefaultView sort string, so renaming them here alone would break the sort.
    ''' </summary>
    Public Structure profileColumnNames
        Const Name As String = "Name"
        Const DatePoint As String = "DatePoint"
        Const Oil As String = "Oil"
        Const Gas As String = "Gas"
        Const Water As String = "Water"
        Const LiftGas As String = "LiftGas"
        Const InjectionGas As String = "InjectionGas"
        Const InjectionWater As String = "InjectionWater"
        Const OperatingDays As String = "OperatingDays"
        Const ReservoirOrInPressure As String = "ReservoirOrInPressure"
        Const OutPressure As String = "OutPressure"
    End Structure

    ''' <summary>
    ''' True only for the parameterless constructor, which leaves m_DBProfiles unset; the Load
    ''' handler exits early when this is set.
    ''' </summary>
    Protected m_CreatedInDesigner As Boolean
    ''' <summary>
    ''' One profile per entity name, rebuilt on every import; filled by ReadDataTableIntoProfiles
    ''' through FindOrCreateDBProfile or directly by a derived ReadDataIntoDBProfiles.
    ''' </summary>
    Protected m_DBProfiles As Generic.List(Of DatabaseProductionProfile)

    Private m_dataSourceType As DataSourceTypes

    Private m_dbCumulativesToAdd As DBCumulativeTypes

    ''' <summary>
    ''' Reset to False before each read, and the import stops silently after reading unless the read
    ''' step has set it to True.
    ''' </summary>
    Protected dataLoadSuccessful As Boolean

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' Set only while the data-source constructor runs, so CheckedChanged events raised by
    ''' InitializeComponent are ignored.
    ''' </summary>
    Private m_Initialising As Boolean

    Protected WithEvents ErrorProvider1 As ErrorProvider

    ''' <summary>
    ''' UseDefault means the user has not yet been asked; ImportButton_Click resets it before each
    ''' read, so the question is asked at most once per import.
    ''' </summary>
    Private m_NegativeRatesAllowed As TriState = TriState.UseDefault

    Public Sub SetNegativeRatesAllowed(TriStateValue As TriState)  ' we specify this property indirectly so that the value returned here can be deduced in a specific manner from TriState.UseDefault which returns Nothing
        m_NegativeRatesAllowed = TriStateValue
    End Sub

    Protected ReadOnly Property NegativeRatesAllowed As Boolean ' this value may not be set directly, but rather deduced (if not already specified) by asking the user - this allows a derived class to set an explicit value
        Get
            If m_NegativeRatesAllowed = TriState.UseDefault Then
                ' Reached only on the first read after a reset. Yes and No are cached, so later
                ' decreasing values in the same import do not ask again. Cancel throws, which
                ' aborts the whole import through the caller's error handler.
                Select Case EvvezoTaskDialog.EvvezoMsgBox("Are you loading incremental profiles with periods of negative rates? If you click 'No', negative rates will be set to zero.", MsgBoxStyle.YesNoCancel, "Negative production rates encountered")
                    Case MsgBoxResult.Yes
                        m_NegativeRatesAllowed = TriState.True
                    Case MsgBoxResult.No
                        m_NegativeRatesAllowed = TriState.False
                    Case Else
                        Throw New ApplicationException("Loading of Production Table cancelled by user")
                End Select
            End If

            If m_NegativeRatesAllowed = TriState.True Then Return True
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Empty in the base; derived forms return their file name, which appears in the stored run
    ''' description and in the capitalisation warnings.
    ''' </summary>
    Protected Overridable ReadOnly Property sourceFileName As String
        Get
            Return ""
        End Get
    End Property

    Protected ReadOnly Property DBProfiles As Generic.List(Of DatabaseProductionProfile)
        Get
            Return m_DBProfiles
        End Get
    End Property

    ''' <summary>
    ''' Escape restores the text saved in the box's Tag; for the database box that is the value
    ''' stored by UpdateRunControls.
    ''' </summary>
    Protected Sub RevertToPreviousEntry(ByVal sender As Object, ByVal e As KeyEventArgs) Handles DatabaseTextBox.KeyDown, RunNameTextBox.KeyDown
        Try

            Dim CurrentTextBox As TextBox = CType(sender, TextBox)
            If e.KeyCode = Keys.Escape Then
                CurrentTextBox.Text = CType(CurrentTextBox.Tag, String)
            Else
                ' do nothing
            End If

        Catch ex As Exception

            ErrorsFromGUI(True, ex, "", Nothing)

        End Try
    End Sub

    Private Sub DatabaseBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DatabaseBrowseButton.Click

        Dim State As Cursor ' holds state of the pointer
        Dim targetTextBox As TextBox

        Try

            State = Cursors.WaitCursor
            SetMicePointers(State)

            ' Only the database button is wired to this handler, so the target is always the
            ' database box.
            If sender Is DatabaseBrowseButton Then targetTextBox = DatabaseTextBox

            Dim ofd As OpenFileDialog = New FutureOpenFileDialog().OFD
            ofd.Title = "Specify database"

            ' The path is accepted only if the file exists. UpdateRunControls then clears the run
            ' name, because a run chosen for the old database no longer applies.
            If ofd.ShowDialog(fMainForm) = DialogResult.OK AndAlso My.Computer.FileSystem.FileExists(ofd.FileName) Then
                targetTextBox.Text = ofd.FileName
                UpdateRunControls()
            End If
            ofd = Nothing

        Catch ex As Exception

            ErrorsFromGUI(True, ex, "", Nothing)

        Finally

            State = Cursors.Default
            SetMicePointers(State)

        End Try
    End Sub

    Private Sub DatabaseTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DatabaseTextBox.Validating

        Try

            Dim DatabaseTextBox As TextBox = CType(sender, TextBox)
            ' An empty box passes so the user can leave it. Any other text must resolve to a
            ' database; otherwise Cancel keeps the focus here and the text is selected for
            ' retyping.
            If DatabaseTextBox.Text = "" OrElse FutureApp.FutureDatabaseFromAddress(DatabaseTextBox.Text) IsNot Nothing Then
                ErrorProvider1.SetError(DatabaseTextBox, "")
            Else
                e.Cancel = True
                DatabaseTextBox.SelectAll()
                ErrorProvider1.SetError(DatabaseTextBox, "Invalid database file")
            End If

        Catch ex As Exception

            ErrorsFromGUI(True, ex, "", Nothing)

        End Try

    End Sub

    Private Sub DatabaseTextBox_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles DatabaseTextBox.Validated
        Dim DatabaseTextBox As TextBox
        Dim RunTextBox As TextBox
        Try
            If sender Is Me.DatabaseTextBox Then
                DatabaseTextBox = Me.DatabaseTextBox
                RunTextBox = Me.RunNameTextBox
            Else
            End If
            ' The Tag holds the last accepted path, so leaving the box without a change keeps the
            ' current run name rather than clearing it.
            If DatabaseTextBox.Text.Equals(CType(DatabaseTextBox.Tag, String)) Then
                ' do nothing if there is no change
            Else
                UpdateRunControls()
            End If

        Catch ex As Exception

            ErrorsFromGUI(True, ex, "", Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Enables the run controls only when a database path is present, always clears the run name,
    ''' and records the current path in the Tag as the baseline for change detection and Escape
    ''' revert.
    ''' </summary>
    Private Sub UpdateRunControls()

        Dim doEnable As Boolean

        If Len(DatabaseTextBox.Text) > 0 Then
            doEnable = True
        Else
            doEnable = False
        End If

        RunNameTextBox.Text = ""
        RunNameTextBox.Enabled = doEnable
        RunBrowseButton.Enabled = doEnable
        RunNameLabel.Enabled = doEnable

        DatabaseTextBox.Tag = DatabaseTextBox.Text

    End Sub

    Private Sub RunBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunBrowseButton.Click

        Dim State As Cursor ' holds state of the pointer

        Try
            State = Cursors.WaitCursor
            SetMicePointers(State)

            ' Opens the item explorer rooted at the current database with the type fixed, and
            ' seeds it with the short form of the current run name.
            Dim fsa As frmSaveAsExplorer = New frmSaveAsExplorer(DatabaseTextBox.Text, FUTUREDatabase.RecentFolderTypes.SaveSpectre)
            fsa.TypeComboBox.Enabled = False
            fsa.NameTextBox.Text = DatabaseItem.ShortNameFromLongNameString(RunNameTextBox.Text)

            If fsa.ShowDialog(fMainForm) = DialogResult.OK Then
                ' Builds the run's long name as folder path plus item name. Validation is then run
                ' by hand because setting the text in code does not raise the Validating event.
                ' The enabling step runs only if validation left no error.
                RunNameTextBox.Text = fsa.FullPathLabel.Text & "\" & fsa.NewItemName
                RunNameTextBox_Validating(RunNameTextBox, New System.ComponentModel.CancelEventArgs)
                If Len(ErrorProvider1.GetError(RunNameTextBox)) = 0 Then RunTextBox_Validated(RunNameTextBox, New System.EventArgs)
            End If
            fsa = Nothing

        Catch ex As Exception

            ErrorsFromGUI(True, ex, "", Nothing)

        Finally

            State = Cursors.Default
            SetMicePointers(State)

        End Try

    End Sub


    ''' <summary>
    ''' Empty or unknown run names are accepted here, since a new Spectre is created at import. An
    ''' existing run must be a Forecast, Spectre or Historical Spectre; note that ValidateEntries
    ''' later rejects Forecast runs.
    ''' </summary>
    Private Sub RunNameTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RunNameTextBox.Validating

        Try
            Dim RunNameTextBox As TextBox
            Dim DatabaseTextBox As TextBox
            If sender Is Me.RunNameTextBox Then
                RunNameTextBox = Me.RunNameTextBox
                DatabaseTextBox = Me.DatabaseTextBox
            Else
                ' we leave it blank
            End If
            Dim fd As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(DatabaseTextBox.Text)
            If fd IsNot Nothing Then
                ErrorProvider1.SetError(DatabaseTextBox, "")
            Else
                ErrorProvider1.SetError(DatabaseTextBox, "Invalid database file")
                ' Without a usable database the run name is cleared and the run is not checked.
                RunNameTextBox.ResetText()
                Exit Sub
            End If
            Dim run As DatabaseRun = fd.DatabaseRunFromLongName(RunNameTextBox.Text)
            If run IsNot Nothing Then
                Select Case run.RunType
                    Case DatabaseRun.RunTypes.Forecast, DatabaseRun.RunTypes.Spectre, DatabaseRun.RunTypes.HistoricalSpectre
                        ErrorProvider1.SetError(RunNameTextBox, "")
                    Case Else
                        e.Cancel = True
                        RunNameTextBox.SelectAll()
                        ErrorProvider1.SetError(RunNameTextBox, "Specified item Is Not a valid Spectre")
                End Select
            Else
                ErrorProvider1.SetError(RunNameTextBox, "")
            End If

        Catch ex As Exception

            ErrorsFromGUI(True, ex, "", Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Sets the form to match the target run. For an existing Spectre, the Historical flag is fixed
    ''' to the run's type and the overwrite options are enabled. A blank description is filled from
    ''' the run. The compression format is locked to the run's setting unless all its profiles are
    ''' to be deleted. An existing run of any other type throws. A run not yet present unlocks the
    ''' format and Historical flag and disables the overwrite options.
    ''' </summary>
    Protected Sub DetermineIfSpectreExistsAndSetEnablingAccordingly()
        Dim fd As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(DatabaseTextBox.Text)
        Dim DBSpectre As DatabaseRun
        ' When the database cannot be resolved, DBSpectre stays Nothing and the form is treated as
        ' targeting a new run.
        If fd IsNot Nothing Then DBSpectre = fd.DatabaseRunFromLongName(RunNameTextBox.Text)
        If DBSpectre IsNot Nothing Then
            If DBSpectre.RunType = DatabaseRun.RunTypes.HistoricalSpectre Then
                HistoricalCheckBox.Checked = True
            ElseIf DBSpectre.RunType = DatabaseRun.RunTypes.Spectre Then
                HistoricalCheckBox.Checked = False
            Else
                Throw New ApplicationException("Cannot load data to '" & RunNameTextBox.Text & "' since this is not a Spectre.")
            End If
            HistoricalCheckBox.Enabled = False
            treatmentFrame.Enabled = True

            If Len(DescriptionTextBox.Text) = 0 Then DescriptionTextBox.Text = DBSpectre.Description

            ' Deleting everything lets the stored format change; a partial overwrite must keep the
            ' existing run's format.
            If OptionDeleteAll.Checked Then
                ProfilesFormatGroupBox.Enabled = True
            Else
                If DBSpectre.UseCompressedProfiles Then
                    CompressedOption.Checked = True
                Else
                    UncompressedOption.Checked = True
                End If
                ProfilesFormatGroupBox.Enabled = False
            End If
        Else
            treatmentFrame.Enabled = False
            ProfilesFormatGroupBox.Enabled = True
            HistoricalCheckBox.Enabled = True
        End If

    End Sub

    Private Sub RunTextBox_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunNameTextBox.Validated

        Dim State As Cursor ' holds state of the pointer

        Try
            State = Cursors.WaitCursor
            SetMicePointers(State)

            DetermineIfSpectreExistsAndSetEnablingAccordingly()

        Catch ex As Exception

            ErrorsFromGUI(True, ex, "", Nothing)

        Finally

            State = Cursors.Default
            SetMicePointers(State)

        End Try

    End Sub

    Protected Overridable Sub LoadProductionTable_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            ' A designer-built form has no profile list or data source, so none of the setup
            ' applies.
            If m_CreatedInDesigner Then Exit Sub

            ' Pre-fills the database from the active model when one exists, which also enables the
            ' run controls.
            If FutureApp.ActiveModel IsNot Nothing AndAlso FutureApp.ActiveModel(False) IsNot Nothing Then
                DatabaseTextBox.Text = FutureApp.ActiveModel(False).Database.Address
                UpdateRunControls()
            End If

            ConstrainSizeToVisibleScreenArea(Me)

        Catch ex As Exception

            ErrorsFromGUI(True, ex, "", Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Runs the whole import in order. It validates, gets or creates the run, and reads into
    ''' m_DBProfiles. For an existing run it deletes profiles that will be replaced. It then writes
    ''' each profile, sets the run's date range, description and size, and refreshes open models.
    ''' Any exception is reported and leaves the form open.
    ''' </summary>
    Private Sub ImportButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportButton.Click

        Dim ReturnValue As DialogResult
        Dim TotalTimeSteps As Integer
        Dim FutureData As FUTUREDatabase

        Dim dbSpectre As DatabaseRun
        Dim newSpectre As Boolean

        Dim State As Cursor ' holds state of the pointer
        Dim dtFromSource As DataTable
        Dim dt As Stopwatch
        Dim dbProfile As DatabaseProductionProfile

        Try
            State = Cursors.WaitCursor
            SetMicePointers(State)

            dt = New Stopwatch
            dt.Start()

            ToolStripStatusLabel1.Text = "Validating entries..."
            Me.Refresh()
            ValidateEntries()

            ToolStripStatusLabel1.Text = "Preparing spectre database..."
            Me.Refresh()
            FutureData = FutureApp.FutureDatabaseFromAddress(DatabaseTextBox.Text)

            ' A missing run is created as a plain Spectre and may become Historical just below;
            ' newSpectre skips conflict resolution, because there is nothing to delete.
            dbSpectre = FutureData.DatabaseRunFromLongName(RunNameTextBox.Text)
            If dbSpectre Is Nothing Then
                dbSpectre = New DatabaseRun(FutureData, RunNameTextBox.Text)
                dbSpectre.SetRunTypetoSpectre()
                newSpectre = True
            End If

            If HistoricalCheckBox.Checked Then dbSpectre.SetRunTypetoHistoricalSpectre()

            ' Clears profiles from a previous import on this form, so FindOrCreateDBProfile starts
            ' from an empty list.
            DBProfiles.Clear()
            dataLoadSuccessful = False

            ToolStripStatusLabel1.Text = "Reading data source..."
            Me.Refresh()


            SetNegativeRatesAllowed(TriState.UseDefault) ' to signal the need to ask for guidance only once while loading data from the source
            If DataSourceType = DataSourceTypes.Simulation Then
                ReadDataIntoDBProfiles()
            Else
                dtFromSource = ReadDataIntoDataTable()
                ReadDataTableIntoProfiles(dtFromSource)
                dtFromSource = Nothing ' in case this is needed for reclamation
            End If
            If Not dataLoadSuccessful Then
                Exit Sub
            End If

            ' Must run after reading, because deleting selected profiles uses the entity names
            ' just loaded.
            If Not newSpectre Then ResolveConflicts(dbSpectre)

            dbSpectre.UseCompressedProfiles = CompressedOption.Checked

            ToolStripStatusLabel1.Text = "Writing To database..."
            Me.Refresh()

            ToolStripProgressBar1.Value = 0
            Me.Refresh()
            ' One progress step per profile written.
            ToolStripProgressBar1.Maximum = m_DBProfiles.Count

            Dim maxTimestepToMerge As Double
            ' Non-numeric text gives 0, so time steps are passed to the write without a merge
            ' limit above zero.
            If IsNumeric(MergeTimestepsTextBox.Text) Then maxTimestepToMerge = CDbl_Bounded(MergeTimestepsTextBox.Text, 0) Else maxTimestepToMerge = 0
            ' Start at the extremes so the first profile's dates always replace them. The run's
            ' range ends as the earliest first date and the latest last date over all profiles;
            ' with no profiles, these extreme values are what get stored.
            Dim firstDateInSpectre As Date = Date.MaxValue
            Dim lastDateInSpectre As Date = Date.MinValue

            For Each dbProfile In m_DBProfiles
                dbProfile.UpdateDatesOfFirstAndLastData()
                Dim firstdateofDBProduction As Date = dbProfile.DateOfFirstProductionOrInjectionData
                Dim lastdateofDBProduction As Date = dbProfile.DateOfLastProductionOrInjectionData
                If firstdateofDBProduction < firstDateInSpectre Then firstDateInSpectre = firstdateofDBProduction
                If lastdateofDBProduction > lastDateInSpectre Then lastDateInSpectre = lastdateofDBProduction
                ' Each profile is prepared, linked to the run and written. The returned count of
                ' written time steps is summed into the run size stored below.
                dbProfile.EnsureNonZeroOperatingDaysWhenOperating()
                dbProfile.ParentRun = dbSpectre
                TotalTimeSteps += dbProfile.WriteToDatabaseRunWithTimeStepMerging(dbSpectre, maxTimestepToMerge)
                ToolStripProgressBar1.Value += 1
                Me.Refresh()
            Next

            dbSpectre.SetStartDate(firstDateInSpectre)
            dbSpectre.SetEndDate(lastDateInSpectre)

            ' For example, the stored description reads "Loaded from" plus the file name, then
            ' "on" plus today's date as d MMM yyyy, then the user's text, each on its own line.
            Dim Description As String = "Loaded from " & Me.sourceFileName & Environment.NewLine & "on " & Format(Now, "d MMM yyyy") & Environment.NewLine & DescriptionTextBox.Text

            dbSpectre.WriteSpectrePropertiesToDB(Description, Me.DataSourceType.ToString)

            dbSpectre.UpdateSizeOfSpectreOrForecastToDB(TotalTimeSteps)

            ' The profile write is submitted here; models sharing this database must wait for it
            ' before refreshing.
            dbSpectre.SubmitProfilesWriteCompleteCommand()

            Dim changedDatabaseState As Boolean = False
            For Each model As Model In FutureApp.Models
                If dbSpectre.Database Is model.Database Then
                    ' Waits for the write only once, before the first model that shares the
                    ' database is refreshed, and then refreshes each such model.
                    If Not changedDatabaseState Then
                        dbSpectre.PauseUntilProfilesWriteExecuted()
                        changedDatabaseState = True
                    End If
                    model.RefreshDataFromUpdatedSpectre(dbSpectre.ID)
                    model.RaiseUserActionCompletedEvent(Me)
                End If
            Next

            dt.Stop()
            ToolStripStatusLabel1.Text = "Total elapsed time " & CStr(dt.ElapsedMilliseconds * 0.001) & " s"

            ' The answer decides in Finally whether the form closes or resets for another import.
            ReturnValue = EvvezoTaskDialog.EvvezoMessageBox.Show("Data successfully imported. Would you like to load more data?", Me.Text, MessageBoxButtons.YesNo)

            FutureData.RaiseGuiNeedsUpdatingEvent(Me)

            If newSpectre Then DetermineIfSpectreExistsAndSetEnablingAccordingly() ' now that it is written to the db, correct treatment of existing spectre options to logically allow

        Catch ex As Exception

            ErrorsFromGUI(True, ex, "", Nothing)

        Finally

            State = Cursors.Default
            SetMicePointers(State)

            ' ReturnValue is only No when the user declined more loading; after an error it is
            ' still its default, so the form stays open.
            If ReturnValue = System.Windows.Forms.DialogResult.No Then
                Me.Close()
            Else
                ToolStripStatusLabel1.Text = "Ready"
                ToolStripProgressBar1.Value = 0
            End If

        End Try

    End Sub

    Private Sub CloseButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseButton.Click

        Try

            Me.Close()

        Catch ex As Exception

            ErrorsFromGUI(True, ex, "", Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Turns a source table with Name, DatePoint and phase columns into one
    ''' DatabaseProductionProfile per entity. Rows are sorted by name then date and read into
    ''' per-entity buffers. Each group is flushed through TransferSingleEntityArraysToDBProfile
    ''' whenever the name changes case-insensitively. Names differing only in case from the current
    ''' group are skipped and logged as warnings.
    ''' </summary>
    Protected Sub ReadDataTableIntoProfiles(dtFromSource As DataTable)
        If OptionMetric.Checked Then
            ' Converts values in place, before any reading, so every later step sees converted
            ' numbers.
            ConvertFromMetric(dtFromSource)
        End If


        Dim loadingPressures As Boolean
        Dim loadingOutPressure As Boolean
        Dim loadingOperatingDays As Boolean
        ' Pressure and operating-day columns are optional; when a column is absent its buffer row
        ' stays at zero.
        For Each dc As DataColumn In dtFromSource.Columns
            If dc.ColumnName = profileColumnNames.ReservoirOrInPressure Then loadingPressures = True
            If dc.ColumnName = profileColumnNames.OutPressure Then loadingOutPressure = True
            If dc.ColumnName = profileColumnNames.OperatingDays Then loadingOperatingDays = True
        Next

        ' we first tackle the bulk of the data including in the source file and for which we have both a column and a row heading
        dtFromSource.DefaultView.Sort = "Name ASC, DatePoint ASC"

        ' Defaults to Cumulative (the enum's zero value) if no option is checked. Only the
        ' time-period choice marks all cumulative types for adding.
        Dim productionDataType As ProductionDataTypes
        If optionTimePeriod.Checked Then
            productionDataType = ProductionDataTypes.ProductionInTimePeriod
            dbCumulativesToAdd = DBCumulativeTypes.All
        ElseIf optionCumulatives.Checked Then
            productionDataType = ProductionDataTypes.Cumulative
        ElseIf optionRate.Checked Then
            productionDataType = ProductionDataTypes.RatePerCalendarDay
        End If
        Dim entityName As String = ""
        Dim EntityNameAsPassed As String = ""
        Dim entityNameUpper As String = ""
        ' Per-entity buffers. Row index 0 to 5 holds oil, gas, water, lift gas, injection gas and
        ' injection water; 6 and 7 hold the two pressures; 8 holds operating days. They grow in
        ' steps of 2000 rows.
        Dim LenRatesByEntity As Integer = 2000
        Dim Dates(LenRatesByEntity) As Date
        Dim singleEntityArrays(8, LenRatesByEntity) As Double
        Dim returnWarningOfWellNameConfusionFromCapitalisationOfEndOneVsAnother As Boolean
        Dim warningCount As Integer
        Dim i As Integer
        For Each rowv As DataRowView In dtFromSource.DefaultView
            entityName = rowv.Item(profileColumnNames.Name).ToString.Trim
            ' Rows with a blank name are skipped entirely.
            If Not String.IsNullOrWhiteSpace(entityName) Then
                ' A new upper-case name closes the previous group. Its buffers are trimmed to the
                ' i+1 rows used, and it is transferred to a found or new profile before the
                ' buffers are reset for the new name.
                If entityName.ToUpper <> entityNameUpper Then
                    If EntityNameAsPassed <> "" Then
                        ReDim Preserve Dates(i)
                        ReDim Preserve singleEntityArrays(8, i)
                        Dim dbProfile As DatabaseProductionProfile = FindOrCreateDBProfile(EntityNameAsPassed)
                        TransferSingleEntityArraysToDBProfile(Dates, singleEntityArrays, dbProfile, productionDataType)
                        If returnWarningOfWellNameConfusionFromCapitalisationOfEndOneVsAnother Then
                            warningCount += 1
                            WriteToLog("WARNING - In loading from '" & Me.sourceFileName & "', the well name '" & EntityNameAsPassed & "' has variants differing only in the use of upper/lower case. The data will be loaded for the first variant encountered i.e data using other variants is ignored.", False, Nothing, LogEntry.EntryTypes.Calculation_Warning)
                        End If
                    End If
                    ' Starts at -1 so the first row of the group is stored at index 0.
                    i = -1
                    EntityNameAsPassed = entityName
                    entityNameUpper = EntityNameAsPassed.ToUpper
                    returnWarningOfWellNameConfusionFromCapitalisationOfEndOneVsAnother = False
                    ReDim Dates(2000)
                    ReDim singleEntityArrays(8, 2000)
                    LenRatesByEntity = 2000
                End If
                ' Only the exact spelling first seen in the group is loaded; a case variant of the
                ' same name sets the warning flag and its row is dropped.
                If entityName = EntityNameAsPassed Then
                    i += 1
                    ' For example, the 2002nd row (i = 2001) passes the upper bound of 2000, so
                    ' both buffers grow to 4000 while keeping their contents.
                    If i > LenRatesByEntity Then
                        LenRatesByEntity += 2000
                        ReDim Preserve Dates(LenRatesByEntity)
                        ReDim Preserve singleEntityArrays(8, LenRatesByEntity)
                    End If
                    Dim Value As Object = rowv.Item(profileColumnNames.DatePoint)
                    ' Dates may arrive as Date values or as OLE Automation serial numbers, the
                    ' form spreadsheets use; anything else throws, and the message differs for
                    ' blank and unreadable text.
                    If TypeOf (Value) Is Date Then
                        Dates(i) = CDate(Value)
                    ElseIf IsNumeric(Value) Then
                        Dates(i) = Date.FromOADate(CDbl(Value))
                    Else
                        If String.IsNullOrWhiteSpace(Value.ToString) Then
                            Throw New ApplicationException(("For '" & EntityNameAsPassed & "', one or more of the date entries is blank. Please ensure all rows have valid dates (in Excel, this is a number, usually formatted to display as e.g. 01/01/2020)"))
                        Else
                            Throw New ApplicationException(("For '" & EntityNameAsPassed & "', the date '" & Value.ToString & "' is not valid . Please enter it as a valid date (in Excel, this is a number, usually formatted to display as e.g. 01/01/2020)"))
                        End If
                    End If
                    ' In cumulative mode, each phase call gets the previous row's value of the
                    ' same phase as its second argument; other modes get 0. The first row of a
                    ' group always gets 0.
                    singleEntityArrays(0, i) = RemoveNonNumericFromDouble(rowv.Item(profileColumnNames.Oil), If(productionDataType = ProductionDataTypes.Cumulative AndAlso i > 0, singleEntityArrays(0, i - 1), 0))
                    singleEntityArrays(1, i) = RemoveNonNumericFromDouble(rowv.Item(profileColumnNames.Gas), If(productionDataType = ProductionDataTypes.Cumulative AndAlso i > 0, singleEntityArrays(1, i - 1), 0))
                    singleEntityArrays(2, i) = RemoveNonNumericFromDouble(rowv.Item(profileColumnNames.Water), If(productionDataType = ProductionDataTypes.Cumulative AndAlso i > 0, singleEntityArrays(2, i - 1), 0))
                    singleEntityArrays(3, i) = RemoveNonNumericFromDouble(rowv.Item(profileColumnNames.LiftGas), If(productionDataType = ProductionDataTypes.Cumulative AndAlso i > 0, singleEntityArrays(3, i - 1), 0))
                    singleEntityArrays(4, i) = RemoveNonNumericFromDouble(rowv.Item(profileColumnNames.InjectionGas), If(productionDataType = ProductionDataTypes.Cumulative AndAlso i > 0, singleEntityArrays(4, i - 1), 0))
                    singleEntityArrays(5, i) = RemoveNonNumericFromDouble(rowv.Item(profileColumnNames.InjectionWater), If(productionDataType = ProductionDataTypes.Cumulative AndAlso i > 0, singleEntityArrays(5, i - 1), 0))

                    If loadingPressures Then singleEntityArrays(6, i) = RemoveNonNumericFromDouble(rowv.Item(profileColumnNames.ReservoirOrInPressure), 0)

                    If loadingOutPressure Then singleEntityArrays(7, i) = RemoveNonNumericFromDouble(rowv.Item(profileColumnNames.OutPressure), 0)

                    If loadingOperatingDays Then singleEntityArrays(8, i) = RemoveNonNumericFromDouble(rowv.Item(profileColumnNames.OperatingDays), If(productionDataType = ProductionDataTypes.Cumulative AndAlso i > 0, singleEntityArrays(8, i - 1), 0))
                Else
                    returnWarningOfWellNameConfusionFromCapitalisationOfEndOneVsAnother = True
                End If
            End If
        Next
        ' The loop only flushes on a name change, so the last group is flushed here.
        If EntityNameAsPassed <> "" Then
            ReDim Preserve Dates(i)
            ReDim Preserve singleEntityArrays(8, i)
            Dim lastDBProfile As DatabaseProductionProfile = FindOrCreateDBProfile(EntityNameAsPassed)
            Call TransferSingleEntityArraysToDBProfile(Dates, singleEntityArrays, lastDBProfile, productionDataType)  ' transfer the current items - the final one in the table!
            If returnWarningOfWellNameConfusionFromCapitalisationOfEndOneVsAnother Then
                warningCount += 1
                WriteToLog("WARNING - In loading from '" & Me.sourceFileName & "', the well name '" & EntityNameAsPassed & "' has variants differing only in the use of upper/lower case. The data will be loaded for the first variant encountered i.e data using other variants is ignored.", False, Nothing, LogEntry.EntryTypes.Calculation_Warning)
            End If
        End If

        ' The combined warning dialog appears once per table and only when a GUI is in use; each
        ' case is still logged per name.
        If warningCount > 0 And FutureApp.UseGUI Then ' we only display the problem message if UseGUI is true - this is done to avoid a problem in the Simulator interaction at the moment.
            EvvezoTaskDialog.EvvezoMsgBox("Warning - Variations in well name capitalisation (upper case / lower case) were encountered. Such data has been loaded for the first variant encountered i.e. data using other variants is ignored. See Session Log for details.", MsgBoxStyle.ApplicationModal, "Evvezo FUTURES")
        End If

    End Sub

    ''' <summary>
    ''' Called only for an existing run. Delete-all passes an empty name, and delete-selected
    ''' removes just the entities present in the newly loaded profiles, so others remain. With
    ''' neither option checked, it throws and the import stops before anything is written.
    ''' </summary>
    Protected Sub ResolveConflicts(ByVal DBspectre As DatabaseRun)
        If OptionDeleteAll.Checked Then
            DBspectre.DeleteProfiles("")
        Else
            If optionDeleteSelected.Checked Then
                For Each dbProfile As DatabaseProductionProfile In m_DBProfiles
                    DBspectre.DeleteProfiles(dbProfile.EntityName)
                Next
            Else
                Throw New ApplicationException("Option should have been removed. Please contact Evvezo - tel +00 0000 000000 or email support@vendor.example. ")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Matches the trimmed name exactly and case-sensitively by a linear search, adding a new
    ''' profile to m_DBProfiles when none matches.
    ''' </summary>
    Protected Function FindOrCreateDBProfile(ByVal entityName As String) As DatabaseProductionProfile
        entityName = Trim(entityName)
        For Each dbProfile As DatabaseProductionProfile In m_DBProfiles
            If dbProfile.EntityName = entityName Then
                Return dbProfile
            End If
        Next
        Dim newDBProfile As New DatabaseProductionProfile
        newDBProfile.EntityName = entityName
        m_DBProfiles.Add(newDBProfile)
        Return newDBProfile
    End Function

    ''' <summary>
    ''' Converts one entity's buffers into the profile's cumulative arrays. Period and rate data
    ''' need one more date than there are rows, because each row covers the span up to the next
    ''' date. That closing date is inferred from the smallest spacing between rows. Every series
    ''' except pressure is then accumulated into running totals, with decreases handled by the
    ''' NegativeRatesAllowed choice.
    ''' </summary>
    Protected Sub TransferSingleEntityArraysToDBProfile(ByVal DateArray() As Date, ByVal SingleEntityArrays(,) As Double, ByVal dbProfile As DatabaseProductionProfile, ByVal productionDataType As ProductionDataTypes)
        ' this writes the arrays, which can include non-uniform profile timesteps, to the database spectre
        ' also it pads the profile out to a full life profile to avoid the nuisance creating an entity bubble in the spectre bubble map when add-water is done on the spectre bubble map. Leaving the profiles not full life also created a problem in merging DBProfiles relative to well data since well data can include out of profile data for phase rates
        Dim i As Integer
        Dim lastTimeStep As Integer = DateArray.GetUpperBound(0)
        ' Cumulative rows are point values, so the arrays take lastTimeStep as their size
        ' argument; other types need the extra closing slot.
        If productionDataType = ProductionDataTypes.Cumulative Then
            dbProfile.ReDimArrays(lastTimeStep, False)
        Else
            dbProfile.ReDimArrays(lastTimeStep + 1, False)
        End If

        For i = 0 To lastTimeStep
            dbProfile.Dates(i) = DateArray(i)
        Next

        If productionDataType <> ProductionDataTypes.Cumulative Then
            If lastTimeStep = 0 Then
                dbProfile.Dates(1) = dbProfile.Dates(0).AddMonths(1) ' we just add one typical month of production here - OK if this is one timestep of annual data or even one timestep of many months of production since we will not use the non-cum approach for such data
            Else
                ' Finds the smallest gap between consecutive dates in both months and days.
                Dim minMonthsFromOneTimeStepEntryToTheNext As Double = Double.MaxValue
                Dim minDaysFromOneTimeStepEntryToTheNext As Double = Double.MaxValue
                For i = 1 To lastTimeStep
                    Dim monthsFromOneTimeStepEntryToTheNext As Double = TotalMonthsBetweenTwoDateTimes(dbProfile.Dates(i - 1), dbProfile.Dates(i))
                    If minMonthsFromOneTimeStepEntryToTheNext > monthsFromOneTimeStepEntryToTheNext Then minMonthsFromOneTimeStepEntryToTheNext = monthsFromOneTimeStepEntryToTheNext
                    Dim daysFromOneTimeStepEntryToTheNext As Double = (dbProfile.Dates(i) - dbProfile.Dates(i - 1)).TotalDays
                    If minDaysFromOneTimeStepEntryToTheNext > daysFromOneTimeStepEntryToTheNext Then minDaysFromOneTimeStepEntryToTheNext = daysFromOneTimeStepEntryToTheNext
                Next
                ' Whole-month spacing is extended by that number of calendar months, so a minimum
                ' gap of three months closes the profile three months after its last date.
                ' Otherwise the smallest day gap is used, never less than one day, so for rows 7
                ' days apart the end is last date plus 7 days.
                If Int(minMonthsFromOneTimeStepEntryToTheNext) = minMonthsFromOneTimeStepEntryToTheNext And minMonthsFromOneTimeStepEntryToTheNext > 0 Then
                    dbProfile.Dates(lastTimeStep + 1) = dbProfile.Dates(lastTimeStep).AddMonths(CInt(minMonthsFromOneTimeStepEntryToTheNext))
                Else
                    If minDaysFromOneTimeStepEntryToTheNext < 1 Then
                        minDaysFromOneTimeStepEntryToTheNext = 1
                    End If
                    dbProfile.Dates(lastTimeStep + 1) = dbProfile.Dates(lastTimeStep).AddDays(minDaysFromOneTimeStepEntryToTheNext)
                End If
            End If
        End If

        ' Checked after padding, so duplicate source dates, which give a zero gap, are rejected
        ' here.
        If dbProfile.DatesArrayNotStrictlyIncreasing Then
            Throw New ApplicationException(dbProfile.EntityName & " - Duplicate dates encounted. See Session Log for details")
        End If

        Dim j As Integer = 0
        Dim InValues() As Double
        Dim cumulativeValue, valueInTimeStep, valueInWholePeriodUpUntilCurrentEntry As Double
        ' j walks the nine buffer rows in the order they were filled; rows 6 and 7 are pressures
        ' copied unchanged, and the other seven are turned into running totals in the profile's
        ' arrays.
        Do
            Select Case j
                Case 0 : InValues = dbProfile.Oil.GetCumArray(False)
                Case 1 : InValues = dbProfile.TotalGas.GetCumArray(False)
                Case 2 : InValues = dbProfile.Water.GetCumArray(False)
                Case 3 : InValues = dbProfile.LiftGas.GetCumArray(False)
                Case 4 : InValues = dbProfile.InjectionGas.GetCumArray(False)
                Case 5 : InValues = dbProfile.InjectionWater.GetCumArray(False)
                Case 6 : InValues = dbProfile.ReservoirOrInPressure
                Case 7 : InValues = dbProfile.OutPressure
                Case 8 : InValues = dbProfile.CumulativeOperatingDays
            End Select
            If j = 6 Or j = 7 Then
                For i = 0 To lastTimeStep
                    InValues(i) = SingleEntityArrays(j, i)
                Next
            Else
                cumulativeValue = 0
                For i = 0 To lastTimeStep
                    Select Case productionDataType
                        Case ProductionDataTypes.Cumulative
                            ' Each row is already a running total; a drop below the previous total
                            ' is held at the previous value unless negatives are allowed, and for
                            ' example 50 then 40 stores 50 and 50.
                            valueInWholePeriodUpUntilCurrentEntry = RemoveNonNumericFromDouble(SingleEntityArrays(j, i), cumulativeValue)
                            ' Only an actual decrease reads NegativeRatesAllowed, so the user is
                            ' asked only when such data is met.
                            If valueInWholePeriodUpUntilCurrentEntry < cumulativeValue Then  ' if negatives are not known to be allowed, avoid allowing cumulatives to get lower
                                If Not NegativeRatesAllowed Then valueInWholePeriodUpUntilCurrentEntry = cumulativeValue
                            End If
                            InValues(i) = valueInWholePeriodUpUntilCurrentEntry
                        ' Each slot holds the total before its own period. For example, periods of
                        ' 10, 20 and 5 give 0, 10 and 30, with the closing slot holding 35.
                        Case ProductionDataTypes.ProductionInTimePeriod
                            InValues(i) = cumulativeValue
                            valueInWholePeriodUpUntilCurrentEntry = cumulativeValue + RemoveNonNumericFromDouble(SingleEntityArrays(j, i), 0)
                            If valueInWholePeriodUpUntilCurrentEntry < cumulativeValue Then  ' if negatives are not known to be allowed, avoid allowing cumulatives to get lower
                                If Not NegativeRatesAllowed Then valueInWholePeriodUpUntilCurrentEntry = cumulativeValue
                            End If
                        Case ProductionDataTypes.RatePerCalendarDay
                            InValues(i) = cumulativeValue
                            ' For example, a rate of 100 per day from 1 January to 1 February
                            ' covers 31 days and adds 3100; the last row uses the padded closing
                            ' date for its interval.
                            valueInTimeStep = (dbProfile.Dates(i + 1) - dbProfile.Dates(i)).TotalDays
                            valueInWholePeriodUpUntilCurrentEntry = cumulativeValue + (valueInTimeStep * RemoveNonNumericFromDouble(SingleEntityArrays(j, i), 0))
                            If valueInWholePeriodUpUntilCurrentEntry < cumulativeValue Then  ' if negatives are not known to be allowed, avoid allowing cumulatives to get lower
                                If Not NegativeRatesAllowed Then valueInWholePeriodUpUntilCurrentEntry = cumulativeValue
                            End If
                        Case Else
                            Throw New ApplicationException("Production Data Type not recognized. Please contact Evvezo - tel +00 0000 000000 or email support@vendor.example. ")
                    End Select
                    cumulativeValue = valueInWholePeriodUpUntilCurrentEntry
                Next
                If productionDataType <> ProductionDataTypes.Cumulative Then
                    ' The closing slot receives the final total, so the interval after the last
                    ' row adds nothing.
                    InValues(lastTimeStep + 1) = cumulativeValue  ' the last 'time step" is assumed to be zeros for all remaining data
                End If
            End If
            j += 1
        Loop Until j = 9

        ' Derived arrays are computed only after all nine series are filled, and the uptime check
        ' relies on the operating days just written.
        dbProfile.CalculateProdGasCumAndLiquidFromOtherArrays()
        dbProfile.SetUnitWellCountsFromRates()

        If dbProfile.UptimeFractionsAppearToBeAnomalouslyLow Then
            Throw New ApplicationException(dbProfile.EntityName & " - Anomalously low uptime fractions, possibly because of mix-up between rate and production in time period (e.g. in month) data")
        End If

    End Sub

    ''' <summary>
    ''' Multiplies numeric cells of the named volume and pressure columns by fixed factors, in
    ''' place. The Oil, Water and InjectionWater columns share one factor, the gas columns another
    ''' and the pressures a third. Cells that are not numeric, and every other column including
    ''' operating days, stay unchanged.
    ''' </summary>
    Protected Sub ConvertFromMetric(ByVal dt As DataTable)
        ' This method converts data from Metric to Field units
        Dim i As Integer
        Dim Conversion As Double
        Dim index As Integer
        Dim colName As String
        Dim value As Object
        For i = 0 To dt.Columns.Count - 1
            Conversion = 1
            colName = dt.Columns(i).ColumnName
            Select Case colName
                Case "Oil", "Water", "InjectionWater"
                    Conversion = 6.2898224
                Case "Gas", "LiftGas", "InjectionGas"
                    Conversion = 35.315
                Case "ReservoirOrInPressure", "OutPressure"
                    Conversion = 14.503774
            End Select
            If Conversion <> 1 Then
                For index = 0 To dt.Rows.Count - 1
                    value = dt.Rows(index).Item(i)
                    If IsNumeric(value) Then
                        dt.Rows(index).Item(i) = Conversion * CDbl(value)
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Starts as None and is set to All when time-period data is read.
    ''' </summary>
    Protected Property dbCumulativesToAdd As DBCumulativeTypes
        Get
            Return m_dbCumulativesToAdd
        End Get
        Set(value As DBCumulativeTypes)
            m_dbCumulativesToAdd = value
        End Set
    End Property

    Public ReadOnly Property DataSourceType As DataSourceTypes
        Get
            Return m_dataSourceType
        End Get
    End Property

    ''' <summary>
    ''' Checked before anything is written. It requires both names and an openable database, and an
    ''' existing run must be a Spectre or Historical Spectre. Derived forms can add checks by
    ''' overriding.
    ''' </summary>
    Protected Overridable Sub ValidateEntries()
        If Len(DatabaseTextBox.Text) = 0 Then
            Throw New ApplicationException("Please specify the database where the imported data will be stored.")
        End If
        If Len(RunNameTextBox.Text) = 0 Then
            Throw New ApplicationException("Please specify a Spectre name For the imported data.")
        End If
        Dim fileData As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(DatabaseTextBox.Text)
        If fileData Is Nothing Then
            Throw New ApplicationException("Error Encountered While opening database file '" & DatabaseTextBox.Text & "'.")
        End If
        Dim dbSpectre As DatabaseRun = fileData.DatabaseRunFromLongName(RunNameTextBox.Text)
        If dbSpectre IsNot Nothing Then
            If dbSpectre.RunType <> DatabaseRun.RunTypes.Spectre And dbSpectre.RunType <> DatabaseRun.RunTypes.HistoricalSpectre Then
                Throw New ApplicationException("'" & RunNameTextBox.Text & "' exists in the database but is not a Spectre file.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Base stub; a derived form with a non-Simulation source must override this to return a table
    ''' using the profileColumnNames columns.
    ''' </summary>
    Protected Overridable Function ReadDataIntoDataTable() As DataTable
        Throw New ApplicationException("Unknown production table source. Please contact Evvezo Ltd")
    End Function
    ''' <summary>
    ''' Base stub; a derived form with a Simulation source must override this to fill DBProfiles
    ''' directly.
    ''' </summary>
    Protected Overridable Sub ReadDataIntoDBProfiles()
        Throw New ApplicationException("Unknown production table source. Please contact Evvezo Ltd")
    End Sub
    ''' <summary>
    ''' Designer-only constructor: it sets no data source or profile list, which is why the Load
    ''' handler returns early for it.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ApplyOSFont(Me)
        ErrorProvider1 = New ErrorProvider(Me) ' needed because there is no visible constructor in the designer view
        ' Add any initialization after the InitializeComponent() call.

        m_CreatedInDesigner = True

    End Sub

    ''' <summary>
    ''' Runtime constructor. It creates the profile list the import relies on and fixes the data
    ''' source type. It starts with no cumulative types to add.
    ''' </summary>
    Public Sub New(ByVal dataSourceType As DataSourceTypes)

        ' This call is required by the Windows Form Designer.
        m_Initialising = True
        InitializeComponent()
        ApplyOSFont(Me)
        m_CreatedInDesigner = False
        ErrorProvider1 = New ErrorProvider(Me) ' needed because there is no visible constructor in the designer view
        m_DBProfiles = New Generic.List(Of DatabaseProductionProfile)

        ' Add any initialization after the InitializeComponent() call.
        m_dataSourceType = dataSourceType

        m_dbCumulativesToAdd = DBCumulativeTypes.None


        m_Initialising = False

    End Sub
#End Region

    ''' <summary>
    ''' Both delete options share this handler. Only the option becoming checked updates the form,
    ''' because the one being unchecked fires too and would repeat the work.
    ''' </summary>
    Private Sub OptionsDelete_CheckedChanged(sender As Object, e As EventArgs) Handles optionDeleteSelected.CheckedChanged, OptionDeleteAll.CheckedChanged

        Dim CheckedItemChangedState As Boolean

        Try
            If m_Initialising Then Exit Sub
            CheckedItemChangedState = CType(sender, RadioButton).Checked
            If CheckedItemChangedState = False Then Exit Sub ' if the item is being unchecked, we can leave it to change the 'checked' value of the item being checked, i.e. we do not need to do anything more here
            DetermineIfSpectreExistsAndSetEnablingAccordingly()

        Catch ex As Exception

            ErrorsFromGUI(True, ex, "", Nothing)

        End Try

    End Sub

End Class
