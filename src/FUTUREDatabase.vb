Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.IO
Imports FutureDataStructures.FutureDataClasses
Imports FutureDataStructures.FutureDataDefinitions
Imports FutureModificationsAndCalculations
Imports System.Reflection
Imports Microsoft.SqlServer
Imports System.Collections.Hashtable
Imports System.Collections.Specialized
Imports System.Threading
Imports System.Collections.Concurrent
Imports FUTUREThemeWinForms.Resources
Imports Microsoft.Data.SqlClient

Partial Public Class FUTUREDatabase
    Inherits GenericWriteableDatabase


    Private m_HeadFolder As Folder
    ''' <summary>
    ''' Set during ReadItems to the ID of the folder whose parent ID is "-1".
    ''' </summary>
    Private m_DefaultFolderId As String = ""
    Private m_DateHistoricalProductionLastUpdated As Date 'The date this was last updated in the database (must be here because in table properties, and not recorded on this object itself)
    Private m_TimeOfCheckOfDateHistoricalProductionLastUpdated As Date 'When the last check was carried out
    Private m_UpdateOfFoldersAlreadyInProgress As Boolean = False 'This is to prevent forever loops in case of programming error

    Private m_PriorDbFormat As Integer 'The version of database format it would have been possible to update to, as it was in this year

    Private m_DateOfLastMaintenance As Date 'The date at which the database was last maintained for very old records which are no longer needed (deleted more than 90 days ago)
    Private m_LicenseCode As Integer 'The version of FUTURES for which this database is licensed

    Public AlwaysUseAdminPrivilegesToForceDeletionOfWriteProtectedRuns As Boolean = False 'If false, verifiers do not have the right to write-protect runs

    'Read only detailed information specific to the current user on this database:
    Private m_AllowRead As Boolean = False
    Private m_Administrator As Boolean = False
    Private m_Approver As Boolean = False
    Private m_Endorser As Boolean = False
    Private m_SubmitWellsPrivs As Boolean = False
    Private m_SubmitNodesPrivs As Boolean = False
    Private m_SubmitModificationsPrivs As Boolean = False
    Private m_CalculatePrivs As Boolean = False
    Private m_MaxPreviousVersionsToStore As Integer 'How many previous versions of output information to keep

    Private m_BackupFolderID As String = ""
    Private m_IsUpToDateInFormat As Boolean 'True if database format and contents are up to date with latest version of FUTURE
    Friend ProblemsEncounteredInUpdatingFormat As Boolean = False 'Set to true if there was a problem updating the database format to the latest FUTURE version
    ''' <summary>
    ''' A collection of all folders
    ''' </summary>
    Private m_Folders As ConcurrentDictionary(Of String, Folder)
    ''' <summary>
    ''' The List of all runs in the database, once read
    ''' </summary>
    Private m_DatabaseRuns As New ConcurrentDictionary(Of String, DatabaseRun)
    ''' <summary>
    ''' The List of all pipelines in the database, once read
    ''' </summary>
    Private m_DatabasePipelines As New ConcurrentDictionary(Of String, DatabasePipeline)
    ''' <summary>
    ''' The List of all spreadsheets in the database, once read
    ''' </summary>
    Private m_DatabaseSpreadsheets As New ConcurrentDictionary(Of String, DatabaseSpreadsheet)
    ''' <summary>
    ''' The Collection of all images in the database, once read
    ''' </summary>
    Private m_DatabaseImages As New ConcurrentDictionary(Of String, DatabaseImage)

    Private m_IsFirstTimeDuplicatesEncountered As Boolean = True
    ''' <summary>
    ''' Compared with the requirement time below. While this is older, the next check forces a
    ''' synchronous reread.
    ''' </summary>
    Private m_TimeOfLastFoldersRefresh As Date = Nothing 'When folders and runs collections were last refreshed
    Private m_TimeOfLastRequirementForFoldersRefresh As Date = Nothing 'When latest request for refresh was made

    ''' <summary>
    ''' Serialises ReadItems across threads, so only one refresh builds and publishes the
    ''' collections at a time.
    ''' </summary>
    Private m_LockOnFoldersUpdate As New Object
    Private m_ThreadForReadItem_Async As Thread
    Private m_PreventUnlistedUsers As Boolean

    Friend RunsMainTable As DatabaseTableSpecification
    Friend PipelinesMainTable As DatabaseTableSpecification
    Friend SpreadsheetsMainTable As DatabaseTableSpecification
    Friend ImagesMainTable As DatabaseTableSpecification
    Friend FolderMainTable As DatabaseTableSpecification

    Public Const DaysToKeepUnreferencedBackUps As Double = 180
    Public Const DaysToKeepUnfrozenFlowPressureData As Double = 400
    Public Const DaysBeforeMaintenanceRequired As Double = 30

    Friend ReadOnly Property SizePerCumulativesAndPresuresRecord_MB() As Double
        Get
            ' This is the size in MB for each cumulatives and pressures record. For example,
            ' 10,000 records give about 4.7 MB.
            Return 0.00047
        End Get
    End Property
    ''' <summary>
    ''' Whether or not, only users on the database are authorised to use FUTURES; to be read from the head folder as FTRL content.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property PreventUnlistedUsers() As Boolean
        Get
            Return m_PreventUnlistedUsers
        End Get
    End Property
    Protected Overrides Function CreateADONETConnectionWithFtrl() As IDbConnection
        CreateADONETConnectionWithFtrl = MyBase.CreateADONETConnectionWithFtrl()
        ' The flag is updated only when FTRL content is present. Otherwise it keeps its previous
        ' value, which starts as False.
        If Ftrl_Content IsNot Nothing Then m_PreventUnlistedUsers = Ftrl_Content.PreventUnlistedUsers
    End Function

    Friend TableSpecifications As New System.Collections.Generic.List(Of DatabaseTableSpecification)
    Private m_SqlInsertionsForProperties As New Dictionary(Of Type, SqlInsertion)
    Default Friend ReadOnly Property SqlInsertionForWritingProperties(ForEntity As Entity) As SqlInsertion
        Get
            ' The lookup uses the exact runtime type. An entity whose type has no registered
            ' insertion makes the dictionary throw KeyNotFoundException.
            Return m_SqlInsertionsForProperties(ForEntity.GetType)
        End Get
    End Property
    Friend SqlInsertionForWellMembership As SqlInsertion
    Friend SqlInsertionForMembershipOfCategory As SqlInsertion
    Friend SqlInsertionForMembershipOfForecast As SqlInsertion
    Friend SqlInsertionForAdjustableTables As SqlInsertion
    Friend SqlInsertionForWorkItems As SqlInsertion
    Friend SqlInsertionForFlowRatePaymentTerms As SqlInsertion
    Friend SqlInsertionsForSubordinateProperties As New List(Of SqlInsertion)

    Private m_RecentFolderIDs As StringCollection

    ''' <summary>
    ''' Inserts all records into database
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub SubmitAllSqlInsertions()
        ' Property insertions for every entity type are submitted before any subordinate
        ' insertion.
        For Each KeepOpener In m_SqlInsertionsForProperties
            KeepOpener.Value.SubmitGroup()
        Next
        For Each OneInsertion In SqlInsertionsForSubordinateProperties
            OneInsertion.SubmitGroup()
        Next
    End Sub
    Friend ReadOnly Property SizePerWell_MB() As Double
        Get
            ' This is the size in MB for each well. For example, 5,000 wells give about 5 MB.
            Return 0.001
        End Get
    End Property


    Friend ReadOnly Property TimeOfLastFoldersAndRunsRefresh() As Date
        Get
            Return m_TimeOfLastFoldersRefresh
        End Get
    End Property
    Friend ReadOnly Property TimeOfLastRequirementForFoldersAndRunsRefresh() As Date
        Get
            Return m_TimeOfLastRequirementForFoldersRefresh
        End Get
    End Property
    Friend Shared ReadOnly Property FoldersRefreshInterval() As TimeSpan
        Get
            ' The user setting is in milliseconds. For example, 60000 gives a one-minute interval.
            Return TimeSpan.FromMilliseconds(Module1.MyFutureUserSettings.DatabaseFolderRefreshInterval)
        End Get
    End Property
    Public Sub New(ByVal DatabaseAddress As String)
        MyBase.New(DatabaseAddress)
    End Sub
    ''' <summary>
    ''' The version of database format it would have been possible to update to, as it was in this year
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PriorDbFormat() As Integer
        Get
            Return m_PriorDbFormat
        End Get
    End Property
    ''' <summary>
    ''' The time at which the database was last maintained for very old records which are no longer needed (deleted more than 90 days ago)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Useful to ensure maintenance carried out at least once a month even if FUTURES is on a permanent live database environement</remarks>
    Public ReadOnly Property DateOfLastMaintenance() As DateTime
        Get
            Return m_DateOfLastMaintenance
        End Get
    End Property
    Public ReadOnly Property LicenseCode() As Integer
        Get
            Return m_LicenseCode
        End Get
    End Property
    ''' <summary>
    ''' True if database format and contents are already fully up to date with latest version of FUTURES
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsUpToDateInFormat() As Boolean
        Get
            Return m_IsUpToDateInFormat
        End Get
    End Property

    ''' <summary>
    '''  The order in which user prefers to access Recent Folders
    ''' </summary>
    ''' <param name="recentFolderType"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RecentFolderID(ByVal recentFolderType As RecentFolderTypes) As String
        Get
            ' The StringCollection is indexed by the enum's integer value.
            Dim ReturnedID As String = m_RecentFolderIDs(recentFolderType)
            ' Len treats Nothing as 0, so a missing entry and an empty string both fall back.
            If Len(ReturnedID) = 0 Then
                'Give dialog recent folders first default if not found
                Select Case recentFolderType
                    ' Open-type dialogs fall back to OpenRun. Save-type dialogs fall back to
                    ' SaveRun, which falls back to OpenRun. OpenRun is in none of these lists, so
                    ' it ends at Case Else and the recursion stops there.
                    Case RecentFolderTypes.OpenPipeline, RecentFolderTypes.OpenSpectre, RecentFolderTypes.OpenTemplate, RecentFolderTypes.LoadHistoricalSpectre, RecentFolderTypes.OpenPlot, RecentFolderTypes.OpenImage
                        ReturnedID = RecentFolderID(RecentFolderTypes.OpenRun)
                    Case RecentFolderTypes.SaveTemplate, RecentFolderTypes.SaveSpectre, RecentFolderTypes.SavePipeline, RecentFolderTypes.ExportToExcel, RecentFolderTypes.ExportForVOLTS, RecentFolderTypes.ExportForPHDWin, RecentFolderTypes.SaveImage
                        ReturnedID = RecentFolderID(RecentFolderTypes.SaveRun)
                    Case RecentFolderTypes.SaveRun
                        ReturnedID = RecentFolderID(RecentFolderTypes.OpenRun)
                    Case Else
                        ' The last fallback is the entry at index 0, whatever type that is.
                        ReturnedID = m_RecentFolderIDs(0)
                End Select
            End If
            Return ReturnedID
        End Get
        Set(ByVal value As String) 'Set folder for next time a dialog is opened, to default it to the same one in recent dialog
            ' The value is stored under this type only. Types that fall back to it are not
            ' changed.
            m_RecentFolderIDs(recentFolderType) = value
        End Set
    End Property

    ''' <summary>
    ''' Reads all runs and folders from database if too many of them have been changed, if a folder has been moved or if enough time has passed
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CheckIfFoldersAndRunsNeedRefreshing(ByVal RefreshAsynchronously As Boolean)
        ' A pending change request always forces a synchronous read. Only a refresh that is due
        ' because the interval expired can be handed to a background thread.
        If m_TimeOfLastFoldersRefresh < m_TimeOfLastRequirementForFoldersRefresh Then
            'A change has been made - all folders sizes are to be recalculated(for all users) and then runs read
            ReadItems()
        ElseIf Now - m_TimeOfLastFoldersRefresh > FoldersRefreshInterval Then
            'And read in case new folders have been changed/created by another user
            If RefreshAsynchronously Then
                ReadItems_Async()
            Else
                ReadItems()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A collection of all folders
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Folders() As ConcurrentDictionary(Of String, Folder)
        Get
            Return m_Folders
        End Get
    End Property
    ''' <summary>
    ''' The Collection of all images in the database, once read
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property DatabaseImages() As ConcurrentDictionary(Of String, DatabaseImage)
        Get
         Return m_DatabaseImages
        End Get
    End Property
    ''' <summary>
    ''' The List of all spreadsheets in the database, once read
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property DatabaseSpreadsheets() As ConcurrentDictionary(Of String, DatabaseSpreadsheet)
        Get
            Return m_DatabaseSpreadsheets
        End Get
    End Property
    ''' <summary>
    ''' The List of all pipelines in the database, once read
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property DatabasePipelines() As ConcurrentDictionary(Of String, DatabasePipeline)
        Get
            Return m_DatabasePipelines
        End Get
    End Property
    ''' <summary>
    ''' The List of all runs in the database, once read
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property DatabaseRuns() As ConcurrentDictionary(Of String, DatabaseRun)
        Get
            Return m_DatabaseRuns
        End Get
    End Property
    Private Sub ReadItems_Async()
        If BackgroundSqlThreadsToBeUsed Then
            ' At most one background read runs at a time. A request made while one is alive is
            ' dropped, not queued; that read may already be past the point where it would loop for
            ' it.
            If m_ThreadForReadItem_Async Is Nothing OrElse Not (m_ThreadForReadItem_Async.IsAlive) Then
                m_ThreadForReadItem_Async = New Thread(AddressOf ReadItems)
                m_ThreadForReadItem_Async.Name = "Background read of Runs, Folders, Spreadsheets etc for database " & Address
                ' As a background thread, it does not keep the process alive on exit.
                m_ThreadForReadItem_Async.IsBackground = True
                m_ThreadForReadItem_Async.Start()
            Else
                'Nothing started as there is still another thread doing their job
            End If
        Else
            'Do a synchronous read (takes up to 260 msecs, depends on # runs which are foldered with currently live users)
            ReadItems()
        End If
    End Sub

    ''' <summary>
    ''' A null or empty ID returns Nothing even when a default is given. The default is used only
    ''' for a non-empty ID that is not in the dictionary.
    ''' </summary>
    Private Shared Function FolderFromId(ByVal FromDictionaryOfFolders As Dictionary(Of String, Folder), ByVal Id As String, ByVal DefaultIfNotFound As Folder) As Folder
        If (Id Is Nothing) Or (Id = "") Then
            Return Nothing
        Else
            Dim FromThisFolder As Folder = Nothing
            FromDictionaryOfFolders.TryGetValue(Id, FromThisFolder)
            Return If(FromThisFolder Is Nothing, DefaultIfNotFound, FromThisFolder)
        End If
    End Function
    ''' <summary>
    ''' True if another thread is in the process of refreshing the setup of runs and folders in this database
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property UpdateOfFoldersAlreadyInProgress() As Boolean
        Get
            Return m_UpdateOfFoldersAlreadyInProgress
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds folders and references to runs of folders
    ''' </summary>
    ''' <remarks>normally quick: only if many runs changed / path changed manually (update of registry) other computers do a full read of runs</remarks>
    Private Sub ReadItems()
        SyncLock m_LockOnFoldersUpdate 'To ensure no other thread is already in the process of updating this is completed
            Dim RS As FutureRecordSet = Nothing ' ADODB.Recordset
            Try
                ' The reread is skipped only when the last refresh is newer than the latest
                ' request and still inside the interval. Threads that waited on the lock while
                ' another thread refreshed return here without querying again.
                If m_TimeOfLastFoldersRefresh > m_TimeOfLastRequirementForFoldersRefresh And Now - m_TimeOfLastFoldersRefresh < FoldersRefreshInterval Then
                    'No need to refresh this as another process has already done so since latest request for folder refresh was made
                Else
                    ' SyncLock does not block a second entry from the thread that already holds
                    ' the lock, so this flag is what catches ReadItems being reached again from
                    ' inside itself on the same thread.
                    If m_UpdateOfFoldersAlreadyInProgress Then
                        Throw New ApplicationException("Error in FUTURES (recursive call of UpdateRunsandFolders). Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ")
                    Else
                        m_UpdateOfFoldersAlreadyInProgress = True
                        Dim timeOfStart As Date
                        Dim FoldersOnDatabase As ConcurrentDictionary(Of String, Folder)
                        Dim DatabaseRunsOnDatabase As ConcurrentDictionary(Of String, DatabaseRun)
                        Dim DatabasePipelinesOnDatabase As ConcurrentDictionary(Of String, DatabasePipeline)
                        Dim DatabaseSpreadsheetsOnDatabase As ConcurrentDictionary(Of String, DatabaseSpreadsheet)
                        Dim DatabaseImagesOnDatabase As ConcurrentDictionary(Of String, DatabaseImage)
                        Dim ThisItemFolder As Folder
                        ' Everything is built into fresh local dictionaries and published only
                        ' after the loop. Readers keep seeing the previous complete tree while
                        ' this one is half built.
                        Do
                            ' If a refresh is requested after this pass starts, the loop condition
                            ' sees a requirement newer than timeOfStart and the whole read runs
                            ' again from empty collections.
                            timeOfStart = Now
                            FoldersOnDatabase = New ConcurrentDictionary(Of String, Folder)
                            DatabaseRunsOnDatabase = New ConcurrentDictionary(Of String, DatabaseRun)
                            DatabasePipelinesOnDatabase = New ConcurrentDictionary(Of String, DatabasePipeline)
                            DatabaseSpreadsheetsOnDatabase = New ConcurrentDictionary(Of String, DatabaseSpreadsheet)
                            DatabaseImagesOnDatabase = New ConcurrentDictionary(Of String, DatabaseImage)
                            Dim ThisRunFolder As Folder
                            ThisItemFolder = Nothing
                            Dim ThisRun As DatabaseRun
                            Dim ThisPipeline As DatabasePipeline
                            Dim ThisSpreadsheet As DatabaseSpreadsheet
                            Dim ThisImage As DatabaseImage

                            'Read folders
                            RS = OpenReadOnlyRecordSet("SELECT * FROM FutureFolders ORDER BY FolderName")
                            ' Folders arrive ordered by FolderName, so the lists built below
                            ' follow that order until the sort at the end.
                            Do While Not RS.EOF
                                Dim ThisFolder As New Folder(Me)
                                ThisFolder.ReadPropertiesFromRecordSet(RS)
                                ' A parent ID of "-1" marks the head folder. If several rows have
                                ' it, the last one read becomes the head and the default folder
                                ' ID.
                                If ThisFolder.ParentFolderID = "-1" Then
                                    ThisItemFolder = ThisFolder
                                    m_DefaultFolderId = ThisFolder.ID
                                End If
                                ' When IDs repeat, the first folder read is kept and later ones
                                ' are only logged. The flag passed is true only for the first
                                ' duplicate seen by this database object.
                                If Not FoldersOnDatabase.TryAdd(ThisFolder.ID, ThisFolder) Then Utilities.WriteToLog("Duplicate database entries for folder '" & ThisFolder.Name & "'. Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ", m_IsFirstTimeDuplicatesEncountered, Nothing, Utilities.LogEntry.EntryTypes.Bug) : m_IsFirstTimeDuplicatesEncountered = False
                                RS.MoveNext()
                            Loop
                            RS.Close() : RS = Nothing
                            ' The exception is caught below. The published collections, the head
                            ' folder and the time of last refresh stay as they were, so the next
                            ' check tries again.
                            If ThisItemFolder Is Nothing Then
                                Throw New ApplicationException("Missing Head Folder in database '" & Address & "'. Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ")
                            Else

                                'Add subfolders to each parent folder
                                For Each ThisFolder In FoldersOnDatabase.Values
                                    ' A folder whose parent ID is not among the folders read is
                                    ' attached under the head folder, so no folder is left out of
                                    ' the tree.
                                    If ThisFolder IsNot ThisItemFolder Then
                                        Dim ParentFolder As Folder
                                        If FoldersOnDatabase.TryGetValue(ThisFolder.ParentFolderID, ParentFolder) Then ParentFolder.Folders.Add(ThisFolder) Else ThisItemFolder.Folders.Add(ThisFolder)
                                    End If
                                Next

                                'Read runs, pipelines, spreadsheets and images
                                RS = OpenReadOnlyRecordSet("SELECT * FROM Runs ORDER BY FolderID")
                                ' Rows come ordered by FolderID, so neighbouring rows usually
                                ' share a folder. The last folder found is reused and the
                                ' dictionary is searched only when the ID changes. An item whose
                                ' folder is missing goes under the head folder.
                                ThisRunFolder = ThisItemFolder
                                Do While Not RS.EOF
                                    ThisRun = New DatabaseRun(Me) : ThisRun.ReadPropertiesFromRecordSet(RS)
                                    ' A repeated run ID keeps the first object in the dictionary,
                                    ' but every row is still added to its folder's list below.
                                    DatabaseRunsOnDatabase.TryAdd(ThisRun.ID, ThisRun)
                                    'Add to folder
                                    If ThisRun.ParentFolderID <> ThisRunFolder.ID Then
                                        'Can use most recently h used folder (will be same folder often): determine if this is not it
                                        If Not FoldersOnDatabase.TryGetValue(ThisRun.ParentFolderID, ThisRunFolder) Then
                                            'Folder missing: use top folder
                                            ThisRunFolder = ThisItemFolder
                                        End If
                                    End If
                                    ThisRunFolder.DbRuns.Add(ThisRun)
                                    RS.MoveNext()
                                Loop
                                RS.Close() : RS = Nothing

                                ' This instance is only used to supply the field list and table
                                ' name for the query. Each row then gets its own new object.
                                ThisPipeline = New DatabasePipeline(Me)
                                RS = OpenReadOnlyRecordSet("SELECT " & ThisPipeline.SqlFieldsForReadPropertiesFromDatabase & " FROM " & ThisPipeline.MainTableSpecification.Name & " ORDER BY FolderID")
                                ' The folder cache is reset to the head folder for each item type
                                ' because each query starts its own FolderID ordering.
                                ThisRunFolder = ThisItemFolder
                                Do While Not RS.EOF
                                    ThisPipeline = New DatabasePipeline(Me) : ThisPipeline.ReadPropertiesFromRecordSet(RS)
                                    DatabasePipelinesOnDatabase.TryAdd(ThisPipeline.ID, ThisPipeline)
                                    'Add to folder
                                    If ThisPipeline.ParentFolderID <> ThisRunFolder.ID Then
                                        'Can use most recently h used folder (will be same folder often): determine if this is not it
                                        If Not FoldersOnDatabase.TryGetValue(ThisPipeline.ParentFolderID, ThisRunFolder) Then
                                            'Folder missing: use top folder
                                            ThisRunFolder = ThisItemFolder
                                        End If
                                    End If
                                    ThisRunFolder.DbPipelines.Add(ThisPipeline)
                                    RS.MoveNext()
                                Loop
                                RS.Close() : RS = Nothing

                                ThisSpreadsheet = New DatabaseSpreadsheet(Me)
                                RS = OpenReadOnlyRecordSet("SELECT " & ThisSpreadsheet.SqlFieldsForReadPropertiesFromDatabase & " FROM " & ThisSpreadsheet.MainTableSpecification.Name & " ORDER BY FolderID")
                                ' The handling here is the same as for runs and pipelines: ordered
                                ' by FolderID, cached folder lookup, head folder when the parent
                                ' is missing.
                                ThisRunFolder = ThisItemFolder
                                Do While Not RS.EOF : ThisSpreadsheet = New DatabaseSpreadsheet(Me) : ThisSpreadsheet.ReadPropertiesFromRecordSet(RS)
                                    DatabaseSpreadsheetsOnDatabase.TryAdd(ThisSpreadsheet.ID, ThisSpreadsheet)
                                    'Add to folder
                                    If ThisSpreadsheet.ParentFolderID <> ThisRunFolder.ID Then
                                        'Can use most recently h used folder (will be same folder often): determine if this is not it
                                        If Not FoldersOnDatabase.TryGetValue(ThisSpreadsheet.ParentFolderID, ThisRunFolder) Then
                                            'Folder missing: use top folder
                                            ThisRunFolder = ThisItemFolder
                                        End If
                                    End If
                                    ThisRunFolder.DbSpreadsheets.Add(ThisSpreadsheet)
                                    RS.MoveNext()
                                Loop
                                RS.Close() : RS = Nothing

                                ThisImage = New DatabaseImage(Me)
                                RS = OpenReadOnlyRecordSet("SELECT " & ThisImage.SqlFieldsForReadPropertiesFromDatabase & " FROM " & ThisImage.MainTableSpecification.Name & " ORDER BY FolderID")
                                ' Images follow the same rules as the other item types.
                                ThisRunFolder = ThisItemFolder
                                Do While Not RS.EOF : ThisImage = New DatabaseImage(Me) : ThisImage.ReadPropertiesFromRecordSet(RS)
                                    DatabaseImagesOnDatabase.TryAdd(ThisImage.ID, ThisImage)
                                    'Add to folder
                                    If ThisImage.ParentFolderID <> ThisRunFolder.ID Then
                                        'Can use most recently h used folder (will be same folder often): determine if this is not it
                                        If Not FoldersOnDatabase.TryGetValue(ThisImage.ParentFolderID, ThisRunFolder) Then
                                            'Folder missing: use top folder
                                            ThisRunFolder = ThisItemFolder
                                        End If
                                    End If
                                    ThisRunFolder.DbImages.Add(ThisImage)
                                    RS.MoveNext()
                                Loop
                                RS.Close() : RS = Nothing

                                ' Sorting runs once, after every item type has been added, rather
                                ' than on each insertion.
                                For Each ThisFolder In FoldersOnDatabase.Values : ThisFolder.SortAllContentsAlphabetically() : Next


                            End If
                            'Repeat if a new refresh was requested while reading
                        Loop While timeOfStart < m_TimeOfLastRequirementForFoldersRefresh

                        ThisItemFolder.ReadSizeOfThisAndLowerFolders() 'Do this here before updating the time of last refresh, so that the folders sizes will be refreshed on the next PAge load but a few seconds later

                        ' One timestamp is taken after the loop and stamped on every folder, so
                        ' the tree and each folder report the same refresh time.
                        m_TimeOfLastFoldersRefresh = Now
                        For Each ThisFolder In FoldersOnDatabase.Values : ThisFolder.TimeOfLastRefresh = m_TimeOfLastFoldersRefresh : Next

                        'Clear the collection of runs and folders so that the next read will cause this collection to be refreshed
                        SyncLock m_DatabaseRuns
                            m_DatabaseRuns.Clear()
                        End SyncLock
                        ' All collections and the head folder are swapped in together, so lookups
                        ' do not mix the new tree with old item dictionaries.
                        m_Folders = FoldersOnDatabase : m_HeadFolder = ThisItemFolder : m_DatabaseRuns = DatabaseRunsOnDatabase : m_DatabasePipelines = DatabasePipelinesOnDatabase : m_DatabaseSpreadsheets = DatabaseSpreadsheetsOnDatabase : m_DatabaseImages = DatabaseImagesOnDatabase
                        ' The flag is cleared before the connection is closed. A failure while
                        ' closing is still caught below, and the flag is cleared there as well.
                        m_UpdateOfFoldersAlreadyInProgress = False
                        CloseMainConnectionIfNotMainThread()
                    End If
                End If
            Catch ex As Exception
                ' Clearing the flag on failure lets the next request try again instead of
                ' reporting a recursive call. The refresh time is not updated, so the next check
                ' also sees the refresh as due.
                m_UpdateOfFoldersAlreadyInProgress = False
                If RS IsNot Nothing Then RS.Close() : RS = Nothing
                CloseMainConnectionIfNotMainThread()
                Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            End Try
        End SyncLock
    End Sub

   
    ''' <summary>
    ''' Reads a specific database spreadsheet from database just for this function - normally, need the whole list of folder contents so should use Database.TopFolder.DatabaseRunFromName()
    ''' </summary>
    ''' <param name="ID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DatabaseSpreadsheetFromId(ByVal ID As String) As DatabaseSpreadsheet
        If (ID Is Nothing) Or (ID = "") Then
            Return Nothing
        Else
            ' Unlike runs, this always queries the database and never looks in the cached
            ' dictionary. A row that is not found gives Nothing, not an empty object.
            Dim RunToReturn As New DatabaseSpreadsheet(Me) : RunToReturn.ReadPropertiesFromDatabase(ID)
            Return If(RunToReturn.IsMissingFromDatabase, Nothing, RunToReturn)
        End If
    End Function
    ''' <summary>
    ''' Reads a specific database image from database just for this function - normally, need the whole list of folder contents so should use Database.TopFolder.DatabaseRunFromName()
    ''' </summary>
    ''' <param name="ID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DatabaseImageFromId(ByVal ID As String) As DatabaseImage
        If (ID Is Nothing) Or (ID = "") Then
            Return Nothing
        Else
            Dim RunToReturn As New DatabaseImage(Me) : RunToReturn.ReadPropertiesFromDatabase(ID)
            Return If(RunToReturn.IsMissingFromDatabase, Nothing, RunToReturn)
        End If
    End Function
    ''' <summary>
    ''' Reads a specific database run, spreadsheet, image or folder from database just for this function - normally, need the whole list of folder contents so should use Database.TopFolder.DatabaseRunFromName()
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DatabaseItemFromId(ByVal ID As String) As DatabaseItem
        ' Types are tried in a fixed order: run, pipeline, spreadsheet, image, folder. If an ID
        ' exists in more than one table, the first type found is returned. A missing item costs
        ' one query for each type before the folder lookup.
        Dim ReturnedItem As DatabaseItem = DatabaseRunFromId(ID)
        If ReturnedItem IsNot Nothing Then Return ReturnedItem
        ReturnedItem = DatabasePipelineFromId(ID)
        If ReturnedItem IsNot Nothing Then Return ReturnedItem
        ReturnedItem = DatabaseSpreadsheetFromId(ID)
        If ReturnedItem IsNot Nothing Then Return ReturnedItem
        ReturnedItem = DatabaseImageFromId(ID)
        If ReturnedItem IsNot Nothing Then Return ReturnedItem
        ReturnedItem = DatabaseFolderFromId(ID)
        If ReturnedItem IsNot Nothing Then Return ReturnedItem
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads a specific database run, spreadsheet, image or folder from its long name - normally, need the whole list of folder contents so should use Database.TopFolder.DatabaseRunFromName()
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DatabaseItemFromLongName(ByVal LongName As String) As DatabaseItem
        ' The same order applies to long names. Each attempt splits the name into a folder path
        ' and a short name and searches only the in-memory folder tree.
        Dim ReturnedItem As DatabaseItem = DatabaseRunFromLongName(LongName)
        If ReturnedItem IsNot Nothing Then Return ReturnedItem
        ReturnedItem = DatabasePipelineFromLongName(LongName)
        If ReturnedItem IsNot Nothing Then Return ReturnedItem
        ReturnedItem = DatabaseSpreadsheetFromLongName(LongName)
        If ReturnedItem IsNot Nothing Then Return ReturnedItem
        ReturnedItem = DatabaseImageFromLongName(LongName)
        If ReturnedItem IsNot Nothing Then Return ReturnedItem
        ReturnedItem = DatabaseFolderFromLongName(LongName)
        If ReturnedItem IsNot Nothing Then Return ReturnedItem
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads a specific database pipeline from database just for this function - normally, need the whole list of folder contents so should use Database.TopFolder.DatabasePipelineFromName()
    ''' </summary>
    ''' <param name="ID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DatabasePipelineFromId(ByVal ID As String) As DatabasePipeline
        If (ID Is Nothing) Or (ID = "") Then
            Return Nothing
        Else
            Dim RunToReturn As New DatabasePipeline(Me) : RunToReturn.ReadPropertiesFromDatabase(ID)
            Return If(RunToReturn.IsMissingFromDatabase, Nothing, RunToReturn)
        End If
    End Function
    ''' <summary>
    ''' Reads a specific database run from database just for this function - normally, need the whole list of folder contents so should use Database.TopFolder.DatabaseRunFromName()
    ''' </summary>
    ''' <param name="ID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DatabaseRunFromId(ByVal ID As String) As DatabaseRun
        If (ID Is Nothing) Or (ID = "") Then
            Return Nothing
        Else
            Dim RunToReturn As DatabaseRun
            ' The cached run is used only when it is present, not Nothing and not flagged as
            ' needing refresh. Otherwise the run is read from the database.
            If m_DatabaseRuns.TryGetValue(ID, RunToReturn) AndAlso RunToReturn IsNot Nothing AndAlso Not (RunToReturn.IsNeedingRefresh) Then Return RunToReturn
            'Read directly from database
            Dim sqlString As String = "SELECT * FROM  Runs WHERE Run = '" & ID.Replace("'", "''") & "'"
            Dim RS As FutureRecordSet = OpenReadOnlyRecordSet(sqlString)
            'Here we must force a read from the database because we use this function for every run that is changed in a bat file, if for example the user has submitted files from multiple locations such that the list of runs has not been refreshed since this run was submitted
            RunToReturn = GetDatabaseRunFromRecordSet(RS)
            RS.Close() : RS = Nothing

            Return RunToReturn
        End If

    End Function
    ''' <summary>
    ''' Returns a run from its record in the Run table, whether or not it is already in the collection of runs
    ''' </summary>
    ''' <param name="RS"></param>
    ''' <returns>Nothing if EOF is True</returns>
    ''' <remarks></remarks>
    Friend Function GetDatabaseRunFromRecordSet(ByVal RS As FutureRecordSet) As DatabaseRun
        ' Only the current row is read, and the record set is not advanced.
        If RS.EOF Then
            Return Nothing
        Else
            Dim RunID As String = CStr(RS.Fields("Run").Value)
            Dim ThisRun As DatabaseRun : ThisRun = New DatabaseRun(Me)
            ' The new object replaces any cached run with the same ID, so earlier references to
            ' the old object no longer match the dictionary.
            ThisRun.ReadPropertiesFromRecordSet(RS) : AddOrUpdateDatabaseRunsDictionary(ThisRun)
            Return ThisRun
        End If
    End Function

    Friend Sub AddOrUpdateDatabaseRunsDictionary(ByVal WithDatabaseRun As DatabaseRun)
        ' AddOrUpdate always stores the passed object. When two callers write the same ID, the
        ' last one wins.
        m_DatabaseRuns.AddOrUpdate(WithDatabaseRun.ID, WithDatabaseRun, Function(key, value) WithDatabaseRun)
    End Sub
    Friend Sub AddOrUpdateDatabaseImagesDictionary(ByVal WithDatabaseImage As DatabaseImage)
        m_DatabaseImages.AddOrUpdate(WithDatabaseImage.ID, WithDatabaseImage, Function(key, value) WithDatabaseImage)
    End Sub
    Friend Sub AddOrUpdateDatabasePipelinesDictionary(ByVal WithDatabasePipeline As DatabasePipeline)
        m_DatabasePipelines.AddOrUpdate(WithDatabasePipeline.ID, WithDatabasePipeline, Function(key, value) WithDatabasePipeline)
    End Sub
    Friend Sub AddOrUpdateDatabaseSpreadsheetsDictionary(ByVal WithDatabaseSpreadsheet As DatabaseSpreadsheet)
        m_DatabaseSpreadsheets.AddOrUpdate(WithDatabaseSpreadsheet.ID, WithDatabaseSpreadsheet, Function(key, value) WithDatabaseSpreadsheet)
    End Sub
    ''' <summary>
    ''' Reads a specific database folder in memory, but rather use the entire folder tree and then Database.TopFolder.DatabaseFolderFromNamePath() when possible
    ''' </summary>
    ''' <param name="ID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DatabaseFolderFromId(ByVal ID As String) As Folder
        If (ID Is Nothing) Or (ID = "") Then
            Return Nothing
        Else
            Dim FolderToReturn As Folder
            ' Only the tree from the last refresh is searched, so a folder created since then is
            ' not found until the next ReadItems.
            If Folders IsNot Nothing Then Folders.TryGetValue(ID, FolderToReturn)
            Return FolderToReturn
        End If
    End Function
   
    Public Function DatabaseRunFromId(ByVal ID As String, ByVal ThrowExceptionIfNotFound As Boolean) As DatabaseRun
        Dim ReturnedRun As DatabaseRun = DatabaseRunFromId(ID)
        ' Nothing is returned when the run is not found and the flag is False.
        If (ReturnedRun Is Nothing) And ThrowExceptionIfNotFound Then
            Throw New ApplicationException("Unable to find Run with ID= " & ID & " in database '" & Address & "'")
        Else
            Return ReturnedRun
        End If
    End Function
   
    Public Function DatabaseRunFromLongName(ByVal LongName As String, ByVal ThrowExceptionIfNotFound As Boolean) As DatabaseRun
        Dim ReturnedRun As DatabaseRun = DatabaseRunFromLongName(LongName)
        If (ReturnedRun Is Nothing) And ThrowExceptionIfNotFound Then
            Throw New ApplicationException("Unable to find '" & LongName & "' in database '" & Address & "'")
        Else
            Return ReturnedRun
        End If
    End Function
    Public Function DatabaseRunFromLongName(ByVal LongName As String) As DatabaseRun
        ' The short name is looked up only inside the folder resolved from the same long name. If
        ' that folder is not found, the result is Nothing even if an item with this short name
        ' exists elsewhere.
        Dim ShortName As String = DatabaseItem.ShortNameFromLongNameString(LongName)
        Dim FolderWithin As Folder = DatabaseFolderFromLongNameOfItemWithin(LongName)
        If FolderWithin IsNot Nothing Then
            Return FolderWithin.DatabaseRunFromName(ShortName)
        Else
            Return Nothing
        End If
    End Function
    Public Function DatabaseImageFromLongName(ByVal LongName As String, ByVal ThrowExceptionIfNotFound As Boolean) As DatabaseImage
        Dim ReturnedItem As DatabaseImage = DatabaseImageFromLongName(LongName)
        If (ReturnedItem Is Nothing) And ThrowExceptionIfNotFound Then
            Throw New ApplicationException("Unable to find '" & LongName & "' in database '" & Address & "'")
        Else
            Return ReturnedItem
        End If
    End Function
    Public Function DatabaseImageFromLongName(ByVal LongName As String) As DatabaseImage
        Dim ShortName As String = DatabaseItem.ShortNameFromLongNameString(LongName)
        Dim FolderWithin As Folder = DatabaseFolderFromLongNameOfItemWithin(LongName)
        If FolderWithin IsNot Nothing Then
            Return FolderWithin.DatabaseImageFromName(ShortName)
        Else
            Return Nothing
        End If
    End Function
    Public Function DatabasePipelineFromLongName(ByVal LongName As String, ByVal ThrowExceptionIfNotFound As Boolean) As DatabasePipeline
        Dim ReturnedItem As DatabasePipeline = DatabasePipelineFromLongName(LongName)
        If (ReturnedItem Is Nothing) And ThrowExceptionIfNotFound Then
            Throw New ApplicationException("Unable to find '" & LongName & "' in database '" & Address & "'")
        Else
            Return ReturnedItem
        End If
    End Function
    Public Function DatabasePipelineFromLongName(ByVal LongName As String) As DatabasePipeline
        Dim ShortName As String = DatabaseItem.ShortNameFromLongNameString(LongName)
        Dim FolderWithin As Folder = DatabaseFolderFromLongNameOfItemWithin(LongName)
        If FolderWithin IsNot Nothing Then
            Return FolderWithin.DatabasePipelineFromName(ShortName)
        Else
            Return Nothing
        End If
    End Function

    Public Function DatabaseSpreadsheetFromLongName(ByVal LongName As String, ByVal ThrowExceptionIfNotFound As Boolean) As DatabaseSpreadsheet
        Dim ReturnedSpreadsheet As DatabaseSpreadsheet = DatabaseSpreadsheetFromLongName(LongName)
        If (ReturnedSpreadsheet Is Nothing) And ThrowExceptionIfNotFound Then
            Throw New ApplicationException("Unable to find '" & LongName & "' in database '" & Address & "'")
        Else
            Return ReturnedSpreadsheet
        End If
    End Function
    Public Function DatabaseSpreadsheetFromLongName(ByVal LongName As String) As DatabaseSpreadsheet
        Dim ShortName As String = DatabaseItem.ShortNameFromLongNameString(LongName)
        Dim FolderWithin As Folder = DatabaseFolderFromLongNameOfItemWithin(LongName)
        If FolderWithin IsNot Nothing Then
            Return FolderWithin.DatabaseSpreadsheetFromName(ShortName)
        Else
            Return Nothing
        End If
    End Function

End Class
