''' <summary>
''' Lets the user pick a database, a run and a set of entities, then builds a profile chart for them
''' and docks it on the main form. Changing a database box points the matching run browser at that
''' database, and changing a run refills the entity list below it. The OK click walks each chosen
''' entity and adds profiles from the run and from any ticked source: historical, well-test and
''' input-table runs, plus an optional second run. A caller may set PreselectedModel and
''' NamesToBeSelectedAtFormLoad before the form loads, and Load reads both once. The form closes
''' after OK, whether it succeeds or fails.
''' </summary>
Public Class frmProfileOnScreen

    ''' <summary>
    ''' Ticks these names in the first entity list during Load; it is then set to Nothing, so a
    ''' later Load will not select them again.
    ''' </summary>
    Friend NamesToBeSelectedAtFormLoad As SortedSet(Of String)

    ''' <summary>
    ''' Read only in Load, and only while the first database box is still blank, to prefill the
    ''' boxes and units.
    ''' </summary>
    Friend PreselectedModel As Model

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        FormTools.ApplyOSFont(Me)
        ' Each run browser gets its database later, from the matching database box's EntryChanged
        ' handler, so the run boxes stay unusable until a database resolves.
        DatabaseBrowseControl.Initialize("Databases", ftrBrowserMode.Open, "")
        ModelBrowseControl.Initialize(ftrBrowserMode.Open, "", FUTUREDatabase.RecentFolderTypes.OpenPlot, EvvezoBrowser.TypesToOpen.All, False)
        DB2BrowseControl.Initialize("Databases", ftrBrowserMode.Open, "")
        Model2BrowseControl.Initialize(ftrBrowserMode.Open, "", FUTUREDatabase.RecentFolderTypes.OpenPlot, EvvezoBrowser.TypesToOpen.All, False)
    End Sub

    ''' <summary>
    ''' The form is hidden at once while profiles are gathered, and the Finally block always closes
    ''' it, so each instance serves a single request.
    ''' </summary>
    Private Sub okButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKbutton.Click
        Try
            SetMicePointers(Cursors.WaitCursor)
            Hide() 'job well started!

            Dim AtLeastOneDataFound As Boolean = False
            Dim WarningAboutMissingWells As Boolean = False

            ' The chosen colour is saved to user settings, and Load reads it back: "Red" ticks the
            ' first colour option and any other value ticks the second.
            If Me.OptionButtonColour2.Checked Then
                MyFutureUserSettings.OilPlotColour = "Green"
            Else
                MyFutureUserSettings.OilPlotColour = "Red"
            End If

            Dim ChartForm As frmFutureProfileChart

            'first find out what is input, create new form, fill it with all the profiles
            Dim TheDatabase As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(DatabaseBrowseControl.Text)
            ' Throwing here skips to the Catch, and Finally still restores the cursor and closes
            ' the form.
            If TheDatabase Is Nothing Then
                Throw New ApplicationException(String.Format("Unable to connect to '{0}'", DatabaseBrowseControl.Text))
            End If

            'from now on we assume it's ok (fatal error checked for above): TheDatabase can be assumed to be True from here on.

            Dim TheModel As DatabaseRun = TryCast(ModelBrowseControl.DBItem?.GetCurrentDbItemWithMyLongName(), DatabaseRun)

            ' Assigned only when a second run is requested, and every later use sits behind the
            ' same RunBelowButton check.
            Dim TheSecondModel As DatabaseRun
            If RunBelowButton.Checked Then
                TheSecondModel = TryCast(Model2BrowseControl.DBItem?.GetCurrentDbItemWithMyLongName(), DatabaseRun)
                If TheSecondModel Is Nothing Then
                    Throw New FUTUREException(String.Format("Unable to access '{0}'", Model2BrowseControl.Text))
                End If
            End If

            ' A SortedSet drops duplicate names and orders them, so each entity is charted once,
            ' in sorted order.
            Dim NewEntityNames = New SortedSet(Of String)(EntityListTable1.GetChosenItemNames)
            Dim SecondEntityNames As SortedSet(Of String)

            ChartForm = New frmFutureProfileChart

            If OptionFieldUnits.Checked Then
                ChartForm.IsMetricUnits = False
            Else
                ChartForm.IsMetricUnits = True
            End If
            'assume most charts will have one type of entity only...
            Dim Types = EntityListTable1.GetTypesOfChosenEntities
            ' The single type is set only when every chosen entity has the same type; with mixed
            ' types it is left unset.
            If Types.Count = 1 Then
                ChartForm.SingleTypeOfEntities = Types.First
            End If
            Types = Nothing


            Dim EntityName As String

            'find profile for that entity
            For i As Integer = 0 To NewEntityNames.Count - 1
                EntityName = NewEntityNames(i)
                ' AddProfilesForOneEntity returns True when it added data, and the flag records
                ' whether any source, across all entities, gave anything.
                If ChartForm.AddProfilesForOneEntity(TheModel, EntityName) Then
                    AtLeastOneDataFound = True
                End If

                ' Historical data is tried in three steps: a profile already in memory, then the
                ' model's historical run for this entity, then a profile summed over the entity's
                ' well membership in the model, applied to the historical run.
                If HistoricalButton.Checked Then
                    Dim NewProfile As DatabaseProductionProfile = FutureApp.GetHistoricalProfileFromMemory(TheModel.ID, EntityName)
                    If NewProfile IsNot Nothing Then
                        If ChartForm.AddProfilesForOneEntity(NewProfile) Then
                            AtLeastOneDataFound = True
                        End If
                    Else
                        Dim HisToRVRun As DatabaseRun = TheModel.HistoricalSpectre

                        If ChartForm.AddProfilesForOneEntity(HisToRVRun, EntityName) Then
                            AtLeastOneDataFound = True
                        Else
                            Dim NewHistoricalProfile As New DatabaseProductionProfile(HisToRVRun, TheModel.WellMembership(EntityName))
                            ' Labels the summed profile with the requested entity name rather than
                            ' its member wells.
                            NewHistoricalProfile.EntityName = EntityName
                            If ChartForm.AddProfilesForOneEntity(NewHistoricalProfile) Then
                                AtLeastOneDataFound = True
                            End If
                        End If
                    End If
                End If

                If WellTestButton.Checked Then
                    Dim WellTestToRVRun As DatabaseRun = TheModel.WellTestSpectre

                    If ChartForm.AddProfilesForOneEntity(WellTestToRVRun, EntityName) Then
                        AtLeastOneDataFound = True
                    End If
                End If

                ' Model runs contribute every Scenario sub-run as an input run, and Forecast runs
                ' contribute their parent scenario. Other run types contribute none.
                If InputTablesButton.Checked Then
                    Dim AllInputSpectresFound As New List(Of DatabaseRun)

                    If TheModel.RunType = DatabaseRun.RunTypes.Model Then
                        For Each x In TheModel.GetSubRuns
                            If x.RunType = DatabaseRun.RunTypes.Scenario Then
                                AllInputSpectresFound.Add(x)
                            End If
                        Next
                    ElseIf TheModel.RunType = DatabaseRun.RunTypes.Forecast Then
                        Dim InputSpectre As DatabaseRun = TheModel.Database.DatabaseRunFromId(TheModel.ParentScenarioId)
                        If InputSpectre IsNot Nothing Then AllInputSpectresFound.Add(InputSpectre)
                    End If

                    For Each InputSpectre In AllInputSpectresFound

                        'We use a temporary FutureRecordSet to find 
                        'the run for this entity ONLY from its input SPECTRE run
                        Dim SafeEntityName As String = Replace(EntityName, "'", "''")
                        Dim SafeRunId As String = Replace(InputSpectre.ID, "'", "''")
                        ' The UNION looks up the name as both a well and a reservoir, so it works
                        ' for either entity type; only the first returned row is used below.
                        Dim InputTableSql As String = "SELECT TableRun, TableEntity FROM GUIWells WHERE Well = '" & SafeEntityName & "' AND Run = '" & SafeRunId & "' AND TableRun IS NOT NULL " & _
                                                      "UNION SELECT TableRun, TableEntity FROM GUIReservoirs WHERE Reservoir = '" & SafeEntityName & "' AND Run = '" & SafeRunId & "' AND TableRun IS NOT NULL "
                        Dim InputTableRecordSet As FutureRecordSet = TheDatabase.OpenReadOnlyRecordSet(InputTableSql)

                        If Not InputTableRecordSet.EOF Then
                            ' get new name of run that has the relevant table for the corresponding input entity
                            Dim AdHocTableRun As DatabaseRun = TheDatabase.DatabaseRunFromId(CStr(InputTableRecordSet.Fields("TableRun").Value))
                            ' A null TableEntity comes back as an empty string, which the next
                            ' check treats as no table entity.
                            Dim AdHocEntity As String = RemoveDBNullsFromString(InputTableRecordSet.Fields("TableEntity").Value)

                            If AdHocTableRun IsNot Nothing And AdHocEntity <> "" Then

                                If ChartForm.AddProfilesForOneEntity(AdHocTableRun, AdHocEntity) Then
                                    AtLeastOneDataFound = True
                                End If
                            End If
                        End If

                        ' The record set is closed on every pass, whether or not a row was found.
                        InputTableRecordSet.Close()
                        InputTableRecordSet = Nothing
                    Next InputSpectre
                End If

                ' In same-entities mode each entity is first looked up directly in the second run.
                ' If that finds nothing, a profile is built by summing the entity's wells, using
                ' the first run's membership, in the second run.
                If RunBelowButton.Checked AndAlso SameEntitiesButton.Checked Then
                    If ChartForm.AddProfilesForOneEntity(TheSecondModel, EntityName) Then
                        AtLeastOneDataFound = True
                    Else

                        If TheModel.RunType = DatabaseRun.RunTypes.Model Or TheModel.RunType = DatabaseRun.RunTypes.Scenario Or TheModel.RunType = DatabaseRun.RunTypes.Forecast Then

                            Dim RVProductionProfile As New DatabaseProductionProfile(TheSecondModel, TheModel.WellMembership(EntityName))
                            If Not RVProductionProfile.NoDataFound Then

                                'new override
                                RVProductionProfile.EntityName = EntityName


                                ' Wells from the membership that have no data in the second run
                                ' are logged and raise the warning shown after the loop.
                                If RVProductionProfile.EntitiesNotFound.Count > 0 Then
                                    WarningAboutMissingWells = True

                                    ' The message lists the missing wells separated by commas,
                                    ' e.g. W1 and W2 give "... misses W1, W2".
                                    Dim msg As String = "Chart of " & EntityName & " in '" & TheSecondModel.Name & "' is constructed from sum of wells, but misses " & RVProductionProfile.EntitiesNotFound(0)
                                    For index = 1 To RVProductionProfile.EntitiesNotFound.Count - 1
                                        msg &= ", " & RVProductionProfile.EntitiesNotFound(index)
                                    Next
                                    WriteToLog(msg)
                                End If

                                If ChartForm.AddProfilesForOneEntity(RVProductionProfile) Then
                                    AtLeastOneDataFound = True
                                End If
                            End If

                        End If
                    End If
                End If
            Next i

            ' In entities-below mode the second run is charted for its own list of entities,
            ' chosen separately in the second table.
            If RunBelowButton.Checked AndAlso EntitiesBelowButton.Checked Then

                SecondEntityNames = New SortedSet(Of String)(EntityListTable2.GetChosenItemNames())
                'find profile for that entity
                For Each EntityName In SecondEntityNames
                    If ChartForm.AddProfilesForOneEntity(TheSecondModel, EntityName) Then
                        AtLeastOneDataFound = True
                    End If
                Next
            End If

            If AtLeastOneDataFound Then

                ' The warning appears at most once per click, and answering No turns it off
                ' through the main form's flag.
                If WarningAboutMissingWells And fMainForm.ShowWarningAboutWellsMissingFromAggregateChart Then
                    Dim result = EvvezoTaskDialog.EvvezoMessageBox.Show("Some of the profiles for '" & TheSecondModel.Name & "' have been generated just now by adding together well profiles (assuming the same well membership as in the FUTURES Model). However, some of these aggregate (sum of wells) profiles appear to be missing some wells. See Session Log for details. " &
                                                                       vbLf & vbLf &
                                                                       "Do you want to continue to be shown such warnings?", "Some wells missing from aggregate profiles", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                    If result = DialogResult.No Then fMainForm.ShowWarningAboutWellsMissingFromAggregateChart = False
                End If
                ChartForm.ShowOnMainForm(fMainForm.ChartsDockPage)
            Else
                EvvezoTaskDialog.EvvezoMessageBox.Show("No profiles found for the requested chart.", "View Profiles Failed", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' An empty chart is closed rather than shown.
                ChartForm.Close()
            End If

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        Finally
            SetMicePointers(Cursors.Default)  'set if not Model/OnPlot
            'reset
            Close()
        End Try

    End Sub

    ''' <summary>
    ''' Resolves the typed address and hands the database to the run browser. An unresolved address
    ''' or an exception disables the run browser so no run can be picked.
    ''' </summary>
    Private Sub DatabaseBrowseControl_EntryChanged(sender As Object, e As EventArgs) Handles DatabaseBrowseControl.EntryChanged
        Try 'success, set the Model
            Dim Run_Database As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(DatabaseBrowseControl.Text) 'might throw
            If Run_Database IsNot Nothing Then ' always
                ModelBrowseControl.SetDatabase(Run_Database)
                ModelBrowseControl.Enabled = True
            Else
                ModelBrowseControl.Enabled = False
            End If

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
            ModelBrowseControl.Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Does the same as the first database handler, but for the second database box and run
    ''' browser.
    ''' </summary>
    Private Sub DB2BrowseControl_EntryChanged(sender As Object, e As EventArgs) Handles DB2BrowseControl.EntryChanged
        Try 'success, set the Model
            Dim Run_Database As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(DB2BrowseControl.Text) 'might throw
            If Run_Database IsNot Nothing Then ' always
                Model2BrowseControl.SetDatabase(Run_Database)
                Model2BrowseControl.Enabled = True
            Else
                Model2BrowseControl.Enabled = False
            End If

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
            Model2BrowseControl.Enabled = False
        End Try
    End Sub


    ''' <summary>
    ''' Fills both database boxes with the model's database. The first run box gets the run the
    ''' model was opened from, and the second gets that run's first non-backup run, when there is
    ''' one.
    ''' </summary>
    Friend Sub GetInitialSettingsFromModel(ModelToUse As Model)

        ' Both the run and the database are needed, so a model missing either leaves the boxes as
        ' they are.
        If ModelToUse.DatabaseRunOpenedFrom IsNot Nothing And ModelToUse.Database IsNot Nothing Then
            DatabaseBrowseControl.Text = ModelToUse.Database.Address
            ModelBrowseControl.Text = ModelToUse.DatabaseRunOpenedFrom.LongName

            DB2BrowseControl.Text = ModelToUse.Database.Address
            Dim RunModel As DatabaseRun = ModelToUse.DatabaseRunOpenedFrom.GetFirstNonBackupDBRun()
            If RunModel IsNot Nothing Then
                Model2BrowseControl.Text = RunModel.LongName
            End If
        End If

        ' Only the exact value "Metric" selects metric units; any other value selects field units.
        If ModelToUse.Units = "Metric" Then
            OptionMetricUnits.Checked = True
        Else
            OptionFieldUnits.Checked = True
        End If

    End Sub

    Private Sub frmProfileOnScreen_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            ConstrainSizeToVisibleScreenArea(Me)

            ' The database box is checked so that text already entered is not overwritten by the
            ' preselected model.
            If PreselectedModel IsNot Nothing And String.IsNullOrWhiteSpace(DatabaseBrowseControl.Text) Then
                GetInitialSettingsFromModel(PreselectedModel)
            End If

            If MyFutureUserSettings.OilPlotColour = "Red" Then
                OptionButtonColour1.Checked = True
            Else
                OptionButtonColour2.Checked = True
            End If

            ' The names are ticked only after the run boxes may have been prefilled above.
            EntityListTable1.ChooseListedItems(NamesToBeSelectedAtFormLoad)

            'usage warning
            NamesToBeSelectedAtFormLoad = Nothing 'discard them after first use

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Private Sub ModelBrowseControl_EntryChanged(sender As Object, e As EventArgs) Handles ModelBrowseControl.EntryChanged
        Try
            ' TryCast gives Nothing when the chosen item is not a run, and that Nothing is passed
            ' straight to FillTable.
            Dim r = TryCast(ModelBrowseControl.DBItem, DatabaseRun)
            EntityListTable1.FillTable(r, Nothing, EvvezoFilteredSelectionEntities.ListTypes.EntitiesWithProfiles)
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Private Sub Model2BrowseControl_EntryChanged(sender As Object, e As EventArgs) Handles Model2BrowseControl.EntryChanged
        Try
            UpdateSecondRunEntityList()
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The second list is filled only when both a second run and separate entities are chosen,
    ''' which is the same case in which the OK click reads it. Otherwise it is cleared and disabled
    ''' so no stale choices stay on show.
    ''' </summary>
    Private Sub UpdateSecondRunEntityList()
        Dim r = TryCast(Model2BrowseControl.DBItem, DatabaseRun)
        If Me.RunBelowButton.Checked AndAlso Me.EntitiesBelowButton.Checked Then
            EntityListTable2.FillTable(r, Nothing, EvvezoFilteredSelectionEntities.ListTypes.EntitiesWithProfiles)
            EntityListTable2.Enabled = True
        Else
            EntityListTable2.ClearDataSource()
            EntityListTable2.Enabled = False
        End If
    End Sub

    Private Sub RunBelowButton_CheckedChanged(sender As Object, e As EventArgs) Handles RunBelowButton.CheckedChanged
        Try
            SetEnablingForSecondRunControls()
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>
    ''' When a second run is first enabled, a blank second database box copies the first one, so the
    ''' second run defaults to the same database.
    ''' </summary>
    Private Sub SetEnablingForSecondRunControls()
        If RunBelowButton.Checked AndAlso String.IsNullOrWhiteSpace(Me.DB2BrowseControl.Text) Then
            DB2BrowseControl.Text = Me.DatabaseBrowseControl.Text
        End If
        EntitiesFor2ndRunGroupBox.Enabled = RunBelowButton.Checked
        Model2Panel.Enabled = RunBelowButton.Checked
        UpdateSecondRunEntityList()
    End Sub

    ''' <summary>
    ''' Both radio buttons share this routine, so either change updates the second-run panels and
    ''' the entity list.
    ''' </summary>
    Private Sub EntitiesBelowButton_CheckedChanged(sender As Object, e As EventArgs) Handles EntitiesBelowButton.CheckedChanged
        Try
            SetEnablingForSecondRunControls()
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

End Class
