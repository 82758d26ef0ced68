''' <summary>
''' Copies well test records from an external source database, read through a query or view the user
''' names, into the CumulativesandPressures table of a FUTURES database under a well test spectre.
''' The constructor sets up the four browse controls. The Load handler fills them from the active
''' model and from saved user settings, and changing the FUTURES database address rebinds the two
''' spectre pickers. The OK handler does the work: it lists the distinct wells, reads each well's
''' tests in date order, looks up cumulatives from the historical spectre at each test date, and
''' batches the rows through one SqlInsertion before it updates the spectre's dates, properties and
''' size.
''' </summary>
Friend Class LoadWellTestData
    Inherits FutureBaseModalForm

#Region "Private Data"
    Private m_doubleProfileControls As Collection
#End Region
#Region "Constructor"
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ApplyOSFont(Me)

        Me.OFMDatabaseBrowseControl.Initialize("OFMFiles", ftrBrowserMode.Open, "Specify source database address")
        Me.FuturesDBBrowseControl.Initialize("Databases", ftrBrowserMode.Open, "Specify FUTURES database address")
        ' SaveAs mode lets the user type a spectre name that does not exist yet; the OK handler
        ' then creates a run with that name.
        Me.WelltestSpectreBrowseControl.Initialize(ftrBrowserMode.SaveAs, "", FUTUREDatabase.RecentFolderTypes.LoadHistoricalSpectre, EvvezoBrowser.TypesToOpen.Spectres, False)
        Me.HistoricalSpectreBrowseControl.Initialize(ftrBrowserMode.Open, "", FUTUREDatabase.RecentFolderTypes.LoadHistoricalSpectre, EvvezoBrowser.TypesToOpen.Spectres, False)

        ' Add any initialization after the InitializeComponent() call.

     End Sub

