' Writes model-level result tables through SqlInsertion, runs the forecast calculation worker
' loops, and holds the model's name, ID, database, correlation settings and activity listings. The
' worker threads share two queues, which GetNextForecastCalculation reads with rollups served
' before forecast definitions. The difference-forecast polling loops check the
' m_CalculationCancelledByUser and ErrorEncounteredDuringCalculation flags before each pass.
' Renaming and the first unsaved change call SetNewID. Changing database or a spectre ID clears
' cached runs and flags profiles for refresh. Nested keyed collections index entities and work
' items by lowercased name.
Partial Public Class Model : Inherits FUTURE.Run : Implements IComparable

    'In the obsolete case of RollUp forecasts, the member variables for the group of forecasts are contained in the parent ForecastDefinition

    Friend Sub WriteProfileEntityTypesToDatabase()
        'Needs to come near the end of writing to db, because it uses info coming from tables written earlier.
        Dim XSqlInsertion As New SqlInsertion(Me.Database)
        ' A single SqlInsertion declares its fields once, with Run fixed to this model's ID. Each
        ' loop pass overwrites the other fields with ChangeValue and queues one row, and the whole
        ' group goes to ProfileEntityTypes in the one SubmitGroup call after the loop.
        With XSqlInsertion
            .TableName = "ProfileEntityTypes"
            .AddField("Run", ID, FutureDataType.ftString)
            .AddField("Entity", Nothing, FutureDataType.ftString)
            .AddField("Type", Nothing, FutureDataType.ftString)
            .AddField("StartDate", Nothing, FutureDataType.ftDate)
            .AddField("ParentField", Nothing, FutureDataType.ftString)
            .AddField("ParentReservoir", Nothing, FutureDataType.ftString)
            .AddField("ParentNode", Nothing, FutureDataType.ftString)
            .AddField("ParentProject", Nothing, FutureDataType.ftString)
            .AddField("ParentProjectGroup", Nothing, FutureDataType.ftString)

            For Each XEntityInModel As EntityInModel In Me.GetAllEntityInModelWithProfileIncludingSpreadsheetOutput
                Dim XEntityInModelType As Type = XEntityInModel.GetType

                .ChangeValue("Entity", XEntityInModel.Name)
                .ChangeValue("Type", XEntityInModelType.Name)
                ' Only an exact Well type gets parent and start-date details. The test compares
                ' types with Is rather than TypeOf, so an entity of any other type, including a
                ' class derived from Well, takes the Else branch with Nothing in every such
                ' column.
                If XEntityInModelType Is GetType(Well) Then
                    Dim XWell As Well = CType(XEntityInModel, Well)
                    Dim StartDateOfProfile As Date = XWell.DateOfFirstHistoricals
                    ' The first historical date is stored only when it falls on or before the
                    ' model's StartDate. For example, a well whose historicals begin two years
                    ' before StartDate gets that date, while one whose historicals begin a month
                    ' after StartDate gets Nothing.
                    If StartDateOfProfile <= Me.StartDate Then
                        .ChangeValue("StartDate", StartDateOfProfile)
                    Else
                        .ChangeValue("StartDate", Nothing)
                    End If
                    .ChangeValue("ParentField", XWell.ParentHCField_AsString)
                    .ChangeValue("ParentReservoir", XWell.ParentReservoir.Name)
                    .ChangeValue("ParentNode", CType(XWell.ParentNode, EntityInModelWithForecastProfile).Name)
                    .ChangeValue("ParentProject", XWell.ProjectAsString)
                    .ChangeValue("ParentProjectGroup", XWell.ProjectGroupResultantAsString)
                Else
                    ' Each column is set explicitly on this branch too, because the same insertion
                    ' object carries its field values from one row to the next.
                    .ChangeValue("StartDate", Nothing)
                    .ChangeValue("ParentField", Nothing)
                    .ChangeValue("ParentReservoir", Nothing)
                    .ChangeValue("ParentNode", Nothing)
                    .ChangeValue("ParentProject", Nothing)
                    .ChangeValue("ParentProjectGroup", Nothing)
                End If

                .SubmitCurrentValuesToGroup()
            Next
        End With
        XSqlInsertion.SubmitGroup()
    End Sub

    Public Sub CreatePreviousVersionsList(mostRecentVersion As DatabaseRun)
        ' The stored chain is the list returned by GetPreviousVersionsList with
        ' mostRecentVersion's own ID inserted in front of it at index 0.
        Dim ListOfPreviousVersions As List(Of String) = mostRecentVersion.GetPreviousVersionsList

        'most recent version has already been written to db for more recently committed code, so put it at the beginning of the list
        ListOfPreviousVersions.Insert(0, mostRecentVersion.ID)

        Dim NumberOfPreviousVersionsToStore As Integer = Me.Database.MaxPreviousVersionsToStore

        ' The row count is capped by both the database maximum and the list length. For example, a
        ' maximum of 10 with only 4 IDs stores 4 rows, IndexNumber 1 to 4, and IndexNumber 1 is
        ' always mostRecentVersion.
        If ListOfPreviousVersions.Count < NumberOfPreviousVersionsToStore Then
            NumberOfPreviousVersionsToStore = ListOfPreviousVersions.Count
        End If

        Dim i As Integer

        Dim XSQLInsert As New SqlInsertion(Me.Database)
        With XSQLInsert
            .TableName = "PreviousVersionsOfRuns"
            .AddField("Run", Me.ID, FutureDataType.ftString)
            .AddField("PreviousVersion", Nothing, FutureDataType.ftString)
            .AddField("IndexNumber", Nothing, FutureDataType.ftInteger)
            ' IndexNumber is 1-based while the list is 0-based, hence i - 1. Rows 1 to 5 are
            ' written one at a time, and rows from 6 on are queued. For example, with 8 to store,
            ' rows 1–5 go out immediately and rows 6–8 go out together in SubmitGroup below.
            For i = 1 To NumberOfPreviousVersionsToStore

                .ChangeValue("PreviousVersion", ListOfPreviousVersions(i - 1))
                .ChangeValue("IndexNumber", i)
                If i < 6 Then 'If I fill more than 5 by carrying out a group submit, we go above the limit of fields allowed.
                    .SubmitSingleRecordImmediately()
                Else
                    .SubmitCurrentValuesToGroup()
                End If
            Next i

        End With
        ' Sends only the rows queued from index 6 on. When 5 or fewer were stored, the group is
        ' empty at this point.
        XSQLInsert.SubmitGroup()
        XSQLInsert = Nothing
    End Sub


    ''' <summary>
    ''' Turns NameCheck's exceptions into a Boolean: False when NameCheck throws for the name, True
    ''' otherwise.
    ''' </summary>
    Public Function TryNameCheck(ByVal NameToCheck As String) As Boolean
        Try
            NameCheck(NameToCheck, Nothing, False)
            Return True
        Catch oException As Exception
            Return False
        End Try
    End Function

