Public Class DatabaseRun
    Inherits DatabaseItem
    ''' <summary>
    ''' Kinds of run. Unknown is the value before anything has been read from the database.
    ''' ReadPropertiesFromRecordSet maps the stored RunType text onto these members and accepts
    ''' several older spellings; for example "Production Forecast Run" becomes Model. Any text that
    ''' matches none of them makes loading throw.
    ''' </summary>
    Public Enum RunTypes
        [Unknown] = 0
        Model = 1
        Scenario = 2
        Forecast = 3
        Spectre = 4
        HistoricalSpectre = 5
        WellTestSpectre = 6
    End Enum

    ''' <summary>
    ''' The query has three parts joined by UNION, so a run that refers to this one in several ways
    ''' is listed only once: runs with a well whose TableRun is this ID, runs with a reservoir whose
    ''' TableRun is this ID, and runs that name this ID as their historical or well-test spectre.
    ''' </summary>
    Protected Overrides ReadOnly Property SqlForInfoOnRunsUsingMeAsInput As String
        '  Asks the underlying database for a list of those runs 
        '  that use this run as input. 
        Get
            Dim SQL As String
            ' SQLite does not accept parentheses around the operands of a compound SELECT, so it
            ' gets the plain form. The other engines get each SELECT in brackets.
            If Database.DatabaseType = DatabaseType.ftSQLite Then
                ' ID is joined straight into the literals, so an ID is assumed to hold no single
                ' quote. The GUIDs produced by Guid.NewGuid meet that assumption.
                SQL = "SELECT DISTINCT Run FROM GUIWells WHERE TableRun ='" & ID & "' " &
                    "UNION " &
                    "SELECT DISTINCT Run FROM GUIReservoirs WHERE TableRun ='" & ID & "'  " &
                    "UNION " &
                    "SELECT DISTINCT Run FROM Runs WHERE HistoricalSpectre ='" & ID & "'" &
                    "OR WellTestSpectre ='" & ID & "' "
            Else
                SQL = "((SELECT DISTINCT Run FROM GUIWells WHERE TableRun ='" & ID & "') " &
                    "UNION " &
                    "(SELECT DISTINCT Run FROM GUIReservoirs WHERE TableRun ='" & ID & "'))  " &
                    "UNION " &
                    "(SELECT DISTINCT Run FROM Runs WHERE HistoricalSpectre ='" & ID & "'" &
                    "OR WellTestSpectre ='" & ID & "') "
            End If

            Return SQL
        End Get

    End Property
    ''' <summary>
    ''' Rebuilds the RunAccessLists rows for this run and then for every sub-run, so a model and its
    ''' scenarios and forecasts share one list. Names are trimmed, and blank entries are skipped.
    ''' The current user is always inserted first with write permission, so any appearance of that
    ''' user in either array is skipped. A name that is repeated in an array, or that appears in
    ''' both arrays, is inserted once for each appearance. An empty array has an upper bound of -1,
    ''' so its loop does not run.
    ''' </summary>
    Public Sub SpecifyUserPermissionsList(ByVal UsersWithWriteReadPermission() As String,
                                              ByVal UsersWithReadOnlyPermission() As String)
        ' Specifies the lists of users with Write and Read permissions to use this DB item
        Dim I As Integer
        Dim Str As String
        Dim InsertionBuilder As SqlInsertion
        Dim CurrentUserName As String
        ' One insertion builder is reused for every row. After the first submission only the
        ' changed fields differ between rows, so Run, FutureUser and WritePermission must all be
        ' added before the first SubmitSingleRecordImmediately.
        InsertionBuilder = New SqlInsertion(Database)
        CurrentUserName = FutureApp.UserName

        ' Old rows are deleted first, so that calling this again replaces the list instead of
        ' adding to it.
        Database.Execute("DELETE FROM RunAccessLists WHERE Run = '" & ID & "'", True)
        With InsertionBuilder
            .TableName = "RunAccessLists"
            .AddField("Run", ID, FutureDataType.ftString)
            ' The caller always keeps write access to the run whose list they are writing.
            ' ReadPermissionListsFromDatabase later finds this row when it checks that user.
            .AddField("FutureUser", CurrentUserName, FutureDataType.ftString)
            .AddField("WritePermission", True, FutureDataType.ftBoolean)
            .SubmitSingleRecordImmediately()
        End With

        ' Every name from the write list reuses the Run and WritePermission=True values already
        ' held by the builder. Only FutureUser changes between submissions.
        For I = 0 To UsersWithWriteReadPermission.GetUpperBound(0)
            Str = Trim$(UsersWithWriteReadPermission(I))
            If Str = CurrentUserName Or Str = "" Then
            Else
                InsertionBuilder.ChangeValue("FutureUser", Str)
                InsertionBuilder.SubmitSingleRecordImmediately()

            End If
        Next I
        ' The flag is switched to False once, and it stays False for every read-only row that
        ' follows. So the write list must be submitted before this line, or those users would lose
        ' write access.
        InsertionBuilder.ChangeValue("WritePermission", False)
        For I = 0 To UsersWithReadOnlyPermission.GetUpperBound(0)
            Str = Trim$(UsersWithReadOnlyPermission(I))
            If Str = CurrentUserName Or Str = "" Then
            Else
                InsertionBuilder.ChangeValue("FutureUser", Str)
                InsertionBuilder.SubmitSingleRecordImmediately()
            End If
        Next I

        ' GetSubRuns returns rows only for a model, or for a scenario in an old format. For any
        ' other run type this loop is empty and the recursion stops here.
        For Each Run As DatabaseRun In GetSubRuns()
            Run.SpecifyUserPermissionsList(UsersWithWriteReadPermission, UsersWithReadOnlyPermission)
        Next


    End Sub

    Public ReadOnly Property ApprovedAndFrozenBy() As String
        Get
            Return m_ApprovedAndFrozenBy
        End Get
    End Property

    Public ReadOnly Property DBformat() As Integer
        Get
            Return m_DBformat
        End Get
    End Property

    Public ReadOnly Property ConfirmedBy() As String
        Get
            Return m_ConfirmedBy
        End Get
    End Property

    Public ReadOnly Property DescriptionOfApproval() As String
        Get
            Return m_DescriptionOfApproval
        End Get
    End Property

    ''' <summary>
    ''' A forecast or scenario with a parent it can find reports the parent's read permission, which
    ''' comes from the parent's own permission rules and access list. Without a parent, the base
    ''' class value is used.
    ''' </summary>
    Public Overrides ReadOnly Property ReadPermission() As Boolean
        Get
            ' Sub-runs take their permissions from the parent run
            If Not ParentRun Is Nothing Then
                Return ParentRun.ReadPermission
            Else
                Return MyBase.ReadPermission
            End If
        End Get
    End Property

    ''' <summary>
    ''' Works like ReadPermission: a child run inherits write permission from its parent. For a
    ''' frozen top-level run ReadPropertiesFromRecordSet has already set the stored value to False.
    ''' </summary>
    Public Overrides ReadOnly Property WritePermission() As Boolean
        Get
            If Not ParentRun Is Nothing Then
                Return ParentRun.WritePermission
            Else
                Return MyBase.WritePermission
            End If
        End Get
    End Property

    ''' <summary>
    ''' Confirmation only counts while the run is frozen. A run that was unfrozen reports False even
    ''' if a stale ConfirmedFlag was read. A child run follows its parent.
    ''' </summary>
    Public ReadOnly Property ConfirmedFrozen() As Boolean
        Get
            If Not ParentRun Is Nothing Then
                Return ParentRun.ConfirmedFrozen
            ElseIf Frozen Then
                Return m_ConfirmedFrozen
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' A child run is frozen exactly when its parent is frozen. Only a top-level run reads its own
    ''' FrozenFlag.
    ''' </summary>
    Public ReadOnly Property Frozen() As Boolean
        Get
            If Not ParentRun Is Nothing Then
                Return ParentRun.Frozen
            Else
                Return m_Frozen
            End If
        End Get
    End Property

    ''' <summary>
    ''' Only models and scenarios are refused. Forecasts, every spectre kind and Unknown all return
    ''' True.
    ''' </summary>
    Friend ReadOnly Property CanBeUsedForProductionTable() As Boolean
        Get
            Select Case RunType
                Case RunTypes.Model, RunTypes.Scenario
                    Return False
                Case Else
                    Return True
            End Select
        End Get
    End Property

    Public ReadOnly Property RunType() As RunTypes
        Get
            Return m_RunType
        End Get
    End Property

    Public ReadOnly Property NameOfUserLockingRun() As String
        Get
            Return m_NameOfUserLockingRun
        End Get
    End Property

    Public ReadOnly Property IDofSessionLockingRun() As String
        Get
            Return m_IDofSessionLockingRun
        End Get
    End Property

    Public ReadOnly Property DateTimeRunLocked() As Date
        Get
            Return m_DateTimeRunLocked
        End Get
    End Property

    ''' <summary>
    ''' Creates a run object bound to a database. No fields are read here; callers load them
    ''' afterwards through ReadPropertiesFromRecordSet or set them directly.
    ''' </summary>
    Friend Sub New(ByVal ParentDatabase As FUTUREDatabase)
        MyBase.New(ParentDatabase)
    End Sub

    ''' <summary>
    ''' Passes the long name (folder path plus name) to the base class.
    ''' SaveProfilesAsNewSpectreWithTimeStepsMergedAsRequired uses this overload for a run that does
    ''' not yet exist in the database.
    ''' </summary>
    Friend Sub New(ByVal ParentDatabase As FUTUREDatabase, ByVal LongName As String)
        MyBase.New(ParentDatabase, LongName)
    End Sub

    ''' <summary>
    ''' Returns the enum member's name, such as "HistoricalSpectre". This differs from the text
    ''' stored in the Runs.RunType column, which WriteSpectrePropertiesToDB writes as "Historical
    ''' spectre".
    ''' </summary>
    Public Overrides ReadOnly Property DatabaseItemType() As String
        Get
            Return RunType.ToString
        End Get
    End Property

    ''' <summary>
    ''' Gives a run that has no database row the defaults of a new, private-to-nobody run: the
    ''' current user as author, full read and write access, unfrozen, unconfirmed, unlocked,
    ''' non-metric units, no parent, and Unknown as its type.
    ''' </summary>
    Private Sub SetRunPropertiesForRunNotInDatabase()

        ' Date.MinValue marks that no properties have been read from the database yet.
        ' ReadPropertiesFromRecordSet replaces it with the time of the read.
        m_TimePropertiesReadFromDatabase = Date.MinValue
        Description = ""
        m_Source = ""
        ' The sentinel date is used here as the "no date" value, just as it is when
        ' ReadPropertiesFromRecordSet finds a null StartDate or EndDate.
        m_StartDate = #1/1/1900#
        m_EndDate = #1/1/1900#
        m_DateLastModified = Date.MinValue
        m_DateProfilesWriteComplete = Date.MinValue
        m_DatePropsWriteComplete = Date.MinValue
        m_RunType = RunTypes.Unknown
        m_LastModifiedBy = FutureApp.UserName
        m_NameOfUserLockingRun = ""
        m_DateTimeRunLocked = Date.MinValue
        m_IDofSessionLockingRun = ""
        m_Frozen = False
        m_WritePermission = True
        m_ReadPermission = True
        m_ConfirmedFrozen = False
        m_DescriptionOfApproval = ""
        m_ApprovedAndFrozenBy = ""
        m_ConfirmedBy = ""
        DateOfApproval = Date.MinValue
        DateOfConfirmation = Date.MinValue
        m_unitslabel.IsMetric = False
        m_ParentRunID = ""
        m_ParentRun = Nothing
        m_IsBackupCopy = False

    End Sub

    ''' <summary>
    ''' Reloads every stored property from this run's Runs row. The Finally block closes the
    ''' recordset even when ReadPropertiesFromRecordSet throws because the row is missing or its
    ''' RunType text is not recognised.
    ''' </summary>
    Private Sub ReadRunProperties()

        Dim RS As FutureRecordSet
        Dim SQL As String = "SELECT * FROM  Runs WHERE Run = '" & m_ID & "'"
        RS = Database.OpenReadOnlyRecordSet(SQL)
        Try
            ReadPropertiesFromRecordSet(RS)
        Finally
            RS.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Copies one Runs record into the fields and then derives the permissions. Every nullable
    ''' column is read through a RemoveDBNulls helper with a default, so a null gives a known value
    ''' rather than DBNull. The record set must already be on the wanted row; an empty result set
    ''' throws before any field is changed.
    ''' </summary>
    Friend Overrides Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet)

        ' Reads the properties of the run from the current record of RS

        Dim CurrentUser As String = FutureApp.UserName.ToLower
        If RS.EOF Then
            Throw New ApplicationException("Unable to find run properties in database")
        End If

        ' Records when the properties were read. SetRunPropertiesForRunNotInDatabase resets this
        ' to Date.MinValue for runs that are not in the database.
        m_TimePropertiesReadFromDatabase = Now
        m_ID = RemoveDBNullsFromString(RS.Fields("Run").Value, "")
        m_Name = RemoveDBNullsFromString(RS.Fields("RunName").Value, "")
        Dim RunTypeText As String
        ' Size_MB is stored in megabytes and converted to bytes at 1048576 bytes per MB. For
        ' example, 2.5 MB gives CLng(2621440.0), which is 2621440 bytes. A null size becomes 0.
        Size_Bytes = CLng(1048576.0 * RemoveDBNulls(RS.Fields("Size_MB").Value, 0.0))
        m_ParentFolderID = RemoveDBNullsFromString(RS.Fields("FolderID").Value, "")
        m_ParentScenarioID = RemoveDBNullsFromString(RS.Fields("ParentScenario").Value, "")
        m_ScenarioName = RemoveDBNullsFromString(RS.Fields("ScenarioName").Value, "")
        HistoricalSpectreID = RemoveDBNullsFromString(RS.Fields("HistoricalSpectre").Value, "")
        WellTestSpectreID = RemoveDBNullsFromString(RS.Fields("WellTestSpectre").Value, "")
        m_CaseName = RemoveDBNullsFromString(RS.Fields("CaseName").Value, "")
        m_ImpactsReported = RemoveDBNullsFromBoolean(RS.Fields("ImpactsReported").Value, False)
        Description = RemoveDBNullsFromString(RS.Fields("Description").Value, "")
        m_Source = RemoveDBNullsFromString(RS.Fields("Source").Value, "")
        m_StartDate = RemoveDBNullsFromDate(RS.Fields("StartDate").Value, #1/1/1900#)
        m_EndDate = RemoveDBNullsFromDate(RS.Fields("EndDate").Value, #1/1/1900#)
        m_UseCompressedProfiles = RemoveDBNullsFromBoolean(RS.Fields("UseCompressedProfiles").Value, False)
        ' The column holds kscf of gas per barrel of oil equivalent, and the field holds the
        ' reciprocal. A stored 5.8 gives about 0.1724. A null gives the default 10, so 0.1, which
        ' matches the field's initial value.
        m_BoePerKscfProdGas = 1 / RemoveDBNulls(RS.Fields("KscfGasPerBoe").Value, 10.0)
        m_IsBackupCopy = RemoveDBNullsFromBoolean(RS.Fields("BackupCopy").Value, False)
        ' The name the run had before it was backed up is kept only for backup copies. For any
        ' other run the field is set to blank, even if the column still holds text.
        If m_IsBackupCopy Then
            m_NamePriorToBackupOrDelete = RemoveDBNullsFromString(RS.Fields("RunNamePriorToBackupOrDelete").Value, "")
        Else
            m_NamePriorToBackupOrDelete = ""
        End If
        m_DateLastModified = RemoveDBNullsFromDate(RS.Fields("DateOfComputation").Value, #1/1/1900#)
        ' When a write-complete column is null, it falls back to the computation date. A row
        ' written before these columns were filled therefore counts as complete as soon as that
        ' date is later than the threshold used by PropertiesWriteCompleted.
        m_DatePropsWriteComplete = RemoveDBNullsFromDate(RS.Fields("DatePropsWriteComplete").Value, m_DateLastModified)
        m_DateProfilesWriteComplete = RemoveDBNullsFromDate(RS.Fields("DateProfilesWriteComplete").Value, m_DateLastModified)
        m_DateCreated = RemoveDBNullsFromDate(RS.Fields("CurrentCopy_DateCreated").Value, #1/1/1900#)
        ' A missing format number reads as 0. That is below every format threshold tested in this
        ' class, so such a run takes the oldest code paths.
        m_DBformat = CInt(RemoveDBNulls(RS.Fields("DBformat").Value, 0.0))

        ' A null type reads as "Production Forecast Run", which the Select below maps to Model.
        RunTypeText = RemoveDBNullsFromString(RS.Fields("RunType").Value, "Production Forecast Run")
        ' Spaces are removed and the text is upper-cased before matching. So "Historical spectre"
        ' and "WellTest Spectre", the texts written by WriteSpectrePropertiesToDB, become
        ' HISTORICALSPECTRE and WELLTESTSPECTRE.
        Select Case RunTypeText.Replace(" ", "").ToUpper
            Case "MODEL", "PRODUCTIONFORECASTRUN", "MULTISCENARIOFORECASTRUN"
                m_RunType = RunTypes.Model
            Case "SCENARIO", "PRODUCTIONFORECASTSCENARIO"
                m_RunType = RunTypes.Scenario
            Case "FORECAST", "PRODUCTIONFORECASTCASE"
                m_RunType = RunTypes.Forecast
            Case "SPECTRE"
                m_RunType = RunTypes.Spectre
            Case "HISTORICALSPECTRE", "HISTORICALRUN"
                m_RunType = RunTypes.HistoricalSpectre
            Case "WELLTESTSPECTRE"
                m_RunType = RunTypes.WellTestSpectre
            ' A RunType text that matches no case throws. The properties that follow are then
            ' never read, and ReadRunProperties passes the exception on to its caller.
            Case Else
                Throw New ApplicationException("Database contains an unexpected data type ('" & RunTypeText _
                    & "'). Please contact Evvezo - tel +00 0000 000000 or email support@vendor.example. ")
        End Select

        m_LastModifiedBy = RemoveDBNullsFromString(RS.Fields("Author").Value, "")
        ' Only the stored text "Metric" switches the units label to metric. Any other text, and
        ' null, leaves it non-metric.
        If RemoveDBNullsFromString(RS.Fields("RunUnits").Value, "") = "Metric" Then
            m_unitslabel.IsMetric = True
        Else
            m_unitslabel.IsMetric = False
        End If
        m_ParentRunID = RemoveDBNullsFromString(RS.Fields("ParentRun").Value, "")
        ' -999 marks a count that was not stored. It stays apart from a real count of zero.
        NumberOfWells = RemoveDBNullsFromInteger(RS.Fields("NumberOfWells").Value, -999)
        NumberOfReservoirs = RemoveDBNullsFromInteger(RS.Fields("NumberOfReservoirs").Value, -999)
        NumberOfProjects = RemoveDBNullsFromInteger(RS.Fields("NumberOfProjects").Value, -999)
        NumberOfNodes = RemoveDBNullsFromInteger(RS.Fields("NumberOfNodes").Value, -999)
        NumberOfCurbs = RemoveDBNullsFromInteger(RS.Fields("NumberOfCurbs").Value, -999)
        NumberOfChanges = RemoveDBNullsFromInteger(RS.Fields("NumberOfChanges").Value, -999)
        m_UdfFieldToMetricFactor = RemoveDBNulls(RS.Fields("UdfFieldToMetricFactor").Value, 1.0)
        ' Enum.Parse without ignoreCase needs the text to match a UdfTypes member name exactly, so
        ' an unexpected value throws here. A null value parses as "Other".
        m_UdfType = CType([Enum].Parse(GetType(Model.UdfTypes), RemoveDBNullsFromString(RS.Fields("UdfType").Value, "Other")), Model.UdfTypes)
        m_UdfName = RemoveDBNullsFromString(RS.Fields("UdfName").Value, "UserDefinedFluid")
        m_NameOfUserLockingRun = RemoveDBNullsFromString(RS.Fields("NameOfUserLockingRun").Value, "")
        m_DateTimeRunLocked = RemoveDBNullsFromDate(RS.Fields("DateTimeRunLocked").Value, #1/1/1900#)
        m_IDofSessionLockingRun = RemoveDBNullsFromString(RS.Fields("SessionID").Value, "")

        ' Only "Private" and "List" are recognised. Anything else, including null, gives the
        ' public rule. ReadPermissionRule is decoded the same way.
        Select Case RemoveDBNullsFromString(RS.Fields("WritePermissionRule").Value, "")
            Case "Private"
                m_WritePermissionRule = RunPermissionRules.ftPrivate
            Case "List"
                m_WritePermissionRule = RunPermissionRules.ftList
            Case Else
                m_WritePermissionRule = RunPermissionRules.ftPublic
        End Select

        Select Case RemoveDBNullsFromString(RS.Fields("ReadPermissionRule").Value, "")
            Case "Private"
                m_ReadPermissionRule = RunPermissionRules.ftPrivate
            Case "List"
                m_ReadPermissionRule = RunPermissionRules.ftList
            Case Else
                m_ReadPermissionRule = RunPermissionRules.ftPublic
        End Select

        ' A frozen run can never be written, whoever the author is or whatever the rule says.
        ' Approval and confirmation details are read only in this branch, so for an unfrozen run
        ' they keep whatever values they had before.
        If RemoveDBNullsFromBoolean(RS.Fields("FrozenFlag").Value, False) Then
            m_Frozen = True
            m_WritePermission = False
            m_ConfirmedFrozen = RemoveDBNullsFromBoolean(RS.Fields("ConfirmedFlag").Value, False)
            m_DescriptionOfApproval = RemoveDBNullsFromString(RS.Fields("DescriptionOfApproval").Value, "")
            m_ApprovedAndFrozenBy = RemoveDBNullsFromString(RS.Fields("ApprovedAndFrozenBy").Value, "")
            m_ConfirmedBy = RemoveDBNullsFromString(RS.Fields("ConfirmedBy").Value, "")
            DateOfApproval = RemoveDBNullsFromDate(RS.Fields("DateOfApproval").Value, #1/1/1900#)
            DateOfConfirmation = RemoveDBNullsFromDate(RS.Fields("DateOfConfirmation").Value, #1/1/1900#)
        Else
            m_Frozen = False
            ' The last author always keeps write access to an unfrozen run, whatever
            ' WritePermissionRule says.
            If m_LastModifiedBy.ToLower = CurrentUser Then
                m_WritePermission = True
            Else
                Select Case WritePermissionRule
                    Case RunPermissionRules.ftList
                        ' With a "List" rule the decision is deferred: m_WritePermission is left
                        ' unchanged and the flag asks for ReadPermissionListsFromDatabase to look
                        ' the user up in RunAccessLists.
                        m_PermissionListsNeedToBeRead = True
                    Case RunPermissionRules.ftPrivate
                        m_WritePermission = False
                    Case Else
                        m_WritePermission = True
                End Select
            End If
        End If

        ' Write access implies read access. For example, a non-author of an unfrozen run with a
        ' Public write rule and a Private read rule gets write, and therefore read, permission.
        ' Only a user without write access who is not the author is held to ReadPermissionRule.
        If m_WritePermission Then
            m_ReadPermission = True
        ElseIf m_LastModifiedBy.ToLower = CurrentUser Then
            m_ReadPermission = True
        Else
            Select Case ReadPermissionRule
                Case RunPermissionRules.ftList
                    m_PermissionListsNeedToBeRead = True
                Case RunPermissionRules.ftPrivate
                    m_ReadPermission = False
                Case Else
                    m_ReadPermission = True
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Records an administrator's confirmation of an existing freeze. Err.Raise throws, so the
    ''' three checks each stop the method before any SQL runs: the run must be frozen, it must not
    ''' already be confirmed, and the caller must be an administrator.
    ''' </summary>
    Friend Sub ConfirmFreezing(Optional ByVal DescriptionOfApproval As String = "")

        ' Gives administrative confirmation of the frozen state of a run

        Dim SQL As String
        If Not Frozen Then
            Err.Raise(7000, "Future.DatabaseRun.ConfirmFreezing", "The run '" & Me.LongName & "' in the database '" & Database.Address & "' is not yet frozen")
        End If
        If ConfirmedFrozen Then
            Err.Raise(7000, "Future.DatabaseRun.ConfirmFreezing", "The run '" & Me.LongName & "' in the database '" & Database.Address & "' is already confirmed as frozen")
        End If
        If Database.Administrator = False Then
            Err.Raise(7000, "Future.DatabaseRun.ConfirmFreezing", "You do not have administrator privileges for the database '" & Database.Address & "', and so cannot confirm the freezing of the run '" & Me.LongName & "'")
        End If

        ' -1 is the numeric value of Visual Basic's True. Single quotes in the user name and
        ' description are doubled so that they stay inside the SQL string literals. Today stores
        ' the date without a time of day.
        SQL = "UPDATE Runs SET ConfirmedFlag = -1 , " &
            "ConfirmedBy ='" & Replace(FutureApp.UserName, "'", "''") & "', " &
            "DateOfConfirmation = " & Database.FormatDateForSQL(Today) & ", " &
            "DescriptionOfApproval = '" & Replace(DescriptionOfApproval, "'", "''") & "' WHERE Run ='" & ID & "'"
        Database.Execute(SQL, True)
        ' Reloads the row so that ConfirmedFrozen, ConfirmedBy and DescriptionOfApproval show what
        ' was just stored.
        ReadRunProperties()

    End Sub
    ''' <summary>
    ''' Writes the current user, the given session ID and the current time into the run's lock
    ''' columns. Scenarios are never locked. A lock is taken only when a fresh read shows the run
    ''' unfrozen, writable and not already locked by someone within LockDurationInDays.
    ''' </summary>
    Friend Sub SetLock(ByVal SessionRunID As String)

        ' Locks the DB run

        If RunType <> RunTypes.Scenario Then

            ' The UPDATE text is built before the properties are reread. It uses the current time,
            ' so the SQL does not depend on that reread.
            Dim SQL As String = "UPDATE Runs SET NameOfUserLockingRun = '" & Replace(FutureApp.UserName, "'", "''") _
                & "', SessionID = '" & SessionRunID _
                & "', DateTimeRunLocked = " & Database.FormatDateForSQL(Now) _
                & " WHERE Run = '" & ID & "'"
            ' Rereading before the check means a lock taken by another session since this object
            ' was loaded is seen. Without it, that lock could be overwritten.
            ReadRunProperties()
            ' A lock older than LockDurationInDays reads as not Locked, so it is replaced. For
            ' example, a lock taken four days ago by another user is overwritten here.
            If Not Frozen And WritePermission And Not Locked Then
                Database.Execute(SQL, True)
                ReadRunProperties()
            End If
            ' The folder is told to refresh whether or not the lock was taken, so that views of
            ' the folder show the current lock owner.
            ParentFolder.RequireRefreshOfContents()

        End If

    End Sub

    ''' <summary>
    ''' Gives CopyToRun this run's two permission rules and a copy of its RunAccessLists rows. The
    ''' rows are read through this run's database and written through CopyToRun.Database. The target
    ''' must be writable by the caller, or the caller must be an administrator.
    ''' </summary>
    Public Sub CopyPermissionSettings(ByVal CopyToRun As DatabaseRun)

        ' Copies WritePermission, ReadPermission and PermissionArray properties to copy to 'CopyToRun'
        ' Assumes that both runs are in the same database

        If CopyToRun.WritePermission = False And CopyToRun.Database.Administrator = False Then
            Err.Raise(7000, "FUTURE.DatabaseRun.CopyPermissionSettings", "You do not have write permission for the run '" & CopyToRun.LongName & "'")
        End If

        ' Assigning the rule properties runs their setters. Each setter writes the Runs row, sets
        ' Author to the current user and repeats the change on the target's sub-runs.
        CopyToRun.WritePermissionRule = WritePermissionRule
        CopyToRun.ReadPermissionRule = ReadPermissionRule

        ' Since the permission are the same as for the original, that also includes
        ' the permission list, so we delete any permission lists that may have 
        ' occurred in a previous save, and save copy of list from this run

        CopyToRun.Database.Execute("DELETE FROM RunAccessLists WHERE Run = '" & CopyToRun.ID & "'", True)
        ' The target's old list rows have already been deleted, so after the loop the target holds
        ' exactly the source's rows. If the source has none, the target is left with an empty
        ' list.
        Dim SQL As String = "SELECT * FROM RunAccessLists WHERE Run = '" & ID & "'"
        Dim RS1 As FutureRecordSet = Database.OpenReadOnlyRecordSet(SQL)
        Dim InsertionBuilder As SqlInsertion
        InsertionBuilder = New SqlInsertion(CopyToRun.Database)
        With InsertionBuilder
            .TableName = "RunAccessLists"
            .AddField("Run", CopyToRun.ID, FutureDataType.ftString)
            ' "Dummy" is only a placeholder so that the field exists in the builder. Every
            ' submitted row replaces it with the real user name first.
            .AddField("FutureUser", "Dummy", FutureDataType.ftString)
            .AddField("WritePermission", True, FutureDataType.ftBoolean)
            Do While RS1.EOF = False
                .ChangeValue("FutureUser", RS1.Fields("FutureUser").Value)
                ' A null WritePermission in the source row is copied as read-only.
                If RemoveDBNullsFromBoolean(RS1.Fields("WritePermission").Value, False) Then
                    .ChangeValue("WritePermission", True)
                Else
                    .ChangeValue("WritePermission", False)
                End If
                .SubmitSingleRecordImmediately()
                RS1.MoveNext()
            Loop
        End With
        RS1.Close()
        RS1 = Nothing


    End Sub

    ''' <summary>
    ''' Example: a run locked two days ago by "ann" is Locked, while the same lock after four days
    ''' is not. A blank or whitespace-only user name means unlocked whatever the date, which is what
    ''' RemoveLock leaves once NULL is read back as "".
    ''' </summary>
    Public ReadOnly Property Locked() As Boolean
        ' Indicates whether someone has locked the run. If the  lock is older
        ' than LockDurationInDays, it assumes that the lock is no longer needed.

        Get
            ' Both conditions must hold. A lock time in the future also counts as locked.
            If Not String.IsNullOrWhiteSpace(NameOfUserLockingRun) And
                DateTimeRunLocked > Now - TimeSpan.FromDays(LockDurationInDays) Then Return True
            Return False

        End Get
    End Property
    ''' <summary>
    ''' Decides whether a model whose properties write has not been confirmed may still be opened.
    ''' It returns True only when the user agrees in the dialog, and only when the application
    ''' setting for possibly damaged models is on. Every other path shows a message and returns
    ''' False.
    ''' </summary>
    Friend Function CheckIfOkToContinueWithIncompleteData() As Boolean

        Dim Msg As String

        ' The 20-minute limit separates a write that is probably still running from one that has
        ' probably failed. For example, a model last modified 5 minutes ago gets the "still being
        ' written" message, while one modified 30 minutes ago takes the failed-write path.
        If (Date.Now - DateLastModified).TotalMinutes > 20 Then

            ' This is to handle the situation where it seems that a back-ground write may have failed for some reason.
            ' Long writes typically complete in less than a minute, and less than 5 minutes for runs with several
            ' hundred thousand records.

            If FutureApp.AllowOpeningOfPossiblyDamagedModels Then
                Msg = "The Model '" & Name & "' may not have saved correctly (see Session Log). " _
                    & "Do you want to continue and open this version of the Model?" _
                    & vbLf & vbLf & "If you choose 'Yes', you should check if any data is missing. " _
                    & "If you choose 'No', you can revert to one of the Model's back-up copies, " _
                    & "using the option Main Menu > File > Open Previous Version of Model in Database. " _
                    & vbLf & vbLf & "If this happens more than once, please contact Evvezo or, " _
                    & "as a short-term work-around, use the option Main Menu > Tools " _
                    & "> Options > Disable batch writing for all databases."

                ' The result is True only for a Yes answer. Closing the dialog in any other way
                ' refuses the opening.
                If vbYes = EvvezoTaskDialog.EvvezoMsgBox(Msg, vbYesNo + vbCritical + vbQuestion, "Evvezo FUTURES") Then
                    Return True
                Else
                    Return False
                End If
            Else
                EvvezoTaskDialog.EvvezoMessageBox.Show("The Model '" & Name & "' did not save correctly (see Session Log). " _
                    & "You will need to revert to one of its back-up copies, " _
                    & "using the option Main Menu > File > Open Previous Version of Model in Database. " _
                    & vbLf & vbLf & "If this happens more than once, please contact Evvezo or, " _
                    & "as a short-term work-around, use the option Main Menu > Tools " _
                    & "> Options > Allow opening of Models that are damaged or saved by a newer version. ",
                                        "Open Model")
                Return False
            End If

        Else

            ' A recent, incomplete write is never overridden, even when the setting for damaged
            ' models is on. The user can only try again later.
            EvvezoTaskDialog.EvvezoMessageBox.Show("The Model '" & Name & "' is still being written to the database " &
                        "and so cannot be opened. Wait a few minutes " &
                        "and then try again.", "Open Model")
            Return False

        End If

    End Function


    ''' <summary>
    ''' The checks run in a fixed order: a fresh property read, write completion, read permission,
    ''' data format, and then the read-only reasons. Each failed check returns early, usually after
    ''' showing a message. Only the GUI path goes on to hand the run to the main form; outside the
    ''' GUI a NotImplementedException is thrown, but only after those checks have passed.
    ''' </summary>
    Public Overrides Sub Open()

        ' Opens the run.
        ' If the run has been frozen, is write-protected or is locked, the user is
        ' told that it will be opened read-only and may cancel the opening.

        Dim ProposedName As String
        Dim ProposedFolderID As String

        Dim OpeningReadOnly As Boolean = False
        Dim MsgText As String
        Dim LockOpeningTime As Date
        Dim ReadOnlyReasonFound As Boolean = False
        Dim CheckForLockRemoval As Boolean = False


        ' If this is a run that has been written to the database (RE)try to read
        ' its properties. Typically this should have already happened.


        ReadRunProperties()
        ' First make sure that we can actually read the properties in the database
        If PropertiesWriteCompleted OrElse CheckIfOkToContinueWithIncompleteData() Then

            ' Without read permission the method returns after a message, so nothing is opened.
            ' That includes runs whose access list does not name the current user.
            If ReadPermission = False Then

                EvvezoTaskDialog.EvvezoMsgBox("You do not have read permission for the Model '" & Name & "'.", vbOKOnly + vbExclamation, "Unable to open Model")

                Return
            End If


            ' Only models are checked against the application's own format number. For example, a
            ' model stored with format 570, opened by an application whose format is 565, is
            ' refused unless the override below is allowed and accepted.
            If RunType = DatabaseRun.RunTypes.Model And DBformat > FUTUREDatabase.DBformat Then
                ' This implies that the run was saved by a later version
                ' of FUTURES. We cannot safely read a file that was saved
                ' in a later format, so we abort unless the user overrides this.


                Dim AbortOpening As Boolean = True
                ' The override question is asked only when damaged models may be opened. Otherwise
                ' the message simply tells the user to update, and AbortOpening stays True.
                If FutureApp.AllowOpeningOfPossiblyDamagedModels Then
                    If MsgBoxResult.Yes = EvvezoTaskDialog.EvvezoMsgBox("The Model '" & LongName & "' was saved in a more recent database format." _
                            & " Normally, FUTURES does not open such Models, because it would fail to read the new settings." _
                            & " Do you want to override this restriction? ",
                            vbQuestion + vbYesNo,
                            "Evvezo FUTURES") Then
                        AbortOpening = False
                    End If

                Else
                    EvvezoTaskDialog.EvvezoMsgBox("The Model '" & LongName & "' was saved by a more recent version of FUTURES that uses updated data formats to save Model settings." _
                        & " This version of FUTURES (" & FutureApp.VersionString & ") would fail to read some settings. " _
                        & "Please update your version of FUTURE.",
                        vbExclamation,
                        "Model saved by newer version")
                End If

                If AbortOpening Then

                    Return

                End If


            End If


            ' The non-GUI case is the Else at the end, which throws. Everything from here to the
            ' main-form call runs only when the application has a visible interface.
            If FutureApp.UseGUI Then
                ' Some extra care is taken if the application is running visually. In particular
                ' we may proceed to open frozen or read-only runs so that a modified copy may be
                ' saved to another location.
                ' For runs returned by closed sessions, the user is presented with the option of
                ' cancelling the opening of a read-only run
                ' The option to edit a frozen or write-protected run is only available in the
                ' visual mode of operation since then we may provide the opportunity to save the
                ' run with a different name and/or location.


                If Frozen Then

                    ' The reasons are tested in priority order: frozen, then no write permission,
                    ' then locked. Only the first that applies sets the message; the later ones
                    ' are not checked.
                    ReadOnlyReasonFound = True
                    MsgText = "The Model '" & LongName & "' has been frozen." _
                                        & " If you try to recalculate or save any changes, " _
                                        & "you will be prompted for a new Model name."


                ElseIf WritePermission = False Then

                    ReadOnlyReasonFound = True
                    MsgText = "You have read-only permission for the Model '" & LongName & "'." _
                                        & " If you try to recalculate or save any changes, " _
                                        & "you will be prompted for a new Model name."


                ElseIf Locked Then

                    ReadOnlyReasonFound = True

                    MsgText = "The Model '" & LongName & "'" _
                                               & " has been locked by user '" & NameOfUserLockingRun _
                                               & "' since " & DateTimeRunLocked _
                                               & " and will be opened read-only. If you try to recalculate or save any changes, " _
                                               & "you will be prompted for a new Model name."

                End If


                ' The user may cancel at this point. Otherwise the run opens read-only, and
                ' OpeningReadOnly is passed to the main form.
                If ReadOnlyReasonFound Then
                    OpeningReadOnly = True
                    LockOpeningTime = Date.Now

                    If EvvezoTaskDialog.EvvezoMsgBox(MsgText, vbOKCancel + vbInformation, "Evvezo FUTURES") = MsgBoxResult.Cancel Then
                        Return
                    End If

                    ' The lock is checked again only when CheckForLockRemoval is set and the
                    ' dialog stayed open for more than 3 seconds, because the lock may have been
                    ' released in that time. If it has gone, the run opens writable.
                    If CheckForLockRemoval And (Date.Now - LockOpeningTime).TotalSeconds > 3 Then
                        ReadRunProperties()
                        If Not Locked Then
                            EvvezoTaskDialog.EvvezoMsgBox("The lock has just been removed. The run will open normally.", vbInformation, "Evvezo FUTURES")
                            OpeningReadOnly = False
                        End If
                    End If

                End If

                ' A backup copy cannot be opened as it is. The user must pick a new name and
                ' folder to restore it to, and the loop repeats until a name not already used in
                ' that folder is given or the user cancels.
                If IsBackupCopy Then

                    Dim SaveAsForm As New frmSaveAsExplorer(Database.Address, FUTUREDatabase.RecentFolderTypes.SaveRun)
                    SaveAsForm.Text = "Specify Location to Restore File"

                    With SaveAsForm
                        .NameTextBox.Text = Name & "_Restored"
                        .TypeComboBox.Enabled = False
                    End With

                    Dim BackupConfirmed As Boolean = False

                    ' A cancelled dialog leaves ProposedName blank. The user is then asked whether
                    ' to abandon the restore: Yes ends the loop with no name, No shows the dialog
                    ' again.
                    Do While BackupConfirmed = False
                        If SaveAsForm.ShowDialog(fMainForm) = DialogResult.OK Then
                            ProposedName = SaveAsForm.NewItemName
                            ProposedFolderID = SaveAsForm.TargetFolderID
                        Else
                            ProposedName = ""
                        End If
                        If Len(ProposedName) = 0 Then
                            If EvvezoTaskDialog.EvvezoMessageBox.Show("'" & Name & "' is a backup copy and needs to be restored prior to use. Do you want to cancel the restore process?",
                                                   "Restore Backup Failed", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                                BackupConfirmed = True
                            End If
                        ElseIf Database.Folders(ProposedFolderID).DatabaseRunFromName(ProposedName) Is Nothing = False Then
                            If EvvezoTaskDialog.EvvezoMessageBox.Show("A run with the same name already exists in the specified location. Do you want to specify a different name or location? Selecting 'No' will cancel the restore process.",
                                                   "Restore Backup Failed", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.No Then
                                ProposedName = ""
                                BackupConfirmed = True
                            End If
                        Else
                            BackupConfirmed = True
                        End If
                    Loop
                    SaveAsForm.Close()
                    SaveAsForm = Nothing

                    ' A blank name here means the restore was abandoned, so nothing is opened.
                    If Len(ProposedName) = 0 Then
                        Return
                    End If

                End If

                ' For a run that is not a backup, ProposedName and ProposedFolderID are never
                ' assigned and are passed as Nothing. The main form then opens the run in place,
                ' not as a restore.
                fMainForm.CloseDefaultSkeletonRun()
                fMainForm.OpenDatabaseRun(Me, OpeningReadOnly, ProposedName, ProposedFolderID)
                Return

            Else

                Throw New NotImplementedException("Cannot open databaseRun outside the FUTURES application.")


            End If
        End If

    End Sub

    ''' <summary>
    ''' Replaces this run's Runs row with a freshly built one for a spectre. Properties are marked
    ''' complete at the current time, while the profile stamp is set to the sentinel date, so
    ''' ProfilesWriteCompleted reports in progress until SubmitProfilesWriteCompleteCommand runs.
    ''' Columns not added here, such as permission rules, freeze flags and ParentRun, take the
    ''' table's defaults in the new row.
    ''' </summary>
    Public Sub WriteSpectrePropertiesToDB(ByVal description As String, ByVal source As String)

        ' Updates the database with relevant new properties for a spectre or forecast profile run

        Dim Command As String
        Dim InsertionBuilder As SqlInsertion
        Dim CurrentDateAndTime As Date

        ' The row is deleted and inserted rather than updated, so this works whether or not the
        ' run already has a row.
        Command = "DELETE FROM Runs WHERE Run = '" & ID & "'"

        Database.Execute(Command, True)
        InsertionBuilder = New SqlInsertion(Database)
        With InsertionBuilder
            .TableName = "Runs"

            .AddField("DBformat", FUTUREDatabase.DBformat, FutureDataType.ftInteger)
            .AddField("Run", ID, FutureDataType.ftString)
            .AddField("RunName", Name, FutureDataType.ftString)
            ' The texts written here are the ones ReadPropertiesFromRecordSet maps back once
            ' spaces are removed. Any type other than the two named spectre kinds, including
            ' Forecast, is stored as plain "Spectre".
            If RunType = DatabaseRun.RunTypes.HistoricalSpectre Then
                .AddField("RunType", "Historical spectre", FutureDataType.ftString)
            ElseIf RunType = DatabaseRun.RunTypes.WellTestSpectre Then
                .AddField("RunType", "WellTest Spectre", FutureDataType.ftString)
            Else
                .AddField("RunType", "Spectre", FutureDataType.ftString)
            End If
            ' Folder IDs are numeric, which is why MoveToBackup writes FolderID without quotes.
            .AddField("FolderID", ParentFolderID, FutureDataType.ftdouble)

            CurrentDateAndTime = Now

            Dim ZeroDateTime As Date = #1/1/1900#

            ' The object's own dates are updated along with the row, so this instance agrees with
            ' the database without being reread.
            m_DateLastModified = CurrentDateAndTime

            .AddField("DateofComputation", DateLastModified, FutureDataType.ftDate)


            m_DatePropsWriteComplete = CurrentDateAndTime
            .AddField("DatePropsWriteComplete", CurrentDateAndTime, FutureDataType.ftDate)

            ' The sentinel makes profiles count as incomplete. The caller writes the profiles and
            ' then calls SubmitProfilesWriteCompleteCommand.
            m_DateProfilesWriteComplete = ZeroDateTime
            .AddField("DateProfilesWriteComplete", ZeroDateTime, FutureDataType.ftDate)

            ' A creation date already set on this object is kept. Only a run still at the sentinel
            ' (or earlier) gets the current time.
            If m_DateCreated <= ZeroDateTime Then m_DateCreated = CurrentDateAndTime

            .AddField("UseCompressedProfiles", UseCompressedProfiles, FutureDataType.ftBoolean)
            .AddField("CurrentCopy_DateCreated", m_DateCreated, FutureDataType.ftDate)

            .AddField("StartDate", StartDate, FutureDataType.ftDate)
            .AddField("EndDate", EndDate, FutureDataType.ftDate)

            Me.Description = description
            .AddField("Description", Me.Description, FutureDataType.ftString)

            .AddField("Source", source, FutureDataType.ftString)
            .AddField("Author", FutureApp.UserName, FutureDataType.ftString)

        End With

        InsertionBuilder.SubmitSingleRecordImmediately()

    End Sub

    ''' <summary>
    ''' Stamps DatePropsWriteComplete with the current time once the run's Runs row exists. It pairs
    ''' with NotifyDatabasePropsWriteInProgress, which stores the sentinel before the write begins.
    ''' </summary>
    Friend Sub SubmitPropsWriteCompleteCommand()

        Dim SQL As String

        ' With background SQL threads, the INSERT of the Runs row may still be queued. Waiting
        ' first means the UPDATE does not run against a row that does not exist yet and silently
        ' change nothing.
        PauseUntilEntryInRunsTableExecuted(Database, ID)

        SQL = "UPDATE Runs SET DatePropsWriteComplete = " & Database.FormatDateForSQL(Now) _
                 & " WHERE Run = '" & ID & "'"
        Database.Execute(SQL, False)

    End Sub


    Friend Sub SubmitProfilesWriteCompleteCommand()

        SubmitProfilesWriteCompleteCommand(Database, ID)

    End Sub

    ''' <summary>
    ''' Shared, so code that only has a database and a run ID, with no loaded DatabaseRun, can mark
    ''' the profiles as complete. It waits for the Runs row in the same way as the props version.
    ''' </summary>
    Friend Shared Sub SubmitProfilesWriteCompleteCommand(ByVal ToDatabase As FUTUREDatabase, ByVal IdOfRun As String)

        Dim SQL As String

        PauseUntilEntryInRunsTableExecuted(ToDatabase, IdOfRun)

        SQL = "UPDATE Runs SET DateProfilesWriteComplete = " & ToDatabase.FormatDateForSQL(Date.Now) _
                & " WHERE Run = '" & IdOfRun & "'"
        ToDatabase.Execute(SQL, False)

    End Sub

    ''' <summary>
    ''' Writing the sentinel makes PropertiesWriteCompleted false for a model until
    ''' SubmitPropsWriteCompleteCommand stamps a real time. If the write dies in between, the
    ''' sentinel stays, and Open then asks CheckIfOkToContinueWithIncompleteData.
    ''' </summary>
    Friend Sub NotifyDatabasePropsWriteInProgress()
        ' Signals in database that properties are being written . If the write fails, the run will
        '  be considered as in need of revision

        Dim SQL As String
        SQL = "UPDATE Runs SET DatePropsWriteComplete = " & Database.FormatDateForSQL(#1/1/1900#) _
                 & " WHERE Run = '" & ID & "'"
        Database.Execute(SQL, True)

    End Sub


    ''' <summary>
    ''' Stores the profile sentinel, so ProfilesWriteCompleted reads false until
    ''' SubmitProfilesWriteCompleteCommand runs. A spectre or forecast last modified more than an
    ''' hour ago is still counted as complete.
    ''' </summary>
    Friend Sub NotifyDatabaseProfilesWriteInProgress()

        Dim SQL As String
        SQL = "UPDATE Runs SET DateProfilesWriteComplete = " & Database.FormatDateForSQL(#1/1/1900#) _
                 & " WHERE Run = '" & ID & "'"
        Database.Execute(SQL, True)

    End Sub

    ''' <summary>
    ''' Polls the Runs table every 100 ms until the run's row appears, and throws once the wait
    ''' exceeds StandardDatabaseTimeOut milliseconds. For example, a timeout of 30000 allows about
    ''' 300 polls. Without background threads the first check returns True and there is no wait.
    ''' </summary>
    Friend Shared Sub PauseUntilEntryInRunsTableExecuted(ByVal InDatabase As FUTUREDatabase,
                                                             ByVal IdOfRun As String)


        Dim StartSearchTime = Date.Now

        Do Until DatabaseRun.EntryInRunsTableCompleted(InDatabase, IdOfRun)

            If (Date.Now - StartSearchTime).TotalMilliseconds > MyFutureUserSettings.StandardDatabaseTimeOut Then

                Throw New ApplicationException("Time-out exceeded for pause for writing entry in Runs Table for " & IdOfRun)

            End If
            Threading.Thread.Sleep(100)


        Loop

    End Sub

    ''' <summary>
    ''' Blocks until ProfilesWriteCompleted is true, polling every 500 ms. The limit is ten times
    ''' the standard timeout; for example, 30000 ms gives 300 seconds before it throws. The wait is
    ''' written to the log only if any waiting was actually needed.
    ''' </summary>
    Friend Sub PauseUntilProfilesWriteExecuted()
        ' Pauses until profiles write to db completed
        ' Formatted this way because this coding style was originally designed for executing with a mutex

        Dim StartSearchTime As DateTime = Now
        If ProfilesWriteCompleted = False Then
            While ProfilesWriteCompleted = False
                ' TotalSeconds multiplied by 1000 turns the elapsed time into milliseconds, the
                ' unit in which the timeout setting is held.
                If (Date.Now - StartSearchTime).TotalSeconds * 1000 > 10 * MyFutureUserSettings.StandardDatabaseTimeOut Then
                    Throw New ApplicationException("Time-out exceeded for completion of back-ground profiles write for " & LongName)
                End If
                System.Threading.Thread.Sleep(500)
            End While

            WriteToLog("Waited " & (Date.Now - StartSearchTime).TotalSeconds.ToString _
                & " secs for completion of background profiles write for " & LongName, False, Nothing, LogEntry.EntryTypes.Information)

        End If

    End Sub


    ''' <summary>
    ''' Adds the estimated size of the newly written records to Size_Bytes and stores the result as
    ''' Size_MB. The per-record size in MB is turned into whole bytes before multiplying. For
    ''' example, 0.0001 MB gives CLng(104.8576), which is 105, and 1000 records add 105000 bytes.
    ''' </summary>
    Friend Sub UpdateSizeOfSpectreOrForecastToDB(ByVal NumberOfDbRecordsWritten As Integer)

        Size_Bytes += NumberOfDbRecordsWritten * CLng(Database.SizePerCumulativesAndPresuresRecord_MB * 1048576.0)
        ' The invariant culture makes the number use "." as its decimal separator, whatever the
        ' user's locale, so the SQL literal stays valid.
        Database.Execute("UPDATE Runs SET Size_MB = " & Size_MB.ToString(Globalization.CultureInfo.InvariantCulture.NumberFormat) _
                 & " WHERE Run = '" & ID & "'", True)

    End Sub
    ''' <summary>
    ''' Gives a spectre a new ID and moves its rows in Runs, CumulativesandPressures and
    ''' ProfileArrays to that ID. The new ID must be non-blank and unused. The caller must be an
    ''' administrator, the run must be an unfrozen spectre of any kind, and no run may use it as
    ''' input. Each failed condition throws before anything is changed.
    ''' </summary>
    Friend Sub ChangeGuid(ByVal NewGuid As String)
        ' Changes the ID of a spectre outside a model. This is for the 
        ' case of a spectre with an erroneous number of data points -
        ' usually as a result of an earlier bug

        Dim Msg As String
        ' The lookup of the new ID runs before the blank check, so a blank new ID is looked up
        ' before it is rejected.
        Dim TargetExists As DatabaseItem = Database.DatabaseItemFromId(NewGuid)
        If String.IsNullOrWhiteSpace(NewGuid) Then
            Throw New ApplicationException("The new GUID cannot be blank.")
        End If
        If TargetExists Is Nothing = False Then
            Throw New ApplicationException("This GUID is already used by " & TargetExists.LongName)
        End If
        If Not (Database.Administrator And Not Frozen And (RunType = RunTypes.Spectre Or RunType = RunTypes.HistoricalSpectre Or RunType = RunTypes.WellTestSpectre)) Then
            Throw New ApplicationException("Changing the GUID can be done only on an unfrozen Spectre," &
                                      " and you need to have Database Administrator privileges")
        End If
        ' Runs that refer to this spectre hold its old ID in their TableRun or spectre columns.
        ' They would lose the link if the ID changed, so any such user blocks the change, and the
        ' message lists some of them.
        If NumberOfRunsUsingMeAsInput > 0 Then
            Msg = LongName & " is used as input by " & CStr(NumberOfRunsUsingMeAsInput) _
                & " Models/Scenarios, including the following, so you cannot change its GUID"
            For Each Str As String In LongNamesOfSomeRunsUsingMeAsInput
                Msg = Msg & vbLf & Str
            Next Str
            Throw New ApplicationException(Msg)
        End If

        Database.Execute("UPDATE Runs SET Run = '" & Replace(NewGuid, "'", "''") _
                             & "' WHERE Run = '" & Replace(ID, "'", "''") & "'", True)

        Database.Execute("UPDATE CumulativesandPressures SET Run = '" & Replace(NewGuid, "'", "''") _
                     & "' WHERE Run = '" & Replace(ID, "'", "''") & "'", True)

        ' ProfileArrays is updated through a parameterised command, so neither ID needs quotes
        ' escaping there.
        Using Command As IDbCommand = Database.CreateIDbCommand()
            Command.CommandText = "UPDATE ProfileArrays SET Run = " & Database.FormattedParameterName("NewRun") & " WHERE Run = " & Database.FormattedParameterName("Run")
            For Each NameAndValue In {New KeyValuePair(Of String, String)("NewRun", NewGuid), New KeyValuePair(Of String, String)("Run", ID)}
                Dim Parameter As IDbDataParameter = Database.CreateIDbDataParameter(FutureDataType.ftString)
                Parameter.ParameterName = Database.FormattedParameterName(NameAndValue.Key)
                Parameter.Value = NameAndValue.Value
                Command.Parameters.Add(Parameter)
            Next
            Command.ExecuteNonQuery()
        End Using

        ' The in-memory ID changes last, so the ID used in all three WHERE clauses above is the
        ' old one.
        m_ID = NewGuid

    End Sub


#Region "Private Attributes"
    Private m_DBformat As Integer
    Private m_RunType As RunTypes = RunTypes.Unknown
    Private m_ParentRunID As String
    Private m_ParentRun As DatabaseRun
    ''' <summary>
    ''' Set once GetParentRun has looked the parent up. A parent that cannot be found stays Nothing
    ''' without being searched for again on every access.
    ''' </summary>
    Private m_ParentRunAlreadySearchedFor As Boolean
    Private m_ScenarioName As String = ""
    Private m_CaseName As String = ""
    Private m_ImpactsReported As Boolean = False
    Private m_ParentScenarioID As String
    ''' <summary>
    ''' Entity name to entity type, filled on first access to EntitiesWithProfiles and then kept.
    ''' </summary>
    Private m_EntitiesWithProfiles As SortedDictionary(Of String, String)
    Private m_EntitiesWithPayments As List(Of String)
    Private m_EntitiesWithFPR As List(Of String)
    Private m_HistoricalSpectreID As String
    Private m_WellTestSpectreID As String
    ''' <summary>
    ''' Profiles already built by GetDatabaseProfile, keyed by trimmed entity name. The dictionary
    ''' is also the lock object that makes lookups and inserts happen one caller at a time.
    ''' </summary>
    Private m_CacheOfProductionProfiles As New Dictionary(Of String, DatabaseProductionProfile)
    Private m_DatePropsWriteComplete As Date
    Private m_DateProfilesWriteComplete As Date
    Private m_IsBackupCopy As Boolean
    Private m_Frozen As Boolean
    Private m_ConfirmedFrozen As Boolean
    Private m_NameOfUserLockingRun As String
    Private m_DateTimeRunLocked As Date
    Private m_IDofSessionLockingRun As String
    ''' <summary>
    ''' Read only for frozen runs. For an unfrozen run these keep whatever values they had before
    ''' the read.
    ''' </summary>
    Public DateOfApproval As Date
    Public DateOfConfirmation As Date
    Private m_DescriptionOfApproval As String
    Private m_ApprovedAndFrozenBy As String
    Private m_ConfirmedBy As String
    Private m_Source As String
    Private m_CategorisationLookup As Dictionary(Of String, String)
    ''' <summary>
    ''' Holds whether profiles are stored using the array compression method
    ''' </summary>
    Private m_UseCompressedProfiles As Boolean

    ''' <summary>
    ''' Holds the list of distinct categorisations 
    ''' </summary>
    Private m_Categorisations As List(Of String)

    ''' <summary>
    ''' Holds the factor to convert UDF field to metric
    ''' </summary>
    Private m_UdfFieldToMetricFactor As Double = 1

    ''' <summary>
    ''' Holds the type of user defined fluid
    ''' </summary>
    ''' <remarks></remarks>
    Private m_UdfType As Model.UdfTypes = Model.UdfTypes.Other

    ''' <summary>
    ''' Holds the user defined fluid name 
    ''' </summary>
    ''' <remarks></remarks>
    Private m_UdfName As String

    ''' <summary>
    ''' Holds the conversion between Kscf of gas and Boe of oil 
    ''' </summary>
    ''' <remarks></remarks>
    Private m_BoePerKscfProdGas As Double = 0.1

    ''' <summary>
    ''' -999 when the Runs row has no value for the count.
    ''' </summary>
    Friend NumberOfWells As Integer
    Friend NumberOfReservoirs As Integer
    Friend NumberOfNodes As Integer
    Friend NumberOfChanges As Integer
    Friend NumberOfCurbs As Integer
    Friend NumberOfProjects As Integer

    ''' <summary>
    ''' A lock older than this many days no longer makes the run Locked, so SetLock may replace it
    ''' and Open does not treat it as a read-only reason.
    ''' </summary>
    Public Const LockDurationInDays As Double = 3
#End Region

#Region "Public Properties specified at Run Level (SetRunPropertiesForRunNotInDatabase)"
    ''' <summary>
    ''' Holds conversion between Kscf of gas and Boe of oil 
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property BoePerKscfProdGas() As Double
        Get
            Return m_BoePerKscfProdGas
        End Get
    End Property

    ''' <summary>
    ''' Flag to identify whether run has been marked as 'impacts reported'
    ''' </summary>
    ''' <remarks>This flag indicates that the run can be used as a starting point
    ''' for creating a scenario or sensitivity analysis</remarks>
    Public ReadOnly Property ImpactsReported() As Boolean
        Get
            Return m_ImpactsReported
        End Get
    End Property
    ''' <summary>
    ''' Multiply to convert from UDF field to metric
    ''' </summary>
    Public ReadOnly Property UdfFieldToMetricFactor() As Double
        Get
            Return m_UdfFieldToMetricFactor
        End Get
    End Property

    ''' <summary>
    ''' Holds the user defined fluid name
    ''' </summary>
    Public ReadOnly Property UdfName() As String
        Get
            Return m_UdfName
        End Get
    End Property

    ''' <summary>
    ''' Holds the type of user defined fluid
    ''' </summary>
    Public ReadOnly Property UdfType() As Model.UdfTypes
        Get
            Return m_UdfType
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Maps each category name to its parent categorisation, filled with a single query on first
    ''' use and then kept. Only models query the Categories table; any other run type gets an empty
    ''' dictionary. A repeated Name row makes Dictionary.Add throw, and a null value makes CStr
    ''' throw.
    ''' </summary>
    Private ReadOnly Property CategorisationLookup() As Dictionary(Of String, String)
        Get
            ' Gets which categorisation the parameter belongs to
            If m_CategorisationLookup Is Nothing Then
                Dim SQL As String
                Dim Table As DataTable
                m_CategorisationLookup = New Dictionary(Of String, String)
                ' As used now - only for models
                If RunType = RunTypes.Model Then
                    SQL = "SELECT Name, ParentCategorisationName FROM Categories" _
                        & " WHERE Run = '" & ID & "'"
                    Table = Database.OpenDataTable(SQL, Nothing)
                    For Each DR As DataRow In Table.Rows
                        m_CategorisationLookup.Add(CStr(DR("Name")), CStr(DR("ParentCategorisationName")))
                    Next
                End If
            End If
            Return m_CategorisationLookup
        End Get
    End Property

    ''' <summary>
    ''' A forecast or scenario with a parent uses the parent's list. Otherwise the distinct
    ''' categorisation names are read once, in name order, and only for models; other types get an
    ''' empty list.
    ''' </summary>
    Friend ReadOnly Property Categorisations() As List(Of String)
        ' Holds the list of distinct categorisations 
        Get
            Dim SQL As String
            Dim Table As DataTable
            If Not ParentRun Is Nothing Then
                Return ParentRun.Categorisations
            End If
            If m_Categorisations Is Nothing Then

                m_Categorisations = New List(Of String)
                If RunType = RunTypes.Model Then
                    SQL = "SELECT Name FROM Categorisations" _
                        & " WHERE Run = '" & ID & "'" _
                        & " ORDER BY NAME"
                    Table = Database.OpenDataTable(SQL, Nothing)
                    For Each DR As DataRow In Table.Rows
                        m_Categorisations.Add(CStr(DR("Name")))
                    Next DR
                    Table.Dispose()
                End If

            End If
            Return m_Categorisations
        End Get
    End Property

    ''' <summary>
    ''' Returns the run that currently holds this run's name in the same folder, after refreshing
    ''' the folder's list of runs. A newer run saved under the same name is returned in place of
    ''' this one. A backup copy returns itself, because its name is not its original one, and if no
    ''' run has the name this object is returned.
    ''' </summary>
    Friend Overrides Function GetCurrentDbItemWithMyLongName() As DatabaseItem

        Dim Dbrun As DatabaseRun

        If Me.IsBackupCopy Then
            Return Me
        End If


        Me.ParentFolder.RefreshDbRuns()
        Dbrun = Me.ParentFolder.DatabaseRunFromName(Me.Name)
        If Dbrun Is Nothing Then

            Return Me
        End If
        Return Dbrun
    End Function

    ''' <summary>
    ''' A child run asks its parent. A name missing from the lookup leaves the result as Nothing,
    ''' because TryGetValue sets the output to its default.
    ''' </summary>
    Friend Function FindCategorisationName(ByVal ForCategoryName As String) As String
        ' Gets which categorisation the parameter belongs to
        If Not ParentRun Is Nothing Then
            Return ParentRun.FindCategorisationName(ForCategoryName)
        Else
            CategorisationLookup.TryGetValue(ForCategoryName, FindCategorisationName)
        End If
    End Function

    Friend Property UseCompressedProfiles() As Boolean
        Get
            Return m_UseCompressedProfiles
        End Get
        Set(ByVal value As Boolean)
            m_UseCompressedProfiles = value
        End Set
    End Property

    ''' <summary>
    ''' The table that holds this run's profiles, chosen by UseCompressedProfiles. DeleteProfiles
    ''' always clears CumulativesandPressures, and clears ProfileArrays as well only when this flag
    ''' is set.
    ''' </summary>
    Public ReadOnly Property NameOfTableContainingProfiles As String
        Get
            If UseCompressedProfiles Then
                Return "ProfileArrays"
            Else
                Return "CumulativesandPressures"
            End If
        End Get
    End Property
    Protected Overrides Sub RemoveFromParentFolderCollection()

        ParentFolder.DbRuns.Remove(Me)

    End Sub

    Protected Overrides Sub AddToParentFolderCollection()
        ParentFolder.DbRuns.Add(Me)
    End Sub

    Friend Overrides ReadOnly Property MainTableSpecification() As FUTUREDatabase.DatabaseTableSpecification
        Get
            Return Database.RunsMainTable
        End Get
    End Property
    Friend Overrides ReadOnly Property NameOfIdField() As String
        Get
            Return "Run"
        End Get
    End Property

    ''' <summary>
    ''' TryRemove does nothing when the ID is absent. Junk only receives the removed value, which is
    ''' not used.
    ''' </summary>
    Protected Overrides Sub RemoveFromParentDatabaseDictionary()
        Dim Junk As DatabaseRun
        Database.DatabaseRuns.TryRemove(Me.ID, Junk)

    End Sub

    Public ReadOnly Property EndDate() As Date
        Get
            Return m_EndDate
        End Get
    End Property
    Private m_EndDate As Date = #1/1/1900#

    Public ReadOnly Property StartDate() As Date
        Get
            Return m_StartDate
        End Get
    End Property

    ''' <summary>
    ''' Both date setters change only the object. The dates reach the database when
    ''' WriteSpectrePropertiesToDB writes the row.
    ''' </summary>
    Friend Sub SetStartDate(ByVal DateToSet As Date)
        m_StartDate = DateToSet
    End Sub
    Friend Sub SetEndDate(ByVal DateToSet As Date)
        m_EndDate = DateToSet
    End Sub
    Private m_StartDate As Date = #1/1/1900#

    ''' <summary>
    ''' Holds the text reference to the source of data for the run.
    ''' </summary>
    Public ReadOnly Property Source() As String
        Get
            Return m_Source
        End Get
    End Property

    ''' <summary>
    ''' Returns the profile for an entity, building it on the first request and then serving it from
    ''' the cache. A cached profile that has been deleted is thrown away and rebuilt. The database
    ''' reads happen inside the lock, so concurrent callers wait for each other.
    ''' </summary>
    Public Function GetDatabaseProfile(ByVal EntityName As String) As DatabaseProductionProfile

        ' Names are trimmed before any lookup, so " W1 " and "W1" share one cache entry.
        EntityName = Trim$(EntityName)

        SyncLock m_CacheOfProductionProfiles
            Dim Success As Boolean
            Success = m_CacheOfProductionProfiles.TryGetValue(EntityName, GetDatabaseProfile)

            If Success AndAlso GetDatabaseProfile.IsDeleted Then
                ' This profile was previously deleted, so we need to delete the cache
                Success = False
                m_CacheOfProductionProfiles.Remove(EntityName)
                GetDatabaseProfile = Nothing
            End If


            ' A freshly built profile with no rows of its own, for an entity that is not a node,
            ' is filled from the wells that flow to it. For example, a reservoir with no stored
            ' rows but wells W1 and W2 in WellMembership gets a profile built from those two
            ' wells.
            If Not Success Then
                GetDatabaseProfile = New DatabaseProductionProfile(Me, EntityName)
                If GetDatabaseProfile.NoDataFound And GetDatabaseProfile.EntityType <> "Node" Then

                    ' Only Spectre and HistoricalSpectre keep rates calculated from cumulatives.
                    ' Every other run type, including WellTestSpectre, turns this off before
                    ' aggregating.
                    If Not (RunType = RunTypes.HistoricalSpectre Or RunType = RunTypes.Spectre) Then
                        GetDatabaseProfile.RatesCalculatedFromCumulatives = False
                    End If

                    Dim WellNames As List(Of [ItemWeightPair](Of String)) = WellMembership(EntityName)
                    If WellNames.Count > 0 Then
                        GetDatabaseProfile.PopulateFromListOfEntityNames(WellNames)
                    End If

                End If
                m_CacheOfProductionProfiles.Add(EntityName, GetDatabaseProfile)
            End If
        End SyncLock

    End Function

    ''' <summary>
    ''' Loads every compressed profile of this run with a single query, keyed by name. Uncompressed
    ''' runs are refused with an exception. A name that appears on two rows makes Dictionary.Add
    ''' throw. The result is not placed in the profile cache.
    ''' </summary>
    Friend Function GetAllDatabaseProductionProfiles() As Dictionary(Of String, DatabaseProductionProfile)


        If Not UseCompressedProfiles Then
            Throw New NotImplementedException("Code section should not be used for uncompressed profiles. Please contact Evvezo - tel +00 0000 000000 or email support@vendor.example. ")
        End If

        GetAllDatabaseProductionProfiles = New Dictionary(Of String, DatabaseProductionProfile)
        Dim SQL As String
        SQL = "SELECT * FROM ProfileArrays" _
           & " WHERE Run = '" & ID & "'" _
           & " ORDER BY Name"

        Dim RS As FutureRecordSet = Database.OpenReadOnlyRecordSet(SQL)
        Dim Name As String
        Dim DatabaseProfile As DatabaseProductionProfile

        Do Until RS.EOF
            Name = CStr(RS.Fields("Name").Value)
            DatabaseProfile = New DatabaseProductionProfile(Me, RS)

            GetAllDatabaseProductionProfiles.Add(Key:=Name, Value:=DatabaseProfile)
            RS.MoveNext()
        Loop

        RS.Close()

    End Function

    ''' <summary>
    ''' Reports whether the run's Runs row exists yet. Without background SQL threads, writes are
    ''' carried out at once, so the row is assumed to exist and no query is made.
    ''' </summary>
    Public Shared Function EntryInRunsTableCompleted(ByVal InDatabase As FUTUREDatabase, ByVal IdOfRun As String) As Boolean

        ' Checks whether entry for RUn made in Runs Table for given run
        If InDatabase.BackgroundSqlThreadsToBeUsed = False Then
            Return True
        End If
        Dim SQL As String
        Dim NCount As Integer

        SQL = "SELECT Count(Run) as CountOfRun FROM Runs" _
           & " WHERE Run = '" & IdOfRun & "'"

        ' COUNT always returns exactly one row, so Rows(0) is present even when no matching run
        ' exists.
        NCount = CInt(InDatabase.OpenDataTable(SQL, Nothing).Rows(0).Item(0))


        If NCount > 0 Then
            Return True
        End If

        Return False

    End Function


    ''' <summary>
    ''' Scenarios report their parent model's state, which assumes the parent can be found. Models
    ''' compare DatePropsWriteComplete with a threshold one day after the sentinel, so the sentinel
    ''' written by NotifyDatabasePropsWriteInProgress reads as incomplete. Every other run type
    ''' returns True without checking.
    ''' </summary>
    Public ReadOnly Property PropertiesWriteCompleted() As Boolean

        ' Returns true if properties have been completely written to database.
        ' Does not need frequent the the lookups outside the database if the value found is in the
        ' past. For back-compatibility purposes, if the date cannot be read from the database, then
        ' a value of true is returned.

        Get

            If Database.BackgroundSqlThreadsToBeUsed = False Then
                Return True
            End If

            If RunType = RunTypes.Scenario Then
                Return ParentRun.PropertiesWriteCompleted
            ElseIf RunType = RunTypes.Model Then

                ' Once a real stamp has been seen, no more queries are made. A stamp can only be
                ' replaced by the sentinel through NotifyDatabasePropsWriteInProgress, and the
                ' cached value does not reflect that until the properties are reread.
                If m_DatePropsWriteComplete > #1/2/1900# Then
                    ' We have already established that the write is completed. There is no
                    ' scenario where it could revert to being incomplete.
                    Return True
                Else

                    ' We do not yet have the confirmation that the props write is completed.
                    ' We need to make a call to the database to see if the props write has become
                    ' completed since we last checked

                    ReadRunProperties()

                    If m_DatePropsWriteComplete > #1/2/1900# Then
                        Return True
                    Else
                        Return False
                    End If


                End If

            End If
            Return True
        End Get

    End Property

    ''' <summary>
    ''' A model is complete only when every one of its forecast sub-runs is complete; other sub-runs
    ''' are ignored. A scenario returns True. A spectre or forecast is complete when its stamp is
    ''' later than the threshold, or when it was last modified more than an hour ago. Otherwise the
    ''' row is reread and checked once more.
    ''' </summary>
    Public ReadOnly Property ProfilesWriteCompleted() As Boolean
        ' Returns true if profiles have been completely written to database.
        ' Does not need frequent the the lookups outside the database if the
        ' value found is in the past.

        Get
            If Database.BackgroundSqlThreadsToBeUsed = False Then
                Return True
            End If

            If RunType = RunTypes.Model Then

                For Each Run As DatabaseRun In GetSubRuns()  ' can be a spectre or a forecast
                    If Run.RunType = RunTypes.Forecast Then
                        If Run.ProfilesWriteCompleted = False Then
                            Return False
                        End If
                    End If
                Next
                Return True
            ElseIf RunType <> RunTypes.Scenario Then

                ' Example: a spectre with the sentinel stamp that was modified 30 minutes ago is
                ' reread from the database. The same spectre modified two hours ago is treated as
                ' complete without a query.
                If m_DateProfilesWriteComplete > #1/2/1900# Then
                    ' We have already established that the write is completed. There is no
                    ' scenario where it could revert to being incomplete.

                    Return True
                ElseIf (Now() - DateLastModified).TotalHours > 1 Then
                    ' We have not yet established that the write is completed.
                    ' If the run has not been modified for a while, then we assume
                    ' that there are no issues with the write

                    Return True
                Else
                    ' We do not yet have the confirmation that the profiles write is completed.
                    ' We need to make a call to the database to see if the profiles write has become
                    ' completed since we last checked

                    ReadRunProperties()

                    If m_DateProfilesWriteComplete > #1/2/1900# Then
                        Return True
                    Else
                        Return False
                    End If


                End If

            End If
            Return True

        End Get

    End Property
    ''' <summary>
    ''' For a forecast last modified before the cutoff date in the code, the data lives under the
    ''' parent run's ID; later forecasts use the parent scenario's ID. Run types other than Scenario
    ''' and Forecast return "".
    ''' </summary>
    Public ReadOnly Property DataRunID() As String
        Get
            ' This order is important - TopRunId will be an ID for the top run, whereas .Run will
            ' be the ID for the spectre 
            Select Case RunType
                Case RunTypes.Scenario
                    Return ID

                Case RunTypes.Forecast
                    If DateLastModified < #2/3/2012# Then
                        Return ParentRunID
                    Else
                        Return ParentScenarioId
                    End If

                Case Else
                    Return ""

            End Select
        End Get
    End Property
    ''' <summary>
    ''' Models return their own ID, scenarios and forecasts their parent's ID, and every other type
    ''' returns "".
    ''' </summary>
    Public ReadOnly Property TopRunID() As String
        Get
            Select Case RunType

                Case RunTypes.Model
                    Return ID
                Case RunTypes.Scenario, RunTypes.Forecast
                    Return ParentRunID
                Case Else
                    Return ""
            End Select
        End Get
    End Property


    Public ReadOnly Property ScenarioName() As String
        Get
            Return m_ScenarioName
        End Get
    End Property

    Public ReadOnly Property CaseName() As String
        Get
            Return m_CaseName
        End Get
    End Property

    Public ReadOnly Property UnitLabels() As UnitsLabel
        Get
            Return m_unitslabel
        End Get
    End Property

    Private m_unitslabel As New UnitsLabel(False)

    ''' <summary>
    ''' The setter writes ParentRun to the database at once, then clears the cached parent and the
    ''' searched flag, so the next ParentRun access looks the parent up again.
    ''' </summary>
    Public Property ParentRunID() As String
        Get
            Return m_ParentRunID
        End Get
        Set(ByVal value As String)
            Dim SQL As String

            SQL = "UPDATE Runs SET ParentRun = '" & Replace(value, "'", "''") _
                     & "' WHERE Run = '" & Replace(Me.ID, "'", "''") & "'"

            Me.Database.Execute(SQL, True)

            m_ParentRunID = value
            m_ParentRun = Nothing
            m_ParentRunAlreadySearchedFor = False
        End Set
    End Property


    Public ReadOnly Property ParentScenarioId() As String
        Get
            Return m_ParentScenarioID
        End Get
    End Property

    ''' <summary>
    ''' Settles any List rule for the current user from RunAccessLists. User names are compared in
    ''' upper case, so the match ignores case. Only a permission whose rule is List is changed. With
    ''' no row, both list-ruled permissions are denied. With a row, write comes from that row's flag
    ''' and read is granted. If the user has several rows, the first row returned is used.
    ''' </summary>
    Protected Overrides Sub ReadPermissionListsFromDatabase()
        ' Reads the list of users with write permission for the run

        Dim SQL As String
        Dim RS As DataTable
        SQL = "SELECT FutureUser, WritePermission FROM RunAccessLists" _
                & " WHERE Run = '" & m_ID & "'" _
                & " AND UPPER(FutureUser) = '" & Replace(FutureApp.UserName.ToUpper, "'", "''") & "'"
        RS = Database.OpenDataTable(SQL, Nothing)
        If RS.Rows.Count < 1 Then
            ' default is read only
            If WritePermissionRule = RunPermissionRules.ftList Then
                m_WritePermission = False
            End If
            If ReadPermissionRule = RunPermissionRules.ftList Then
                m_ReadPermission = False
            End If
        Else
            If WritePermissionRule = RunPermissionRules.ftList Then
                m_WritePermission = RemoveDBNullsFromBoolean(RS.Rows(0).Item("WritePermission"), False)
            End If
            If ReadPermissionRule = RunPermissionRules.ftList Then
                m_ReadPermission = True
            End If
        End If
        RS.Dispose()
        ' Clears the flag set in ReadPropertiesFromRecordSet, so the list is not looked up again
        ' until the properties are reread.
        m_PermissionListsNeedToBeRead = False

    End Sub
    ''' <summary>
    ''' Stores the new rule in memory and in the Runs row, then applies it to every sub-run. The
    ''' update also sets Author to the current user. Because ReadPropertiesFromRecordSet gives the
    ''' author write access on an unfrozen run, after the next reload the changer is that author.
    ''' </summary>
    Public Overrides Property ReadPermissionRule() As RunPermissionRules
        Get
            Return m_ReadPermissionRule
        End Get
        Set(ByVal NewValue As RunPermissionRules)

            Dim RuleToBeSaved As String
            ' N.B. Some files guilty of erroneous ordering, so can't use a simple integer function

            If WritePermission = False And Database.Administrator = False Then
                Err.Raise(7000, "Future.DatabaseRun.ReadPermissionRule", "Unable to change permissions for run/spectre '" _
                    & LongName & "', because you do not have write permission")
            End If

            ' The field is set before the SQL runs. If the update fails, the object keeps the new
            ' rule while the database keeps the old one.
            m_ReadPermissionRule = NewValue
            Select Case NewValue
                Case RunPermissionRules.ftList
                    RuleToBeSaved = "List"
                Case RunPermissionRules.ftPrivate
                    RuleToBeSaved = "Private"
                Case Else
                    RuleToBeSaved = "Public"
            End Select

            Dim SQL As String = "UPDATE Runs SET ReadPermissionRule = '" & RuleToBeSaved _
                     & "', Author = '" & Replace(FutureApp.UserName, "'", "''") _
                     & "' WHERE Run = '" & ID & "'"

            Database.Execute(SQL, True)
            ' Each sub-run's setter repeats the permission check and writes its own row, so a
            ' model's scenarios and forecasts end with the same rule.
            For Each Run As DatabaseRun In GetSubRuns()
                Run.ReadPermissionRule = NewValue
            Next


        End Set
    End Property
    ''' <summary>
    ''' Same steps as ReadPermissionRule: check, store, write the rule text and the author, then
    ''' repeat on the sub-runs. The same three texts are used, with any unrecognised value written
    ''' as "Public".
    ''' </summary>
    Public Overrides Property WritePermissionRule() As RunPermissionRules
        Get
            Return m_WritePermissionRule
        End Get
        Set(ByVal NewValue As RunPermissionRules)

            Dim RuleToBeSaved As String

            If WritePermission = False And Database.Administrator = False Then
                Err.Raise(7000, "Future.DatabaseRun.WritePermissionRule", "Unable to change permissions for run/spectre '" _
                    & LongName & "', because you do not have write permission")
            End If

            m_WritePermissionRule = NewValue
            Select Case NewValue
                Case RunPermissionRules.ftList
                    RuleToBeSaved = "List"
                Case RunPermissionRules.ftPrivate
                    RuleToBeSaved = "Private"
                Case Else
                    RuleToBeSaved = "Public"
            End Select

            Dim SQL As String = "UPDATE Runs SET WritePermissionRule = '" & RuleToBeSaved _
                                    & "', Author = '" & Replace(FutureApp.UserName, "'", "''") _
                                    & "' WHERE Run = '" & ID & "'"
            Database.Execute(SQL, True)

            For Each Run As DatabaseRun In GetSubRuns()
                Run.WritePermissionRule = NewValue
            Next

        End Set
    End Property

    ''' <summary>
    ''' Returns the distinct, non-blank entity names found in CumulativesandPressures for this run
    ''' and, for a model, all its sub-runs. While profile writing is incomplete an empty set is
    ''' returned. The result is built again on every call.
    ''' </summary>
    Friend Function GetEntitiesWithUncompressedProfiles() As HashSet(Of String)

        If Me.ProfilesWriteCompleted = False Then
            Return New HashSet(Of String)
        End If

        Dim NamesWithProfiles As New HashSet(Of String)


        Dim SQL As String
        Dim RS As FutureRecordSet

        ' First get the names of entities

        Dim StringToFindSubRuns As String = "('" & ID & "'"
        ' The IN list always starts with this run's own ID. For example, a model "m" with
        ' forecasts "f1" and "f2" gives ('m', 'f1', 'f2').
        If RunType = RunTypes.Model Then
            For Each DbRun As DatabaseRun In GetSubRuns()
                StringToFindSubRuns = StringToFindSubRuns & ", " & "'" & DbRun.ID & "'"
            Next
        End If
        StringToFindSubRuns = StringToFindSubRuns & ")"

        SQL = "SELECT Distinct Name FROM CumulativesandPressures" _
                     & " WHERE Run IN " & StringToFindSubRuns _
                     & " ORDER BY Name"

        RS = Database.OpenReadOnlyRecordSet(SQL)
        With RS
            ' MoveFirst is called only when there are rows. Calling it on an empty record set is
            ' avoided.
            If .EOF Then
                ' Empty rec set - no action
            Else
                .MoveFirst()
            End If

            Do While .EOF = False
                Dim ThisName As String = RemoveDBNullsFromString(.Fields("Name").Value, "")
                If ThisName <> "" Then NamesWithProfiles.Add(ThisName)
                .MoveNext()
            Loop
        End With
        RS.Close()
        RS = Nothing


        Return NamesWithProfiles


    End Function


    ''' <summary>
    ''' Default indexer, so run("W1") gives the entity's type. It returns "" when the entity has no
    ''' profile, but "" is also the type stored for entities read from spectres, so "" alone does
    ''' not tell the two cases apart.
    ''' </summary>
    Friend Default ReadOnly Property EntityTypeFromName(ByVal EntityName As String) As String
        ' Simple way to check if an entity has a production profile

        Get
            If EntitiesWithProfiles.TryGetValue(EntityName, EntityTypeFromName) _
                = False Then

                EntityTypeFromName = ""

            End If
        End Get



    End Property


    ''' <summary>
    ''' Built on first access and then cached, even when empty. While a model's properties write is
    ''' incomplete the query is skipped. If nothing is found, the entities of a model or forecast
    ''' held in memory are used instead.
    ''' </summary>
    Public ReadOnly Property EntitiesWithProfiles() As SortedDictionary(Of String, String)
        Get

            If m_EntitiesWithProfiles Is Nothing Then

                Dim NodeNames As New SortedDictionary(Of String, String)

                If Me.PropertiesWriteCompleted Then

                    Dim SQL As String
                    Dim RS As FutureRecordSet

                    ' First get the names of entities

                    Dim IDsOfRunsAndSubRuns As String
                    Dim AlreadyFoundAtLeastOneSubRun As Boolean
                    Dim IDofTopRunToFindProperties As String
                    ' For a model, the names come from its sub-runs, because that is where the
                    ' profiles are, and the types come from the model's own ID. For any other run,
                    ' both come from its own ID and its parent's ID.
                    If RunType = RunTypes.Model Then
                        IDofTopRunToFindProperties = "'" & ID & "'"
                        For Each DbRun As DatabaseRun In GetSubRuns()
                            If Not AlreadyFoundAtLeastOneSubRun Then
                                IDsOfRunsAndSubRuns = "('" & DbRun.ID & "'"
                                AlreadyFoundAtLeastOneSubRun = True
                            Else
                                IDsOfRunsAndSubRuns = IDsOfRunsAndSubRuns & ", " & "'" & DbRun.ID & "'"
                            End If
                        Next
                        ' A model with no sub-runs falls back to its own ID, so the IN list is
                        ' never empty.
                        If Not AlreadyFoundAtLeastOneSubRun Then IDsOfRunsAndSubRuns = "('" & ID & "'"
                    Else
                        IDofTopRunToFindProperties = "'" & ParentRunID & "'"
                        IDsOfRunsAndSubRuns = "('" & ID & "'"
                    End If

                    IDsOfRunsAndSubRuns = IDsOfRunsAndSubRuns & ")"

                    ' Spectres, and forecasts with no parent, have no ProfileEntityTypes rows, so
                    ' only the names are read and each type is "".
                    If IsSpectre Or (RunType = RunTypes.Forecast And ParentRun Is Nothing) Then
                        If UseCompressedProfiles Then
                            SQL = "SELECT Distinct Name, '' AS Type FROM ProfileArrays" _
                           & " WHERE Run IN " & IDsOfRunsAndSubRuns
                        Else
                            SQL = "SELECT Distinct Name, '' AS Type FROM CumulativesandPressures" _
                           & " WHERE Run IN " & IDsOfRunsAndSubRuns
                        End If


                    ElseIf DBformat < 565 Then

                        ' In formats below 565, the profile names come from the profile table and
                        ' are left-joined to ProfileEntityTypes. Names without a type row come
                        ' back with a null type, which is read as "".
                        Dim PVSQL As String
                        If UseCompressedProfiles Then
                            PVSQL = "(SELECT Distinct Name FROM ProfileArrays" _
                                    & " WHERE Run IN " & IDsOfRunsAndSubRuns & ")"
                        Else
                            PVSQL = "(SELECT Distinct Name FROM CumulativesandPressures" _
                                    & " WHERE Run IN " & IDsOfRunsAndSubRuns & ")"
                        End If

                        Dim ETSQL As String = "(SELECT Entity, Type FROM ProfileEntityTypes" _
                                                & " WHERE RUN = " & IDofTopRunToFindProperties & ")"

                        SQL = "SELECT Name, Type FROM " & PVSQL _
                            & " AS EPVIEW LEFT JOIN " & ETSQL _
                            & " AS ETVIEW ON Name = Entity ORDER BY Name"

                    Else

                        ' In format 565 and later, ProfileEntityTypes alone supplies both the
                        ' names and the types.
                        SQL = "SELECT Entity AS Name, Type FROM ProfileEntityTypes" _
                                                & " WHERE RUN = " & IDofTopRunToFindProperties

                    End If

                    RS = Database.OpenReadOnlyRecordSet(SQL)
                    With RS
                        If .EOF Then
                            ' Empty rec set - no action
                        Else
                            .MoveFirst()
                        End If

                        Do While .EOF = False
                            Dim EntityName As String = RemoveDBNullsFromString(.Fields("Name").Value, "")
                            Dim EntityType As String = RemoveDBNullsFromString(.Fields("Type").Value, "")
                            ' SortedDictionary.Add throws on a repeated name. In the older join
                            ' this happens if ProfileEntityTypes holds two rows for one entity.
                            If EntityName <> "" Then NodeNames.Add(EntityName, EntityType)
                            .MoveNext()
                        Loop
                    End With
                    RS.Close()
                    RS = Nothing

                End If

                ' An empty result is also what a model gets when its properties write is
                ' incomplete. The in-memory model is then used, if one is loaded.
                If NodeNames.Count = 0 Then
                    ' Nothing found in the database - so look for the entities of a Model held in memory
                    Dim Model As Model
                    If RunType = RunTypes.Model Then
                        Model = FutureApp.GetModelFromID(ID)
                    ElseIf RunType = RunTypes.Forecast Then
                        Model = FutureApp.GetForecastRunFromMemory(ID)
                    Else
                        ' Nothing to return
                    End If
                    If Model Is Nothing = False Then
                        For Each EI As EntityInModel In Model.GetAllEntityInModelWithProfileIncludingSpreadsheetOutput
                            ' The type recorded is the .NET class name of the in-memory entity
                            ' object.
                            NodeNames.Add(EI.Name, EI.GetType.Name)
                        Next
                    End If


                End If

                ' The dictionary is cached even when empty, so later calls do not query again
                ' until a new DatabaseRun object is created.
                m_EntitiesWithProfiles = NodeNames

            End If
            Return m_EntitiesWithProfiles


        End Get

    End Property
    Public ReadOnly Property EntitiesWithFlowPressureRelations() As List(Of String)

        ' Returns the names of the nodes for which the run contains some data 

        Get

            ' Unlike EntitiesWithProfiles, this throws instead of returning an empty list while
            ' profile writing is incomplete.
            If Me.ProfilesWriteCompleted = False Then
                Throw New ApplicationException(Name & " - cannot get EntitiesWithFlowPressureRelations because the writing of the flow-pressure relations " _
                    & "to the database Is Not yet completed. Please contact Evvezo - tel +00 0000 000000 or email support@vendor.example. ")
            End If

            If m_EntitiesWithFPR Is Nothing Then
                Dim NodeNames As New List(Of String)

                Dim SQL As String
                Dim RS As FutureRecordSet

                ' First get the names of entities


                Dim IDsOfRunsAndSubRuns As String
                ' The list covers this run and, for a model, its sub-runs. DISTINCT in the query
                ' prevents repeated names across those runs.
                IDsOfRunsAndSubRuns = "('" & ID & "'"
                If RunType = RunTypes.Model Then
                    For Each DbRun As DatabaseRun In GetSubRuns()
                        IDsOfRunsAndSubRuns = IDsOfRunsAndSubRuns & ", " & "'" & DbRun.ID & "'"
                    Next
                End If

                IDsOfRunsAndSubRuns = IDsOfRunsAndSubRuns & ")"

                SQL = "SELECT Distinct Name FROM FlowPressureArrays" _
               & " WHERE Run IN " & IDsOfRunsAndSubRuns _
                    & " ORDER BY Name"

                RS = Database.OpenReadOnlyRecordSet(SQL)
                With RS

                    If .EOF Then
                        ' Empty rec set - no action
                    Else
                        .MoveFirst()
                    End If

                    Do While .EOF = False
                        Dim EntityName As String = RemoveDBNullsFromString(.Fields("Name").Value, "")
                        If EntityName <> "" Then NodeNames.Add(EntityName)
                        .MoveNext()
                    Loop
                End With
                RS.Close()
                RS = Nothing


                m_EntitiesWithFPR = NodeNames


            End If

            Return m_EntitiesWithFPR

        End Get

    End Property

    ''' <summary>
    ''' The payment entity names for this run and its sub-runs, read once and cached. Any run type
    ''' may be used; GetSubRuns simply adds nothing for types without children.
    ''' </summary>
    Public ReadOnly Property EntitiesWithPayments() As List(Of String)

        ' Returns the names of the entities for which the run contains some payment data 

        Get
            If m_EntitiesWithPayments Is Nothing Then
                Dim EntityNames As New List(Of String)

                Dim SQL As String
                Dim RS As FutureRecordSet

                ' First get the names of entities

                Dim IDsOfRunsAndSubRuns As String
                IDsOfRunsAndSubRuns = "('" & ID & "'"

                For Each DbRun As DatabaseRun In GetSubRuns()
                    IDsOfRunsAndSubRuns = IDsOfRunsAndSubRuns & ", " & "'" & DbRun.ID & "'"
                Next


                IDsOfRunsAndSubRuns = IDsOfRunsAndSubRuns & ")"

                SQL = "SELECT Distinct EntityName FROM PaymentsMade" _
                     & " WHERE Run IN " & IDsOfRunsAndSubRuns _
                     & " ORDER BY EntityName"

                RS = Database.OpenReadOnlyRecordSet(SQL)
                With RS

                    If .EOF Then
                        ' Empty rec set - no action
                    Else
                        .MoveFirst()
                    End If

                    Do While .EOF = False
                        Dim EntityName As String = RemoveDBNullsFromString(.Fields("EntityName").Value, "")
                        If EntityName <> "" Then EntityNames.Add(EntityName)
                        .MoveNext()
                    Loop
                End With
                RS.Close()
                RS = Nothing


                m_EntitiesWithPayments = EntityNames

            End If

            Return m_EntitiesWithPayments

        End Get

    End Property

    ''' <summary>
    ''' Reads the child rows in IndexNumber order and links each back to this run, so their
    ''' ParentRun needs no lookup. Only a model, or a scenario stored in a format below 430, has
    ''' children here; every other run gets an empty list. A new list is built on every call.
    ''' </summary>
    Public Function GetSubRuns() As List(Of DatabaseRun)

        Dim Run1 As DatabaseRun

        GetSubRuns = New List(Of DatabaseRun)

        If RunType = RunTypes.Model Or (RunType = RunTypes.Scenario And DBformat < 430) Then
            Dim RS As FutureRecordSet
            RS = Database.OpenReadOnlyRecordSet("SELECT * FROM Runs WHERE ParentRun = '" & ID & "' ORDER by IndexNumber")

            Do While RS.EOF = False

                Run1 = Database.GetDatabaseRunFromRecordSet(RS)
                GetSubRuns.Add(Run1)
                ' Setting the parent here means permission, frozen state and categorisation
                ' queries on a child use this same object rather than a separately loaded copy.
                Run1.SetParentRun(Me)
                RS.MoveNext()

            Loop
            RS.Close()
        End If

    End Function

    ''' <summary>
    ''' Spectres of every kind and forecasts hold their own profiles. Any other run type lists only
    ''' those of its direct sub-runs that are forecasts.
    ''' </summary>
    Public Function GetProfileRuns() As List(Of DatabaseRun)
        ' Returns a list containing the DatabaseRuns that hold profiles

        GetProfileRuns = New List(Of DatabaseRun)
        Select Case RunType

            Case RunTypes.HistoricalSpectre, RunTypes.Spectre, RunTypes.WellTestSpectre, RunTypes.Forecast
                GetProfileRuns.Add(Me)

            Case Else
                For Each DbRun As DatabaseRun In GetSubRuns()
                    If DbRun.RunType = RunTypes.Forecast Then GetProfileRuns.Add(DbRun)
                Next

        End Select

    End Function


    Public Function GetProfileRunsWithImpactsReported() As List(Of DatabaseRun)
        GetProfileRunsWithImpactsReported = GetProfileRuns()
        ' Returns a list containing all DatabaseRuns flagged as having ImpactsReported

        For I = GetProfileRunsWithImpactsReported.Count - 1 To 0 Step -1
            ' Stepping backwards means RemoveAt does not shift the items still to be checked. For
            ' example, removing item 2 of [0,1,2,3] leaves items 0 and 1 where they were.
            If Not GetProfileRunsWithImpactsReported.Item(I).ImpactsReported Then
                GetProfileRunsWithImpactsReported.RemoveAt(I)
            End If
        Next I

    End Function

    ''' <summary>
    ''' Renames the run in the database and in memory, then renames each sub-run by swapping the old
    ''' prefix for the new name. For example, if "Alpha" becomes "Beta", "Alpha_Base" becomes
    ''' "Beta_Base". Each sub-run name must be at least as long as the old name, or Substring
    ''' throws.
    ''' </summary>
    Public Overrides Sub Rename(ByVal NewName As String, ByVal CheckForNameClash As Boolean)
        Dim DBI As DatabaseRun
        Dim ModifiedSubRunName As String
        Dim OldName As String = Name
        ' Changes the name of the database item

        NewName = Trim$(NewName)
        ' A frozen run cannot be renamed.
        If Frozen Or ConfirmedFrozen Then
            Throw New ApplicationException("The Model is frozen and cannot be renamed unless it is first unfrozen " _
                                            & " (Main Menu > Database > Approve, Freeze or Unfreeze a Model).")
        End If
        ' Quotes and backslashes are refused before anything is written, so the name can be placed
        ' in SQL literals and long names without escaping.
        If InStr(NewName, "'") > 0 Then
            Err.Raise(7000, "FUTURE.DatabaseRun.Rename", "Name cannot contain a single quote,', since this has a special meaning in SQL")
        End If
        If InStr(NewName, "\") > 0 Then
            Err.Raise(7000, "FUTURE.Run.ShortName", "Name cannot contain a single quote,\, since this is used as a folder separator")
        End If

        ' The clash check looks in the parent folder and ignores this run itself, so renaming a
        ' run to its current name is allowed. Sub-runs are renamed without the check.
        If CheckForNameClash Then
            DBI = ParentFolder.DatabaseRunFromName(NewName)
            If DBI Is Nothing = False AndAlso DBI IsNot Me Then
                Throw New FUTUREException("There already exists a run of that name")
            End If

        End If

        ' The database row is updated before m_Name. If the update throws, the object keeps its
        ' old name.
        Database.Execute("UPDATE Runs SET RunName = '" & NewName _
                             & "' WHERE Run = '" & ID & "'", True)
        m_Name = NewName

        For Each DBI In GetSubRuns()
            ModifiedSubRunName = NewName & DBI.Name.Substring(OldName.Length)
            DBI.Rename(ModifiedSubRunName, CheckForNameClash:=False)
        Next

    End Sub

    ''' <summary>
    ''' Creates a new spectre under the given long name. Its Runs row and permissions are written
    ''' first, then every profile of this run is written to it with short time steps merged. Finally
    ''' its profiles are marked complete, its size is stored and it is reloaded from the database.
    ''' Well-test spectres and any type other than spectres and forecasts are refused.
    ''' </summary>
    Friend Function SaveProfilesAsNewSpectreWithTimeStepsMergedAsRequired(ByVal LongNameOfNewSpectre As String,
                                                                          ByVal MinimumDaysInTimeStep As Double) As DatabaseRun


        Dim NewSpectre As DatabaseRun

        Dim TotalDbRecordsNeeded As Integer


        ' The name must be unused in the whole database, not just in the target folder.
        NewSpectre = Database.DatabaseRunFromLongName(LongNameOfNewSpectre)
        If NewSpectre Is Nothing = False Then
            Throw New ApplicationException("There already exists a run called '" & LongNameOfNewSpectre & "'")
        End If

        NewSpectre = New DatabaseRun(Database, LongNameOfNewSpectre)
        NewSpectre.SetRunTypetoSpectre()
        With NewSpectre
            ' A new GUID gives the spectre its own ID. It is set directly on the field, before the
            ' Runs row is written.
            .m_ID = Guid.NewGuid.ToString

            ' A historical spectre stays historical, while a spectre or a forecast becomes a plain
            ' spectre. This choice overrides the earlier SetRunTypetoSpectre.
            Select Case Me.RunType

                Case RunTypes.WellTestSpectre
                    Throw New ApplicationException("Well Tests cannot be merged")

                Case RunTypes.HistoricalSpectre
                    .m_RunType = RunTypes.HistoricalSpectre
                Case RunTypes.Spectre, RunTypes.Forecast
                    .m_RunType = RunTypes.Spectre
                Case Else
                    Throw New ApplicationException("Unexpected RunType for timestep merging. " _
                        & "Please contact Evvezo - tel +00 0000 000000 or email support@vendor.example. ")

            End Select

            .m_StartDate = Me.StartDate
            .m_EndDate = Me.EndDate
            .UseCompressedProfiles = Me.UseCompressedProfiles
            ' Writing the Runs row first means the profile writes, and the later wait in
            ' SubmitProfilesWriteCompleteCommand, find the new run's row.
            .WriteSpectrePropertiesToDB(description:=Me.Description & "; timesteps merged" _
                                          , source:=Me.Source & "; timesteps merged")

            Me.CopyPermissionSettings(CopyToRun:=NewSpectre)

            ' Each profile's write call returns the number of database records it wrote. The total
            ' feeds the size estimate below.
            For Each KVP As KeyValuePair(Of String, String) In Me.EntitiesWithProfiles
                Dim OldProfile As DatabaseProductionProfile = GetDatabaseProfile(KVP.Key)
                TotalDbRecordsNeeded = TotalDbRecordsNeeded +
                    OldProfile.WriteToDatabaseRunWithTimeStepMerging(NewSpectre, MinimumDaysInTimeStep)
            Next


        End With

        ' Marks the new spectre's profiles as complete only after every profile write has been
        ' queued.
        NewSpectre.SubmitProfilesWriteCompleteCommand()
        NewSpectre.UpdateSizeOfSpectreOrForecastToDB(TotalDbRecordsNeeded)

        ' The new spectre is reread, so its fields match its stored row.
        NewSpectre.ReadRunProperties()

        Return NewSpectre

    End Function
    Public Overloads Overrides Function CreateCopy(ByVal DestinationFolder As Folder) As DatabaseItem

        Return CreateCopy(DestinationFolder, True, "")

    End Function
    ''' <summary>
    ''' Copies this run's rows from every table of run-owned data into the destination folder's
    ''' database and returns the new run. Within one database the copy gets a new GUID. Across
    ''' databases the ID is kept, and an existing copy there is either reused or replaced.
    ''' Afterwards the name, author and creation data are fixed, inputs are copied when needed, and
    ''' the copy is unlocked and marked as fully written.
    ''' </summary>
    Public Overloads Function CreateCopy(ByVal DestinationFolder As Folder,
                             ByVal AlsoCopySpectresIfRequired As Boolean,
                             ByVal IdOfParentRun As String) As DatabaseItem


        Dim I As Integer
        Dim CC As Integer
        Dim SQL As String
        Dim RS As DataTable
        Dim TableName As String
        Dim InsertionBuilder As SqlInsertion

        Dim ColumnNumbers() As Integer
        Dim CheckBackFields() As FutureDataType
        Dim NewRunName As String

        Dim SubCopyInputs As Boolean = False
        Dim InsertWithNewGuid As Boolean
        Dim NewGuid As String
        Dim DuplicateName As Boolean = False
        Dim OriginalDbRun As DatabaseRun
        Dim CopyCount As Integer
        Dim ColumnSpec As FUTUREDatabase.ColumnSpecification
        Dim TableSpecification As FUTUREDatabase.DatabaseTableSpecification
        Dim ColumnHeader As String

        Dim Commands As New List(Of IDbCommand)
        Dim InsertBuffer As Integer = 10000
        Dim AlreadyProcessedThisItem As Boolean

        ' The set is shared across one paste operation, so a run reached several times, for
        ' example as the input of several scenarios, logs its "already exists" warning only once.
        If FutureApp.IDsOfItemsAlreadyProcessedInThisPaste.Contains(ID) Then
            AlreadyProcessedThisItem = True
        Else
            AlreadyProcessedThisItem = False
            FutureApp.IDsOfItemsAlreadyProcessedInThisPaste.Add(ID)
        End If

        ' Databases are compared by address. Copying within one database keeps every reference to
        ' input runs valid, so those inputs are not copied.
        If Database.Address = DestinationFolder.Database.Address Then
            ' We are copying within the same database

            InsertWithNewGuid = False    ' since we will be changing the original ID
            NewGuid = Guid.NewGuid.ToString
            SubCopyInputs = False   ' we do not need to copy inputs - these - if they are runs

        Else
            ' We are copying to a different database
            InsertWithNewGuid = True    ' since we may risk conflicting with any other run that may exist in the destination database
            ' Across databases the original ID is kept, so the references held by other copied
            ' runs still resolve in the destination.
            NewGuid = ID
            If AlsoCopySpectresIfRequired Then
                SubCopyInputs = True  ' we copy inputs only if there are any - these would be spectres
            Else
                SubCopyInputs = False
            End If
        End If

        If InsertWithNewGuid Then

            OriginalDbRun = DestinationFolder.Database.DatabaseRunFromId(Me.ID)
            If OriginalDbRun Is Nothing = False Then
                ' An existing destination copy that is at least as recent as this run, or that is
                ' frozen, is returned as it is and nothing is copied. An older copy is deleted and
                ' replaced.
                If OriginalDbRun.DateLastModified >= Me.DateLastModified _
                            Or OriginalDbRun.Frozen Then
                    ' The database version is the same or more recent, so we do not copy the database version again
                    If AlreadyProcessedThisItem Then
                        ' Our assumption is that the same background copying as already happened, 
                        ' and so no need to report this more than once.
                    Else
                        FutureApp.ErrorEncounteredAndReportedOnlyToLog = True
                        WriteToLog("Warning - The run or input table '" & Name _
                                                & "' will not be copied " _
                                                & " because it already exists in the database, at " & OriginalDbRun.LongName _
                                                , True, Nothing, LogEntry.EntryTypes.Information)
                    End If


                    Return OriginalDbRun
                Else
                    FutureApp.ErrorEncounteredAndReportedOnlyToLog = True
                    WriteToLog("Warning - The run or input table '" & Name _
                            & "' has over-written the older copy that was in the database, at " & OriginalDbRun.LongName, True, Nothing, LogEntry.EntryTypes.Information)
                    OriginalDbRun.DeleteFromDatabaseWithoutChecks()
                End If
            End If

        End If

        ' Ensures that the name of the copied run is different from that of any run already existing in the database

        NewRunName = Name
        ' The copy gets a name that is free in the destination folder. For example, "Alpha"
        ' becomes "Alpha - Copy", then "Alpha - Copy(2)", "Alpha - Copy(3)" and so on until a name
        ' is free.
        CopyCount = 0
        DestinationFolder.RefreshAllContents()
        Do
            If DestinationFolder.DatabaseItemFromName(NewRunName) Is Nothing Then
                ' No duplicate name found and so no need to change name
                DuplicateName = False
            Else
                DuplicateName = True
                CopyCount += 1
                If CopyCount = 1 Then
                    NewRunName = Name & " - Copy"
                Else
                    NewRunName = Name & " - Copy" & "(" & CStr(CopyCount) & ")"
                End If
            End If
        Loop Until DuplicateName = False

        ' The following FOR Loop copies the entry for the run from each of the
        ' main data tables used to store the run information.


        For Each TableSpecification In Database.TableSpecifications


            TableName = TableSpecification.Name

            ' If we are making a copy in a different database, we do not 
            ' make a copy of the table of previous versions of runs
            Dim OkToCheckTable As Boolean
            ' Only tables whose rows belong to runs are copied. The list of previous versions is
            ' left out when copying to another database, because those versions are not copied
            ' there.
            If TableSpecification.EntriesBelongToRuns Then
                OkToCheckTable = True
                If TableSpecification.Name = "PreviousVersionsOfRuns" And
                    Database.Address <> DestinationFolder.Database.Address Then
                    OkToCheckTable = False
                End If
            Else
                OkToCheckTable = False
            End If

            If OkToCheckTable Then
                ' CumulativesandPressures is read one entity name at a time, which keeps each
                ' DataTable to a single entity's rows rather than the whole run's.
                If TableSpecification.Name = "CumulativesandPressures" Then

                    InsertionBuilder = New SqlInsertion(DestinationFolder.Database)
                    InsertionBuilder.TableName = TableName

                    SQL = "SELECT * FROM " & TableName _
                            & " WHERE  Run = '" & ID & "'"

                    ' Rows with NULL in any indexed column are not copied.
                    For Each ColumnSpec In TableSpecification.Columns
                        If ColumnSpec.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable Then
                            SQL = SQL & " AND NOT (" & ColumnSpec.Name & " IS NULL)"
                        End If
                    Next

                    Dim UniqueValuesSQL As String = "SELECT DISTINCT Name FROM " _
                    & "CumulativesandPressures WHERE Run = '" & ID & "'"


                    Dim UniqueValuesDT As DataTable = Database.OpenDataTable(UniqueValuesSQL, Nothing)

                    Dim FieldsRecorded As Boolean = False

                    For Each row As DataRow In UniqueValuesDT.Rows

                        Dim UniqueName As String = CStr(row.Item(0))

                        RS = Database.OpenDataTable(SQL & " AND Name = '" & Replace(UniqueName, "'", "''") & "'", Nothing)
                        If RS.Rows.Count > 0 Then

                            ' The column map is built once, from the first entity that has rows.
                            ' ColumnNumbers maps each source column to its field position in the
                            ' builder, with -1 for the auto-numbered Number column and for any
                            ' column not in the table specification.
                            If FieldsRecorded = False Then

                                ReDim ColumnNumbers(RS.Columns.Count - 1)
                                ReDim CheckBackFields(RS.Columns.Count - 1)

                                CC = 0
                                For I = 0 To RS.Columns.Count - 1
                                    ColumnNumbers(I) = -1
                                    ColumnHeader = RS.Columns.Item(I).ColumnName
                                    If ColumnHeader = "Number" Then
                                        ' No need to write this value - it's autoincrementing
                                        ' And don't write the header
                                    Else
                                        ' find matching ColumnSpecification and datatype
                                        ColumnSpec = TableSpecification.FindColumnFromName(RS.Columns(I).ColumnName)

                                        If ColumnSpec Is Nothing = False Then

                                            ColumnNumbers(I) = CC
                                            CheckBackFields(I) = ColumnSpec.Future_DataType

                                            ' Folder-like columns point at the destination folder,
                                            ' and for same-database copies the Run column gets the
                                            ' new GUID. These values are set once here and are
                                            ' skipped in the per-row loop.
                                            If LCase(ColumnHeader) = "folderid" Or LCase(ColumnHeader) = "parentid" Or LCase(ColumnHeader) = "assetparent" Then
                                                InsertionBuilder.AddField(ColumnSpec.Name, DestinationFolder.ID, CheckBackFields(I))
                                            ElseIf LCase(ColumnHeader) = "run" And InsertWithNewGuid = False Then
                                                InsertionBuilder.AddField(ColumnSpec.Name, NewGuid, CheckBackFields(I))
                                            Else

                                                InsertionBuilder.AddField(ColumnSpec.Name, RS.Rows(0).Item(ColumnHeader), CheckBackFields(I))

                                            End If


                                            CC = CC + 1
                                        End If
                                    End If
                                Next
                                FieldsRecorded = True

                            End If

                            For Each Row1 As DataRow In RS.Rows
                                For I = 0 To RS.Columns.Count - 1
                                    ColumnHeader = RS.Columns.Item(I).ColumnName
                                    ' Every other mapped column is copied from the source row. The
                                    ' Run column is copied only when the ID is kept across
                                    ' databases.
                                    If ColumnNumbers(I) <> -1 And LCase(ColumnHeader) <> "folderid" And LCase(ColumnHeader) <> "parentid" And LCase(ColumnHeader) <> "assetparent" _
                                   And (LCase(ColumnHeader) <> "run" Or InsertWithNewGuid) Then
                                        InsertionBuilder.ChangeValue(ColumnNumbers(I), Row1.Item(I))
                                    End If
                                Next

                                ' SQL Server Compact inserts each row at once. Other engines
                                ' collect rows in a group, which is submitted after each entity's
                                ' rows.
                                If DestinationFolder.Database.DatabaseType = DatabaseType.ftSqlServerCompact Then
                                    ' Note that the following command also updates the psuedo-auto-number
                                    InsertionBuilder.SubmitSingleRecordImmediately()
                                Else
                                    InsertionBuilder.SubmitCurrentValuesToGroup()

                                    If Commands.Count >= InsertBuffer Then
                                        DestinationFolder.Database.SubmitToBackgroundWritingQueueIfPossible(Commands, Nothing, Nothing, 0)
                                    End If


                                End If
                            Next

                            InsertionBuilder.SubmitGroup()

                        End If
                        RS.Dispose()

                    Next

                    UniqueValuesDT.Dispose()

                Else
                    InsertionBuilder = New SqlInsertion(DestinationFolder.Database)
                    InsertionBuilder.TableName = TableName

                    SQL = "SELECT * FROM " & TableName _
                      & " WHERE  Run = '" & ID & "'"

                    For Each ColumnSpec In TableSpecification.Columns
                        If ColumnSpec.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable Then
                            SQL = SQL & " AND NOT (" & ColumnSpec.Name & " IS NULL)"
                        End If
                    Next

                    ' Every other run-owned table is read whole with one query.
                    RS = Database.OpenDataTable(SQL, Nothing)


                    If RS.Rows.Count > 0 Then

                        ReDim ColumnNumbers(RS.Columns.Count - 1)
                        ReDim CheckBackFields(RS.Columns.Count - 1)

                        CC = 0
                        For I = 0 To RS.Columns.Count - 1
                            ColumnNumbers(I) = -1
                            ColumnHeader = RS.Columns.Item(I).ColumnName
                            If ColumnHeader = "Number" Then
                                ' No need to write this value - it's autoincrementing
                                ' And don't write the header
                            Else
                                ' find matching ColumnSpecification and datatype
                                ColumnSpec = TableSpecification.FindColumnFromName(RS.Columns(I).ColumnName)

                                If ColumnSpec Is Nothing = False Then

                                    ColumnNumbers(I) = CC
                                    CheckBackFields(I) = ColumnSpec.Future_DataType

                                    If LCase(ColumnHeader) = "folderid" Or LCase(ColumnHeader) = "parentid" Or LCase(ColumnHeader) = "assetparent" Then
                                        InsertionBuilder.AddField(ColumnSpec.Name, DestinationFolder.ID, CheckBackFields(I))
                                    ElseIf LCase(ColumnHeader) = "run" And InsertWithNewGuid = False Then
                                        InsertionBuilder.AddField(ColumnSpec.Name, NewGuid, CheckBackFields(I))
                                    Else

                                        InsertionBuilder.AddField(ColumnSpec.Name, RS.Rows(0).Item(ColumnHeader), CheckBackFields(I))

                                    End If


                                    CC = CC + 1
                                End If
                            End If
                        Next


                        For Each Row1 As DataRow In RS.Rows
                            For I = 0 To RS.Columns.Count - 1
                                ColumnHeader = RS.Columns.Item(I).ColumnName
                                If ColumnNumbers(I) <> -1 And LCase(ColumnHeader) <> "folderid" And LCase(ColumnHeader) <> "parentid" And LCase(ColumnHeader) <> "assetparent" _
                               And (LCase(ColumnHeader) <> "run" Or InsertWithNewGuid) Then
                                    InsertionBuilder.ChangeValue(ColumnNumbers(I), Row1.Item(I))
                                End If
                            Next

                            ' The Runs row is inserted immediately, so the UPDATEs keyed on
                            ' NewGuid further down find it.
                            If TableName = "Runs" Or DestinationFolder.Database.DatabaseType = DatabaseType.ftSqlServerCompact Then
                                ' Note that the following command also updates the psuedo-auto-number
                                InsertionBuilder.SubmitSingleRecordImmediately()
                                ' A sub-run copied for a new parent is linked to that parent here,
                                ' rather than keeping the original parent's ID.
                                If String.IsNullOrWhiteSpace(IdOfParentRun) = False Then
                                    Dim ParentRunSQL As String = "UPDATE Runs SET ParentRun = '" & Replace(IdOfParentRun, "'", "''") & "' WHERE Run = '" & Replace(NewGuid, "'", "''") & "'"
                                    Database.Execute(ParentRunSQL, True)
                                End If
                            Else
                                InsertionBuilder.SubmitCurrentValuesToGroup()

                                If Commands.Count >= InsertBuffer Then
                                    DestinationFolder.Database.SubmitToBackgroundWritingQueueIfPossible(Commands, Nothing, Nothing, 0)
                                End If


                            End If

                        Next

                        InsertionBuilder.SubmitGroup()

                    End If

                    RS.Dispose()

                End If

            End If

        Next

        ' run any remaining commands still to be written
        DestinationFolder.Database.SubmitToBackgroundWritingQueueIfPossible(Commands, Nothing, Nothing, 0)

        Dim NewAuthor As String
        Dim NewDateCreated As Date

        ' Across databases the original author and creation date are kept. A copy within the same
        ' database belongs to the current user and is dated now.
        If InsertWithNewGuid Then
            NewAuthor = LastModifiedBy
            NewDateCreated = DateCreated

        Else
            NewAuthor = FutureApp.UserName
            NewDateCreated = Now
        End If

        ' Execute returning -999 is treated as failure. The props stamp is reset to the sentinel
        ' here, and the Notify and Submit calls at the end set it again.
        If DestinationFolder.Database.Execute("UPDATE Runs SET CurrentCopy_DateCreated = " _
                             & DestinationFolder.Database.FormatDateForSQL(NewDateCreated) _
                             & ", CurrentCopy_SourceDB = " & DestinationFolder.Database.FormatValueForSQL(Me.Database.Address, FutureDataType.ftString) _
                             & ", CurrentCopy_SourceRunName = '" & Replace(Me.Name, "'", "''") _
                             & "', DatePropsWriteComplete = " & DestinationFolder.Database.FormatDateForSQL(#1/1/1900#) _
                             & ", RunName = '" & Replace(NewRunName, "'", "''") _
                             & "', Author = '" & Replace(NewAuthor, "'", "''") _
                             & "' WHERE Run = '" & NewGuid & "'", True) = -999 Then
            Throw New ApplicationException("Failure when updating properties of newly created copy of database run. ")
        End If

        ' The following code checks whether the run type of the run being copied was a 
        ' SCENARIO.
        ' (a) If the copy is within the same database, then the input tables will NOT be copied,
        ' and so none of the blocks below need to be run again to copy the input tables.
        ' (b) If the copy is in a different database, then the input tables will be copied but,
        ' unless the input tables are also used as input tables for other scenarios and so have
        ' already been copied, the input table need also be copied and so these blocks below
        ' DO need to be executed

        If SubCopyInputs Then

            ' Only a model copies its historical and well-test spectres and the background images
            ' of its networks. Every run type copies the spreadsheets it uses.
            If RunType = RunTypes.Model Then

                If Not HistoricalSpectre Is Nothing Then
                    HistoricalSpectre.CreateCopy(DestinationFolder)
                End If

                If Not WellTestSpectre Is Nothing Then
                    Me.WellTestSpectre.CreateCopy(DestinationFolder)
                End If

                SQL = "SELECT DISTINCT BackgroundImageGuid From GUINetworks WHERE Run = '" & ID & "'"
                RS = Database.OpenDataTable(SQL, Nothing)

                Dim BackgroundImage As DatabaseImage
                Dim BackgroundImageId As String
                For Each thisRow As DataRow In RS.Rows
                    ' A null image ID reads as the empty GUID, which means no image, so nothing is
                    ' pasted.
                    BackgroundImageId = RemoveDBNullsFromString(thisRow("BackgroundImageGuid"), Guid.Empty.ToString)
                    If BackgroundImageId = Guid.Empty.ToString Then
                        ' No image required
                    Else
                        BackgroundImage = Database.DatabaseImageFromId(BackgroundImageId)
                        If BackgroundImage Is Nothing = False Then BackgroundImage.Paste(DestinationFolder)
                    End If
                Next thisRow

                RS.Dispose()

            End If

            SQL = "SELECT DISTINCT DbSpreadsheetID From SpreadsheetCalculations WHERE Run = '" & ID & "'"
            RS = Database.OpenDataTable(SQL, Nothing)

            Dim DbImg As DatabaseSpreadsheet
            Dim DbSpreadsheetId As String
            For Each thisRow As DataRow In RS.Rows
                DbSpreadsheetId = RemoveDBNullsFromString(thisRow("DbSpreadsheetID"), Guid.Empty.ToString)
                If DbSpreadsheetId = Guid.Empty.ToString Then
                    ' No spreadsheet required
                Else
                    DbImg = Database.DatabaseSpreadsheetFromId(DbSpreadsheetId)
                    If DbImg Is Nothing = False Then DbImg.Paste(DestinationFolder)
                End If
            Next thisRow

            RS.Dispose()

            ' For a scenario, each input run is copied through its own CreateCopy, so an input
            ' already in the destination is reused or replaced by the same rules as the run
            ' itself. Pipelines named by wells, platforms or planned changes are then pasted.
            If RunType = RunTypes.Scenario Then
                For Each InputRun As DatabaseRun In InputRuns()

                    ' This is the point that copies the inputs recursively to the 
                    ' destination database
                    InputRun.CreateCopy(DestinationFolder)
                Next

                ' We could be within the copying of a scenario or a forecast.
                ' In either case the pipelines used by the scenario would be linked to the scenario,
                ' and so we only need to do a single lookup for the scenario. If the procedure is called
                ' in the context of a forecast, then we do not copy the pipelines used by the scenario, but just
                ' those used by the forecast

                ' The following represents all the relevant combinations


                SQL = "SELECT DISTINCT TubingName AS PipelineID From GUIWells WHERE Run = '" & ID & "' " _
                        & "UNION SELECT DISTINCT PipelineTableEntity AS PipelineID From GUIPlatforms WHERE Run = '" & ID & "' " _
                        & "UNION SELECT DISTINCT PipelineTable AS PipelineID From GUIPlannedChanges WHERE Run = '" & ID & "'"

                RS = Database.OpenDataTable(SQL, Nothing)

                Dim Pipeline As DatabasePipeline
                Dim PipelineEntity As String
                For Each thisRow As DataRow In RS.Rows
                    PipelineEntity = RemoveDBNullsFromString(thisRow("PipelineID"), "")
                    Pipeline = Database.DatabasePipelineFromId(PipelineEntity)
                    If Pipeline Is Nothing = False Then Pipeline.Paste(DestinationFolder)
                Next thisRow

                RS.Dispose()

            End If

        End If

        ' We update the database runs global variable
        DestinationFolder.RefreshDbRuns()

        ' We return the newly generated DatabaseRun object
        Dim Res As DatabaseRun
        ' The copy is found by NewGuid after the folder refresh. That is the new GUID for a
        ' same-database copy and the original ID otherwise.
        Res = CType(DestinationFolder.DatabaseItemFromID(NewGuid), DatabaseRun)
        If Res Is Nothing Then Throw New ApplicationException("Unable to see the newly created database run." _
                & "Please contact Evvezo - tel +00 0000 000000 or email support@vendor.example. ")

        ' A lock copied from the source is cleared without checking privileges, since it belongs
        ' to the source's session and not to the copy.
        Res.RemoveLock(PrivilegeNotRequired:=True)
        ' The copy is first marked as being written, then marked complete. Both stamps end at the
        ' current time, after the Runs row is confirmed to exist.
        Res.NotifyDatabaseProfilesWriteInProgress()
        Res.NotifyDatabasePropsWriteInProgress()

        Res.SubmitPropsWriteCompleteCommand()
        Res.SubmitProfilesWriteCompleteCommand()

        Return Res

    End Function


    ''' <summary>
    ''' Only forecasts and scenarios have a parent; every other type gets Nothing. The parent is
    ''' looked up once by ParentRunID, unless GetSubRuns has already set it through SetParentRun.
    ''' </summary>
    Public ReadOnly Property ParentRun() As DatabaseRun
        Get


            If RunType <> RunTypes.Forecast And RunType <> RunTypes.Scenario Then
                Return Nothing
            End If


            If m_ParentRun Is Nothing And m_ParentRunAlreadySearchedFor = False Then
                GetParentRun()

            End If
            Return m_ParentRun
        End Get
    End Property
#Region " Get parent Run"
    Public ReadOnly Property ParentRunName() As String
        Get
            If ParentRun Is Nothing Then Return ""
            Return ParentRun.Name
        End Get
    End Property
    ''' <summary>
    ''' Sets the cached parent without marking it as searched for. Passing Nothing therefore makes
    ''' the next ParentRun access look the parent up in the database.
    ''' </summary>
    Friend Sub SetParentRun(ByVal Parent_Run As DatabaseRun)
        m_ParentRun = Parent_Run
    End Sub
    Private Sub GetParentRun()
        m_ParentRun = Database.DatabaseRunFromId(ParentRunID)
        m_ParentRunAlreadySearchedFor = True
    End Sub
#End Region

    ''' <summary>
    ''' A forecast or scenario with a parent uses the parent's membership. Every other run type
    ''' except a model returns an empty list. A model reads its WellsFlowingToNodeOrGroup rows in a
    ''' layout chosen by its format number.
    ''' </summary>
    Public Function WellMembership(ByVal NameOfEntityHoldingWellMembers As String) As List(Of [ItemWeightPair](Of String))
        ' Returns a collection of strings and doubles. The strings identify
        ' the wells that flow to the node. The double represents the share
        ' of the flow assigned to the well on the basis of the traffic
        ' level method
        Dim RecordSet As FutureRecordSet
        Dim SQL As String
        Dim Oil, ProducedGas, Water, Average As Double
        Dim FluidSet As DoubleFluidSet
        Dim Items As New List(Of [ItemWeightPair](Of String))

        If (RunType = RunTypes.Forecast Or RunType = RunTypes.Scenario) _
            AndAlso Not ParentRun Is Nothing Then
            Return ParentRun.WellMembership(NameOfEntityHoldingWellMembers)
        End If

        If RunType <> RunTypes.Model Then
            Return Items
        End If

        ' In formats above 520, each row carries separate shares for oil, gas, water, total gas
        ' and lift gas. A missing share defaults to 1.0, which means the whole flow.
        If DBformat > 520 Then
            ' New code - to handle flow split factors varying with phase

            SQL = "SELECT * From WellsFlowingToNodeOrGroup" _
                & " WHERE NodeOrGroup = '" & Replace(NameOfEntityHoldingWellMembers, "'", "''") & "'" _
                & " AND Run = '" & Me.ID & "' "

            RecordSet = Database.OpenReadOnlyRecordSet(SQL)

            ' In formats up to 563, no rows means the entity itself carries the whole flow, so it
            ' is returned as its own single member with weight 1. In later formats, no rows gives
            ' an empty list.
            If RecordSet.EOF And DBformat <= 563 Then

                ' No entries in older formats - the entity itself carries the whole flow
                Dim WholeFlow As New DoubleFluidSet(1.0)
                Dim EntityItem As New [ItemWeightPair](Of String)(NameOfEntityHoldingWellMembers, WholeFlow)
                Items.Add(EntityItem)

            Else

                Do Until RecordSet.EOF

                    Oil = RemoveDBNulls(RecordSet.Fields("ShareOfOil").Value, 1.0)
                    ProducedGas = RemoveDBNulls(RecordSet.Fields("ShareOfGas").Value, 1.0)
                    Water = RemoveDBNulls(RecordSet.Fields("ShareOfWater").Value, 1.0)
                    ' Models developed prior to v4.05 only recorded one flow split factor
                    ' for oil, total gas and water.
                    Average = (Oil + ProducedGas + Water) / 3

                    ' The stored shares are spread over every fluid. For example, oil 0.5, gas 0.2
                    ' and water 0.8 give an average of 0.5 for the user-defined fluid, voidage and
                    ' replacement. Condensate, liquid and power follow oil, injection, solution
                    ' gas and GHG follow produced gas, and injection water follows water.
                    FluidSet = New DoubleFluidSet
                    With FluidSet
                        .Oil = Oil
                        .TotalGas = RemoveDBNulls(RecordSet.Fields("ShareOfTotalGas").Value, 1.0)
                        .ProducedGas = ProducedGas
                        .LiftGas = RemoveDBNulls(RecordSet.Fields("ShareOfLiftGas").Value, 1.0)
                        .InjectionGas = ProducedGas
                        .Water = Water
                        .InjectionWater = Water
                        .Condensate = Oil
                        .SolutionGas = ProducedGas
                        .Liquid = Oil
                        .UserDefinedFluid = Average
                        .PowerSupplied = Oil
                        .PowerUsed = Oil
                        .PowerGenerated = Oil
                        .GHG = ProducedGas
                        .LiftGasUsed = .LiftGas
                        .Voidage = Average
                        .Replacement = Average
                    End With
                    Dim NewItem As New [ItemWeightPair](Of String)(CStr(RecordSet.Fields("Well").Value), FluidSet)
                    Items.Add(NewItem)
                    RecordSet.MoveNext()
                Loop
            End If

            RecordSet.Close()

        Else    ' if the run was shot from an older database

            ' The oldest formats have no shares. Members are the wells listed as flowing to the
            ' node, together with wells whose reservoir has the given name or whose own name is
            ' the given name. UNION removes repeated wells.
            SQL = "SELECT DISTINCT Well From WellsFlowingToNodeOrGroup" _
               & " WHERE NodeOrGroup = '" & Replace(NameOfEntityHoldingWellMembers, "'", "''") & "'" _
               & " AND Run = '" & Me.ID & "' " _
               & "UNION SELECT DISTINCT Well From GUIWells" _
               & " WHERE (Reservoir = '" & Replace(NameOfEntityHoldingWellMembers, "'", "''") & "'" _
               & " OR Well = '" & Replace(NameOfEntityHoldingWellMembers, "'", "''") & "')" _
               & " AND Run = '" & Me.ID & "'"

            RecordSet = Database.OpenReadOnlyRecordSet(SQL)
            Do Until RecordSet.EOF
                Dim NewItem As New [ItemWeightPair](Of String)(CStr(RecordSet.Fields("Well").Value))
                Items.Add(NewItem)

                RecordSet.MoveNext()
            Loop
            RecordSet.Close()

        End If

        Return Items

    End Function

    ''' <summary>
    ''' The runs used as input tables by this run's wells and reservoirs, read afresh on every
    ''' access. Null TableRun values and IDs with no matching run are skipped. UNION means each
    ''' input ID appears only once.
    ''' </summary>
    Public ReadOnly Property InputRuns() As List(Of DatabaseRun)
        Get
            Dim RS As FutureRecordSet
            Dim InputRun As DatabaseRun

            InputRuns = New List(Of DatabaseRun)

            Dim SQL As String = "SELECT DISTINCT TableRun From GUIWells WHERE Run = '" & ID _
                 & "' UNION SELECT DISTINCT TableRun From GUIReservoirs WHERE Run = '" & ID & "'"

            RS = Database.OpenReadOnlyRecordSet(SQL)

            If RS.EOF Then
                ' Empty rec set - no action
            Else
                RS.MoveFirst()
            End If
            While RS.EOF = False
                If IsDBNull(RS.Fields("TableRun").Value) Then
                    ' Do nothing - this is a failsafe 
                Else
                    InputRun = Database.DatabaseRunFromId(CStr(RS.Fields("TableRun").Value))

                    If InputRun Is Nothing = False Then
                        InputRuns.Add(InputRun)
                    End If
                End If
                RS.MoveNext()
            End While

            RS.Close()
            RS = Nothing

        End Get

    End Property
    ''' <summary>
    ''' Deletes the run, its sub-runs and every run-owned table row, after checking that nothing
    ''' stops the deletion. The checks are taken in order: used as input by other runs, locked,
    ''' frozen, then no write permission. Only the first that applies sets the message. The message
    ''' then throws, unless the setting to omit checks is on and the caller is an administrator.
    ''' </summary>
    Public Overrides Sub DeleteFromDatabase()


        Dim MessageText As String = ""
        Dim NumberOfRunsUsingRunAsInput As Integer
        Dim ProfileRuns As List(Of DatabaseRun) = GetProfileRuns()
        Dim ListOfRunsUsingRunAsInput As New List(Of String)
        ' A model is counted as used if any of its forecast sub-runs is used, because the profile
        ' runs are what other runs refer to.
        For Each Run1 As DatabaseRun In ProfileRuns

            Dim CountResult As Integer = Run1.NumberOfRunsUsingMeAsInput

            If CountResult > 0 Then
                ' If this run is used as an input table then it is not possible to delete it until it 
                ' is remove as an input table of other runs

                NumberOfRunsUsingRunAsInput = NumberOfRunsUsingRunAsInput + CountResult
                For Each Str As String In Run1.LongNamesOfSomeRunsUsingMeAsInput
                    ListOfRunsUsingRunAsInput.Add(Str)
                Next
            End If
        Next

        If NumberOfRunsUsingRunAsInput > 0 Then

            MessageText = " is used as input by " & CStr(NumberOfRunsUsingRunAsInput) _
                & " Models/Scenarios, including the following, " _
                & "so you cannot delete it until you have deleted them."

            For Each Str As String In ListOfRunsUsingRunAsInput
                MessageText = MessageText & vbLf & Str
            Next

        ElseIf Locked Then
            MessageText = " is locked by user " & NameOfUserLockingRun _
                    & " so you cannot delete it. "

        ElseIf Frozen Then
            MessageText = " is frozen, so you cannot delete it, unless you " _
                & "first unfreeze it (needs administrator privileges). "

        ElseIf WritePermission = False Then

            ' This will continue to be checked in Folder.DeletedItems

            MessageText = " - you do not have write permission, so you cannot delete it. "
            ' An administrator may force deletion of an unfrozen write-protected run. With the
            ' database's "always" flag set, this happens without a question.
            If Database.Administrator = True And Frozen = False Then
                If Database.AlwaysUseAdminPrivilegesToForceDeletionOfWriteProtectedRuns Then
                    MessageText = ""
                Else
                    ' Yes forces deletion and keeps asking next time. No forces deletion and sets
                    ' the flag, so the question is not asked again for this database. Cancel
                    ' leaves the message in place, so the deletion throws below.
                    Select Case EvvezoTaskDialog.EvvezoMessageBox.Show("You do not have write/delete permission for '" _
                    & Me.LongName & "', but your administrator privileges will force its deletion, unless you select 'Cancel'. " _
                    & vbLf & "Do you wish to keep seeing these warnings for this database? ",
                    "Using administrator privileges to force deletion",
                    MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)

                        Case DialogResult.Cancel
                            ' Nothing to do

                        Case DialogResult.Yes
                            MessageText = ""

                        Case DialogResult.No
                            MessageText = ""
                            Database.AlwaysUseAdminPrivilegesToForceDeletionOfWriteProtectedRuns = True
                    End Select
                End If
            End If

        End If


        ' Checks are skipped only when both the omit-checks setting and administrator rights are
        ' present. Either one alone still throws.
        If MessageText <> "" And (FutureApp.OmitChecksWhenDeletingDbItems And Database.Administrator) = False Then
            MessageText = "Run " & LongName & MessageText
            Throw New ApplicationException(MessageText)
        End If

        ' Sub-runs are deleted first, each with its own checks, so a sub-run that may not be
        ' deleted stops the deletion before this run's own rows are removed.
        For Each Run1 As DatabaseRun In GetSubRuns()
            Run1.DeleteFromDatabase()
        Next

        DeleteSubordinateTables()

        MyBase.DeleteFromDatabase()

    End Sub

    ''' <summary>
    ''' Queues background deletes of this run's rows in every run-owned table except Runs; the base
    ''' class removes the Runs row. Tables holding BLOBs are deleted in batches of 200 rows, all
    ''' others in batches of 5000.
    ''' </summary>
    Friend Sub DeleteSubordinateTables()


        For Each TableSpecification As FUTUREDatabase.DatabaseTableSpecification In Database.TableSpecifications
            If TableSpecification.EntriesBelongToRuns = True AndAlso TableSpecification.Name <> "Runs" Then
                Dim BufferSize As Integer
                If TableSpecification.ContainsBLOB Then
                    BufferSize = 200
                Else
                    BufferSize = 5000
                End If
                Database.SubmitBackgroundDelete(TableSpecification.Name _
                                                    , " WHERE  Run = '" & ID & "'" _
                                                    , BufferSize)
            End If

        Next


    End Sub

    ''' <summary>
    ''' Unlike DeleteFromDatabase, no checks are made. The base row is removed first, then the
    ''' sub-runs and then the subordinate tables.
    ''' </summary>
    Friend Overrides Sub DeleteFromDatabaseWithoutChecks()

        MyBase.DeleteFromDatabaseWithoutChecks()

        For Each Run1 As DatabaseRun In GetSubRuns()
            Run1.DeleteFromDatabaseWithoutChecks()
        Next
        DeleteSubordinateTables()

    End Sub
    ''' <summary>
    ''' Marks the run as frozen, approved by the current user, with confirmation cleared. The caller
    ''' needs write permission, and the run must not already be frozen. After the reload, the run's
    ''' write permission is False.
    ''' </summary>
    Friend Sub Freeze(Optional ByVal DescriptionOfApproval As String = "")
        Dim SQL As String

        If Frozen Then
            Err.Raise(7000, "Future.DatabaseRun.Freeze", "The run '" & Me.LongName & "' in the database '" & Database.Address & "' is already frozen")
        End If
        If Not WritePermission Then
            Err.Raise(7000, "Future.DatabaseRun.Freeze", "You do not have write permission for the run '" & Me.LongName & "' in the database '" & Database.Address & "' and so cannot freeze it")
        End If

        ' Freezing always clears any earlier confirmation, so ConfirmFreezing must follow each new
        ' freeze. The confirmation date is set to today even though nothing is confirmed yet.
        SQL = "UPDATE Runs SET FrozenFlag = -1 , " _
            & "ApprovedAndFrozenBy ='" & Replace(FutureApp.UserName, "'", "''") & "', " _
            & "DateOfApproval = " & Database.FormatDateForSQL(Today) & ", " _
            & "ConfirmedFlag = 0 , " _
            & "ConfirmedBy = '', " _
            & "DateOfConfirmation = " & Database.FormatDateForSQL(Today) & ", " _
            & "DescriptionOfApproval = '" & Replace(DescriptionOfApproval, "'", "''") _
            & "' WHERE Run ='" & ID & "'"
        Database.Execute(SQL, True)
        ReadRunProperties()

    End Sub
    ''' <summary>
    ''' Only an administrator may unfreeze. The approver and confirmer are cleared, both dates are
    ''' set to today, and the given description replaces the stored one.
    ''' </summary>
    Friend Sub Unfreeze(Optional ByVal DescriptionOfApproval As String = "")

        Dim SQL As String

        If Not Database.Administrator Then
            Err.Raise(7000, "Future.DatabaseRun.Unfreeze", "You do not have administrator privileges for the database '" & Database.Address & "', and so cannot unfreeze the run '" & Me.LongName & "'")
        End If

        SQL = "UPDATE Runs SET FrozenFlag = 0 , " _
            & "ApprovedAndFrozenBy ='', " _
            & "DateOfApproval = " & Database.FormatDateForSQL(Today) & ", " _
            & "ConfirmedFlag = 0 , " _
            & "ConfirmedBy = '', " _
            & "DateOfConfirmation = " & Database.FormatDateForSQL(Today) & ", " _
            & "DescriptionOfApproval = '" & Replace(DescriptionOfApproval, "'", "''") _
            & "' WHERE Run ='" & Trim$(ID) & "'"

        Database.Execute(SQL, True)
        ReadRunProperties()

    End Sub

    ''' <summary>
    ''' Clears the lock columns. A user other than the lock's owner needs administrator rights,
    ''' unless PrivilegeNotRequired is passed, as CreateCopy does. The names are compared ignoring
    ''' case.
    ''' </summary>
    Friend Sub RemoveLock(Optional ByVal PrivilegeNotRequired As Boolean = False)

        ' Removes the lock

        If NameOfUserLockingRun.ToUpper <> FutureApp.UserName.ToUpper Then
            ' An unlocked run has a blank lock name, which does not match the user. So a
            ' non-administrator calling this on an unlocked run also gets the exception.
            If Database.Administrator = False And PrivilegeNotRequired = False Then
                Throw New ApplicationException("Insufficient privileges to remove the lock on the run " _
                                               & Name)

            End If
        End If

        Dim SQL As String = "UPDATE Runs SET NameOfUserLockingRun = NULL" _
                    & " , DateTimeRunLocked = NULL" _
                & " WHERE Run = '" & ID & "'"

        ' The field is cleared before the update and is then refreshed by the reread, which reads
        ' NULL back as the sentinel date.
        m_DateTimeRunLocked = Date.MinValue
        Database.Execute(SQL, True)
        ReadRunProperties()
        ' The folder is refreshed so that lock indicators in folder views are updated.
        ParentFolder.RequireRefreshOfContents()

    End Sub

    ''' <summary>
    ''' A model counts as used if any of its forecast sub-runs is referenced by another run. A
    ''' scenario is never counted as used. Every other run checks its own references.
    ''' </summary>
    Public ReadOnly Property IsUsedAsInputToOtherRuns() As Boolean
        Get
            ' Checks if this Run is used as input by any other scenario or forecast or spectre
            ' Returns true if it is used as input

            Select Case Me.RunType
                Case RunTypes.Model
                    For Each Run1 As DatabaseRun In GetProfileRuns()
                        If Run1.NumberOfRunsUsingMeAsInput > 0 Then
                            Return True
                        End If
                    Next
                    Return False

                Case RunTypes.Scenario
                    Return False
            End Select

            If NumberOfRunsUsingMeAsInput > 0 Then
                Return (True)
            Else
                Return (False)
            End If

        End Get
    End Property

    ''' <summary>
    ''' Only models, scenarios and runs of unknown type can be backup copies. Any other type returns
    ''' False even if the stored flag is set.
    ''' </summary>
    Public ReadOnly Property IsBackupCopy() As Boolean
        Get
            If Not (RunType = RunTypes.Model Or RunType = RunTypes.Scenario Or RunType = RunTypes.Unknown) Then Return False

            Return m_IsBackupCopy

        End Get
    End Property

    Public ReadOnly Property IsSpectre() As Boolean
        Get

            If (m_RunType = RunTypes.Spectre Or m_RunType = RunTypes.HistoricalSpectre Or m_RunType = RunTypes.WellTestSpectre) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    ''' A forecast is deleted instead of backed up. A model is renamed with a suffix built from its
    ''' last-modified time, and its well membership is deleted. A model or scenario is then moved to
    ''' the current backup folder and flagged as a backup. The return in the forecast branch means a
    ''' forecast never reaches the sub-run loop.
    ''' </summary>
    Public Sub MoveToBackup()

        Dim BackupName As String
        Dim SQL As String

        If RunType = RunTypes.Forecast Then

            DeleteFromDatabase()
            Return

        Else

            If RunType = RunTypes.Model Then
                ' The timestamp suffix keeps successive backups of the same model apart within the
                ' backup folder.
                BackupName = Name & "_Backup_" & ToFUTUREStoredDateAndTimeFormat(DateLastModified)

                Me.DeleteWellMembership()

            Else
                BackupName = Name
            End If


            ' LongName is set to NULL, and the previous name is saved so the run can be shown
            ' under its original name when restored.
            SQL = "UPDATE Runs SET FolderID = " _
                & Database.GetCurrentBackupSubFolder.ID _
                & ", BackupCopy = -1, " _
                & "RunNamePriorToBackupOrDelete = '" & Replace(Me.Name, "'", "''") _
                & "', RunName = '" & Replace(BackupName, "'", "''") _
                & "', LongName = NULL WHERE Run = '" _
                & Replace(ID, "'", "''") & "'"
            Database.Execute(SQL, True)
            m_IsBackupCopy = True

        End If

        ' Sub-runs are backed up after their parent. A model's forecasts are deleted and its
        ' scenarios move to the backup folder under their own names.
        For Each db As DatabaseRun In GetSubRuns()
            db.MoveToBackup()
        Next

    End Sub

    ''' <summary>
    ''' Walks the previous versions in IndexNumber order and returns the first that is not a backup
    ''' copy. If none is found the function ends without assigning a value and returns Nothing.
    ''' </summary>
    Public Function GetFirstNonBackupDBRun() As DatabaseRun

        For Each DBRun As DatabaseRun In GetPreviousVersions()
            If DBRun.IsBackupCopy = False Then
                Return DBRun
            End If
        Next

    End Function
    ''' <summary>
    ''' The previous versions as run objects, in IndexNumber order. IDs with no matching run in the
    ''' database are skipped, so the list may be shorter than GetPreviousVersionsList.
    ''' </summary>
    Public Function GetPreviousVersions() As List(Of DatabaseRun)

        Dim oldID As String
        Dim ODB As DatabaseRun
        Dim SQL As String
        Dim RS As FutureRecordSet

        GetPreviousVersions = New List(Of DatabaseRun)
        SQL = "SELECT * FROM PreviousVersionsOfRuns" _
                & " WHERE  Run = '" & ID & "'" _
                & " ORDER by IndexNumber"

        RS = Database.OpenReadOnlyRecordSet(SQL)
        If RS.EOF = False Then
            RS.MoveFirst()

            Do While RS.EOF = False
                oldID = RemoveDBNullsFromString(RS.Fields("PreviousVersion").Value, "")
                ODB = Database.DatabaseRunFromId(oldID)
                If Not ODB Is Nothing Then
                    GetPreviousVersions.Add(ODB)
                End If
                RS.MoveNext()
            Loop

        End If

        RS.Close()
        RS = Nothing

    End Function

    ''' <summary>
    ''' Keeps every non-blank ID, even one whose run no longer exists in the database.
    ''' </summary>
    Public Function GetPreviousVersionsList() As List(Of String)

        ' Returns the list of previous versions as IDs, not as databaseruns

        Dim oldID As String
        Dim SQL As String
        Dim RS As FutureRecordSet

        GetPreviousVersionsList = New List(Of String)
        SQL = "SELECT * FROM PreviousVersionsOfRuns" _
                & " WHERE  Run = '" & ID & "'" _
                & " ORDER by IndexNumber"

        RS = Database.OpenReadOnlyRecordSet(SQL)
        If RS.EOF = False Then
            RS.MoveFirst()

            Do While RS.EOF = False
                oldID = RemoveDBNullsFromString(RS.Fields("PreviousVersion").Value, "")
                If Not String.IsNullOrWhiteSpace(oldID) Then
                    GetPreviousVersionsList.Add(oldID)
                End If
                RS.MoveNext()
            Loop

        End If

        RS.Close()
        RS = Nothing

    End Function

    ''' <summary>
    ''' These three setters change only the object. The stored type text is written later by
    ''' WriteSpectrePropertiesToDB.
    ''' </summary>
    Friend Sub SetRunTypetoHistoricalSpectre()
        m_RunType = RunTypes.HistoricalSpectre
    End Sub

    Friend Sub SetRunTypetoWellTestSpectre()
        m_RunType = RunTypes.WellTestSpectre
    End Sub

    Friend Sub SetRunTypetoSpectre()
        m_RunType = RunTypes.Spectre
    End Sub

    ''' <summary>
    ''' Queues a background delete of this run's well membership rows in batches of 4000.
    ''' </summary>
    Public Sub DeleteWellMembership()
        ' Deletes the well membership tables

        Database.SubmitBackgroundDelete("WellsFlowingToNodeOrGroup" _
                                            , " WHERE  Run = '" & ID & "'" _
                                            , 4000)

    End Sub
    Public Sub DeleteFlowPressureData()
        ' Deletes the flow pressure data

        Dim TableName As String
        ' Formats above 464 keep flow-pressure data in FlowPressureArrays; earlier ones use
        ' FlowPressureData. Both are deleted in batches of 200 rows.
        If DBformat > 464 Then
            TableName = "FlowPressureArrays"
        Else
            TableName = "FlowPressureData"
        End If

        Database.SubmitBackgroundDelete(TableName _
                                        , " WHERE  Run = '" & ID & "'" _
                                        , 200)


    End Sub

    ''' <summary>
    ''' Deletes profiles at once rather than in the background. A blank name removes every entity's
    ''' profile. The uncompressed table is always cleared; the compressed one is cleared only when
    ''' the run uses compressed profiles.
    ''' </summary>
    Public Sub DeleteProfiles(Optional ByVal WhereNameIs As String = "")
        ' Deletes the profiles in the run

        Dim SQL As String = "DELETE FROM CumulativesandPressures" _
            & " WHERE Run = '" & ID & "' "

        If WhereNameIs <> "" Then SQL = SQL & " AND Name = '" & Replace(WhereNameIs, "'", "''") & "'"

        Database.Execute(SQL, True)

        ' Compressed profiles

        If UseCompressedProfiles Then
            SQL = "DELETE FROM ProfileArrays" _
                & " WHERE Run = '" & ID & "' "

            If WhereNameIs <> "" Then SQL = SQL & " AND Name = '" & Replace(WhereNameIs, "'", "''") & "'"

            Database.Execute(SQL, True)

        End If


    End Sub


#Region "Handling of Shell Access Permissions"


    ''' <summary>
    ''' Pasting a scenario or forecast on its own returns Nothing; these move only together with
    ''' their model. Spectres are copied with the run when needed.
    ''' </summary>
    Public Overloads Overrides Function Paste(ByVal DestinationFolder As Folder) As DatabaseItem
        ' Standard public pastes from the user interface with option to paste scenarios if required

        Return Paste(DestinationFolder:=DestinationFolder, ApplyEvenToForecastsAndScenarios:=False, AlsoCopySpectresIfRequired:=True)

    End Function

    ''' <summary>
    ''' There are four cases. A scenario or forecast on its own is refused unless explicitly
    ''' allowed. Pasting to another database copies the run and its sub-runs, deleting the originals
    ''' after a cut. A cut within one database only changes the folder. A copy within one database
    ''' duplicates the run and its sub-runs.
    ''' </summary>
    Friend Overloads Function Paste(ByVal DestinationFolder As Folder,
                          ByVal ApplyEvenToForecastsAndScenarios As Boolean,
                          ByVal AlsoCopySpectresIfRequired As Boolean) As DatabaseItem


        Dim NewDbRun As DatabaseRun
        Dim SubDbRun As DatabaseRun
        Dim NewSubDbRuns As New List(Of DatabaseRun)


        If (RunType = RunTypes.Scenario Or RunType = RunTypes.Forecast) And
            ApplyEvenToForecastsAndScenarios = False Then
            ' If the parent run is flowing freely, then the subsidiary scenarios will be moved
            ' automatically with it. If not they are directly linked to the forecast on the
            ' service engine and cannot be moved
            Return Nothing
        ElseIf Database.Address <> DestinationFolder.Database.Address Then
            ' If the copy is to a different database, then the PasteCopy command is used
            NewDbRun = CType(CreateCopy(DestinationFolder, AlsoCopySpectresIfRequired, ""), DatabaseRun)
            For Each SubDbRun In GetSubRuns()

                ' When spectres are not to be copied, forecast sub-runs are left out as well.
                ' Scenarios are still copied.
                If AlsoCopySpectresIfRequired = False And SubDbRun.RunType = RunTypes.Forecast Then
                    'do nothing - avoid copying forecast
                Else

                    ' Each sub-run copy receives the new parent's ID, so CreateCopy relinks it to
                    ' the copied model rather than the original.
                    Dim SubRunCopy As DatabaseRun = CType(SubDbRun.CreateCopy(DestinationFolder, AlsoCopySpectresIfRequired, NewDbRun.ID), DatabaseRun)
                    ' Named from the copy ("Alpha - Copy_Base"), as Rename expects of a model's sub-runs.
                    If SubDbRun.Name.StartsWith(Name) AndAlso SubRunCopy IsNot Nothing Then SubRunCopy.Rename(NewDbRun.Name & SubDbRun.Name.Substring(Name.Length), False)

                    ' After a cut, each original sub-run is deleted once it has been copied, and
                    ' the parent is deleted after the loop.
                    If CutCopyStatus = CutCopyStates.ftCut Then
                        SubDbRun.DeleteFromDatabase()
                    End If

                End If

            Next
            If CutCopyStatus = CutCopyStates.ftCut Then
                DeleteFromDatabase()
            End If

            Return NewDbRun

        ElseIf CutCopyStatus = CutCopyStates.ftCut Then
            ' Otherwise a Cut-Paste simply involving a change to the parent folder

            ChangeParentFolder(DestinationFolder)

            ' A cut within one database moves the run and each sub-run to the new folder and keeps
            ' their IDs, so references from other runs stay valid.
            For Each SubDbRun In GetSubRuns()
                SubDbRun.ChangeParentFolder(DestinationFolder)
            Next


            Return Me

        Else
            ' Otherwise a copy-paste within a database

            NewDbRun = CType(CreateCopy(DestinationFolder), DatabaseRun)


            For Each run1 As DatabaseRun In GetSubRuns()
                If AlsoCopySpectresIfRequired = False And run1.RunType = RunTypes.Forecast Then
                    'do nothing - avoid copying forecast
                Else
                    Dim SubRunCopy As DatabaseRun = CType(run1.CreateCopy(DestinationFolder, AlsoCopySpectresIfRequired, NewDbRun.ID), DatabaseRun)
                    ' Named from the copy ("Alpha - Copy_Base"), as Rename expects of a model's sub-runs.
                    If run1.Name.StartsWith(Name) AndAlso SubRunCopy IsNot Nothing Then SubRunCopy.Rename(NewDbRun.Name & run1.Name.Substring(Name.Length), False)

                End If
            Next

            Return NewDbRun

        End If

    End Function
#End Region

    ''' <summary>
    ''' The setter changes only the field. The stored HistoricalSpectre column is written elsewhere,
    ''' and ReadPropertiesFromRecordSet reloads it.
    ''' </summary>
    Public Property HistoricalSpectreID() As String
        Get
            Return m_HistoricalSpectreID
        End Get
        Set(ByVal value As String)
            m_HistoricalSpectreID = value
        End Set
    End Property

    Public Property WellTestSpectreID() As String
        Get
            Return m_WellTestSpectreID
        End Get
        Set(ByVal value As String)
            m_WellTestSpectreID = value
        End Set
    End Property

    ''' <summary>
    ''' Resolved through the database on every access, not cached, so it reflects the current ID.
    ''' </summary>
    Public ReadOnly Property HistoricalSpectre() As DatabaseRun
        Get
            Return Database.DatabaseRunFromId(m_HistoricalSpectreID)
        End Get
    End Property

    Public ReadOnly Property WellTestSpectre() As DatabaseRun
        Get
            Return Database.DatabaseRunFromId(m_WellTestSpectreID)
        End Get
    End Property

End Class