#End Region
#Region "Designer-Handlers"

    ''' <summary>
    ''' Closes the form without writing anything to either database.
    ''' </summary>
    Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click
        'On Error Resume Next
        Me.Close()
    End Sub

    ''' <summary>
    ''' Any ApplicationException thrown below is handled by ErrorsFromGUI in the Catch block, so
    ''' Me.Close is skipped and the user can correct the inputs and press OK again.
    ''' </summary>
    Private Sub CommandButtonOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandButtonOK.Click
        Dim rawRecordSet As FutureRecordSet ' on FUTURE Database
        Dim wellTestDataRecordSet As FutureRecordSet ' on external OFM database
        Dim LoadedDataRecordSet As FutureRecordSet
        Dim productionQuery As String
        Dim historicalDataQuery As String
        Dim LoadedDataQuery As String
        Dim loadQuery As SqlInsertion
        Dim historicalDB As GenericDatabase ' The external OFM Database
        Dim futureDB As FUTUREDatabase
        Dim WellTestHistoricalSpectre As DatabaseRun
        Dim welltestSpectre As DatabaseRun
        Dim well As String
        Dim welltestProfile As SetOfCumulativesOrRatesAsXYFns
        Dim historicalProfiles As DatabaseProductionProfile
        Dim recordcount As Integer
        Dim welltestdate As Date
        Dim maxLoadedDate As Date
        Dim welltestRate, welltestrate2, welltestrate3, welltestrate4, welltestpressure, welltestpressure2 As Double
        Dim welltestPressure3, ProducedGas As Double
        ' These start at the opposite extremes so the first accepted test sets both; they are
        ' applied to the spectre only when recordcount is above zero.
        Dim earliestDataEnteredDate As Date = Date.MaxValue
        Dim latestDataEnteredDate As Date = Date.MinValue
        ' Counts wells that have tests but no historical profile; an Integer starts at zero.
        Dim noHistoricalData As Integer
        Dim firstNoHistoricalDataWell As String
        Try
            Dim ws As Cursor = Cursors.WaitCursor
            SetMicePointers(ws) ' Sets the mouse pointer to the hourglass, if required, and increments the counter
            historicalDB = FutureApp.GenericDatabaseFromAddress(Me.OFMDatabaseBrowseControl.Text)
            ' This path leaves without an exception, so it resets the cursor itself.
            If historicalDB Is Nothing Then
                EvvezoTaskDialog.EvvezoMsgBox("Unable to connect to source database", vbCritical, "Evvezo FUTURES")
                SetToDefaultCursor()
                Exit Sub
            End If
            Dim sTemp As String
            sTemp = Trim(Me.QueryNameTextBox.Text)
            ' The name is joined directly into SQL text, so any whitespace is rejected; for
            ' example "Well Tests" raises an error.
            For Each ch As Char In sTemp ' There must be a better way of doing this, but can't find it
                If Char.IsWhiteSpace(ch) = True Then Throw New ApplicationException("The query/view name cannot contain spaces")
            Next

            ' Lists each well once, sorted, and drives the outer loop.
            productionQuery = "SELECT DISTINCT Well FROM " & sTemp & " ORDER BY Well"
            rawRecordSet = historicalDB.OpenReadOnlyRecordSet(productionQuery)
            ' The error is thrown before the settings are saved, so a source or query that returns
            ' nothing is not remembered for next time.
            If rawRecordSet.EOF = True Then

                Throw New ApplicationException("Query/View " & sTemp & " was executed in the production database, but gave no results.")

            End If
            ' Saved only after the query has returned rows; the Load handler reads these back to
            ' prefill the form.
            MyFutureUserSettings.DatabaseForLoadingWellTestData = Trim(Me.OFMDatabaseBrowseControl.Text)
            MyFutureUserSettings.QueryNameForWellTestData = sTemp

            rawRecordSet.MoveFirst()

            If System.IO.File.Exists(Me.FuturesDBBrowseControl.Text) = False Then Throw New ApplicationException("Please specify a FUTURES database. '" & Me.FuturesDBBrowseControl.Text & "' does not exist")
            futureDB = FutureApp.FutureDatabaseFromAddress(Me.FuturesDBBrowseControl.Text)

            WellTestHistoricalSpectre = futureDB.DatabaseRunFromLongName(HistoricalSpectreBrowseControl.Text)
            If WellTestHistoricalSpectre Is Nothing Then
                Throw New ApplicationException("Unable to find historical spectre '" & HistoricalSpectreBrowseControl.Text & "'")
            End If
            ' An existing spectre with this long name is reused; otherwise a new run is built with
            ' the typed name.
            welltestSpectre = futureDB.DatabaseRunFromLongName(WelltestSpectreBrowseControl.Text)

            If welltestSpectre Is Nothing Then
                welltestSpectre = New DatabaseRun(futureDB, WelltestSpectreBrowseControl.Text) ' The list of names found above will not include any6 recently added spectre 
            End If


            welltestSpectre.SetRunTypetoWellTestSpectre()
            ' Doubling single quotes lets the ID sit inside the quoted literals of the DELETE and
            ' SELECT statements.
            Dim spectreIdSql As String = Replace(welltestSpectre.ID, "'", "''")
            ' The order of the AddField calls fixes the indices that ChangeValue uses below: 0
            ' Run, 1 Name, 2 DatePoint, 3 to 9 the cumulatives from Oil to OperatingDays, 10 to 13
            ' the per calendar day rates, 14 UptimeFraction, 15 and 16 the pressures, 17 Choke.
            ' Inserting a field in between shifts every later index.
            loadQuery = New SqlInsertion(futureDB)

            loadQuery.TableName = "CumulativesandPressures"
            ' Index 0 is never changed, so every row gets this spectre's ID.
            loadQuery.AddField("Run", welltestSpectre.ID, FutureDataType.ftString)
            ' Name and DatePoint here are placeholders that are overwritten for each accepted
            ' test.
            loadQuery.AddField("Name", "Dummy", FutureDataType.ftString)
            loadQuery.AddField("DatePoint", Now, FutureDataType.ftDate)
            loadQuery.AddField("Oil", 0.0, FutureDataType.ftdouble)
            loadQuery.AddField("Gas", 0.0, FutureDataType.ftdouble)
            loadQuery.AddField("Water", 0.0, FutureDataType.ftdouble)
            loadQuery.AddField("InjectionGas", 0.0, FutureDataType.ftdouble)
            loadQuery.AddField("InjectionWater", 0.0, FutureDataType.ftdouble)
            loadQuery.AddField("LiftGas", 0.0, FutureDataType.ftdouble)
            loadQuery.AddField("OperatingDays", 0.0, FutureDataType.ftdouble)

            loadQuery.AddField("OilPerCalendarDay", 0.0, FutureDataType.ftdouble)
            loadQuery.AddField("GasPerCalendarDay", 0.0, FutureDataType.ftdouble)
            loadQuery.AddField("WaterPerCalendarDay", 0.0, FutureDataType.ftdouble)
            loadQuery.AddField("LiftGasPerCalendarDay", 0.0, FutureDataType.ftdouble)

            ' Index 14 is never changed, so every row stores an uptime fraction of 1.0.
            loadQuery.AddField("UptimeFraction", 1.0, FutureDataType.ftdouble)
            loadQuery.AddField("ReservoirOrInPressure", 1.0, FutureDataType.ftdouble)
            loadQuery.AddField("OutPressure", 1.0, FutureDataType.ftdouble)
            loadQuery.AddField("Choke_64thInch", 0.0, FutureDataType.ftdouble)
            loadQuery.AddField("ProducedGas", 0.0, FutureDataType.ftdouble)
            loadQuery.AddField("ProducedGasPerCalendarDay", 0.0, FutureDataType.ftdouble)

            ' Delete-all empties the whole spectre once before the loop; the other options work
            ' one well at a time inside it.
            If OptionDeleteAll.Checked = True Then
                futureDB.Execute("DELETE FROM CumulativesandPressures WHERE Run = '" & spectreIdSql & "'")
            End If
            
            Do Until rawRecordSet.EOF
                well = RemoveDBNullsFromString(rawRecordSet.Fields("Well").Value)
                Dim wellSql As String = Replace(well, "'", "''")
                historicalDataQuery = "SELECT * FROM " & sTemp & " WHERE Well = '" & wellSql & "' ORDER BY DateOfTest"
                wellTestDataRecordSet = historicalDB.OpenReadOnlyRecordSet(historicalDataQuery)
                ' Removes every stored row for this well, so all of its tests load again, because
                ' maxLoadedDate stays at the floor.
                If optionDeleteWell.Checked = True Then
                    futureDB.Execute("DELETE FROM CumulativesandPressures WHERE Run = '" & spectreIdSql & "' AND Name = '" & wellSql & "'")
                End If
                ' The tests are ordered by DateOfTest, so the first record holds the well's
                ' earliest test date, and rows from that date on are deleted. For example, with
                ' stored rows on days 5, 10 and 15 and tests on days 8 and 12, rows 10 and 15 go,
                ' maxLoadedDate becomes 5, and both tests load.
                If optionOverwrite.Checked = True Then
                    wellTestDataRecordSet.MoveFirst()
                    futureDB.Execute("DELETE FROM CumulativesandPressures WHERE Run = '" & spectreIdSql & "' AND Name = '" & wellSql & "' AND DatePoint >= " & futureDB.FormatDateForSQL(RemoveDBNullsFromDate(wellTestDataRecordSet.Fields("DateOfTest").Value)))
                End If
                ' Fixed early floor, used when nothing is stored, so every test date passes the
                ' later-than check.
                maxLoadedDate = #1/1/1900#
                ' With Keep, the latest stored DatePoint for the well becomes the cutoff; in the
                ' example above it would be day 15, and neither test would load.
                If OptionKeep.Checked = True Or optionOverwrite.Checked = True Then
                    LoadedDataQuery = "SELECT * FROM CumulativesandPressures WHERE Name = '" & wellSql & "' AND Run = '" & spectreIdSql & "' ORDER BY DatePoint"
                    LoadedDataRecordSet = futureDB.OpenReadOnlyRecordSet(LoadedDataQuery)
                    If LoadedDataRecordSet.EOF = False Then
                        ' Rows are ordered by DatePoint, so the last one holds the latest stored
                        ' date.
                        LoadedDataRecordSet.MoveLast()
                        maxLoadedDate = RemoveDBNullsFromDate(LoadedDataRecordSet.Fields("DatePoint").Value)
                    End If
                    LoadedDataRecordSet.Close()
                    LoadedDataRecordSet = Nothing
                End If

                ' Reset so a well without historical data does not reuse the previous well's
                ' profile.
                welltestProfile = Nothing
                historicalProfiles = WellTestHistoricalSpectre.GetDatabaseProfile(well)
                ' Such a well is still loaded, but with zero cumulatives; it is logged and counted
                ' for the message shown at the end.
                If historicalProfiles.NoDataFound = True Then
                    WriteToLog(well & " - WARNING during Load Well Test data. This well has test data, but no loaded historical data.", False, Nothing, LogEntry.EntryTypes.Calculation_Warning)
                    noHistoricalData = noHistoricalData + 1
                    firstNoHistoricalDataWell = well
                Else
                    welltestProfile = historicalProfiles.CumulativesAsXYfnsOfTime
                End If
                ' Tracks the last accepted date for this well, so a second test on the same date
                ' is skipped; only the first of two same-day tests is stored.
                Dim latestLoadedDate As Date = #1/1/1900#


                With wellTestDataRecordSet
                    Do Until .EOF = True
                        welltestdate = RemoveDBNullsFromDate(.Fields("DateOfTest").Value)
                        welltestRate = RemoveDBNulls(.Fields("OilRate").Value) ' Col!Oil
                        welltestrate2 = RemoveDBNulls(.Fields("WaterRate").Value) ' Col!Water
                        welltestrate3 = RemoveDBNulls(.Fields("TotalGasRate").Value) ' Col!Gas
                        welltestrate4 = RemoveDBNulls(.Fields("LiftGasRate").Value) ' Col!Lift_gas
                        welltestpressure = RemoveDBNulls(.Fields("FBHP").Value) ' Col!PKVA
                        welltestpressure2 = RemoveDBNulls(.Fields("FTHP").Value) ' Col!WHIP


                        ' A test is accepted only if it is later than both the stored cutoff and
                        ' the last test accepted for this well.
                        If CDate(welltestdate) > CDate(maxLoadedDate) And CDate(welltestdate) > CDate(latestLoadedDate) Then
                            latestLoadedDate = welltestdate
                            ' Earliest and latest accepted dates across all wells, later used as
                            ' the spectre's date range.
                            If welltestdate < earliestDataEnteredDate Then earliestDataEnteredDate = welltestdate
                            If welltestdate > latestDataEnteredDate Then
                                latestDataEnteredDate = welltestdate
                            End If
                            With loadQuery
                                .ChangeValue(1, well)
                                .ChangeValue(2, welltestdate)
                                If welltestProfile Is Nothing Then
                                    .ChangeValue(3, 0.0)
                                    .ChangeValue(4, 0.0)
                                    .ChangeValue(5, 0.0)
                                    .ChangeValue(6, 0.0)
                                    .ChangeValue(7, 0.0)
                                    .ChangeValue(8, 0.0)
                                    .ChangeValue(9, 0.0)
                                    .ChangeValue("ProducedGas", 0.0)
                                Else
                                    ' Each cumulative is the historical profile evaluated at the
                                    ' test date, given as an OLE Automation day number.
                                    .ChangeValue(3, welltestProfile.Oil.f(CDate(welltestdate).ToOADate, True))
                                    ' Despite its name, this variable holds the cumulative total
                                    ' gas.
                                    welltestPressure3 = welltestProfile.TotalGas.f(CDate(welltestdate).ToOADate, True)
                                    .ChangeValue(4, welltestPressure3)
                                    .ChangeValue(5, welltestProfile.Water.f(CDate(welltestdate).ToOADate, True))
                                    .ChangeValue(6, welltestProfile.InjectionGas.f(CDate(welltestdate).ToOADate, True))
                                    .ChangeValue(7, welltestProfile.InjectionWater.f(CDate(welltestdate).ToOADate, True))
                                    ' ProducedGas holds the cumulative lift gas here; the
                                    ' ProducedGas column gets total gas minus lift gas, for
                                    ' example 500 - 120 = 380.
                                    ProducedGas = welltestProfile.LiftGas.f(CDate(welltestdate).ToOADate, True)
                                    .ChangeValue(8, ProducedGas)
                                    .ChangeValue(9, welltestProfile.OperatingDays.f(CDate(welltestdate).ToOADate, True))
                                    .ChangeValue("ProducedGas", welltestPressure3 - ProducedGas)
                                End If
                                ' The test rates go into the per calendar day columns in AddField
                                ' order: oil, gas, water, lift gas.
                                .ChangeValue(10, welltestRate) ' oil rate
                                .ChangeValue(11, welltestrate3) ' gas rate
                                .ChangeValue(12, welltestrate2) ' water rate
                                .ChangeValue(13, welltestrate4) ' lift gas
                                ' FBHP goes to ReservoirOrInPressure and FTHP to OutPressure;
                                ' index 14 is skipped so uptime keeps its 1.0.
                                .ChangeValue(15, welltestpressure)
                                .ChangeValue(16, welltestpressure2)
                                .ChangeValue(17, RemoveDBNulls(wellTestDataRecordSet.Fields("Choke").Value))
                                ' Produced gas rate is the total gas rate minus the lift gas rate,
                                ' for example 900 - 150 = 750.
                                .ChangeValue("ProducedGasPerCalendarDay", welltestrate3 - welltestrate4)
                            End With
                            ' Queues the row in the insertion's group; the group is submitted once
                            ' after all wells are done.
                            loadQuery.SubmitCurrentValuesToGroup()
                            recordcount = recordcount + 1
                        End If
                        wellTestDataRecordSet.MoveNext()
                    Loop
                    wellTestDataRecordSet.Close()
                End With
                ' Advances to the next distinct well from the source.
                rawRecordSet.MoveNext()

            Loop
            loadQuery.SubmitGroup()
            rawRecordSet.Close()
            rawRecordSet = Nothing
            wellTestDataRecordSet = Nothing

            WellTestHistoricalSpectre = Nothing

            ' If no test was accepted, the spectre keeps the start and end dates it had.
            If recordcount > 0 Then
                ' The range covers only tests accepted in this load, not rows that were kept from
                ' earlier loads.
                welltestSpectre.SetStartDate(earliestDataEnteredDate)
                welltestSpectre.SetEndDate(latestDataEnteredDate)
            End If
            ' Records the source address and today's date with the spectre.
            welltestSpectre.WriteSpectrePropertiesToDB("Loaded from external database " & Me.OFMDatabaseBrowseControl.Text & vbCr & "on " & ToFUTUREStoredDateAndTimeFormat(Today), Me.OFMDatabaseBrowseControl.Text)
            welltestSpectre.SubmitProfilesWriteCompleteCommand()
            ' recordcount counts only rows inserted in this run.
            welltestSpectre.UpdateSizeOfSpectreOrForecastToDB(recordcount)
            ' Tells the GUI that the database has changed.
            futureDB.RaiseGuiNeedsUpdatingEvent(Me)

            SetMicePointers(Cursors.Default) 'Resets the mouse pointer, if required, and decrements the counter
            ' One missing well is named in the message; for more than one, the user is pointed to
            ' the Session Log.
            If noHistoricalData > 0 Then
                Dim sTemp2 As String
                If noHistoricalData = 1 Then
                    sTemp2 = "Well '" & firstNoHistoricalDataWell & "' has test data, but no loaded historical data. "
                Else
                    sTemp2 = noHistoricalData.ToString & " wells have test data, but no loaded historical data. See Session Log for details. "
                End If
                EvvezoTaskDialog.EvvezoMsgBox(sTemp2, vbExclamation, "Missing historical data")
            End If
            ' Reached only when the whole load succeeded.
            Me.Close()
        Catch Ex As Exception
            ErrorsFromGUI(True, Ex)
        End Try

    End Sub
    ''' <summary>
    ''' Prefills the form: the database and spectres come from the active model, and the source and
    ''' query come from the last successful load.
    ''' </summary>
    Private Sub LoadHistoricalData_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            Dim mymodel As Model
            mymodel = fMainForm.GetActiveModel(True)
            ' The model fields are filled only when an active model with a database exists;
            ' otherwise they keep their defaults.
            If mymodel Is Nothing = False AndAlso mymodel.Database Is Nothing = False Then

                Me.FuturesDBBrowseControl.Text = mymodel.Database.Address

                If mymodel.WellTestSpectre Is Nothing = False Then Me.WelltestSpectreBrowseControl.Text = mymodel.WellTestSpectre.longname
                If mymodel.HistoricalSpectre Is Nothing = False Then Me.HistoricalSpectreBrowseControl.Text = mymodel.HistoricalSpectre.longname
            End If

            Me.OFMDatabaseBrowseControl.Text = MyFutureUserSettings.DatabaseForLoadingWellTestData
            Me.QueryNameTextBox.Text = MyFutureUserSettings.QueryNameForWellTestData

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Rebinds both spectre pickers to the newly entered database so they offer that database's
    ''' spectres; if it cannot be opened, the pickers are disabled.
    ''' </summary>
    Private Sub FuturesDBBrowseControl_EntryChanged(sender As Object, e As System.EventArgs) Handles FuturesDBBrowseControl.EntryChanged
        Try
            Dim futureDB As FUTUREDatabase
            futureDB = FutureApp.FutureDatabaseFromAddress(Me.FuturesDBBrowseControl.Text)
            If futureDB IsNot Nothing Then
                Me.WelltestSpectreBrowseControl.SetDatabase(futureDB)
                Me.HistoricalSpectreBrowseControl.SetDatabase(futureDB)
                Me.WelltestSpectreBrowseControl.Enabled = True
                Me.HistoricalSpectreBrowseControl.Enabled = True
            Else
                Me.WelltestSpectreBrowseControl.Enabled = False
                Me.HistoricalSpectreBrowseControl.Enabled = False
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
            ' A failure while opening the database also leaves the spectre pickers disabled.
            Me.WelltestSpectreBrowseControl.Enabled = False
            Me.HistoricalSpectreBrowseControl.Enabled = False
        End Try
    End Sub

#End Region
End Class