#Region "Forecasting calculations"

    ''' <summary>
    ''' Polling loop for enabled difference forecasts with incremental sales. Each pass picks the
    ''' first waiting forecast whose minuend and subtrahend forecasts are both no longer awaiting
    ''' completion, then calculates and writes it. When none is ready, it sleeps 100 ms, so the
    ''' source forecasts are finished by work running outside this loop. Any exception raised here
    ''' sets ErrorEncounteredDuringCalculation, which makes this and the other difference-forecast
    ''' loop exit at their next check.
    ''' </summary>
    Friend Sub CalculateDifferenceForecastsWithIncrementalSales()

        Try

            Dim DifferenceForecastsWithIncrementalSalesAwaitingCalculation As New List(Of DifferenceForecast)
            For Each DF As DifferenceForecast In Me.DifferenceForecasts
                If DF.Enabled And DF.IsWithIncrementalSales Then DifferenceForecastsWithIncrementalSalesAwaitingCalculation.Add(DF)
            Next

            ' The loop ends only when every selected forecast has been calculated, or when the
            ' user cancels, or when the error flag is set.
            Do While DifferenceForecastsWithIncrementalSalesAwaitingCalculation.Count > 0

                If m_CalculationCancelledByUser Then Exit Sub
                If Me.ErrorEncounteredDuringCalculation Then Exit Sub

                'Does the main thread merely walk through these, or can we assume that it already rolled up enough mechanical
                'downtime profiles to fully calculate one of these forecasts

                'check if there is at least one difference forecast with incremental sales, that can be calculated
                Dim WeHaveOneThatCanBeCalculated As Boolean = False

                Dim DF As DifferenceForecast

                ' The first ready forecast in list order wins, and list order follows
                ' Me.DifferenceForecasts.
                For Each XDF As DifferenceForecast In DifferenceForecastsWithIncrementalSalesAwaitingCalculation
                    If (Not XDF.SubtrahendForecast.AwaitingCompletionOfCalculations) _
                    And (Not XDF.MinuendForecast.AwaitingCompletionOfCalculations) Then
                        WeHaveOneThatCanBeCalculated = True
                        DF = XDF
                        Exit For
                    End If
                Next

                If WeHaveOneThatCanBeCalculated Then
                    DifferenceForecastsWithIncrementalSalesAwaitingCalculation.Remove(DF)
                    DF.CalculateAndWriteProfilesToDatabaseForMeAndMyIncrementalSalesForecasts()
                Else
                    ' No forecast is ready yet, so it waits 100 ms before checking the source
                    ' forecasts again instead of spinning.
                    Threading.Thread.Sleep(100)
                End If
            Loop
        Catch oException As Exception
            Me.ErrorEncounteredDuringCalculation = True
            ErrorsFromGUI(True, oException, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same polling scheme as the incremental-sales loop, applied to enabled difference
    ''' forecasts that are not with incremental sales. It also names its thread so it can be told
    ''' apart.
    ''' </summary>
    Friend Sub CalculateDifferenceForecastsWithoutIncrementalSales()

        Threading.Thread.CurrentThread.Name = Me.Name & " calculation of non-Roll-up Difference Forecasts"

        Try

            Dim DifferenceForecastsWithoutIncrementalSalesAwaitingCalculation As New List(Of DifferenceForecast)
            For Each DF As DifferenceForecast In Me.DifferenceForecasts
                If DF.Enabled And Not DF.IsWithIncrementalSales Then DifferenceForecastsWithoutIncrementalSalesAwaitingCalculation.Add(DF)
            Next

            Do While DifferenceForecastsWithoutIncrementalSalesAwaitingCalculation.Count > 0

                If m_CalculationCancelledByUser Then Exit Sub
                If Me.ErrorEncounteredDuringCalculation Then Exit Sub

                'check if there is at least one difference forecast without incremental sales, that can be calculated
                Dim WeHaveOneThatCanBeCalculated As Boolean = False

                Dim DF As DifferenceForecast

                For Each XDF As DifferenceForecast In DifferenceForecastsWithoutIncrementalSalesAwaitingCalculation
                    If (Not XDF.SubtrahendForecast.AwaitingCompletionOfCalculations) _
                    And (Not XDF.MinuendForecast.AwaitingCompletionOfCalculations) Then
                        WeHaveOneThatCanBeCalculated = True
                        DF = XDF
                        Exit For
                    End If
                Next

                If WeHaveOneThatCanBeCalculated Then
                    DifferenceForecastsWithoutIncrementalSalesAwaitingCalculation.Remove(DF)
                    DF.CalculateAndWriteProfilesToDatabaseForMeAndMyIncrementalSalesForecasts()
                Else
                    Threading.Thread.Sleep(100)
                End If
            Loop
        Catch oException As Exception
            Me.ErrorEncounteredDuringCalculation = True
            ErrorsFromGUI(True, oException, "", Nothing)
        End Try
    End Sub

    Friend Sub ReadCumsAtPredStartFromHist()
        'this reading of cumulatives needs to be done before the removal of the leading zeros in BuildStructuresAndReadHistoricalProfilesFromDatabase.

        For Each X As EntityInModelWithForecastProfile In Me.GetAllEntityInModelWithControllableForecastProfile
            X.ReadCumsAtPredStartFromHist()
        Next


    End Sub

    ''' <summary>
    ''' Rollups take priority: a ForecastRun queued for rollup is returned before any
    ''' ForecastDefinition awaiting calculation. FR and FD start as Nothing and stay so when their
    ''' queue is empty, so the result is Nothing only when both queues were empty at the moment of
    ''' the call.
    ''' </summary>
    Private Function GetNextForecastCalculation() As IForecastCalculation

        Dim NextIFC As IForecastCalculation = Nothing

        Dim FR As ForecastRun = Nothing
        Me.m_ForecastsAwaitingRollup.TryDequeue(FR)
        If Not FR Is Nothing Then
            NextIFC = FR
            Return NextIFC
        End If

        Dim FD As ForecastDefinition = Nothing
        Me.m_ForecastDefsAwaitingCalculation.TryDequeue(FD)
        If Not FD Is Nothing Then NextIFC = FD

        Return NextIFC

    End Function

    ''' <summary>
    ''' A thread running this ends as soon as it finds both queues empty or sees a cancellation,
    ''' even if other threads are still working.
    ''' </summary>
    Friend Sub CalculateForecastsFromThoseAwaiting()
        'This sub can be running simultaneously, either on one other thread, or on multiple, depending on "NumberOfInternalThreadsToUse"'

        Threading.Thread.CurrentThread.Name = Me.Name & " calculation thread"
        Try
            Dim NextIFC As IForecastCalculation = GetNextForecastCalculation()

            Do Until NextIFC Is Nothing

                If m_CalculationCancelledByUser Then Exit Do

                ' The loop polls again after each action, so work added to either queue meanwhile
                ' is picked up by whichever thread asks next.
                NextIFC.ExecuteCalculationQueueAction()

                NextIFC = GetNextForecastCalculation()

            Loop
            'Every thread, including the main thread, calls this routine, and closes in the following line the main connection if it is not to the main thread.
            'That is why it is called elsewhere, too, back in the main thread.
            Me.Database.CloseMainConnectionIfNotMainThread()
        Catch oException As Exception
            ' The inner Try keeps failures in connection closing or error reporting from leaving
            ' the thread. The error report is skipped when the failure follows a user
            ' cancellation.
            Try
                Me.ErrorEncounteredDuringCalculation = True
                Me.Database.CloseMainConnectionIfNotMainThread()
                If Not Me.CalculationCancelledByUser Then ErrorsFromGUI(True, oException, "", Nothing)
            Catch
                ' catch false "catastrophes" by doing nothing.
            End Try
        End Try
    End Sub

#End Region


    Public Overrides ReadOnly Property CashFlows As List(Of String)
        Get
            Return Me.m_CashFlows
        End Get
    End Property

    Public Overrides ReadOnly Property Currencies As List(Of String)
        Get
            Return Me.m_Currencies
        End Get
    End Property

    Public Overrides ReadOnly Property Database As FutureDatabase
        Get
            Return Me.m_Database
        End Get
    End Property

    ''' <summary>
    ''' When switching to a different database, the method first waits for background transactions,
    ''' removes this model's lock from the old database and copies the input tables into the new
    ''' one, all before the field is reassigned. If either the old or the new value is Nothing,
    ''' nothing is copied and the field is simply replaced.
    ''' </summary>
    Friend Sub SetDatabase(value As FutureDatabase)
        'Before being used to reads, Database.DataSet must be populated

        Dim DatabaseChange As Boolean = False
        If Not Me.m_Database Is Nothing And Not value Is Nothing Then
            If Not Me.m_Database.IsSameDatabase(value) Then
                Me.m_Database.PauseUntilBackgroundTransactionsExecuted("Changing database")
                Me.RemoveLockFromDB()
                Me.CopyInputTablesToAnotherDatabase(value)
                DatabaseChange = True
            End If
        End If

        Me.m_Database = value

        If DatabaseChange Then   'if we are resetting the database, the existing values will point to items in the database that are about to be dropped
            Me.m_Database.PauseUntilBackgroundTransactionsExecuted("Changing database")
            Me.RequireRefreshOfAllHistoricalProfiles()
            Me.RequireRefreshOfAllWellTestProfiles()
            Me.m_DatabaseRunOpenedFrom = Nothing
        End If
    End Sub

    Public Overrides Property DatabaseRunOpenedFromID As String

        Get
            Return MyBase.DatabaseRunOpenedFromID()
        End Get
        Set(value As String)
            MyBase.DatabaseRunOpenedFromID = value
            ' Changing the ID drops the cached run object so that it is no longer tied to the
            ' previous ID.
            Me.m_DatabaseRunOpenedFrom = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Collects each definition's ForecastRun and skips definitions that have none. For roll-up
    ''' definitions it also appends that run's incremental-sales forecasts right after the run. The
    ''' result is a new list, so adding to it leaves the model unchanged.
    ''' </summary>
    Friend Function GetAllForecastRuns() As List(Of ForecastRun)
        Dim ReturnThis As New List(Of ForecastRun)
        For Each FD As ForecastDefinition In Me.ForecastDefinitions
            Dim FR As ForecastRun = FD.ForecastRun
            If Not FR Is Nothing Then
                ReturnThis.Add(FR)
                If FD.IsRollup Then
                    If Not FR.SalesIncrementForecasts Is Nothing Then
                        For Each SI As ForecastOfIncrementalSales In FR.SalesIncrementForecasts
                            ReturnThis.Add(SI)
                        Next
                    End If
                End If
            End If
        Next

        Return ReturnThis
    End Function

    Public ReadOnly Property PlannedChanges As List(Of PlannedChange)
        Get
            Return m_PlannedChanges
        End Get
    End Property

    Public ReadOnly Property Curbs As List(Of Curb)
        Get
            Return m_Curbs
        End Get
    End Property

    Public ReadOnly Property ActivityGroups As List(Of ActivityGroup)
        Get
            Return m_ActivityGroups
        End Get
    End Property

    ''' <summary>
    ''' Curbs come first, then planned changes, each in its own list's order.
    ''' </summary>
    Public Function GetModifications() As ObjectModel.ReadOnlyCollection(Of Modification)
        Dim ReturnThis As New List(Of Modification)

        ReturnThis.AddRange(Me.Curbs)
        ReturnThis.AddRange(Me.PlannedChanges)

        Return ReturnThis.AsReadOnly
    End Function

    ''' <summary>
    ''' Unlike GetModifications, this also appends every reservoir's WellSegments, reservoir by
    ''' reservoir, after the curbs and planned changes.
    ''' </summary>
    Public Function GetActivities() As ObjectModel.ReadOnlyCollection(Of Activity)
        Dim ReturnThis As New List(Of Activity)

        ReturnThis.AddRange(Me.Curbs)
        ReturnThis.AddRange(Me.PlannedChanges)
        For Each XReservoir As Reservoir In Me.Reservoirs
            ReturnThis.AddRange(XReservoir.WellSegments)
        Next

        Return ReturnThis.AsReadOnly
    End Function

    ''' <summary>
    ''' Returns curbs, planned changes, WellElements and ActivityGroups in that order. Unlike
    ''' GetActivities, it does not include reservoir well segments.
    ''' </summary>
    Public Function GetActivitiesAndActivityGroups() As ObjectModel.ReadOnlyCollection(Of ActivityBase)
        Dim ReturnThis As New List(Of ActivityBase)

        ReturnThis.AddRange(Me.Curbs)
        ReturnThis.AddRange(Me.PlannedChanges)
        ReturnThis.AddRange(Me.WellElements)
        ReturnThis.AddRange(Me.ActivityGroups)

        Return ReturnThis.AsReadOnly
    End Function

    ''' <summary>
    ''' Filters curbs, planned changes and wells by IsAssignableToAnActivityGroup, keeping that
    ''' order. Activity groups and well segments are never returned.
    ''' </summary>
    Public Function GetActivitiesAssignableToAnActivityGroup() As ObjectModel.ReadOnlyCollection(Of Activity)
        Dim ReturnThis As New List(Of Activity)

        For Each XCurb As Curb In Me.Curbs
            If XCurb.IsAssignableToAnActivityGroup Then
                ReturnThis.Add(XCurb)
            End If
        Next

        For Each XPlannedChange As PlannedChange In Me.PlannedChanges
            If XPlannedChange.IsAssignableToAnActivityGroup Then
                ReturnThis.Add(XPlannedChange)
            End If
        Next

        For Each XWell As Well In Me.WellElements
            If XWell.IsAssignableToAnActivityGroup Then
                ReturnThis.Add(XWell)
            End If
        Next

        Return ReturnThis.AsReadOnly
    End Function

    ''' <summary>
    ''' The getter prefers the container's active reservoir. Without a container, or when the
    ''' container has none, it falls back to the local field, which on first read defaults to the
    ''' first reservoir, and it returns Nothing when there are no reservoirs. When a container
    ''' exists, the setter routes the change through MapModel.ActiveEntityInModel and ignores
    ''' reservoirs not in Reservoirs. Only when there is no container is the field set directly.
    ''' </summary>
    Public Property ActiveReservoir As Reservoir
        Get
            If Not Me.MyReservoirsContainer Is Nothing Then
                If Not Me.MyReservoirsContainer.ActiveReservoir Is Nothing Then
                    Return Me.MyReservoirsContainer.ActiveReservoir
                End If
            End If
            If m_ActiveReservoir Is Nothing Then
                If Me.Reservoirs.Count > 0 Then Me.m_ActiveReservoir = Me.Reservoirs(0)
            End If
            Return Me.m_ActiveReservoir
        End Get
        Set(value As Reservoir)
            If Not Me.MyReservoirsContainer Is Nothing Then
                If Me.MyReservoirsContainer.ActiveReservoir IsNot value Then
                    If Me.Reservoirs.Contains(value) Then
                        Me.MyReservoirsContainer.MapModel.ActiveEntityInModel = value
                    End If
                End If
            Else
                Me.m_ActiveReservoir = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Unlike ActiveReservoir, there is no local fallback: both accessors go through
    ''' MyReservoirsContainer, and the setter ignores flows not in InterTankFlows.
    ''' </summary>
    Public Property ActiveInterTankFlow As InterTankFlow
        Get
            Return Me.MyReservoirsContainer.ActiveInterTankFlow
        End Get
        Set(value As InterTankFlow)
            If Me.MyReservoirsContainer.ActiveInterTankFlow IsNot value Then
                If Me.InterTankFlows.Contains(value) Then
                    Me.MyReservoirsContainer.MapModel.ActiveEntityInModel = value
                End If
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property Name_ReadOnly As String
        Get
            Return Me.Name
        End Get
    End Property

    Public Overridable Property Name As String
        Get
            Return Me.m_ShortName
        End Get
        Set(value As String)

            value = Trim(value) 'squash out any leading or trailing spaces

            ' The comparison happens after trimming, so setting " Base " on a model already named
            ' "Base" changes nothing and keeps the ID.
            If value = Me.m_ShortName Then Exit Property

            If value = "" Then
                Err.Raise(7000, "FUTURE.Run.ShortName", "Name cannot be empty.")
            End If

            If InStr(value, "'") > 0 Then
                Err.Raise(7000, "FUTURE.Run.ShortName", "Name cannot contain a single quote,', since this has a special meaning in SQL")
            End If

            If InStr(value, "\") > 0 Then
                Err.Raise(7000, "FUTURE.Run.ShortName", "Name cannot contain a backslash,\, since this is used as a folder separator")
            End If

            Dim NameIsAlreadyUsed As Boolean
            ' Any other open model holding the name triggers NameIncrementedByOne. The scan then
            ' restarts from the first model, because the incremented name may also be taken.
            Do
                NameIsAlreadyUsed = False
                For Each AModel As Model In FutureApp.Models
                    If Not AModel Is Me Then
                        If AModel.Name = value Then
                            NameIsAlreadyUsed = True
                            Exit For
                        End If
                    End If
                Next AModel
                If NameIsAlreadyUsed Then value = Utilities.NameIncrementedByOne(value)
            Loop Until NameIsAlreadyUsed = False

            ' The ID changes only after every check has passed, so a rejected name raises error
            ' 7000 and leaves both the ID and the name as they were.
            Me.SetNewID()

            Me.m_ShortName = value
            Me.m_RunType = DatabaseRun.RunTypes.Model
        End Set
    End Property

    ''' <summary>
    ''' Only the change from saved to unsaved calls SetNewID. Further edits while already unsaved
    ''' keep the same ID, and setting False never changes it.
    ''' </summary>
    Friend Property ChangesMadeButNotSaved As Boolean
        Get
            Return Me.m_ChangesMadeButNotSaved
        End Get
        Set(value As Boolean)
            If value Then
                If Not Me.m_ChangesMadeButNotSaved Then
                    Me.SetNewID()
                End If
            End If
            Me.m_ChangesMadeButNotSaved = value
        End Set
    End Property

    Public ReadOnly Property NumberOfEnabledCalculationCases As Integer
        Get
            Dim ReturnThis As Integer
            For Each XForecastDefinition As ForecastDefinition In Me.ForecastDefinitions
                If XForecastDefinition.Enabled Then ReturnThis += 1
            Next
            Return ReturnThis
        End Get
    End Property

    Friend Sub WriteNodeConstraintsEffectsToDatabase()
        'This needs to be done at the tail end of WriteToDatabase, since it relies on groups to have been written to the database

        For Each XNetwork As Network In Me.Networks
            For Each XNode As Node In XNetwork.Nodes
                ' Base-type nodes are skipped. Every other node in every network writes its
                ' constraint effects.
                If Not XNode.NodeTypeIsBase Then XNode.WriteConstraintsEffectToDatabase()
            Next XNode
        Next XNetwork

    End Sub

    Public Property HistoricalSpectreID As String
        Get
            Return m_HistoricalSpectreID
        End Get
        Set(value As String)
            ' Setting the same ID does nothing. A new ID clears the cached run so that
            ' HistoricalSpectre reloads it, and flags all historical profiles for refresh.
            If m_HistoricalSpectreID = value Then Exit Property
            m_HistoricalSpectreID = value
            Me.m_HistoricalSpectre = Nothing
            Me.RequireRefreshOfAllHistoricalProfiles()
        End Set
    End Property

    Public Property WellTestSpectreID As String
        Get
            Return m_WellTestSpectreID
        End Get
        Set(value As String)
            ' Same scheme as HistoricalSpectreID, applied to the well-test run and the well-test
            ' profiles.
            If m_WellTestSpectreID = value Then Exit Property
            m_WellTestSpectreID = value
            Me.m_WellTestSpectre = Nothing
            Me.RequireRefreshOfAllWellTestProfiles()
        End Set

    End Property

    Public ReadOnly Property HistoricalSpectre As DatabaseRun
        Get
            ' Lazy cache: the run is fetched from the database by ID on first access, and again
            ' whenever the cached run reports IsNeedingRefresh.
            If m_HistoricalSpectre Is Nothing OrElse Me.m_HistoricalSpectre.IsNeedingRefresh Then
                m_HistoricalSpectre = Me.Database.DatabaseRunFromId(m_HistoricalSpectreID)
            End If
            Return m_HistoricalSpectre
        End Get
    End Property

    Public ReadOnly Property WellTestSpectre As DatabaseRun
        Get
            If m_WellTestSpectre Is Nothing OrElse Me.m_WellTestSpectre.IsNeedingRefresh Then
                m_WellTestSpectre = Me.Database.DatabaseRunFromId(m_WellTestSpectreID)
            End If
            Return m_WellTestSpectre
        End Get
    End Property

    Public ReadOnly Property TimeSpentOnWritingToDatabase As TimeSpan
        Get
            Return m_TimeSpentOnWritingToDatabase
        End Get
    End Property

    Friend Overridable Sub AddToTimeSpentOnWritingToDatabase(TimeSpanToAdd As TimeSpan)
        ' The total accumulates across calls until ResetToZeroTimeSpentOnWritingToDatabase.
        ' TimeSpan.Add throws OverflowException if the sum goes beyond the TimeSpan range.
        m_TimeSpentOnWritingToDatabase = m_TimeSpentOnWritingToDatabase.Add(TimeSpanToAdd)
    End Sub

    Friend Overridable Sub ResetToZeroTimeSpentOnWritingToDatabase()
        m_TimeSpentOnWritingToDatabase = New TimeSpan
    End Sub

    Private Sub m_TimeSteps_StartDateChanged(sender As Object, e As FutureEventArgs) Handles m_TimeSteps.StartDateChanged
        ' Any change to the time steps' start date triggers a reread of the data derived from it.
        Me.RereadDataDeducedFromStartDate()
    End Sub

    Public Property TopGroupTimeCorrelation As Double
        Get
            Return m_TopGroupTimeCorrelation
        End Get
        Set(value As Double)
            ' Clamps into (-1, +1]: a value at or below -1 becomes -0.999, and a value above +1
            ' becomes +1. For example, -1 gives -0.999, 1.5 gives 1 and 0.4 is kept. The other
            ' correlation setters here do the same, except LowerGroupTimeCorrelation.
            If value <= -1 Then value = -0.999
            If value > +1 Then value = +1
            m_TopGroupTimeCorrelation = value
        End Set
    End Property

    Public Property EntityTimeCorrelation As Double
        Get
            Return m_EntityTimeCorrelation
        End Get
        Set(value As Double)
            If value <= -1 Then value = -0.999
            If value > +1 Then value = +1
            m_EntityTimeCorrelation = value
        End Set
    End Property


    Public Property TopGroupRatesCorrelation As Double
        Get
            Return m_TopGroupRatesCorrelation
        End Get
        Set(value As Double)
            If value <= -1 Then value = -0.999
            If value > +1 Then value = +1
            m_TopGroupRatesCorrelation = value
        End Set
    End Property

    Public Property TopGroupReservesCorrelation As Double
        Get
            Return m_TopGroupReservesCorrelation
        End Get
        Set(value As Double)
            If value <= -1 Then value = -0.999
            If value > +1 Then value = +1
            m_TopGroupReservesCorrelation = value
        End Set
    End Property

    Public Property LowerGroupRatesCorrelation As Double
        Get
            Return m_LowerGroupRatesCorrelation
        End Get
        Set(value As Double)
            If value <= -1 Then value = -0.999
            If value > +1 Then value = +1
            m_LowerGroupRatesCorrelation = value
        End Set
    End Property

    Public Property LowerGroupTimeCorrelation As Double
        Get
            Return m_LowerGroupTimeCorrelation
        End Get
        Set(value As Double)
            ' This setter clamps to the closed range [-1, +1], so -1 is kept as -1 and -1.5
            ' becomes -1.
            If value < -1 Then value = -1
            If value > +1 Then value = +1
            m_LowerGroupTimeCorrelation = value
        End Set
    End Property

    Public Property LowerGroupReservesCorrelation As Double
        Get
            Return m_LowerGroupReservesCorrelation
        End Get
        Set(value As Double)
            If value <= -1 Then value = -0.999
            If value > +1 Then value = +1
            m_LowerGroupReservesCorrelation = value
        End Set
    End Property


    Public Property EntityRatesCorrelation As Double
        Get
            Return m_EntityRatesCorrelation
        End Get
        Set(value As Double)
            If value <= -1 Then value = -0.999
            If value > +1 Then value = +1
            m_EntityRatesCorrelation = value
        End Set
    End Property

    Public Property EntityReservesCorrelation As Double
        Get
            Return m_EntityReservesCorrelation
        End Get
        Set(value As Double)
            If value <= -1 Then value = -0.999
            If value > +1 Then value = +1
            m_EntityReservesCorrelation = value
        End Set
    End Property


    Public Enum UdfTypes
        Gas
        Liquid
        Other
    End Enum

#Region "Sorting and identifying uniqueness"

    Public Overrides Function ToString() As String
        Return Me.Name
    End Function

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' Sorting uses String.CompareTo on Name, which is culture-sensitive. An argument that is
        ' not a Model makes DirectCast throw.
        Return Me.Name.CompareTo(DirectCast(obj, Model).Name)
    End Function

#End Region

    Friend Function CreateUserEditUndoPoint(entitiesInModel As IEnumerable(Of EntityInModel),
    description As String) As UserEdit


        ' The model's own UserEdit acts as the parent of one UserEdit per entity, and the group is
        ' then submitted once. An entity whose UserEdit constructor throws is left out of the undo
        ' point without any report.
        Dim FirstUserEdit As New UserEdit(Me, description)
        'need to provide "parent" when creating others, so they don't submit themselves to memory
        For Each XEntityInModel As EntityInModel In entitiesInModel
            Try
                Dim XUserEdit As New UserEdit(XEntityInModel, FirstUserEdit)
            Catch ex As Exception
                'If an entity has no properties, eg a MapObject, the user edit constructor will throw an error

            End Try
        Next
        FirstUserEdit.SubmitGroupToDbForUndoChanges()
        Return FirstUserEdit
    End Function

    Friend Function CreateUserEditUndoPoint(xEntityInModel As EntityInModel) As UserEdit
        ' Single-entity form: one UserEdit with no parent, submitted straight away.
        Dim ReturnThis As New UserEdit(xEntityInModel)
        ReturnThis.SubmitGroupToDbForUndoChanges()
        Return ReturnThis
    End Function


    ''' <summary>
    ''' Keys are lowercased names, so two entities whose names differ only in case share a key and
    ''' cannot both be added. Before an entity is renamed, UpdateKeyPriorToNameChange must be called
    ''' with the new name so that the stored key follows it.
    ''' </summary>
    Public Class KeyedCollectionOfEntities(Of T As EntityInModel)
        Inherits ObjectModel.KeyedCollection(Of String, T)

        Protected Overrides Function GetKeyForItem(ByVal item As T) As String
            Return item.Name.ToLower
        End Function

        Friend Sub UpdateKeyPriorToNameChange(ForEntity As T, NewName As String)
            ChangeItemKey(ForEntity, NewName.ToLower)
        End Sub

    End Class

    ''' <summary>
    ''' Uses the same lowercase keying and the same rename-before-change rule as
    ''' KeyedCollectionOfEntities, applied to WorkItem.
    ''' </summary>
    Public Class KeyedCollectionOfWorkItems
        Inherits ObjectModel.KeyedCollection(Of String, WorkItem)

        Protected Overrides Function GetKeyForItem(ByVal item As WorkItem) As String
            Return item.Name.ToLower
        End Function

        Friend Sub UpdateKeyPriorToNameChange(ForWorkItem As WorkItem, NewName As String)
            ChangeItemKey(ForWorkItem, NewName.ToLower)
        End Sub

    End Class

    Public Delegate Sub ActiveScenarioChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub ActiveScenarioChangingEventHandler(sender As Object, e As ComponentModel.CancelEventArgs)
    Public Delegate Sub ApprovalsFullRefreshNeededEventHandler(sender As Object, e As FutureEventArgs)

    Public Delegate Sub EntityAddedEventHandler(ByVal e As FutureEventArgs)
    Public Delegate Sub EntityRemovedEventHandler(ByVal e As FutureEventArgs)
    Public Delegate Sub EntityChangedEventHandler(ByVal e As FutureEventArgs)
    Friend Enum ForecastOutputOptions As Integer
        ToDatabaseAndMemory
        OnlyToDatabase
        OnlyToMemory
    End Enum

    Public Delegate Sub ModelPropertiesEditedEventHandler(ByVal e As FutureEventArgs)
    Public Delegate Sub ScenariosEditedEventHandler(ByVal e As FutureEventArgs)
    Public Delegate Sub UserActionCompletedEventHandler(sender As Object, e As FutureEventArgs)
End Class
