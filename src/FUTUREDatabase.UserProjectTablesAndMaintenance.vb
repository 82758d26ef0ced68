' Defines the schema of the user-group, asset, access-list, project, case, log and spreadsheet
' tables, and runs periodic database maintenance for FUTUREDatabase. Each Update...Table method
' builds a DatabaseTableSpecification, attaches ColumnSpecification objects to it and then calls
' UpdateDatabase; the StandardProjects one also seeds default rows afterwards. Maintenance starts
' at CarryOutMaintainenceIfRequired, which checks the interval and hands over to
' CarryOutMaintainence_Async. That method records the date, repairs folder parents, and then runs
' the cleanup steps in CarryOutMaintainence either on the calling thread (optionally followed by a
' SQL Server Compact shrink) or on a background thread. The backup folder ID is cached in
' m_BackupFolderID and the folder is created on first use if it is absent.
Imports FUTURE.Utilities
Imports EvvezoTaskDialog
Imports System.Collections.Concurrent
Imports System.Collections.Specialized

Partial Public Class FUTUREDatabase
    Inherits GenericWriteableDatabase

#Region "New Tables"
    '''<summary>Adds the UserGroups table</summary>
    Private Sub UpdateUserGroupsTable()
        ' The third constructor argument is False here. The tables built with True in this file
        ' are exactly the ones that define a "Run" column. Each column joins the table because
        ' aTable is passed to its ColumnSpecification constructor; the local variables are not
        ' read again.
        Dim aTable As DatabaseTableSpecification = New DatabaseTableSpecification(Me, "UserGroups", False)

        'Unique Identification
        Dim CustomerIDColumn As ColumnSpecification
        ' Autonumber key. ParentID below is a plain double rather than an autonumber, so its value
        ' is whatever the writer of the row supplies.
        CustomerIDColumn = New ColumnSpecification(aTable, FutureDataType.ftAutoNumber, "ID") 'Primary key
        Dim GroupNameColumn As ColumnSpecification
        GroupNameColumn = New ColumnSpecification(aTable, FutureDataType.ftString, "UserGroupName")
        GroupNameColumn.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple
        Dim ParentIDColumn As ColumnSpecification
        ParentIDColumn = New ColumnSpecification(aTable, FutureDataType.ftdouble, "ParentID")
        'Additional Information
        Dim CreatedBy As ColumnSpecification
        CreatedBy = New ColumnSpecification(aTable, FutureDataType.ftString, "CreatedBy")
        Dim LastModified As ColumnSpecification
        LastModified = New ColumnSpecification(aTable, FutureDataType.ftDate, "LastModified")
        Dim LastModifiedBy As ColumnSpecification
        LastModifiedBy = New ColumnSpecification(aTable, FutureDataType.ftString, "LastModifiedBy")

        ' UpdateDatabase applies the columns collected so far, so every ColumnSpecification must
        ' be constructed before this call.
        aTable.UpdateDatabase()
    End Sub

    '''<summary>Adds the UserGroupMembers table</summary>
    Private Sub UpdateUserGroupMembersTable()
        Dim aTable As DatabaseTableSpecification = New DatabaseTableSpecification(Me, "UserGroupMembers", False)

        Dim MemberIDColumn As ColumnSpecification
        MemberIDColumn = New ColumnSpecification(aTable, FutureDataType.ftAutoNumber, "ID") 'Primary key
        Dim UserGroupIDColumn As ColumnSpecification
        UserGroupIDColumn = New ColumnSpecification(aTable, FutureDataType.ftdouble, "UserGroupID")
        ' The index is on UserGroupID rather than on the autonumber, which suits fetching all
        ' member rows of one group.
        UserGroupIDColumn.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple
        Dim FutureUser As ColumnSpecification
        ' Members are held by user name as a string, one row per group/user pairing.
        FutureUser = New ColumnSpecification(aTable, FutureDataType.ftString, "FutureUser")

        aTable.UpdateDatabase()
    End Sub

    '''<summary>Adds the Assets table</summary>
    Private Sub UpdateAssetsTable()
        Dim aTable As DatabaseTableSpecification = New DatabaseTableSpecification(Me, "Assets", False)

        'Unique Identification
        Dim AssetIDColumn As ColumnSpecification
        AssetIDColumn = New ColumnSpecification(aTable, FutureDataType.ftAutoNumber, "ID") 'Primary key
        Dim AssetNameColumn As ColumnSpecification
        AssetNameColumn = New ColumnSpecification(aTable, FutureDataType.ftString, "AssetName")
        ' The index is on the name. AssetParent and the audit columns below are unindexed.
        AssetNameColumn.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple
        Dim AssetParentCol As ColumnSpecification
        AssetParentCol = New ColumnSpecification(aTable, FutureDataType.ftdouble, "AssetParent")
        Dim AssetTypeCol As ColumnSpecification
        AssetTypeCol = New ColumnSpecification(aTable, FutureDataType.ftString, "AssetType")
        Dim DateAddedCol As ColumnSpecification
        DateAddedCol = New ColumnSpecification(aTable, FutureDataType.ftDate, "DateAdded")
        Dim AddedByCol As ColumnSpecification
        AddedByCol = New ColumnSpecification(aTable, FutureDataType.ftString, "AddedBy")
        Dim AssetApprooverCol As ColumnSpecification
        AssetApprooverCol = New ColumnSpecification(aTable, FutureDataType.ftString, "AssetApprover")

        aTable.UpdateDatabase()
    End Sub

    '''<summary>Adds the AssetTypes table</summary>
    Private Sub UpdateAssetTypesTable()
        Dim aTable As DatabaseTableSpecification = New DatabaseTableSpecification(Me, "AssetTypes", False)

        'Unique Identification
        Dim AssetTypeCol As ColumnSpecification
        ' This table has no autonumber key; the AssetType string itself is the indexed column, and
        ' Description is a memo column for long text.
        AssetTypeCol = New ColumnSpecification(aTable, FutureDataType.ftString, "AssetType")
        AssetTypeCol.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple
        Dim DescriptionCol As ColumnSpecification
        DescriptionCol = New ColumnSpecification(aTable, FutureDataType.ftMemo, "Description")

        aTable.UpdateDatabase()
    End Sub

    '''<summary>Adds the EntityAccessList table</summary>
    Private Sub UpdateEntityAccessListTable()
        Dim aTable As DatabaseTableSpecification = New DatabaseTableSpecification(Me, "EntityAccessList", False)

        Dim AccessIDColumn As ColumnSpecification
        ' The key here is named AccessID, not ID as in the other autonumber tables, so queries on
        ' this table must use that name.
        AccessIDColumn = New ColumnSpecification(aTable, FutureDataType.ftAutoNumber, "AccessID") 'Primary key
        Dim EntityIDCol As ColumnSpecification
        EntityIDCol = New ColumnSpecification(aTable, FutureDataType.ftdouble, "EntityID")
        ' Each row pairs an entity (EntityID, EntityType) with a double group value and a
        ' user-name string. WritePermission is stored as a string, not a boolean.
        EntityIDCol.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple
        Dim FutureUserGroupCol As ColumnSpecification
        FutureUserGroupCol = New ColumnSpecification(aTable, FutureDataType.ftdouble, "FutureUserGroup")
        Dim FutureUserColl As ColumnSpecification
        FutureUserColl = New ColumnSpecification(aTable, FutureDataType.ftString, "FutureUser")
        Dim EntityTypeCol As ColumnSpecification
        EntityTypeCol = New ColumnSpecification(aTable, FutureDataType.ftString, "EntityType")
        Dim WritePermissionCol As ColumnSpecification
        WritePermissionCol = New ColumnSpecification(aTable, FutureDataType.ftString, "WritePermission")

        aTable.UpdateDatabase()
    End Sub

    '''<summary>Adds the Projects table</summary>
    Private Sub UpdateProjectsTable()
        ' True, like the other tables here that carry a Run column.
        Dim aTable As DatabaseTableSpecification = New DatabaseTableSpecification(Me, "Projects", True)

        Dim RunCol As ColumnSpecification
        RunCol = New ColumnSpecification(aTable, FutureDataType.ftString, "Run")
        ' Run takes the clustered-or-index-oriented requirement and Project takes the
        ' simple-or-index-oriented one; ProjectGroups and Cases use the same pairing.
        RunCol.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable
        Dim ProjCol As ColumnSpecification
        ProjCol = New ColumnSpecification(aTable, FutureDataType.ftString, "Project")
        ProjCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable
        Dim DescriptionCol As ColumnSpecification
        DescriptionCol = New ColumnSpecification(aTable, FutureDataType.ftString, "Description")
        Dim IndexNumberCol As ColumnSpecification
        IndexNumberCol = New ColumnSpecification(aTable, FutureDataType.ftInteger, "IndexNumber")
        Dim ProjectGroupColumn As ColumnSpecification
        ProjectGroupColumn = New ColumnSpecification(aTable, FutureDataType.ftString, "ProjectGroup")
        Dim ColorColumn As ColumnSpecification
        ColorColumn = New ColumnSpecification(aTable, FutureDataType.ftString, "Color")

        aTable.UpdateDatabase()
    End Sub

    ''' <summary>
    ''' Creates or updates the ProjectGroups table. It mirrors Projects, with ProjectGroup in place
    ''' of Project as the second indexed column.
    ''' </summary>
    Private Sub UpdateProjectGroupsTable()
        Dim aTable As DatabaseTableSpecification = New DatabaseTableSpecification(Me, "ProjectGroups", True)

        Dim RunCol As ColumnSpecification
        RunCol = New ColumnSpecification(aTable, FutureDataType.ftString, "Run")
        RunCol.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable
        Dim ProjectGroupColumn As ColumnSpecification
        ProjectGroupColumn = New ColumnSpecification(aTable, FutureDataType.ftString, "ProjectGroup")
        ProjectGroupColumn.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable
        Dim DescriptionCol As ColumnSpecification
        DescriptionCol = New ColumnSpecification(aTable, FutureDataType.ftString, "Description")
        Dim IndexNumberCol As ColumnSpecification
        IndexNumberCol = New ColumnSpecification(aTable, FutureDataType.ftInteger, "IndexNumber")
        Dim ColorColumn As ColumnSpecification
        ColorColumn = New ColumnSpecification(aTable, FutureDataType.ftString, "Color")

        aTable.UpdateDatabase()
    End Sub

    '''<summary>Adds the StandardProjects table</summary>
    Private Sub UpdateStandardProjectsTable()
        Dim aTable As DatabaseTableSpecification = New DatabaseTableSpecification(Me, "StandardProjects", False)

        'Unique Identification
        Dim ProjectIdColumn As ColumnSpecification
        ProjectIdColumn = New ColumnSpecification(aTable, FutureDataType.ftAutoNumber, "ID") 'Primary key
        Dim ProjectNameColumn As ColumnSpecification
        ProjectNameColumn = New ColumnSpecification(aTable, FutureDataType.ftString, "StandardProjectName")
        ProjectNameColumn.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple
        Dim CalcTypeColumn As ColumnSpecification
        CalcTypeColumn = New ColumnSpecification(aTable, FutureDataType.ftInteger, "CalculationType")
        Dim ProjColumn As ColumnSpecification
        ProjColumn = New ColumnSpecification(aTable, FutureDataType.ftString, "Project")
        Dim IndexNumberColumn As ColumnSpecification
        IndexNumberColumn = New ColumnSpecification(aTable, FutureDataType.ftInteger, "IndexNumber")

        ' UpdateDatabase must run first so that the table exists before FillWithStandardProjects
        ' queries it and inserts into it.
        aTable.UpdateDatabase()

        FillWithStandardProjects()
    End Sub

    ''' <summary>
    ''' Creates or updates the LogEntries table. Unlike Projects, Run uses the clustered-or-simple
    ''' requirement, and SessionID is the second indexed column.
    ''' </summary>
    Private Sub UpdateLogEntriesTable()
        Dim aTable As DatabaseTableSpecification = New DatabaseTableSpecification(Me, "LogEntries", True)

        Dim RunColumn As ColumnSpecification
        RunColumn = New ColumnSpecification(aTable, FutureDataType.ftString, "Run")
        RunColumn.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple
        Dim SessionIDColumn As ColumnSpecification
        SessionIDColumn = New ColumnSpecification(aTable, FutureDataType.ftString, "SessionID")
        SessionIDColumn.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable
        Dim DateTimeOfEntryColumn As ColumnSpecification
        DateTimeOfEntryColumn = New ColumnSpecification(aTable, FutureDataType.ftDate, "DateTimeOfEntry")
        Dim TextOfEntryColumn As ColumnSpecification
        ' Memo type allows entry text longer than a normal string column.
        TextOfEntryColumn = New ColumnSpecification(aTable, FutureDataType.ftMemo, "TextOfEntry")
        Dim EntryTypeColumn As ColumnSpecification
        EntryTypeColumn = New ColumnSpecification(aTable, FutureDataType.ftString, "EntryType")
        Dim TimeStepStartColumn As ColumnSpecification
        TimeStepStartColumn = New ColumnSpecification(aTable, FutureDataType.ftDate, "TimeStepStart")
        Dim EntityNameColumn As ColumnSpecification
        EntityNameColumn = New ColumnSpecification(aTable, FutureDataType.ftString, "EntityName")
        Dim EntityTypeColumn As ColumnSpecification
        EntityTypeColumn = New ColumnSpecification(aTable, FutureDataType.ftString, "EntityType")

        aTable.UpdateDatabase()
    End Sub
    ''' <summary>
    ''' Creates or updates the Cases table. Run and CalculationCase follow the Projects indexing
    ''' pattern; the remaining columns are per-case boolean options and three double probability
    ''' values.
    ''' </summary>
    Private Sub UpdateCasesTable()
        Dim aTable As DatabaseTableSpecification = New DatabaseTableSpecification(Me, "Cases", True)

        Dim RunCol As ColumnSpecification
        RunCol = New ColumnSpecification(aTable, FutureDataType.ftString, "Run")
        RunCol.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable
        Dim CalcCaseCol As ColumnSpecification
        CalcCaseCol = New ColumnSpecification(aTable, FutureDataType.ftString, "CalculationCase")
        CalcCaseCol.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable
        Dim IsRollupCol As ColumnSpecification
        IsRollupCol = New ColumnSpecification(aTable, FutureDataType.ftBoolean, "IsRollup")
        Dim ParentCaseCol As ColumnSpecification
        ParentCaseCol = New ColumnSpecification(aTable, FutureDataType.ftString, "ParentStandardForecast")
        Dim DescriptionCol As ColumnSpecification
        DescriptionCol = New ColumnSpecification(aTable, FutureDataType.ftString, "Description")
        Dim ScenarioRunNameCol As ColumnSpecification
        ScenarioRunNameCol = New ColumnSpecification(aTable, FutureDataType.ftString, "ScenarioRunName")
        Dim IndexNumberCol As ColumnSpecification
        IndexNumberCol = New ColumnSpecification(aTable, FutureDataType.ftInteger, "IndexNumber")
        Dim KeepWorkSequenceCol As ColumnSpecification
        KeepWorkSequenceCol = New ColumnSpecification(aTable, FutureDataType.ftBoolean, "KeepWorkSequence")
        Dim OmitFromCalculationsCol As ColumnSpecification
        OmitFromCalculationsCol = New ColumnSpecification(aTable, FutureDataType.ftBoolean, "OmitFromCalculations")
        Dim IgnoreNodeConstraintsCol As ColumnSpecification
        IgnoreNodeConstraintsCol = New ColumnSpecification(aTable, FutureDataType.ftBoolean, "IgnoreNodeConstraints")
        Dim IgnorePowerAndGhgCol As ColumnSpecification
        IgnorePowerAndGhgCol = New ColumnSpecification(aTable, FutureDataType.ftBoolean, "IgnorePowerAndGhg")
        Dim IncrementalProfilesOutputCol As ColumnSpecification
        IncrementalProfilesOutputCol = New ColumnSpecification(aTable, FutureDataType.ftBoolean, "IncrementalProfilesOutput")
        Dim ReportImpactsFlagCol As ColumnSpecification
        ReportImpactsFlagCol = New ColumnSpecification(aTable, FutureDataType.ftBoolean, "ReportImpactsFlag")
        Dim WriteResultsToDbFlagCol As ColumnSpecification
        WriteResultsToDbFlagCol = New ColumnSpecification(aTable, FutureDataType.ftBoolean, "WriteResultsToDbFlag")
        Dim DurationsSumProbabilityCol As ColumnSpecification
        DurationsSumProbabilityCol = New ColumnSpecification(aTable, FutureDataType.ftdouble, "DurationsSumProbability")
        Dim RatesSumProbabilityCol As ColumnSpecification
        RatesSumProbabilityCol = New ColumnSpecification(aTable, FutureDataType.ftdouble, "RatesSumProbability")
        Dim ReservesSumProbabilityCol As ColumnSpecification
        ReservesSumProbabilityCol = New ColumnSpecification(aTable, FutureDataType.ftdouble, "ReservesSumProbability")
        Dim AllowIndividualScenariosCol As ColumnSpecification
        AllowIndividualScenariosCol = New ColumnSpecification(aTable, FutureDataType.ftBoolean, "AllowIndividualScenarios")
        aTable.UpdateDatabase()
    End Sub
    ''' <summary>
    ''' Creates or updates the CaseMembers table. Only Run is indexed; each row carries a
    ''' CalculationCase with ProjectGroup, Project and IndividualScenario strings.
    ''' </summary>
    Private Sub UpdateCaseMembersTable()
        Dim aTable As DatabaseTableSpecification = New DatabaseTableSpecification(Me, "CaseMembers", True)

        Dim RunCol As ColumnSpecification
        RunCol = New ColumnSpecification(aTable, FutureDataType.ftString, "Run")
        RunCol.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple
        Dim CalcCaseCol As ColumnSpecification
        CalcCaseCol = New ColumnSpecification(aTable, FutureDataType.ftString, "CalculationCase")
        Dim ProjectGroupCol As ColumnSpecification
        ProjectGroupCol = New ColumnSpecification(aTable, FutureDataType.ftString, "ProjectGroup")
        Dim ProjectCol As ColumnSpecification
        ProjectCol = New ColumnSpecification(aTable, FutureDataType.ftString, "Project")
        Dim ScenarioCol As ColumnSpecification
        ScenarioCol = New ColumnSpecification(aTable, FutureDataType.ftString, "IndividualScenario")

        aTable.UpdateDatabase()
    End Sub

