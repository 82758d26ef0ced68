' Abstract base for a run: it holds identity (ID, session ID, folder), descriptive fields and
' flags, and leaves dates, database, permissions and settings to subclasses. The DatabaseRun it
' was opened from is looked up lazily by ID and cached; when the cache is stale, it is reloaded
' either on the calling thread or by a thread-pool work item while the old value is returned.
' WritePropertiesToDatabase writes one header row to the Runs table and then the same row to the
' undo database, and ReadPropertiesFromRecordSet reads back a few of those fields. Changing the
' session ID rewrites matching rows in the database, and moving the run between folders gives it a
' new ID. The constructor sets the ID before the session ID.
Imports System.Threading


Public MustInherit Class Run
    ''' <summary>
    ''' Thread used to read/write/edit/write database.
    ''' </summary>
    ''' <remarks>At a given time, only one thread (com or run) may be accessing an ado command.</remarks>
    Private m_ThreadInUseForBatchAdoCommandSubmission As System.Threading.Thread
    Private m_ID As String
    Friend m_DatabaseRunOpenedFrom As DatabaseRun
    ''' <summary>
    ''' Set while a background lookup is running, so that at most one lookup is in flight; it is
    ''' checked and set under the lock below.
    ''' </summary>
    Private m_IsGettingDatabaseRunOpenedFrom As Boolean = False
    Private ReadOnly m_GettingDatabaseRunOpenedFromLock As New Object
    Private m_DatabaseRunOpenedFromID As String
    Protected m_ShortName As String
    Private m_Description As String = String.Empty
    Private m_SessionRunID As String = ""
    Private m_DateOfLastComputation As Date
    Private m_LastAuthor As String
    Private m_FolderID As String = ""
    Protected m_RunType As DatabaseRun.RunTypes
    Public Source As String
    ''' <summary>
    ''' Time spent on writing properties and data of a run to the database. 
    ''' Time here cannot include tree control activities or progressbar handling.
    ''' </summary>
    Protected m_TimeSpentOnWritingToDatabase As TimeSpan
    Public Event ReportTimeStepStarted(sender As Object, e As FutureEventArgs)
    Public Event CalculationCaseStarted(sender As Object, e As FutureEventArgs)
    Public UserEdits As New List(Of UserEdit)
    Protected m_IsClosing As Boolean = False
    Protected m_IsDeleted As Boolean = False
    Public OpenedReadOnly As Boolean = False

    Protected m_AdjTableLinearInterpolationInLiquid As Boolean = False
    Public PrimaryWellControlIsAlwaysProdModelRates As Boolean = False

    Public MustOverride ReadOnly Property RunType As DatabaseRun.RunTypes
    Public MustOverride ReadOnly Property RunTypeAsString As String
    Public MustOverride ReadOnly Property DateCreated As Date
    Public MustOverride ReadOnly Property Name_ReadOnly As String
    Public MustOverride ReadOnly Property StartDate As Date
    Public MustOverride ReadOnly Property EndDate As Date
    Public MustOverride ReadOnly Property Database As FUTUREDatabase
    Public MustOverride ReadOnly Property ReadPermissionRule As DatabaseItem.RunPermissionRules
    Public MustOverride ReadOnly Property WritePermissionRule As DatabaseItem.RunPermissionRules
    Public MustOverride ReadOnly Property UsersWithReadPermission As Specialized.StringCollection
    Public MustOverride ReadOnly Property UsersWithWritePermission As Specialized.StringCollection
    Public MustOverride ReadOnly Property ShowWellTestsInDeclineCharts As Boolean
    Public MustOverride ReadOnly Property DisableInteractiveDecline_b As Boolean
    Public MustOverride ReadOnly Property Units As String
    Public MustOverride ReadOnly Property UseProdPerCalDayInDeclineChart As Boolean
    Public MustOverride ReadOnly Property UseExactDatesForNewWellsEtc As Boolean
    Public MustOverride ReadOnly Property CurrencyString As String
    Public MustOverride ReadOnly Property TrackOilAndGasComposition As Boolean
    Public MustOverride ReadOnly Property CashFlows As List(Of String)
    Public MustOverride ReadOnly Property Currencies As List(Of String)


    Public Overridable Property DatabaseRunOpenedFromID() As String
        Get
            Return m_DatabaseRunOpenedFromID
        End Get
        Set(value As String)
            ' Stored trimmed, so lookups by this ID are not affected by surrounding spaces.
            m_DatabaseRunOpenedFromID = Trim(value)
        End Set
    End Property

    Public ReadOnly Property DatabaseRunOpenedFrom(Optional RefreshOnlyInBackground As Boolean = False) As DatabaseRun
        Get
            ' Without a database the result is Nothing and the cached value is left as it is.
            If IsNothing(Database) Then Return Nothing
            Dim bRefreshNeeded As Boolean = False
            ' A refresh is needed only when a value is cached and that value reports it is stale.
            If Not m_DatabaseRunOpenedFrom Is Nothing _
                AndAlso m_DatabaseRunOpenedFrom.IsNeedingRefresh Then bRefreshNeeded = True
            ' Reloads on this thread when nothing is cached, or when it is stale and the caller
            ' allows waiting. For example, a stale cache with RefreshOnlyInBackground True skips
            ' this branch: the caller gets the old object, a reload is queued, and later calls see
            ' the new object once the worker has finished.
            If IsNothing(m_DatabaseRunOpenedFrom) Or (bRefreshNeeded And Not RefreshOnlyInBackground) Then
                m_DatabaseRunOpenedFrom = Database.DatabaseRunFromId(DatabaseRunOpenedFromID)
                Return m_DatabaseRunOpenedFrom
            ElseIf bRefreshNeeded And RefreshOnlyInBackground Then
                Dim ReturnValue As DatabaseRun = m_DatabaseRunOpenedFrom
                ThreadPool.QueueUserWorkItem(AddressOf GetDatabaseRunOpenedFrom)
                Return ReturnValue
            Else
                Return m_DatabaseRunOpenedFrom
            End If
        End Get
    End Property

    ''' <summary>
    ''' Runs on a pool thread. A second call that arrives while a lookup is running returns at once;
    ''' the flag is cleared on success and on failure, so a later refresh can run again.
    ''' </summary>
    Private Sub GetDatabaseRunOpenedFrom()
        Try
            SyncLock m_GettingDatabaseRunOpenedFromLock
                If m_IsGettingDatabaseRunOpenedFrom Then Return
                m_IsGettingDatabaseRunOpenedFrom = True
            End SyncLock
            If IsNothing(Database) Then
                m_DatabaseRunOpenedFrom = Nothing
            Else
                ' The cached field is replaced from the pool thread without the lock, so readers
                ' on other threads can still see the previous value for a while.
                m_DatabaseRunOpenedFrom = Database.DatabaseRunFromId(DatabaseRunOpenedFromID)
            End If
            m_IsGettingDatabaseRunOpenedFrom = False
        Catch ex As Exception
            m_IsGettingDatabaseRunOpenedFrom = False
            FUTURE.Utilities.ErrorsFromGUI(False, ex, "", Nothing)
        End Try
    End Sub

    Public Overridable Property AdjTableLinearInterpolationInLiquid() As Boolean
        Get
            Return m_AdjTableLinearInterpolationInLiquid
        End Get
        Set(value As Boolean)
            m_AdjTableLinearInterpolationInLiquid = value
        End Set
    End Property

    ''' <summary>
    ''' This is an id used to see if the run in the session is the same as run in the database.
    ''' </summary>
    ''' <remarks>Note that m_sessionRunID does not depend on ID value.</remarks>
    Friend Property SessionRunID() As String
        Get
            Return m_SessionRunID
        End Get
        Set(value As String)
            ' Only an existing non-empty session ID with a database that has an address triggers
            ' the update, so the first assignment from "" (as in the constructor) changes only the
            ' field. Quotes are doubled for the SQL literal: a'b becomes 'a''b'. Every Runs row
            ' that carries the old session ID is given the new one.
            If m_SessionRunID <> "" AndAlso Not Database Is Nothing _
                    AndAlso Database.Address <> "" Then
                ' if the pasted ID is different from this pasted ID, then the databases' pasted ID also needs to reflect this change
                Dim s1 As String = "UPDATE Runs SET SessionID = '" & Replace(value, "'", "''") &
                  "' WHERE SessionID = '" & Replace(m_SessionRunID, "'", "''") & "'"
                Database.Execute(s1, True)
            End If
            ' Set after the update, so if Execute throws, the field keeps its old value.
            m_SessionRunID = value
        End Set
    End Property

    Public ReadOnly Property IsClosing() As Boolean
        Get
            Return m_IsClosing
        End Get
    End Property

    Public ReadOnly Property IsDeleted() As Boolean
        Get
            Return m_IsDeleted
        End Get
    End Property

    Public Overridable Property FolderID() As String
        Get
            Return m_FolderID
        End Get
        Set(value As String)
            ' Moving from one folder to another calls SetNewID before the folder changes. For
            ' example, "" to F1 keeps the ID, F1 to F2 gives a new GUID, and setting F2 again does
            ' nothing.
            If value <> m_FolderID Then
                If Not m_FolderID = "" Then
                    SetNewID()
                End If
                m_FolderID = value
            End If
        End Set
    End Property

    Public Property LastAuthor() As String
        Get
            Return m_LastAuthor
        End Get
        Set(ByVal Value As String)
            m_LastAuthor = Value
        End Set
    End Property

    Public Property DateOfLastComputation() As Date
        Get
            Return m_DateOfLastComputation
        End Get
        Set(ByVal Value As Date)
            m_DateOfLastComputation = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal Value As String)
            If Not Value Is Nothing Then
                ' Each single quote becomes a double-quote character, so the stored description
                ' never contains one; for example, it's becomes it"s.
                Value = Value.Replace("'", """")
            End If
            m_Description = Value
        End Set
    End Property

    Public Overridable Sub SetNewID()
        ' Goes through the ID setter, so the new GUID is trimmed and checked like any other value.
        Me.ID = System.Guid.NewGuid.ToString()
    End Sub

    Public Property ID() As String
        Get
            Return m_ID
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing as "", so an empty value assigned while m_ID is
            ' still Nothing is seen as no change and does not raise.
            Value = Trim(Value)
            If Value <> m_ID Then
                ' Raises error 7000 and leaves the current ID unchanged.
                If Value = "" Then Err.Raise(7000, "FUTURE.Run.ID", "ID cannot be empty.")
                m_ID = Value
            End If
        End Set
    End Property

    Public Overridable Sub Delete()
        ' A repeated call returns early; the first call marks the run as closing and deleted, and
        ' overrides can extend it.
        If m_IsDeleted Then Return
        m_IsClosing = True
        m_IsDeleted = True
    End Sub

    Public Overridable Sub RaiseEventReportTimeStepStarted(ByVal CalcProgressEventArgs As FutureEventArgs)
        RaiseEvent ReportTimeStepStarted(Me, CalcProgressEventArgs)
    End Sub

    Public Sub New(ByVal WithGuiElements As Boolean)
        ' The ID is set first; m_SessionRunID is still "" at this point, so the session ID setter
        ' skips the database update.
        SetNewID()
        SessionRunID = System.Guid.NewGuid.ToString()
    End Sub

    Public ReadOnly Property LongName As String
        Get
            ' For a folder whose LongName is A\B and a run named R, the result is A\B\R; with no
            ' matching folder it is just the name.
            Dim xFolder As Folder = Database.DatabaseFolderFromId(FolderID)
            If Not xFolder Is Nothing Then
                Return xFolder.LongName & "\" & Name_ReadOnly
            Else : Return Name_ReadOnly
            End If
        End Get
    End Property

    ''' <summary>
    ''' this is run by a run object to write its data to the database
    ''' </summary>
    Friend Overridable Sub WritePropertiesToDatabase(ByVal ID As String, Optional ByVal RunNameToBeUsedInDB As String = "",
                                           Optional ByVal FolderIDtoUse As String = "",
                                           Optional ByVal xINSERTstr As SqlInsertion = Nothing)
        'Creates a complete Run record based on the attributes of the Run object.
        'This functions is meant for writing a run to a database which may not be Run's current database.
        If xINSERTstr Is Nothing Then xINSERTstr = New SqlInsertion(Database)
        ' Empty arguments fall back to the run's own name and folder, so a caller can write to
        ' another database under a different name or folder.
        If RunNameToBeUsedInDB = "" Then RunNameToBeUsedInDB = Name_ReadOnly
        If FolderIDtoUse = "" Then FolderIDtoUse = FolderID
        With xINSERTstr
            .TableName = "Runs"
            .AddField("Run", Me.ID, FutureDataType.ftString)
            .AddField("RunName", RunNameToBeUsedInDB, FutureDataType.ftString)
            .AddField("FolderID", FolderIDtoUse, FutureDataType.ftdouble)
            Dim LongName As String
            ' The LongName column is added only when the run's FolderID resolves to a folder;
            ' otherwise it is left out of the insertion.
            Dim xFolder As Folder = Database.DatabaseFolderFromId(FolderID)
            If Not xFolder Is Nothing Then
                LongName = xFolder.LongName & "\" & RunNameToBeUsedInDB
                .AddField("LongName", LongName, FutureDataType.ftString)
            End If
            .AddField("Description", Description, FutureDataType.ftMemo)
            .AddField("DBformat", FUTUREDatabase.DBformat, FutureDataType.ftInteger)
            .AddField("StartDate", StartDate, FutureDataType.ftDate)
            .AddField("EndDate", EndDate, FutureDataType.ftDate)
            .AddField("RunUnits", Units, FutureDataType.ftString)
            .AddField("CurrencyString", CurrencyString, FutureDataType.ftString)
            .AddField("CurrentCopy_DateCreated", DateCreated, FutureDataType.ftDate)
            .AddField("DateOfComputation", DateOfLastComputation, FutureDataType.ftDate)
            .AddField("DatePropsWriteComplete", #1900-01-01#, FutureDataType.ftDate)
            .AddField("DateProfilesWriteComplete", #1900-01-01#, FutureDataType.ftDate)
            .AddField("Author", FutureApp.UserName, FutureDataType.ftString)
            .AddField("FutureVersion", FutureApp.VersionString, FutureDataType.ftString)
            .AddField("RunType", RunTypeAsString, FutureDataType.ftString)
            .AddField("Source", Source, FutureDataType.ftString)
            ' Only ftList and ftPrivate get their own text; every other rule value is written as
            ' Public, and the read rule below follows the same mapping.
            Select Case WritePermissionRule
                Case DatabaseItem.RunPermissionRules.ftList
                    .AddField("WritePermissionRule", "List", FutureDataType.ftString)
                Case DatabaseItem.RunPermissionRules.ftPrivate
                    .AddField("WritePermissionRule", "Private", FutureDataType.ftString)
                Case Else
                    .AddField("WritePermissionRule", "Public", FutureDataType.ftString)
            End Select
            Select Case ReadPermissionRule
                Case DatabaseItem.RunPermissionRules.ftList
                    .AddField("ReadPermissionRule", "List", FutureDataType.ftString)
                Case DatabaseItem.RunPermissionRules.ftPrivate
                    .AddField("ReadPermissionRule", "Private", FutureDataType.ftString)
                Case Else
                    .AddField("ReadPermissionRule", "Public", FutureDataType.ftString)
            End Select
            .AddField("SessionID", SessionRunID, FutureDataType.ftString)
            ' The row goes to the run's target database first, and that submission is not guarded,
            ' so a failure there stops the method.
            xINSERTstr.SubmitSingleRecordImmediately()
        End With
        Try
            'Could not recall why the ability to undo new run creation is blocked (not allowed)
            'Since entries written to DBforUndoChanges but not transaction tables, one cannot re-undo after a "redo".
            xINSERTstr.Database = FutureApp.DBForUndoChanges
            ' The same insertion is pointed at the undo database and submitted again; any
            ' exception is swallowed, so this second write never stops the method.
            xINSERTstr.SubmitSingleRecordImmediately()
        Catch ex As Exception
            ' "ID is not unique" expected exception, but not a problem
        End Try
    End Sub

    Friend Overridable Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet)
        ' Null fields become empty strings. Description goes through its setter, so single quotes
        ' are replaced here as well; a null computation date falls back to the given default.
        Source = RemoveDBNullsFromString(RS.Fields("Source").Value, "")
        Description = RemoveDBNullsFromString(RS.Fields("Description").Value, "")
        DateOfLastComputation = RemoveDBNullsFromDate(RS.Fields("DateOfComputation").Value, #1900-01-01#)
    End Sub

End Class
