' Loads a Model's structure and settings from a database run and writes its run settings back.
' Objects are built in dependency order: networks, then nodes in two passes (create and attach to
' parents, then read properties), then network map layouts and node pictograms once every node
' exists. Forecasts are created with base forecasts first, then step forecasts, then difference
' forecasts. Scenarios come from Scenario sub-runs in the same folder or, for a forecast run, from
' its single scenario run. The network, node and layout loaders catch failures per row, report
' them through ErrorsFromGUI and carry on with the next row.
Imports FUTURE.Currencies

Imports Microsoft.Data.SqlClient

Partial Public Class Model
    Inherits Run
    Implements IComparable

    ''' <summary>
    ''' Returns the sum of the integers returned by each Scenario.OpenAndReadDbRun call. A run that
    ''' is not a forecast reads every Scenario-type sub-run that shares its parent folder. A
    ''' forecast run reads only the scenario run its forecast points at.
    ''' </summary>
    Protected Overridable Function CreateScenariosOrForecastProperties() As Integer
        Dim count As Integer
        If Me.MeAsForecastRun Is Nothing Then
            Dim DBRunScen As DatabaseRun
            Dim Scen As Scenario
            For Each DBRunScen In Me.DatabaseRunOpenedFrom(False).GetSubRuns
                ' Sub-runs in a different parent folder are ignored even when their type is
                ' Scenario.
                If DBRunScen.RunType = DatabaseRun.RunTypes.Scenario And (DBRunScen.ParentFolderID = Me.DatabaseRunOpenedFrom(False).ParentFolderID) Then
                    ' Only the first sub-run with a given scenario name is read, and later ones
                    ' are logged as duplicates. This relies on scenarios read earlier in this loop
                    ' already being findable by name on this model.
                    Dim ExisitingScen As Scenario = Me.ScenarioFoundFromName(DBRunScen.ScenarioName)
                    If ExisitingScen Is Nothing Then
                        If Me.UseGUIs Then fMainForm.UpdateStatusBarText("Loading '" & Me.DatabaseRunOpenedFrom(False).Name & "' (Scenario properties '" & DBRunScen.ScenarioName & "')...")
                        Scen = New Scenario(Me)
                        count += Scen.OpenAndReadDbRun(DBRunScen)
                    Else
                        WriteToLog("Warning - database holds duplicate copies of Scenario '" & ExisitingScen.ScenarioName & "'. ", False, Me, LogEntry.EntryTypes.Bug)
                    End If
                End If
            Next
        Else
            ' The scenario run is resolved by ID through the model's database, not taken from the
            ' sub-runs of the run this model was opened from.
            Dim Scen As Scenario = New Scenario(Me)
            count += Scen.OpenAndReadDbRun(Me.Database.DatabaseRunFromId(Me.MeAsForecastRun.Forecast.ScenarioRun.ID)) '  'NB It is possible that a Forecast becomes its own Project Scenario overwriting the Reservoirs from FcastRun
        End If

        ' Forecast runs leave ActiveScenario untouched, and so does a run with no scenarios read.
        ' Otherwise the first scenario becomes active.
        If Me.MeAsForecastRun Is Nothing And Me.Scenarios.Count > 0 Then
            Me.ActiveScenario = Me.Scenarios.Item(0)
        End If

        Return count
    End Function

    ''' <summary>
    ''' The base implementation always throws NotSupportedException, so reading it on a plain Model
    ''' fails. Only an overriding class can supply a value.
    ''' </summary>
    Friend Overridable ReadOnly Property TotalDaysInCurrentTimeStep() As Double
        Get
            Throw New NotSupportedException("Unexpected call of property that is to be used only in Forecasts. Please contact Evvezo - tel +44 20 0000 0000 or email support@vendor.example. ")
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds forecast definitions from the Cases rows of the run this model was opened from,
    ''' then difference forecasts from DifferenceForecasts. Neither loop catches exceptions, so an
    ''' exception from any row propagates to the caller.
    ''' </summary>
    Protected Overridable Sub CreateForecastsFromDBrun()

        ' Single quotes in the run ID are doubled to keep the ID inside the SQL literal. Rows
        ' arrive in IndexNumber order, which sets the order in which definitions are created.
        Dim sel As String = "SELECT * FROM Cases WHERE  Run = '" & Replace(Me.DatabaseRunOpenedFrom(False).ID, "'", "''") & "' ORDER by IndexNumber"
        Dim RS As FutureRecordSet = Me.DatabaseRunOpenedFrom(False).Database.OpenReadOnlyRecordSet(sel)
        If Not RS.EOF Then 'Me could have been done and if so the DB will hold 'Project Scenario'.
            RS.MoveFirst()
            'First Create ForecastDefinitions without their Base forecasts
            Do Until RS.EOF
                ' The first pass takes only rows with a null ParentStandardForecast. This makes
                ' every base forecast exist before any step forecast that refers to it is read.
                If IsDBNull(RS.Fields("ParentStandardForecast").Value) Then
                    Dim Fdef As New ForecastDefinition(Me, RemoveDBNullsFromString(RS.Fields("CalculationCase").Value, ""))
                    ''TeamFM2000 When reading forecasts, do not read attributes linking to nodes here. Nodes, wells, etc. do not exist yet e.g. GUIMapSubtitles refering to Node or Entity that do not exist yet are not created.  
                    Fdef.ReadPropertiesFromRecordSet(RS)
                End If
                RS.MoveNext()
            Loop
            'Next Create ForecastDefinitions that are StepForecasts referencing their Base forecasts
            RS.MoveFirst()
            ' The second pass runs over the same rows after rewinding and takes rows that name a
            ' parent. For example, rows A (no parent), B (parent A) and C (no parent) are created
            ' in the order A, C, B.
            Do Until RS.EOF
                If Not IsDBNull(RS.Fields("ParentStandardForecast").Value) Then
                    Dim Fdef As New ForecastDefinition(Me, RemoveDBNullsFromString(RS.Fields("CalculationCase").Value, ""))
                    ''TeamFM2000 When reading forecasts, do not read attributes linking to nodes here. Nodes, wells, etc. do not exist yet e.g. GUIMapSubtitles refering to Node or Entity that do not exist yet are not created.  
                    Fdef.ReadPropertiesFromRecordSet(RS)
                End If
                RS.MoveNext()
            Loop
        End If
        ' Closed before the variable is reused for the DifferenceForecasts query.
        RS.Close()

        sel = "SELECT * FROM DifferenceForecasts WHERE  Run = '" & Replace(Me.DatabaseRunOpenedFrom(False).ID, "'", "''") & "' ORDER by IndexOf"
        RS = Me.DatabaseRunOpenedFrom(False).Database.OpenReadOnlyRecordSet(sel)
        If Not RS.EOF Then
            RS.MoveFirst()
            Do Until RS.EOF
                ' A null Name becomes an empty string.
                Dim DifF As New DifferenceForecast(Me, RemoveDBNullsFromString(RS.Fields("Name").Value, ""))

                DifF.ReadPropertiesFromRecordSet(RS)
                RS.MoveNext()
            Loop
        End If
        RS.Close()

    End Sub

    ''' <summary>
    ''' Builds the node tree in two passes over GUIPlatforms and returns how many row operations
    ''' threw, so a row that fails in both passes counts twice. Networks are looked up by name, so
    ''' they need to be loaded before this runs.
    ''' </summary>
    Private Function SetUpNodesFromDbRun(ByVal DbRunToOpen As DatabaseRun) As Integer
        SetUpNodesFromDbRun = 0
        ' Ordering by ConstructionOrder lets parents be created before the children that name
        ' them.
        Dim sel As String = "SELECT * FROM GUIPlatforms WHERE  Run = '" & Replace(DbRunToOpen.ID, "'", "''") & "' ORDER BY ConstructionOrder, Node"
        Dim RS As FutureRecordSet = DbRunToOpen.Database.OpenReadOnlyRecordSet(sel)
        Dim Net As Network
        Dim Nd, Parent As Node
        If Not RS.EOF Then
            RS.MoveFirst()
            Do Until RS.EOF
                Try
                    Nd = New Node(Me, RemoveDBNullsFromString(RS.Fields("Node").Value, ""), True)
                    Net = NetworkFoundFromName(RemoveDBNullsFromString(RS.Fields("Network").Value, ""), True)
                    ' The literal '<HeadNode>' marks the network's head node rather than naming a
                    ' parent.
                    If RemoveDBNullsFromString(RS.Fields("Parent").Value, "") = "<HeadNode>" Then
                        Net.SetHeadNode(Nd)
                    Else
                        Parent = NodeFoundFromName(RemoveDBNullsFromString(RS.Fields("Parent").Value, ""), False, False)
                        If Not Parent Is Nothing Then
                            Nd.ParentNode = Parent
                        Else
                            ' A parent name that matches no node created so far, including an
                            ' empty name, falls back to the network's head node instead of failing
                            ' the row.
                            Parent = Net.HeadNode
                            Nd.ParentNode = Parent
                        End If
                    End If

                Catch f As Exception
                    SetUpNodesFromDbRun = SetUpNodesFromDbRun + 1
                    ErrorsFromGUI(False, f, "", Nothing)
                End Try
                RS.MoveNext()
            Loop
            ' The second pass reads node properties only after every node in the run exists, so
            ' those properties can refer to any node whatever the row order.
            RS.MoveFirst()
            Do Until RS.EOF
                Try
                    Nd = NodeFoundFromName(RemoveDBNullsFromString(RS.Fields("Node").Value, ""), False, True)
                    Nd.ReadPropertiesFromRecordSet(RS)
                Catch f As Exception
                    SetUpNodesFromDbRun = SetUpNodesFromDbRun + 1
                    ErrorsFromGUI(False, f, "", Nothing)
                End Try
                RS.MoveNext()
            Loop
        End If
        RS.Close()
    End Function

    ''' <summary>
    ''' Creates a Network for each GUINetworks row, reads its properties and returns the number of
    ''' rows that threw. The result starts at 0 because an unassigned Integer function result
    ''' defaults to zero.
    ''' </summary>
    Private Function SetUpNetworksFromDbRun(ByVal DbRun As DatabaseRun) As Integer
        Dim sel As String = "SELECT * FROM GUINetworks WHERE  Run = '" & Replace(DbRun.ID, "'", "''") & "' ORDER BY Network"
        Dim RS As FutureRecordSet = DbRun.Database.OpenReadOnlyRecordSet(sel)
        If Not RS.EOF Then
            RS.MoveFirst()
            Do Until RS.EOF
                Try
                    ' Network and Type are passed as raw field values, without the DBNull
                    ' replacement used in the other loaders.
                    Dim Net As New Network(Me, RS.Fields("Network").Value, RS.Fields("Type").Value)
                    Net.ReadPropertiesFromRecordSet(RS)
                Catch f As Exception
                    SetUpNetworksFromDbRun = SetUpNetworksFromDbRun + 1
                    ErrorsFromGUI(False, f, "", Nothing)
                End Try
                RS.MoveNext()
            Loop
        End If
        RS.Close()
    End Function

    ''' <summary>
    ''' Linear search that returns the first definition whose Name equals the trimmed argument, or
    ''' Nothing when none matches.
    ''' </summary>
    Public Function ForecastFoundFromName(ByVal NameOfForecast As String) As ForecastDefinition
        ' Only the argument is trimmed. ' Base ' therefore matches a definition named 'Base', but
        ' a stored name that carries its own spaces is never matched.
        NameOfForecast = Trim(NameOfForecast)
        For Each Fdef As ForecastDefinition In Me.ForecastDefinitions
            If Fdef.Name = NameOfForecast Then Return Fdef
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' Reads map properties, labels and containers for each network, then pictogram properties for
    ''' each node. Failed rows from both tables are counted, and one warning box is shown at the end
    ''' if any row failed.
    ''' </summary>
    Friend Sub ReadNetworkLayoutsFromDbModel(DbRun As DatabaseRun)
        Dim sel As String
        Dim RS As FutureRecordSet
        'Read Network layouts, in separate step now that all Nodes exist
        Dim NetError As Integer
        sel = "SELECT * FROM GUINetworks WHERE  Run = '" & Replace(DbRun.ID, "'", "''") & "' ORDER BY Network"
        RS = DbRun.Database.OpenReadOnlyRecordSet(sel)
        If Not RS.EOF Then
            RS.MoveFirst()
            Do Until RS.EOF
                Try
                    ' The network must already exist here. A failure on one network is counted and
                    ' the loop moves on.
                    Dim Net As Network = NetworkFoundFromName(RS.Fields("Network").Value, True)
                    Net.MapModel.ReadMapPropertiesFromRecordSet(RS)
                    Net.MapModel.ReadLabelsAndContainersFromDatabase(DbRun.ID, DbRun.Database, True)

                Catch f As Exception
                    NetError = NetError + 1
                    ErrorsFromGUI(False, f, "", Nothing)
                End Try
                RS.MoveNext()
            Loop
        End If
        RS.Close()

        ' Rows are ordered by Node only, because all nodes already exist and parent order no
        ' longer matters.
        sel = "SELECT * FROM GUIPlatforms WHERE  Run = '" & Replace(DbRun.ID, "'", "''") & "' ORDER BY Node"
        RS = DbRun.Database.OpenReadOnlyRecordSet(sel)
        Dim Nd As Node
        If Not RS.EOF Then
            RS.MoveFirst()
            Do Until RS.EOF
                Try
                    Nd = NodeFoundFromName(RS.Fields("Node").Value, False, False)
                    ' Rows whose node does not exist, for example because it failed in
                    ' SetUpNodesFromDbRun, are skipped without counting an error.
                    If Not Nd Is Nothing Then
                        Nd.PictogramProps.ReadPictogramPropertiesFromRecordSet(RS)
                    End If
                Catch f As Exception
                    NetError = NetError + 1
                    ErrorsFromGUI(False, f, "", Nothing)
                End Try
                RS.MoveNext()
            Loop
        End If
        RS.Close()
        ' NetError counts failures from both tables, so the user sees at most one message per
        ' call.
        If NetError > 0 Then
            EvvezoTaskDialog.EvvezoMsgBox("Errors encountered while reading Network layouts. See Session Log for details.", MsgBoxStyle.Exclamation, "Evvezo FUTURES")
        End If
    End Sub

    ''' <summary>
    ''' Fills the model from a run record: base properties first, then dates, time steps, units,
    ''' flags, permissions and correlations. Most null columns fall back to defaults, but StartDate
    ''' and EndDate go through CDate, which throws on a null value.
    ''' </summary>
    Friend Overloads Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet, ByVal RunID As String, ByVal DatabaseToRead As FUTUREDatabase, ByVal RunDBFormat As Integer)
        MyBase.ReadPropertiesFromRecordSet(RS)
        ' A null creation date falls back to DateOfLastComputation.
        DateCreated_Set(RemoveDBNullsFromDate(RS.Fields("CurrentCopy_DateCreated").Value, DateOfLastComputation))

        Me.Name = RemoveDBNullsFromString(RS.Fields("RunName").Value, "")
        ' A null FolderID becomes "1".
        Me.FolderID = RemoveDBNullsFromString((RS.Fields("FolderID").Value), "1")

        'Run Control Variables
        Dim TimeStepsSpec As SetOfTimeStepsSpecifications = Me.TimeSteps
        ' Existing specifications are cleared, then one specification is built from this record
        ' and given the run's end date.
        TimeStepsSpec.Specifications.Clear()
        Dim OneSpec As SetOfTimeStepsSpecifications.TimeStepsSpecification = New SetOfTimeStepsSpecifications.TimeStepsSpecification(Me.TimeSteps)
        TimeStepsSpec.StartDate = CDate(RS.Fields("StartDate").Value)
        TimeStepsSpec.EndDate = CDate(RS.Fields("EndDate").Value)
        OneSpec.EndDate = TimeStepsSpec.EndDate
        Dim word As String = RemoveDBNullsFromString(RS.Fields("StepUnits").Value, "Month")
        ' Only the exact strings 'Year' and 'Day' change the unit. A null column or any other text
        ' gives months.
        Select Case word
            Case "Year"
                OneSpec.StepLengthUnit = DateInterval.Year
            Case "Day"
                OneSpec.StepLengthUnit = DateInterval.Day
            Case Else
                OneSpec.StepLengthUnit = DateInterval.Month
        End Select

        OneSpec.NumberOfSubstepsPerPrimaryStep = RemoveDBNullsFromInteger(RS.Fields("OutputStepLength").Value, 1)
        Dim Factor As Double = RemoveDBNulls(RS.Fields("StepLength").Value, 1.0)
        ' The primary step length is substeps per primary step times the StepLength factor. For
        ' example, OutputStepLength 3 with StepLength 1.0 gives 3, and two nulls give 1 × 1.0 = 1.
        OneSpec.PrimaryStepLength = OneSpec.NumberOfSubstepsPerPrimaryStep * Factor
        ' Clears only the local reference; the specification set stays on Me.TimeSteps.
        TimeStepsSpec = Nothing

        word = RemoveDBNullsFromString(RS.Fields("RunUnits").Value, "")
        ' Only 'Metric' changes the units. Any other value, including null, leaves the model's
        ' current units as they are.
        If word = "Metric" Then
            Me.SetMetricUnits()
        End If
        Me.SetCurrencyString(RemoveDBNullsFromString(RS.Fields("CurrencyString").Value, "USD"))
        ' Reservoir map properties are read from this run record only for format numbers below
        ' 569.
        If RunDBFormat < 569 Then Me.MyReservoirsContainer.MapModel.DEPRECATED_ReadReservoirMapPropertiesFromRUNSRecordSet(RS)

        Me.SetTrackOilAndGasComposition(RemoveDBNullsFromBoolean(RS.Fields("TrackOilAndGasComposition").Value, False))
        Me.SetUseProdPerCalDayInDeclineChart(RemoveDBNullsFromBoolean(RS.Fields("UseProdPerCalDayInDeclinePlot").Value, False))
        Me.SetUseExactDatesForNewWellsEtc(RemoveDBNullsFromBoolean(RS.Fields("UseExactDatesForNewWellsEtc").Value, False))
        Me.UseReportStepsForNewWellsEtc = RemoveDBNullsFromBoolean(RS.Fields("UseReportStepsForNewWellsEtc").Value, False)
        Me.UseCompressedProfiles = RemoveDBNullsFromBoolean(RS.Fields("UseCompressedProfiles").Value, False)
        ' This flag is stored inverted: a true HideProjGpOverriding turns overriding off, and a
        ' null column leaves it on. WritePropertiesToDatabase negates it again when saving.
        Me.UseProjectGroupsOverriding = Not RemoveDBNullsFromBoolean(RS.Fields("HideProjGpOverriding").Value, False)

        word = RemoveDBNullsFromString(RS.Fields("ReadPermissionRule").Value, "")
        ' 'Private' and 'List' map to their rules, and a null or any other text gives public. The
        ' same mapping is used for both the read and the write rule.
        Select Case word
            Case "Private"
                Me.SetReadPermissionRule(DatabaseItem.RunPermissionRules.ftPrivate)
            Case "List"
                Me.SetReadPermissionRule(DatabaseItem.RunPermissionRules.ftList)
            Case Else
                Me.SetReadPermissionRule(DatabaseItem.RunPermissionRules.ftPublic)
        End Select
        word = RemoveDBNullsFromString(RS.Fields("WritePermissionRule").Value, "")
        Select Case word
            Case "Private"
                Me.SetWritePermissionRule(DatabaseItem.RunPermissionRules.ftPrivate)
            Case "List"
                Me.SetWritePermissionRule(DatabaseItem.RunPermissionRules.ftList)
            Case Else
                Me.SetWritePermissionRule(DatabaseItem.RunPermissionRules.ftPublic)
        End Select

        Me.AdjTableLinearInterpolationInLiquid = RemoveDBNullsFromBoolean(RS.Fields("AT_LinearInterpInLiquid").Value, False)
        Me.SetDisableInteractiveDecline_b(RemoveDBNullsFromBoolean(RS.Fields("DisableInteractiveDecline_b").Value, False))
        Me.SetShowWellTestsInDeclineCharts(RemoveDBNullsFromBoolean(RS.Fields("ShowWellTestsInDeclineCharts").Value, False))

        Me.UseProjectGroups = RemoveDBNullsFromBoolean(RS.Fields("UseProjectGroups").Value, False)
        Me.PrimaryWellControlIsAlwaysProdModelRates = RemoveDBNullsFromBoolean(RS.Fields("AlwaysProduceAtTableRates").Value, False)
        ' Only the spectre IDs are kept here, with fixed default IDs when a column is null.
        Me.HistoricalSpectreID = RemoveDBNullsFromString(RS.Fields("HistoricalSpectre").Value, "HISTORICAL")
        Me.WellTestSpectreID = RemoveDBNullsFromString(RS.Fields("WellTestSpectre").Value, "WELLTEST")

        ' All nine correlations default to 0.0 when null. Their column names differ from the
        ' property names, and WritePropertiesToDatabase uses the same pairs.
        Me.TopGroupTimeCorrelation = RemoveDBNulls(RS.Fields("InterSeqDurationsCorrel").Value, 0.0)
        Me.EntityTimeCorrelation = RemoveDBNulls(RS.Fields("IntraSeqDurationsCorrel").Value, 0.0)
        Me.TopGroupRatesCorrelation = RemoveDBNulls(RS.Fields("InterFieldRatesCorrel").Value, 0.0)
        Me.TopGroupReservesCorrelation = RemoveDBNulls(RS.Fields("InterFieldReservesCorrel").Value, 0.0)
        Me.LowerGroupRatesCorrelation = RemoveDBNulls(RS.Fields("IntraFieldRatesCorrel").Value, 0.0)
        Me.LowerGroupReservesCorrelation = RemoveDBNulls(RS.Fields("IntraFieldReservesCorrel").Value, 0.0)
        Me.LowerGroupTimeCorrelation = RemoveDBNulls(RS.Fields("IntraFieldDurationsCorrel").Value, 0.0)
        Me.EntityRatesCorrelation = RemoveDBNulls(RS.Fields("IntraResRatesCorrel").Value, 0.0)
        Me.EntityReservesCorrelation = RemoveDBNulls(RS.Fields("IntraResReservesCorrel").Value, 0.0)
        Me.UdfName = RemoveDBNullsFromString(RS.Fields("UdfName").Value, "UserDefinedFluid")
        ' A null UdfType reads as 'Gas'. Enum.Parse throws on text that is not a member of
        ' UdfTypes.
        Me.UdfType = [Enum].Parse(GetType(Model.UdfTypes), RemoveDBNullsFromString(RS.Fields("UdfType").Value, "Gas"))
        Me.KscfGasPerBoe = RemoveDBNulls(RS.Fields("KscfGasPerBoe").Value, 10.0)
        ' As above, a null column falls back to "EvvezoSimplex"; any other unknown name throws.
        Me.LinearSolver = [Enum].Parse(GetType(LinearSolvers), RemoveDBNullsFromString(RS.Fields("LinearSolver").Value, "EvvezoSimplex"))
    End Sub

    ''' <summary>
    ''' Adds the model's own columns to the insertion, creating one on Database when none is passed.
    ''' It then hands the insertion to the base method with the ID, name and folder, and finally
    ''' writes the time-step specifications under the same ID.
    ''' </summary>
    Friend Overrides Sub WritePropertiesToDatabase(ByVal ID As String, Optional ByVal RunNameToBeUsedInDB As String = "", Optional ByVal FolderIDtoUse As String = "", Optional ByVal xINSERTstr As SqlInsertion = Nothing)
        If xINSERTstr Is Nothing Then xINSERTstr = New SqlInsertion(Database)

        With xINSERTstr

            .AddField("TrackOilAndGasComposition", Me.TrackOilAndGasComposition, Module1.FutureDataType.ftBoolean)
            .AddField("UseProdPerCalDayInDeclinePlot", Me.UseProdPerCalDayInDeclineChart, Module1.FutureDataType.ftBoolean)
            .AddField("UseExactDatesForNewWellsEtc", Me.UseExactDatesForNewWellsEtc, Module1.FutureDataType.ftBoolean)
            .AddField("UseReportStepsForNewWellsEtc", Me.UseReportStepsForNewWellsEtc, Module1.FutureDataType.ftBoolean)
            .AddField("UseCompressedProfiles", Me.UseCompressedProfiles, Module1.FutureDataType.ftBoolean)
            .AddField("AlwaysProduceAtTableRates", Me.PrimaryWellControlIsAlwaysProdModelRates, Module1.FutureDataType.ftBoolean)
            .AddField("HideProjGpOverriding", Not Me.UseProjectGroupsOverriding, Module1.FutureDataType.ftBoolean)
            .AddField("AT_LinearInterpInLiquid", Me.AdjTableLinearInterpolationInLiquid, Module1.FutureDataType.ftBoolean)
            .AddField("DisableInteractiveDecline_b", Me.DisableInteractiveDecline_b, Module1.FutureDataType.ftBoolean)
            .AddField("ShowWellTestsInDeclineCharts", Me.ShowWellTestsInDeclineCharts, Module1.FutureDataType.ftBoolean)
            .AddField("UseProjectGroups", Me.UseProjectGroups, Module1.FutureDataType.ftBoolean)
            ' When a spectre is Nothing, its column is left out of this insertion altogether.
            If Not Me.HistoricalSpectre Is Nothing Then .AddField("HistoricalSpectre", Me.HistoricalSpectre.ID, Module1.FutureDataType.ftString) 'TeamFM2000 - The HistoricalSpectre (and WellTestSpectre) may be from a different database (History DB)
            If Not Me.WellTestSpectre Is Nothing Then .AddField("WellTestSpectre", Me.WellTestSpectre.ID, Module1.FutureDataType.ftString)
            ' Estimated size is 1.05 × wells × SizePerWell_MB + 0.01. For example, 100 wells at
            ' 0.2 MB per well gives 21.01.
            .AddField("Size_MB", 1.05 * Me.WellElements.Count * Me.Database.SizePerWell_MB + 0.01, Module1.FutureDataType.ftdouble)
            .AddField("NumberOfWells", Me.WellElements.Count, Module1.FutureDataType.ftInteger)
            .AddField("NumberOfNodes", Me.NumberOfNodes, Module1.FutureDataType.ftInteger)
            .AddField("NumberOfReservoirs", Me.Reservoirs.Count, Module1.FutureDataType.ftInteger)
            .AddField("NumberOfChanges", Me.PlannedChanges.Count, Module1.FutureDataType.ftInteger)
            .AddField("NumberOfCurbs", Me.Curbs.Count, Module1.FutureDataType.ftInteger)
            .AddField("NumberOfProjects", Me.Projects.Count, Module1.FutureDataType.ftInteger)
            ' Enums are stored by name, which is the form Enum.Parse accepts when they are read
            ' back.
            .AddField("LinearSolver", Me.LinearSolver.ToString, Module1.FutureDataType.ftString)
            .AddField("InterSeqDurationsCorrel", Me.TopGroupTimeCorrelation, Module1.FutureDataType.ftdouble)
            .AddField("IntraSeqDurationsCorrel", Me.EntityTimeCorrelation, Module1.FutureDataType.ftdouble)
            .AddField("InterFieldRatesCorrel", Me.TopGroupRatesCorrelation, Module1.FutureDataType.ftdouble)
            .AddField("InterFieldReservesCorrel", Me.TopGroupReservesCorrelation, Module1.FutureDataType.ftdouble)
            .AddField("IntraFieldRatesCorrel", Me.LowerGroupRatesCorrelation, Module1.FutureDataType.ftdouble)
            .AddField("IntraFieldReservesCorrel", Me.LowerGroupReservesCorrelation, Module1.FutureDataType.ftdouble)
            .AddField("IntraFieldDurationsCorrel", Me.LowerGroupTimeCorrelation, Module1.FutureDataType.ftdouble)
            .AddField("IntraResRatesCorrel", Me.EntityRatesCorrelation, Module1.FutureDataType.ftdouble)
            .AddField("IntraResReservesCorrel", Me.EntityReservesCorrelation, Module1.FutureDataType.ftdouble)
            .AddField("UdfName", Me.UdfName, Module1.FutureDataType.ftString)
            .AddField("UdfType", Me.UdfType.ToString, Module1.FutureDataType.ftString)
            .AddField("UdfFieldToMetricFactor", Me.UdfFieldToMetricFactor, Module1.FutureDataType.ftdouble)
            .AddField("KscfGasPerBoe", Me.KscfGasPerBoe, Module1.FutureDataType.ftdouble)
        End With
        ' The model's columns must be added before this call, because the base method receives
        ' this same insertion.
        MyBase.WritePropertiesToDatabase(ID, RunNameToBeUsedInDB, FolderIDtoUse, xINSERTstr)
        Me.TimeSteps.WritePropertiesToDatabase(Me.Database, ID)
    End Sub

    ''' <summary>
    ''' Sets every activity and non-base node whose approval status ranks above Working back to
    ''' Working, using the checked setter. Entities at or below Working are left unchanged.
    ''' </summary>
    Friend Sub ResetAllApprovalsToWorking()
        For Each Act As Activity In Me.GetActivities
            If Act.ApprovalStatus > EntityInModel.ApprovalStates.Working Then Act.SetApprovalStatusWithChecks(EntityInModel.ApprovalStates.Working)
        Next
        For Each Nd As Node In Me.NonBaseNodes
            If Nd.ApprovalStatus > EntityInModel.ApprovalStates.Working Then Nd.SetApprovalStatusWithChecks(EntityInModel.ApprovalStates.Working)
        Next
    End Sub

End Class