#End Region

    ''' <summary>
    ''' Creates or updates the Spreadsheets table, which is keyed by a string ID, carries the
    ''' standard item columns and stores the file contents as a binary large object.
    ''' </summary>
    Private Sub UpdateSpreadsheetsTable()
        Dim aTable As DatabaseTableSpecification = New DatabaseTableSpecification(Me, "Spreadsheets", False)

        'Unique Identification
        Dim MainID As ColumnSpecification
        MainID = New ColumnSpecification(aTable, FutureDataType.ftString, "SpreadsheetID") 'Primary key
        MainID.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable
        ' The shared item columns are added right after the key, before the file-specific columns.
        AddStandardDatabaseItemColumnsTo(aTable)

        Dim FileExtension As ColumnSpecification
        FileExtension = New ColumnSpecification(aTable, FutureDataType.ftString, "FileExtension")
        Dim ExcelFile As ColumnSpecification
        ExcelFile = New ColumnSpecification(aTable, FutureDataType.ftBinaryLargeObject, "ExcelFile")

        aTable.UpdateDatabase()

        ' The finished specification is kept in SpreadsheetsMainTable for reuse. Because this
        ' assignment follows UpdateDatabase, the field is not set if that call throws.
        SpreadsheetsMainTable = aTable
    End Sub

    ''' <summary>
    ''' Seeds StandardProjects only when the table has no rows. Once any row exists, later calls
    ''' insert nothing, so repeated calls do not duplicate the defaults.
    ''' </summary>
    Public Sub FillWithStandardProjects()
        Dim SetProjList As New StringCollection
        Dim tmpRS As FutureRecordSet
        Dim aSql As String
        aSql = "SELECT DISTINCT StandardProjectName FROM StandardProjects"
        tmpRS = OpenReadOnlyRecordSet(aSql)
        ' EOF on the DISTINCT query means the table is completely empty; only then are the
        ' standard sets built and written.
        If tmpRS.EOF Then
            Call StandardProjectGroups.CreateStandardProjects()
            ' Two sets are written, indexes 0 and 1. Each row stores its set's name, one project
            ' and that project's position. For example, if set 0 holds three projects, they get
            ' IndexNumber 0, 1 and 2 under the same StandardProjectName.
            For j As Integer = 0 To 1
                For i As Integer = 0 To StandardProjectGroups.StdProjectsArray(j).GetUpperBound(0)
                    Dim anInsertion As New SqlInsertion(Me) With {.TableName = "StandardProjects"}
                    anInsertion.AddField("StandardProjectName", StandardProjectGroups.StdSetOfProjectsArray(j), FutureDataType.ftString)
                    anInsertion.AddField("Project", StandardProjectGroups.StdProjectsArray(j)(i), FutureDataType.ftString)
                    anInsertion.AddField("IndexNumber", i, FutureDataType.ftInteger)
                    ' Rows are submitted one at a time as they are built, not batched.
                    anInsertion.SubmitSingleRecordImmediately()
                Next i
            Next j
        End If
        tmpRS.Close()
    End Sub

    ''' <summary>
    ''' Uses the local year and month in the form "BACKUP_yyyy-MM". Every call within the same
    ''' calendar month returns the same name, which groups backups into one subfolder per month.
    ''' </summary>
    Friend ReadOnly Property NameOfBackUpSubFolder() As String
        Get
            Return "BACKUP_" & Now.ToString("yyyy-MM")
        End Get
    End Property

    ''' <summary>
    ''' Returns this month's subfolder under the main backup folder, reusing it if it exists and
    ''' otherwise constructing it under that parent.
    ''' </summary>
    Friend Function GetCurrentBackupSubFolder() As Folder
        Dim SubFolderName As String = NameOfBackUpSubFolder
        Dim MainBackupFolder As Folder = Nothing
        ' BackupFolderID creates the main folder when it cannot find one by name, so this throw is
        ' reached only when the resulting ID is not a key in Folders.
        If Not Folders.TryGetValue(BackupFolderID, MainBackupFolder) Then Throw New ApplicationException("Unable to find main backup folder in database '" & Address & "'. Please contact Evvezo - tel +00 00 0000 0000 or email support@vendor.example. ")
        GetCurrentBackupSubFolder = MainBackupFolder.SubFolderFromName(SubFolderName)
        If GetCurrentBackupSubFolder Is Nothing Then GetCurrentBackupSubFolder = New Folder(MainBackupFolder, SubFolderName)
    End Function


    ''' <summary>
    ''' Resolves the main backup folder ID lazily and caches it in m_BackupFolderID. Once the field
    ''' is non-empty, later reads return it without searching.
    ''' </summary>
    Public ReadOnly Property BackupFolderID() As String
        Get
            If String.IsNullOrEmpty(m_BackupFolderID) Then
                For Each BackupFolder As Folder In HeadFolder.Folders
                    ' Only direct children of HeadFolder are searched, with an exact,
                    ' case-sensitive name match; the first match wins.
                    If BackupFolder.Name = "EVVEZO BACKUP COPIES" Then
                        m_BackupFolderID = BackupFolder.ID
                        Exit For
                    End If
                Next
                If String.IsNullOrEmpty(m_BackupFolderID) Then
                    Dim NewBackupFolder = New Folder(HeadFolder, "EVVEZO BACKUP COPIES")
                    ' A newly created folder's ID is written to DatabaseProperties.BackupFolder
                    ' unquoted, before being cached.
                    Execute("UPDATE DatabaseProperties SET BackupFolder = " & NewBackupFolder.ID, True)
                    m_BackupFolderID = NewBackupFolder.ID
                End If
            End If
            Return m_BackupFolderID
        End Get
    End Property
    Public Property MaxPreviousVersionsToStore() As Integer
        Get
            Return 100
        End Get
        Set(ByVal value As Integer)
            ' A value of zero or less is rejected with a warning dialog, leaving both the field
            ' and the DatabaseProperties row unchanged.
            If value > 0 Then
                m_MaxPreviousVersionsToStore = value
                Execute("UPDATE DatabaseProperties SET NumberOfBackupCopiesToKeep = " & FormatValueForSQL(value, FutureDataType.ftInteger), True)
            Else
                EvvezoMessageBox.Show("Number of backup copies to keep must be greater than zero.", "Update Failed", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Entry point for periodic maintenance. It skips the undo database and any database maintained
    ''' within the last DaysBeforeMaintenanceRequired days.
    ''' </summary>
    Friend Sub CarryOutMaintainenceIfRequired()
        'Don't do this for Undo database:
        If Address = FutureApp.DBForUndoChanges_Address Then Exit Sub
        ' For example, with a threshold of 7 days and a last maintenance 6.5 days ago, TotalDays
        ' is 6.5 and the method exits; at 7.0 days or more, maintenance runs.
        If (Now - DateOfLastMaintenance).TotalDays < DaysBeforeMaintenanceRequired Then Exit Sub
        CarryOutMaintainence_Async()
    End Sub

    ''' <summary>
    ''' Despite its name, this method runs maintenance synchronously in two of its three branches;
    ''' only the background-thread branch returns before the cleanup finishes.
    ''' </summary>
    Friend Sub CarryOutMaintainence_Async()
        ' The date is written before any work starts, so a failure or an unfinished background run
        ' still counts as maintenance and is not retried until the interval passes again.
        WriteDateOfLastMaintenance()
        ' Folder repair always runs on the calling thread, before the branch choice.
        EnsureFolderStructureIsCorrect()
        'Add prompt to user if we wish to shrink database:
        If DatabaseType = Module1.DatabaseType.ftSqlServerCompact AndAlso My.Computer.FileSystem.GetFileInfo(Address).Length > 100000000 AndAlso
            EvvezoMsgBox("The database '" & Address & "' would benefit from shrinking, an operation that can take a few minutes. Do you wish to do this now?",
                             MsgBoxStyle.Question Or MsgBoxStyle.YesNo,
                             "Evvezo FUTURES") = MsgBoxResult.Yes Then
            ' Reached only for SQL Server Compact files over 100,000,000 bytes when the user
            ' answers Yes. The question is asked last in the AndAlso chain, so smaller or
            ' non-Compact databases never prompt. Cleanup runs on this thread here so that the
            ' shrink comes after its deletions.
            CarryOutMaintainence()
            ' Polls every 500 ms until the background deletion queue is idle, so space freed by
            ' queued deletions is there to be reclaimed by the shrink; this blocks the calling
            ' thread meanwhile.
            While IsProcessingBackgroundDeletionQueue
                System.Threading.Thread.Sleep(500)
            End While
            ' The engine is opened on the database file path and disposed right after Shrink.
            Dim aSqlServerEngine As System.Data.SqlServerCe.SqlCeEngine = New System.Data.SqlServerCe.SqlCeEngine("Data Source=" & Address)
            aSqlServerEngine.Shrink()
            aSqlServerEngine.Dispose()
        ElseIf BackgroundSqlThreadsToBeUsed Then
            ' IsBackground lets the process exit without waiting for this thread. The name
            ' includes the address so the thread can be told apart when several databases are
            ' maintained.
            Dim Maintainence As New Threading.Thread(AddressOf CarryOutMaintainence) With {.Name = "Background maintenance for database " & Address, .IsBackground = True}
            Maintainence.Start()
        Else
            ' Used when the shrink was not chosen and background SQL threads are disabled; cleanup
            ' then blocks the caller.
            CarryOutMaintainence()
        End If
    End Sub

    Private Sub CarryOutMaintainence()
        ' Steps run in sequence inside one Try, so an exception in any step is reported without
        ' rethrowing and the remaining steps are skipped until the next maintenance. Size
        ' calculation runs only when PriorDbFormat is 433 or later.
        Try
            'First calculate sizes of old runs
            If PriorDbFormat >= 433 Then CalculateSizeOfOldRuns()
            'Remove Old backups
            RemoveUnreferencedBackupRuns()
            'Remove orphaned data
            RemovedOrphanedData()
            ' Clears temporary string lists older than one day.
            RemoveOldTempStringLists()
            'Remove old flow-pressure data
            RemoveOldFlowPressureData()
            ' Runs last, after orphaned data and old flow-pressure data have been removed.
            RemoveWellMembershipFromBackupModels()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(False, ex, "", Nothing)
        Finally
            ' Runs whether the steps succeeded or failed, so a background run does not leave its
            ' connection open.
            CloseMainConnectionIfNotMainThread()
        End Try
    End Sub

    Friend Sub RemoveOldTempStringLists()
        ' The cutoff is the current time minus 24 hours, so rows created earlier than that are
        ' deleted and newer ones are kept for the next run.
        Execute("DELETE FROM TempStringLists WHERE DateCreated < " & FormatDateForSQL(Now.AddDays(-1)), False)
    End Sub


    ''' <summary>
    ''' Fills Runs.Size_MB where it is NULL by multiplying record counts by per-record size
    ''' constants. Errors are reported here rather than passed to CarryOutMaintainence, so the later
    ''' steps still run.
    ''' </summary>
    Private Sub CalculateSizeOfOldRuns()
        Try
            Dim aSQL As String
            Dim tbl As DataTable
            ' The inner join with the IS NULL filter limits the count to runs that already exist
            ' and still lack a size.
            aSQL = "SELECT CP.Run, COUNT(*) FROM CumulativesandPressures CP INNER JOIN Runs on CP.Run = Runs.Run WHERE Runs.Size_MB IS NULL GROUP BY CP.Run"
            tbl = OpenDataTable(aSQL, Nothing)
            For Each row As DataRow In tbl.Rows
                Dim Size_MB As Double
                ' For example, if a run has 20,000 rows and SizePerCumulativesAndPresuresRecord_MB
                ' were 0.0001, Size_MB would be 2.
                Size_MB = CDbl(row(1)) * SizePerCumulativesAndPresuresRecord_MB
                ' Single quotes in the run ID are doubled so the value stays a valid SQL string
                ' literal.
                Execute("UPDATE Runs SET Size_MB = " & FormatValueForSQL(Size_MB, FutureDataType.ftdouble) & " WHERE Run = '" & CStr(row(0)).Replace("'", "''") & "'", True)
            Next
            tbl.Dispose()
            ' Because the first pass already set Size_MB, this query only picks up runs that had
            ' no CumulativesandPressures rows, which are then sized by their well count. Runs with
            ' neither kind of row keep NULL and are queried again at the next maintenance.
            aSQL = "SELECT GUIWells.Run, COUNT(*) FROM GUIWells INNER JOIN Runs on GUIWells.Run = Runs.Run WHERE Runs.Size_MB IS NULL GROUP BY GUIWells.Run"
            tbl = OpenDataTable(aSQL, Nothing)
            For Each row As DataRow In tbl.Rows
                Dim Size_MB As Double
                Size_MB = CDbl(row(1)) * SizePerWell_MB
                Execute("UPDATE Runs SET Size_MB = " & FormatValueForSQL(Size_MB, FutureDataType.ftdouble) & " WHERE Run = '" & CStr(row(0)).Replace("'", "''") & "'", True)
            Next
            tbl.Dispose()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(False, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Repairs folder rows: blank or NULL names get a placeholder name, and any folder whose ID is
    ''' neither the head folder nor one returned by GetAllSubFolders is moved under the head folder.
    ''' </summary>
    Friend Sub EnsureFolderStructureIsCorrect()
        Execute("UPDATE FutureFolders SET FolderName = 'RENAME_FolderNameWasBlank' WHERE FolderName = '' OR (FolderName IS NULL)", True)
        'Make sure that there are no folders who's parent is not either the head folder or another Folder:
        Dim ValidFolderIDs As String = "(" & HeadFolder.ID
        ' Builds an SQL list of IDs. For example, a head folder 1 with subfolders 5 and 9 gives
        ' "(1, 5, 9)", and every folder whose ID is outside that list gets FolderParent = 1.
        For Each f As Folder In HeadFolder.GetAllSubFolders
            ValidFolderIDs &= ", " & f.ID
        Next
        ValidFolderIDs &= ")"
        Execute("UPDATE FutureFolders SET FolderParent = " & HeadFolder.ID & " WHERE FolderID NOT IN " & ValidFolderIDs, True)
    End Sub

    ''' <summary>
    ''' Collects run IDs that appear in run-owned tables but have no matching row in Runs. Runs
    ''' itself is skipped because it is the reference for the join.
    ''' </summary>
    Private Function GetRunIdsOfOrphanedData() As HashSet(Of String)
        Dim aHashSet As New HashSet(Of String)
        For Each table As DatabaseTableSpecification In TableSpecifications
            If Not table.EntriesBelongToRuns Then Continue For
            If table.Name = "Runs" Then Continue For
            ' The LEFT JOIN keeps every row of the child table, and Runs.Run IS NULL keeps only
            ' those with no matching run.
            Dim aSQL = "SELECT DISTINCT Sub.Run AS MissingRun " &
            " FROM " & table.Name & " Sub LEFT JOIN Runs ON Sub.Run = Runs.Run" &
            " WHERE Runs.Run IS NULL"
            Dim dt As DataTable = OpenDataTable(aSQL, Nothing)
            For Each row As DataRow In dt.Rows
                ' The HashSet removes duplicates, so an ID orphaned in several tables is returned
                ' once.
                aHashSet.Add(CStr(row("MissingRun")))
            Next
        Next
        Return aHashSet
    End Function

    ''' <summary>
    ''' Deletes data for each orphaned run ID, but only after confirming that no Runs row exists for
    ''' it.
    ''' </summary>
    Private Sub RemovedOrphanedData()
        Dim aRun As DatabaseRun
        For Each runID As String In GetRunIdsOfOrphanedData()
            aRun = New DatabaseRun(Me)
            aRun.ReadPropertiesFromDatabase(runID)
            ' The ID is set on the object without writing a Runs row, so DeleteSubordinateTables
            ' can find the child rows for a run that no longer exists.
            If aRun.IsMissingFromDatabase Then
                aRun.SetIdInObjectButNotInDatabase(runID)
                aRun.DeleteSubordinateTables()
            Else
                ' A run that reads back as present contradicts the LEFT JOIN result; it is logged
                ' as a bug-type entry and its data is left in place.
                Utilities.WriteToLog("Warning - Database maintenance encountered problem with Run IDs. Please contact Evvezo - tel +00 00 0000 0000 or email support@vendor.example. ", False, Nothing, Utilities.LogEntry.EntryTypes.Bug)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Deletes well-membership rows for backup-copy Models. The inner join means only runs that
    ''' still have such rows are selected, so already-cleared runs drop out of later passes.
    ''' </summary>
    Private Sub RemoveWellMembershipFromBackupModels()
        Try
            ' BackupCopy is compared with -1, which is the integer value of True in Visual Basic.
            Dim SQL As String = "SELECT DISTINCT R.Run FROM Runs R INNER JOIN WellsFlowingToNodeOrGroup W ON R.Run = W.Run" &
                " WHERE R.RunType = 'Model' AND  R.BackupCopy = -1 "
            Dim tmpRS As FutureRecordSet = OpenReadOnlyRecordSet(SQL)
            If Not tmpRS.EOF Then
                tmpRS.MoveFirst()
                While Not tmpRS.EOF
                    ' A NULL Run value becomes an empty string; DatabaseRunFromId may then return
                    ' Nothing, and such rows are skipped.
                    Dim ID = RemoveDBNullsFromString(tmpRS.Fields("Run").Value, "")
                    Dim aRun = DatabaseRunFromId(ID)
                    If aRun IsNot Nothing Then aRun.DeleteWellMembership()
                    tmpRS.MoveNext()
                End While
            End If
            tmpRS.Close()
            tmpRS = Nothing
        Catch ex As Exception
            Utilities.ErrorsFromGUI(False, ex, "Problem with deletion of well membership data from old backup Models. Please contact Evvezo - tel +00 00 0000 0000 or email support@vendor.example. ", Nothing)
        End Try
    End Sub

    Private Sub RemoveOldFlowPressureData()
        Try
            'for each model older than a year, check is erases its data:
            Dim SQL As String = "SELECT Run FROM Runs WHERE RunType = 'Model' AND DateOfComputation < " & FormatDateForSQL(Now.AddDays(-400))
            ' Selects Models computed more than 400 days ago, which leaves a margin beyond a full
            ' year.
            Dim tmpRS As FutureRecordSet = OpenReadOnlyRecordSet(SQL)
            If Not tmpRS.EOF Then
                tmpRS.MoveFirst()
                While Not tmpRS.EOF
                    Dim ID = RemoveDBNullsFromString(tmpRS.Fields("Run").Value, "")
                    Dim aRun = DatabaseRunFromId(ID)
                    ' Backup copies and frozen Models are left untouched. The Or evaluates both
                    ' flags, so aRun must be non-Nothing first, which the AndAlso ensures.
                    If aRun IsNot Nothing AndAlso Not (aRun.IsBackupCopy Or aRun.Frozen) Then
                        For Each subRun As DatabaseRun In aRun.GetSubRuns
                            ' Only Forecast sub-runs have their flow-pressure data deleted; other
                            ' sub-run types and the Model itself keep theirs.
                            If subRun.RunType = DatabaseRun.RunTypes.Forecast Then
                                subRun.DeleteFlowPressureData()
                            End If
                        Next
                    End If
                    tmpRS.MoveNext()
                End While
            End If
            tmpRS.Close()
            tmpRS = Nothing
        Catch ex As Exception
            Utilities.ErrorsFromGUI(False, ex, "Problem with deletion of old flow-pressure data. Please contact Evvezo - tel +00 00 0000 0000 or email support@vendor.example. ", Nothing)
        End Try
    End Sub

End Class
