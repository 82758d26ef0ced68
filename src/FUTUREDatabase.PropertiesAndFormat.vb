Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports Microsoft.VisualBasic
Imports FutureUtilities
Imports System.Windows.Forms
Imports Syncfusion.WinForms.Controls
Imports EvvezoTaskDialog
Imports Syncfusion.XlsIO
Imports System.Data.Common
Imports System.Linq

Partial Public Class FUTUREDatabase
    Inherits GenericWriteableDatabase

    Public Function DatabaseFolderFromLongName(ByVal LongName As String) As Folder
        ' A name without the "DB:" prefix is taken as relative to the head folder. Example:
        ' "Fields\North\" becomes "DB:\Fields\North\" and splits into "DB:", "Fields", "North",
        ' "". The trailing empty element is dropped, so the loop walks "Fields" then "North". An
        ' empty name resolves to the head folder.
        If Left(LongName, 3) <> "DB:" Then LongName = "DB:\" & LongName
        Dim FoldersAlongPath() As String = LongName.Split("\"c)
        Dim UpperBoundFoldersAlongPath As Integer = FoldersAlongPath.GetUpperBound(0)
        If FoldersAlongPath(UpperBoundFoldersAlongPath) = "" Then
            UpperBoundFoldersAlongPath -= 1
        End If

        Dim FolderOnPathAlreadyFound As Folder 'This starts as the database's top folder, "DB:", then just progresses down the path as far as it can find each folder mentioned in LongName in
        FolderOnPathAlreadyFound = Me.HeadFolder

        ' Element 0 is always "DB:", which the head folder stands for, so matching starts at 1.
        ' Among sibling folders with the same name, the first one in Folders wins.
        For i = 1 To UpperBoundFoldersAlongPath
            Dim FolderInPath As Folder
            Dim FoundFileAlongPath As Boolean
            FoundFileAlongPath = False
            For Each FolderInPath In FolderOnPathAlreadyFound.Folders
                If FolderInPath.Name = FoldersAlongPath(i) Then
                    FoundFileAlongPath = True
                    FolderOnPathAlreadyFound = FolderInPath
                    Exit For
                End If
            Next
            ' A missing folder is logged as information, not as an error, and Nothing is returned,
            ' so callers must check for it.
            If Not FoundFileAlongPath Then
                WriteToLog("In database '" & Address & "', cannot find '" & LongName & "' since there is no folder '" & FoldersAlongPath(i) & "' in folder '" & FolderOnPathAlreadyFound.LongName & "'", False, Nothing, Utilities.LogEntry.EntryTypes.Information)
                Return Nothing
            End If
        Next
        Return FolderOnPathAlreadyFound

    End Function
    ''' <summary>
    ''' Drops the last path element. Example: "DB:\Fields\North\Run1" gives "DB:\Fields\North". A
    ''' name with no backslash gives "", which resolves to the head folder, and Nothing gives
    ''' Nothing.
    ''' </summary>
    Public Function DatabaseFolderFromLongNameOfItemWithin(ByVal LongName As String) As Folder
        If LongName Is Nothing Then Return Nothing
        Dim LongNameOfParentFolder As String
        Dim IndexOfLastBackslash As Integer
        IndexOfLastBackslash = LongName.LastIndexOf("\", StringComparison.InvariantCulture)
        If IndexOfLastBackslash >= 0 Then
            LongNameOfParentFolder = LongName.Substring(0, IndexOfLastBackslash)
        Else 'the file is in the root of the AllRuns folder
            LongNameOfParentFolder = ""
        End If
        Return DatabaseFolderFromLongName(LongNameOfParentFolder)

    End Function

    Public Overrides ReadOnly Property ConnectionFailed() As Boolean
        Get
            ' A user without read access is reported as a failed connection, so callers that only
            ' check this property go no further with a database the user is not authorised for.
            Return MyBase.ConnectionFailed Or Not AllowRead
        End Get
    End Property

    Friend Overrides Sub Initialise()
        MyBase.Initialise()


        If Not MyBase.ConnectionFailed Then
            ' The schema update runs before the SqlInsertion objects are built and before the user
            ' is looked up in UserWindowsIDs.
            EnsureUpToDateFutureFormat()


            Dim EntityExample As Entity
            For Each EntityExample In FutureApp.EntityExampleInstances
                Dim newSqlInsertion As SqlInsertion = EntityExample.GetSqlInsertion(Me)
                If Not newSqlInsertion Is Nothing Then
                    ' Keyed by the example's runtime type; Dictionary.Add throws if two examples
                    ' share a type. Examples that return Nothing get no entry.
                    m_SqlInsertionsForProperties.Add(EntityExample.GetType, newSqlInsertion)
                End If
            Next

            SqlInsertionForWellMembership = EntityInModelWithForecastProfile.GetSqlInsertionForWellMembership(Me)
            SqlInsertionsForSubordinateProperties.Add(SqlInsertionForWellMembership)
            SqlInsertionForMembershipOfCategory = Category.GetSqlInsertionForMembershipOfCategory(Me)
            SqlInsertionsForSubordinateProperties.Add(SqlInsertionForMembershipOfCategory)
            SqlInsertionForMembershipOfForecast = ForecastDefinition.GetSqlInsertionForMembershipOfForecast(Me)
            SqlInsertionsForSubordinateProperties.Add(SqlInsertionForMembershipOfForecast)
            SqlInsertionForAdjustableTables = AdjustableTable.GetSqlInsertion(Me)
            SqlInsertionsForSubordinateProperties.Add(SqlInsertionForAdjustableTables)
            SqlInsertionForWorkItems = WorkItem.GetSqlInsertion(Me)
            SqlInsertionsForSubordinateProperties.Add(SqlInsertionForWorkItems)
            SqlInsertionForFlowRatePaymentTerms = FlowRatePaymentTerm.GetSqlInsertion(Me)
            SqlInsertionsForSubordinateProperties.Add(SqlInsertionForFlowRatePaymentTerms)

            UpdateAdminStatus()
            ' Leaving here skips the login date, ReadItems and the recent-folder list, so
            ' m_RecentFolderIDs stays Nothing for an unauthorised user.
            If Not AllowRead Then
                EvvezoMessageBox.Show("You have not been authorized to access this FUTURES Database. Please contact your database administrator.")
                Exit Sub
            End If

            ' Stamped only after the read-access check passes. With no WHERE clause it sets every
            ' row of DatabaseProperties.
            Execute("UPDATE DatabaseProperties SET DateOfLastFutureLogin = " & FormatDateForSQL(Now()), True)

            ReadItems()
            CarryOutMaintainenceIfRequired()
            ' One entry per RecentFolderTypes value, in enum order. Position 0 starts at the head
            ' folder and the rest start empty; for example, three enum values give HeadFolder.ID,
            ' "", "". HeadFolder must already be set by ReadItems.
            Dim NumberOfRecentFolderTypes As Integer = System.Enum.GetValues(GetType(RecentFolderTypes)).Length
            m_RecentFolderIDs = New StringCollection
            m_RecentFolderIDs.Add(Me.HeadFolder.ID) 'The one for RecentFolderTypes.ftFileOpening
            For i = 1 To NumberOfRecentFolderTypes - 1
                m_RecentFolderIDs.Add("")
            Next

        End If

    End Sub
    Friend Function GetSqlInsertionForLogEntries() As SqlInsertion

        ' Returns a new template on each call. Every field value starts as Nothing and is filled
        ' in by the caller for each entry.
        GetSqlInsertionForLogEntries = New SqlInsertion(Me)
        GetSqlInsertionForLogEntries.TableName = "LogEntries"
        GetSqlInsertionForLogEntries.AddField("DateTimeOfEntry", Nothing, FutureDataType.ftDate)
        GetSqlInsertionForLogEntries.AddField("Run", Nothing, FutureDataType.ftString)
        GetSqlInsertionForLogEntries.AddField("SessionID", Nothing, FutureDataType.ftString)
        GetSqlInsertionForLogEntries.AddField("TextOfEntry", Nothing, FutureDataType.ftMemo)
        GetSqlInsertionForLogEntries.AddField("EntryType", Nothing, FutureDataType.ftString)
        GetSqlInsertionForLogEntries.AddField("EntityName", Nothing, FutureDataType.ftString)
        GetSqlInsertionForLogEntries.AddField("EntityType", Nothing, FutureDataType.ftString)
        GetSqlInsertionForLogEntries.AddField("TimeStepStart", Nothing, FutureDataType.ftDate)
    End Function
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The guard turns a repeated Dispose into a no-op. The database is taken off
        ' FutureDatabasesInUse before the base disposal.
        If Not m_IsDisposed Then
            ' Dispose of managed resources here
            If Not FutureApp Is Nothing Then
                If FutureApp.FutureDatabasesInUse.Contains(Me) Then FutureApp.FutureDatabasesInUse.Remove(Me)
            End If

            MyBase.Dispose(disposing)
        End If
    End Sub

    Public Shared ReadOnly Property MaxDBformatToOpen() As Integer
        Get
            Return DURATION_OF_PAUSE_FOR_EXECUTEAFTER
        End Get
    End Property
    Public Shared ReadOnly Property MinDBformatToOpen() As Integer
        Get
            Return 20
        End Get
    End Property
    Public Shared ReadOnly Property DBformat() As Integer
        Get
            ' This format is written to DatabaseProperties after a successful upgrade. Raising it
            ' makes every database with a lower number run the table updates and be restamped on
            ' its next open.
            Return 593
        End Get
    End Property

    Public ReadOnly Property AllowRead() As Boolean
        Get
            Return m_AllowRead
        End Get
    End Property
    Public ReadOnly Property Administrator() As Boolean
        Get
            Return m_Administrator
        End Get
    End Property
    Public ReadOnly Property Approver() As Boolean
        Get
            Return m_Approver
        End Get
    End Property
    Public ReadOnly Property Endorser() As Boolean
        Get
            Return m_Endorser
        End Get
    End Property
    Public ReadOnly Property SubmitWellsPrivs() As Boolean
        Get
            Return m_SubmitWellsPrivs
        End Get
    End Property
    Public ReadOnly Property SubmitNodesPrivs() As Boolean
        Get
            Return m_SubmitNodesPrivs
        End Get
    End Property
    Public ReadOnly Property SubmitModificationsPrivs() As Boolean
        Get
            Return m_SubmitModificationsPrivs
        End Get
    End Property
    Public ReadOnly Property CalculatePrivs() As Boolean
        Get
            Return m_CalculatePrivs
        End Get
    End Property

    Friend ReadOnly Property DefaultFolderId() As String
        Get
            Return m_DefaultFolderId
        End Get
    End Property

    Public ReadOnly Property HeadFolder() As Folder
        Get
            Return m_HeadFolder
        End Get
    End Property


    Public Sub UpdateAdminStatus()

        Dim Rst As FutureRecordSet
        Dim FutureUser As String = FutureApp.UserName
        Dim Sql As String
        ' Both sides are upper-cased, so the match ignores case. Apostrophes are doubled, so
        ' O'Neil becomes 'O''NEIL' inside the literal. A new row keeps the name in its original
        ' case.
        Sql = "SELECT * FROM UserWindowsIDs WHERE UPPER(FutureUser) = '" & FutureUser.ToUpper.Replace("'", "''") & "'"
        Rst = OpenReadOnlyRecordSet(Sql)
        If Rst.EOF Then
            Dim UserIsNewToDatabase As Boolean
            UserIsNewToDatabase = False 'by default no new users are added to the database
            'Unless it is an existing database with no list of users, as for example when an existing database is initially opened after the introduction of this new part of the code concerned with users.
            If Not Me.PreventUnlistedUsers Then
                UserIsNewToDatabase = True
            Else
                'but do allow the first record to be added to an empty UserWindowsIDs table
                Rst.Close()
                Rst = Nothing
                Sql = "SELECT Count(FutureUser) as CountOfUser FROM UserWindowsIDs"
                Rst = OpenReadOnlyRecordSet(Sql)
                If CInt(Rst.Fields("CountOfUser").Value) < 1 Then
                    UserIsNewToDatabase = True 'becuase the count of number fo users is less than 1...
                End If
            End If

            ' A new user is stored with every privilege False; what they may do in this session
            ' comes from the counts below. With PreventUnlistedUsers set, only the first user of
            ' an empty table is added. Anyone else gets AllowRead False and leaves before the
            ' privilege checks run.
            If UserIsNewToDatabase Then
                'then add the new user to the UserWindowsIDs table
                Dim SqlInsertionNewUser As New SqlInsertion(Me)
                SqlInsertionNewUser.TableName = "UserWindowsIDs"
                SqlInsertionNewUser.AddField("FutureUser", FutureUser, FutureDataType.ftString)
                SqlInsertionNewUser.AddField("Administrator", False, FutureDataType.ftBoolean)
                SqlInsertionNewUser.AddField("Approver", False, FutureDataType.ftBoolean)
                'added "Endorser" capability 30 July 2018
                SqlInsertionNewUser.AddField("Endorser", False, FutureDataType.ftBoolean)
                SqlInsertionNewUser.AddField("SubmitWells", False, FutureDataType.ftBoolean)
                SqlInsertionNewUser.AddField("SubmitNodes", False, FutureDataType.ftBoolean)
                SqlInsertionNewUser.AddField("SubmitModifications", False, FutureDataType.ftBoolean)
                SqlInsertionNewUser.AddField("Calculate", False, FutureDataType.ftBoolean)
                SqlInsertionNewUser.SubmitSingleRecordImmediately()
                m_AllowRead = True

            Else
                m_AllowRead = False
                Rst.Close()
                Rst = Nothing
                Exit Sub
            End If
        Else
            ' If several rows match once upper-cased, only the first row's privileges are used.
            ' Null privilege fields count as False.
            Rst.MoveFirst()
            m_AllowRead = True
            m_Administrator = RemoveDBNullsFromBoolean(Rst.Fields("Administrator").Value, False)
            m_Approver = RemoveDBNullsFromBoolean(Rst.Fields("Approver").Value, False)
            'added "Endorser" capability 30 July 2018
            m_Endorser = RemoveDBNullsFromBoolean(Rst.Fields("Endorser").Value, False)
            m_SubmitWellsPrivs = RemoveDBNullsFromBoolean(Rst.Fields("SubmitWells").Value, False)
            m_SubmitNodesPrivs = RemoveDBNullsFromBoolean(Rst.Fields("SubmitNodes").Value, False)
            m_SubmitModificationsPrivs = RemoveDBNullsFromBoolean(Rst.Fields("SubmitModifications").Value, False)
            m_CalculatePrivs = RemoveDBNullsFromBoolean(Rst.Fields("Calculate").Value, False)
        End If
        Rst.Close()
        Rst = Nothing

        'If there are now NO records at all, then no Administrator, Approver, or Endorser
        'then this user must be allowed to issue one


        '' If the Administrator capability has not yet been acquired, then check whether there are any records that grant the  Administrator capeblility
        If Not Me.Administrator Then
            Sql = "SELECT Count(FutureUser) as CountOfUser FROM UserWindowsIDs WHERE Administrator <> 0 "
            Rst = OpenReadOnlyRecordSet(Sql)
            'If there are no records added that grant Administrator capability, then allow this user to gain it
            If CInt(Rst.Fields("CountOfUser").Value) < 1 Then
                m_Administrator = True
            End If
            Rst.Close()
            Rst = Nothing

        End If

        '' If the Approver capability has not yet been acquired, then check whether there are any records that grant the  Approver capeblility
        If Not Me.Approver Then
            Sql = "SELECT Count(FutureUser) as CountOfUser FROM UserWindowsIDs WHERE Approver <> 0 "
            Rst = OpenReadOnlyRecordSet(Sql)
            If CInt(Rst.Fields("CountOfUser").Value) < 1 Then
                m_Approver = True
            End If
            Rst.Close()
            Rst = Nothing
        End If

        '' If the Endorser capability has not yet been acquired, then check whether there are any records that grant the  Endorser capeblility
        If Not Me.Endorser Then
            Sql = "SELECT Count(FutureUser) as CountOfUser FROM UserWindowsIDs WHERE Endorser <> 0 "
            Rst = OpenReadOnlyRecordSet(Sql)
            If CInt(Rst.Fields("CountOfUser").Value) < 1 Then
                If Me.Approver Then
                    m_Endorser = True
                End If
            End If
            Rst.Close()
            Rst = Nothing
        End If

        '' If the SubmitWellsPrivs capability has not yet been acquired, then check whether there are any records that grant the  SubmitWellsPrivs capeblility
        If Not Me.SubmitWellsPrivs Then
            Sql = "SELECT Count(FutureUser) as CountOfUser FROM UserWindowsIDs WHERE SubmitWells <> 0 "
            Rst = OpenReadOnlyRecordSet(Sql)
            If CInt(Rst.Fields("CountOfUser").Value) < 1 Then
                m_SubmitWellsPrivs = True
            End If
            Rst.Close()
            Rst = Nothing
        End If

        '' If the SubmitNodesPrivs capability has not yet been acquired, then check whether there are any records that grant the  SubmitNodesPrivs capeblility
        If Not Me.SubmitNodesPrivs Then
            Sql = "SELECT Count(FutureUser) as CountOfUser FROM UserWindowsIDs WHERE SubmitNodes <> 0 "
            Rst = OpenReadOnlyRecordSet(Sql)
            If CInt(Rst.Fields("CountOfUser").Value) < 1 Then
                m_SubmitNodesPrivs = True
            End If
            Rst.Close()
            Rst = Nothing
        End If

        '' If the SubmitModificationsPrivs capability has not yet been acquired, then check whether there are any records that grant the  SubmitModificationsPrivs capeblility
        If Not Me.SubmitModificationsPrivs Then
            Sql = "SELECT Count(FutureUser) as CountOfUser FROM UserWindowsIDs WHERE SubmitModifications <> 0 "
            Rst = OpenReadOnlyRecordSet(Sql)
            If CInt(Rst.Fields("CountOfUser").Value) < 1 Then
                m_SubmitModificationsPrivs = True
            End If
            Rst.Close()
            Rst = Nothing
        End If

        '' If the CalculatePrivs capability has not yet been acquired, then check whether there are any records that grant the  CalculatePrivs capeblility
        If Not Me.CalculatePrivs Then
            Sql = "SELECT Count(FutureUser) as CountOfUser FROM UserWindowsIDs WHERE Calculate <> 0 "
            Rst = OpenReadOnlyRecordSet(Sql)
            If CInt(Rst.Fields("CountOfUser").Value) < 1 Then
                m_CalculatePrivs = True
            End If
            Rst.Close()
            Rst = Nothing
        End If

    End Sub

    Friend Sub EnsureUpToDateFutureFormat()

        ' Must run first, because GetDataBaseProperties reads DBformat, BackupFolder,
        ' DateOfLastMaintenance and LicenseCode from this table.
        UpdateDatabasePropertiesTable() 'This is the only table that must be updated before invoking CarryOutMaintenance
        UpdateRunsTable()
        GetDataBaseProperties() 'this ensures that m_PriorDBFormat gets set 

        ' Cases are tested in order. Above MaxDBformatToOpen raises, at or above DBformat needs no
        ' upgrade, and below MinDBformatToOpen raises. Anything from MinDBformatToOpen up to
        ' DBformat - 1 falls through and is upgraded by the table updates below. Err.Raise throws,
        ' so nothing after this runs for a rejected database.
        Select Case PriorDbFormat
            Case Is > MaxDBformatToOpen '20, 21, 22 not in use; 23 added to specify filling in of StartOfPeriodicRecurrencePayments; 24 added for recording result of status of calculations run by the Calculations task being run in the system tray)
                Err.Raise(vbObjectError + 7000, "Future.Database.EnsureUpToDateFutureFormat", "The database's FUTURES format number is " & PriorDbFormat & ". This is too new to be opened by your version of FUTURE. Please upgrade to a newer version of FUTURES or contact Evvezo Ltd for assistance.")
            Case Is >= DBformat
                'The database is up to date or, via CarryOutMaintenance, is in the process of being updated to the latest version
            Case Is < MinDBformatToOpen
                Err.Raise(vbObjectError + 7000, "Future.Database.EnsureUpToDateFutureFormat", "The database's FUTURES format number is " & PriorDbFormat & ". This is too old to be opened by your version of FUTURE. Please contact Evvezo Ltd for assistance.")
        End Select


        UpdateTimeStepsSpecificationsTable()
        UpdateGUIHCFieldsTable()
        UpdateGUINetworksTable()
        UpdateGUIReservoirsTable()
        UpdateGUIWellsTable()
        UpdateAdjustableTables()
        UpdateGUIPlannedChangesTable()
        UpdateGUIPlatformsTable()
        UpdateReportingGroupTable()
        UpdateWorkItemsTable()
        UpdateWorkSequencesTable()
        UpdateDependencyLinksTable()
        UpdateProjectsTable()
        UpdateProjectGroupsTable()
        UpdateCasesTable()
        UpdateCaseMembersTable()
        UpdateLogEntriesTable()
        UpdateRecurrentPaymentsTable()
        UpdatePaymentsMadeTable()
        UpdateFlowRatePaymentTermsTable()
        UpdateStandardProjectsTable()
        UpdatePreviousVersionsOfRunsTable()
        UpdateCumulativesAndPressuresTable()
        UpdateProfileArraysTable()
        UpdateProfileEntityTypesTable()
        UpdateFlowPressureDataTable()
        UpdateFlowPressureArrays()
        UpdateActivityImpactsTable()
        UpdatePipelineTables()
        UpdateExportForVOLTSTable()
        UpdateExportForPHDWinTable()

        UpdateUserWindowsIDsTable()
        UpdateRunAccessListsTable()
        UpdateFutureFoldersTable()
        UpdateUserGroupsTable()
        UpdateUserGroupMembersTable()
        UpdateAssetsTable()
        UpdateAssetTypesTable()
        UpdateEntityAccessListTable()
        UpdateWellsFlowingToNodeOrGroupTable()
        UpdateCategoryMembershipTable()
        UpdateSpreadsheetsTable()

        'Give the Entity subclases the opportunity to perform the necessary to update the database
        Dim EntityExample As Entity
        ' Entity subclasses update their own tables after the shared tables above have been
        ' updated.
        For Each EntityExample In FutureApp.EntityExampleInstances
            EntityExample.UpdateDatabaseSchema(Me)
        Next

        UpdateTempStringListsTable()
        UpdateImagesTable()


        'Update the schema for tables on the limits diagram form
        UpdateMapLabelsTable()
        UpdateMapContainerLabelsTable()
        UpdateGUIReservoirsContainersTable()

        ' Thrown before DBformat is written, so a failed upgrade leaves the stored format
        ' unchanged and the whole upgrade is attempted again on the next open.
        If ProblemsEncounteredInUpdatingFormat Then
            Throw New ApplicationException("Problems encountered when verifying database format for '" & Address & "'. Please contact Evvezo - tel +00 00 0000 0000 or email support@vendor.example. ")
        End If

        ' This only ever raises the stored format. A database already newer than DBformat but
        ' within MaxDBformatToOpen keeps its own number.
        If PriorDbFormat < DBformat Then Execute("UPDATE DatabaseProperties SET DBformat = " & DBformat.ToString, True)
        m_IsUpToDateInFormat = True

        'Note that not all updating can be carried out in this methods. Some updating requires access to the user profile wherein the folder
        'that is to receive is a particular special folder such as "My Documents". However, this code is in the FUTURE.Application project.
        'Such updating is carried out in a subprocess of MigrateDatabaseFromFolderAndMoveDbIfRequested.
    End Sub

    ''' <summary>
    ''' Each default row is inserted only when a query finds it missing, so repeated calls add
    ''' nothing new.
    ''' </summary>
    Private Sub CreateHeadFolderAndAssetGroupsEtcIfNeeded()

        Dim NewEntry As New SqlInsertion(Me)
        Dim HeadFolderId As Double
        Dim Rst As FutureRecordSet
        Dim Sql As String
        Sql = "SELECT FolderName, FolderID FROM FutureFolders WHERE FolderName = 'DB:'"
        Rst = OpenReadOnlyRecordSet(Sql)
        ' After inserting, the same query runs again to read the FolderID the database assigned.
        If Rst.EOF Then
            ' Add a record for the head folder "DB:"
            Rst.Close()
            Rst = Nothing
            Dim newSqlInsertion As SqlInsertion
            newSqlInsertion = New SqlInsertion(Me)
            newSqlInsertion.TableName = "FutureFolders"
            newSqlInsertion.AddField("FolderName", "DB:", FutureDataType.ftString)
            newSqlInsertion.AddField("FolderParent", -1.0, FutureDataType.ftdouble)
            newSqlInsertion.AddField("DateCreated", Now(), FutureDataType.ftDate)
            newSqlInsertion.AddField("LastModified", Now(), FutureDataType.ftDate)
            newSqlInsertion.SubmitSingleRecordImmediately()
        End If
        If Not Rst Is Nothing Then
            Rst.Close()
            Rst = Nothing
        End If

        Rst = OpenReadOnlyRecordSet(Sql)
        If Not Rst.EOF Then
            ' Runs with no folder are put into the head folder. Any other folder whose parent is
            ' -1 or Null becomes a child of it, so only "DB:" keeps -1 as its parent.
            HeadFolderId = Rst.Fields("FolderID").Value
            ' Change the FolderID field in runs which currently have no foldeR.
            Execute("UPDATE Runs SET FolderID = " & FormatValueForSQL(HeadFolderId, FutureDataType.ftdouble) & " WHERE FolderID IS Null", True)
            Execute("UPDATE FutureFolders SET FolderParent = " & FormatValueForSQL(HeadFolderId, FutureDataType.ftdouble) & " WHERE ((FolderParent = -1 AND FolderName <> 'DB:') OR (FolderParent IS Null))", True)

        End If
        Rst.Close()

        Sql = "SELECT ID FROM UserGroups WHERE UserGroupName = 'All Users'"
        Rst = OpenReadOnlyRecordSet(Sql)
        ' EOF and BOF together mean the query returned no rows.
        If Rst.EOF And Rst.BOF Then
            'Add the All Users user group with a parent ID of -1
            Dim newSqlInsertion As SqlInsertion
            newSqlInsertion = New SqlInsertion(Me)
            newSqlInsertion.TableName = "UserGroups"
            newSqlInsertion.AddField("UserGroupName", "All Users", FutureDataType.ftString)
            newSqlInsertion.AddField("ParentID", -1.0, FutureDataType.ftdouble)
            newSqlInsertion.AddField("CreatedBy", "System", FutureDataType.ftString)
            newSqlInsertion.SubmitSingleRecordImmediately()

        End If
        If Not Rst Is Nothing Then
            Rst.Close()
            Rst = Nothing
        End If

        'Add "All User Groups" user group.
        Sql = "SELECT ID FROM UserGroups WHERE UserGroupName = 'All User Groups'"
        Rst = OpenReadOnlyRecordSet(Sql)
        If Rst.EOF And Rst.BOF Then
            'Add the All User Groups user group with a parent ID of -1
            Dim newSqlInsertion As SqlInsertion
            newSqlInsertion = New SqlInsertion(Me)
            newSqlInsertion.TableName = "UserGroups"
            newSqlInsertion.AddField("UserGroupName", "All User Groups", FutureDataType.ftString)
            newSqlInsertion.AddField("ParentID", -1.0, FutureDataType.ftdouble)
            newSqlInsertion.AddField("CreatedBy", "System", FutureDataType.ftString)
            newSqlInsertion.AddField("LastModified", Now(), FutureDataType.ftDate)
            newSqlInsertion.AddField("LastModifiedBy", "System", FutureDataType.ftString)
            newSqlInsertion.SubmitSingleRecordImmediately()

        End If
        If Not Rst Is Nothing Then
            Rst.Close()
            Rst = Nothing
        End If


        ' Sql still holds the "All User Groups" query here, so AllUserID is the ID of "All User
        ' Groups". Every other group whose ParentID is -1 or Null is moved under that group, while
        ' both built-in groups keep -1 as their top-level marker.
        Rst = OpenReadOnlyRecordSet(Sql)
        If Not Rst.EOF Then
            Dim AllUserID As Double
            AllUserID = Rst.Fields("ID").Value
            'Change the ParentID field of all other user groups which have a ParentID of -1. "".
            Sql = "UPDATE UserGroups SET ParentID = " & FormatValueForSQL(AllUserID, FutureDataType.ftdouble) & ", LastModified = " & FormatDateForSQL(Now) & ", LastModifiedBy = 'System' WHERE ((ParentID = -1 AND UserGroupName <> 'All Users' AND UserGroupName <> 'All User Groups') OR (ParentID Is Null))"
            Execute(Sql, True)

        End If
        Rst.Close()

        'Assest "All Assets"
        Sql = "SELECT AssetName, ID FROM Assets WHERE AssetName = 'All Assets'"
        Rst = OpenReadOnlyRecordSet(Sql)
        If Rst.EOF And Rst.BOF Then
            Rst.Close()
            Rst = Nothing
            Dim newSqlInsertion As SqlInsertion
            newSqlInsertion = New SqlInsertion(Me)
            newSqlInsertion.TableName = "Assets"
            newSqlInsertion.AddField("AssetName", "All Assets", FutureDataType.ftString)
            newSqlInsertion.AddField("AssetParent", -1.0, FutureDataType.ftdouble)
            newSqlInsertion.AddField("AssetType", "Corporate", FutureDataType.ftString)
            newSqlInsertion.AddField("DateAdded", Now(), FutureDataType.ftDate)
            newSqlInsertion.AddField("AddedBy", "System", FutureDataType.ftString)
            newSqlInsertion.SubmitSingleRecordImmediately()
        End If
        If Not Rst Is Nothing Then
            Rst.Close()
            Rst = Nothing
        End If

        Rst = OpenReadOnlyRecordSet(Sql)
        If Not Rst.EOF Then
            ' Assets follow the same pattern: every asset other than "All Assets" whose parent is
            ' -1 or Null becomes a child of "All Assets".
            Execute("UPDATE Assets SET AssetParent = " & CStr(Rst.Fields("ID").Value) & " WHERE ((AssetParent = -1 AND AssetName <> 'All Assets') OR (AssetParent Is Null))", True)
        End If
        Rst.Close()

    End Sub

    Private Sub GetDataBaseProperties()

        Dim dt As DataTable
        Dim Sql As String

        ' First check that the database itself is in a compatible format.
        Sql = "SELECT * FROM DatabaseProperties"
        dt = MyBase.OpenDataTable(Sql, Nothing)
        ' Only the first row is read. The Write... methods below update DatabaseProperties without
        ' a WHERE clause and so set every row.
        If dt.Rows.Count > 0 Then 'There is at least one record in this one-record table.
            m_PriorDbFormat = RemoveDBNulls(dt.Rows(0).Item("DBformat"))
            m_BackupFolderID = RemoveDBNullsFromString(dt.Rows(0).Item("BackupFolder"), "")
            m_DateOfLastMaintenance = RemoveDBNullsFromDate(dt.Rows(0).Item("DateOfLastMaintenance"), #1/1/1900#)
            m_LicenseCode = RemoveDBNulls(dt.Rows(0).Item("LicenseCode"))
        Else
            Dim newSqlInsertion As SqlInsertion
            newSqlInsertion = New SqlInsertion(Me)
            newSqlInsertion.TableName = "DatabaseProperties"
            newSqlInsertion.AddField("DBformat", MinDBformatToOpen + 1, FutureDataType.ftInteger)
            newSqlInsertion.AddField("DateOfLastMaintenance", #1/1/1900#, FutureDataType.ftDate)
            newSqlInsertion.SubmitSingleRecordImmediately()
            m_PriorDbFormat = MinDBformatToOpen + 1
            m_BackupFolderID = ""
            m_DateOfLastMaintenance = #1/1/1900#
        End If

        ' This only sets the flag and never clears it. EnsureUpToDateFutureFormat also sets it
        ' after a successful upgrade.
        If PriorDbFormat >= DBformat Then
            'If the DBFormat is the same as the Future version in use, then flag IsUpToDateInFormat (otherwise this flag IsUpToDateInFormat remains false). 
            m_IsUpToDateInFormat = True
        End If
        dt.Dispose()
        dt = Nothing

    End Sub

    Friend Sub WriteDateTimeFoldersModified()
        Dim Sql As String
        Sql = "UPDATE DatabaseProperties SET FoldersLastModified = " & FormatDateForSQL(Now)
        Execute(Sql, True)

    End Sub

    Friend Sub WriteLicenceCodeToDb(LicenseCodeToWrite As Integer)
        Dim Sql As String
        Sql = "UPDATE DatabaseProperties SET LicenseCode = " & FormatValueForSQL(LicenseCodeToWrite, FutureDataType.ftInteger)
        Execute(Sql, True)
    End Sub
    Friend Sub WriteDateOfLastMaintenance()
        Dim Sql As String
        Sql = "UPDATE DatabaseProperties SET DateOfLastMaintenance = " & FormatDateForSQL(Now)
        Execute(Sql, True)

    End Sub

    Friend Function WriteTempStringListToDatabase(ByVal TempStringList As StringCollection) As String
        'This method is used to write a string collection, TempStringList of strings to database
        'The parent ListID column points to a row for each of the strings in the TempStringList 
        'Since each entry in table TempStringLists consists of a pair of values  (ListID, ListEntry) then the same ListID will be written for each value in the string list

        If TempStringList.Count = 0 Then
            Return ""
        Else
            Dim NewEntry As SqlInsertion
            NewEntry = New SqlInsertion(Me)
            NewEntry.TableName = "TempStringLists"
            Dim ListId As String = System.Guid.NewGuid.ToString
            NewEntry.AddField("ListId", ListId, FutureDataType.ftString)
            NewEntry.AddField("DateCreated", Now(), FutureDataType.ftDate)
            ' "Dummy" only gives the field an initial value. ChangeValue replaces it before each
            ' submit, and the same insertion object is reused for every row.
            NewEntry.AddField("ListEntry", "Dummy", FutureDataType.ftString)
            Dim StringInList As String
            For Each StringInList In TempStringList
                NewEntry.ChangeValue("ListEntry", StringInList)
                NewEntry.SubmitSingleRecordImmediately()
            Next
            Return ListId
        End If

    End Function

#Region "Updates to database format"

    ''' <summary>
    ''' DBformat is the only column given an index here.
    ''' </summary>
    Private Sub UpdateDatabasePropertiesTable()

        'Ensures that table structure (columns and indexing) is up to date

        Dim tbSpec As New DatabaseTableSpecification(Me, "DatabaseProperties", False)

        'Create the column if it is not already there.
        Dim newColSpec As New ColumnSpecification(tbSpec, FutureDataType.ftInteger, "DBformat")
        newColSpec.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple
        newColSpec = New ColumnSpecification(tbSpec, FutureDataType.ftString, "BackupFolder")
        newColSpec = New ColumnSpecification(tbSpec, FutureDataType.ftInteger, "NumberOfBackupCopiesToKeep")
        newColSpec = New ColumnSpecification(tbSpec, FutureDataType.ftDate, "FoldersLastModified") 'This is the last time a change was made to an attribute that required updating of the XML folder for a folder or item in it to be updated. This is not updated in response to a mere renaming of a file in future.
        newColSpec = New ColumnSpecification(tbSpec, FutureDataType.ftDate, "DateOfLastMaintenance") 'This is the most recent time when any maintenance has taken place; both the node tidy-up part and the expired records purging part.
        newColSpec = New ColumnSpecification(tbSpec, FutureDataType.ftDate, "DateOfLastFutureLogin") 'This is the most recent time when any Future user logged in.
        newColSpec = New ColumnSpecification(tbSpec, FutureDataType.ftInteger, "LicenseCode") 'This is added to, not altered from, imported databases. Every database created and administered by Future must possess a code which can be verified by dbCheckCode
        tbSpec.UpdateDatabase()

    End Sub


#End Region

End Class
