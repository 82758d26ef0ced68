' Represents one folder in the database tree. It holds lists of runs, pipelines, images,
' spreadsheets and child folders, and keeps those lists matched to the database tables. The four
' item lists load lazily: RequireRefreshOfContents records a time, and each list property reloads
' from its table only when its own refresh time is older than that mark. Every loaded item is also
' registered in the database-wide dictionaries. Lookups, paste, delete and size totals all walk
' the lists through GetAllDbItems and recurse into child folders. Creating, renaming, moving and
' deleting a folder write straight to the FutureFolders table and then update the parent's sorted
' Folders list.
Imports System.Collections.Concurrent

Public Class Folder
    Inherits DatabaseItem

    Private m_DbRuns As New List(Of DatabaseRun)
    Private m_DbImages As New List(Of DatabaseImage)
    Private m_DbPipelines As New List(Of DatabasePipeline)
    Private m_DbSpreadsheets As New List(Of DatabaseSpreadsheet)
    ''' <summary>
    ''' Child folders are not lazily reloaded like the four item lists; they change only through
    ''' AddToParentFolderCollection, RemoveFromParentFolderCollection and sorting.
    ''' </summary>
    Private m_Folders As New List(Of Folder)

    ''' <summary>
    ''' Set once by ReadSizeOfThisAndLowerFolders so that the size total is computed at most once
    ''' per instance; nothing in this class sets it back to False.
    ''' </summary>
    Private m_SizeHasBeenRead As Boolean = False

    ''' <summary>
    ''' Each list keeps its own refresh time, and it is compared with
    ''' m_TimeOfLastRequirementForRefresh. With every field at Date.MinValue the comparison MinValue
    ''' &lt; MinValue is false, so no list loads until RequireRefreshOfContents is called or a
    ''' Refresh method is run directly.
    ''' </summary>
    Private m_TimeOfLastRefreshOfDbRuns As Date = Date.MinValue
    Private m_TimeOfLastRefreshOfDbImages As Date = Date.MinValue
    Private m_TimeOfLastRefreshOfDbPipelines As Date = Date.MinValue
    Private m_TimeOfLastRefreshOfDbSpreadsheets As Date = Date.MinValue
    Private m_TimeOfLastRequirementForRefresh As Date = Date.MinValue

    ''' <summary>
    ''' Marks all four item lists as fresh as of the given time. A later RequireRefreshOfContents
    ''' call is needed before the properties reload again.
    ''' </summary>
    Friend WriteOnly Property TimeOfLastRefresh As Date
        Set(value As Date)
            m_TimeOfLastRefreshOfDbRuns = value
            m_TimeOfLastRefreshOfDbImages = value
            m_TimeOfLastRefreshOfDbPipelines = value
            m_TimeOfLastRefreshOfDbSpreadsheets = value
        End Set
    End Property

    ''' <summary>
    ''' Stamping Now makes every refresh time older than the requirement. For example, with lists
    ''' refreshed at time T and this called at T+5, the next read of each list property reloads that
    ''' list once and records a time later than T+5.
    ''' </summary>
    Friend Sub RequireRefreshOfContents()
        m_TimeOfLastRequirementForRefresh = Now
    End Sub

    Protected Overrides ReadOnly Property SqlForInfoOnRunsUsingMeAsInput As String
        Get
            Return ""
        End Get
    End Property

    Protected Overrides Sub RemoveFromParentFolderCollection()
        Dim ItemWasRemoved As Boolean = ParentFolder.Folders.Remove(Me)
        If Not ItemWasRemoved Then
            Dim ParentFolderFolders = ParentFolder.Folders.ToArray
            For Each FolderDb In ParentFolderFolders
                If FolderDb.ID = ID Then
                End If
            Next
        End If
    End Sub

    Protected Overrides Sub AddToParentFolderCollection()
        ParentFolder.Folders.Add(Me)
        ' Keeps the sibling list in the order given by the items' own comparison, which Rename and
        ' SortAllContentsAlphabetically also rely on.
        ParentFolder.Folders.Sort()
    End Sub
    Friend Overrides ReadOnly Property MainTableSpecification As FUTUREDatabase.DatabaseTableSpecification
        Get
            Return Database.FolderMainTable
        End Get
    End Property

    Friend Overrides ReadOnly Property NameOfIdField As String
        Get
            Return "FolderID"
        End Get
    End Property

    Public ReadOnly Property IsBackupFolder As Boolean
        Get
            If ID = Database.BackupFolderID Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Matching is exact and case-sensitive after trimming the argument. Reading DbRuns may trigger
    ''' a reload first, and the first run with the name is returned.
    ''' </summary>
    Public Function DatabaseRunFromName(NameOfRun As String) As DatabaseRun
        'Are there any trailing spaces
        NameOfRun = Trim$(NameOfRun)
        For Each Run In DbRuns
            If Run.Name = NameOfRun Then Return Run
        Next Run
        Return Nothing
    End Function

    ''' <summary>
    ''' Searches every kind of content, including child folders but not their contents. Comparing
    ''' with the trimmed string goes through Visual Basic's conversion between ID and string.
    ''' </summary>
    Public Function DatabaseItemFromID(IdOfItem As String) As DatabaseItem

        'Are there any trailing spaces
        IdOfItem = Trim$(IdOfItem)
        For Each Item In GetAllDbItems()
            If Item.ID = IdOfItem Then Return Item
        Next
        Return Nothing
    End Function
    Public Function SubFolderFromName(NameOfSubFolder As String) As Folder
        'Are there any trailing spaces
        NameOfSubFolder = Trim$(NameOfSubFolder)
        For Each FolderDb In Folders
            If FolderDb.Name = NameOfSubFolder Then Return FolderDb
        Next

        Return Nothing

    End Function
    Public Function DatabaseSpreadsheetFromName(NameOfSpreadsheet As String) As DatabaseSpreadsheet

        'Are there any trailing spaces
        NameOfSpreadsheet = Trim$(NameOfSpreadsheet)

        For Each Spreadsheet In DbSpreadsheets
            If Spreadsheet.Name = NameOfSpreadsheet Then Return Spreadsheet
        Next

        Return Nothing

    End Function

    Public Function DatabasePipelineFromName(NameOfPipeline As String) As DatabasePipeline

        'Are there any trailing spaces
        NameOfPipeline = Trim$(NameOfPipeline)

        For Each PipelineDb In DbPipelines
            If PipelineDb.Name = NameOfPipeline Then Return PipelineDb
        Next

        Return Nothing

    End Function

    Public Function DatabaseImageFromName(NameOfImage As String) As DatabaseImage

        'Are there any trailing spaces
        NameOfImage = Trim$(NameOfImage)

        For Each ImageDb In DbImages
            If ImageDb.Name = NameOfImage Then Return ImageDb
        Next

        Return Nothing

    End Function


    ''' <summary>
    ''' Search order is runs, pipelines, images, spreadsheets, then subfolders. If two kinds share a
    ''' name, the earlier kind wins, and Nothing is returned when nothing matches.
    ''' </summary>
    Public Function DatabaseItemFromName(NameOfItem As String) As DatabaseItem

        Dim Result As DatabaseItem

        'Check runs
        Result = DatabaseRunFromName(NameOfItem)
        If Result IsNot Nothing Then
            Return Result
        End If

        'Check pipelines
        Result = DatabasePipelineFromName(NameOfItem)
        If Result IsNot Nothing Then
            Return Result
        End If

        'Check images
        Result = DatabaseImageFromName(NameOfItem)
        If Result IsNot Nothing Then
            Return Result
        End If

        'Check spreadsheets
        Result = DatabaseSpreadsheetFromName(NameOfItem)
        If Result IsNot Nothing Then
            Return Result
        End If

        'Check subfolders
        Result = SubFolderFromName(NameOfItem)
        Return Result

    End Function

    Public Overrides ReadOnly Property LongName As String
        Get

            ' The head folder always shows "DB:" as its long name, whatever its stored name is.
            If ID = Database.HeadFolder.ID Then
                Return "DB:"
            Else
                Return MyBase.LongName
            End If

        End Get

    End Property

    'Returns list of all folders and subfolders
    Public Function GetAllSubFolders() As List(Of Folder)

        ' Depth-first pre-order: each child is followed immediately by all of its own descendants
        ' before the next child, so a tree A(B), C gives A, B, C.
        Dim Result As New List(Of Folder)

        For Each FolderDb In Folders
            Result.Add(FolderDb)
            For Each SubFolder In FolderDb.GetAllSubFolders
                Result.Add(SubFolder)
            Next
        Next

        Return Result

    End Function

    ''' <summary>
    ''' Walks up the parent chain one level per recursive call and stops at the head folder. The
    ''' exception only fires when the argument is the instance itself on the first call, because in
    ''' deeper calls a match is caught by the ParentFolder test one level earlier.
    ''' </summary>
    Public Function IsDescendantOf(FolderToCheck As Folder) As Boolean
        If FolderToCheck Is Me Then
            Throw New ApplicationException("Loop in folder path for '" & Name & "'. Please contact support - tel +44 20 7946 0000 or email support@vendor.example. ")
        End If

        If IsHeadFolder Then
            Return False
        ElseIf ParentFolder Is FolderToCheck Then
            Return True
        Else
            Return ParentFolder.IsDescendantOf(FolderToCheck)
        End If

    End Function

    Public ReadOnly Property IsHeadFolder As Boolean
        Get
            If Database.HeadFolder.ID = ID Then Return True
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The head folder reports no parent regardless of its stored parent ID, which ends the upward
    ''' walks in IsDescendantOf and stops Rename's sibling check.
    ''' </summary>
    Public Overrides ReadOnly Property ParentFolder As Folder
        Get
            If IsHeadFolder Then
                Return Nothing
            Else
                Return MyBase.ParentFolder
            End If
        End Get
    End Property

    ''' <summary>
    ''' Sorts in memory only; no reload happens and no refresh time changes.
    ''' </summary>
    Friend Sub SortAllContentsAlphabetically()

        m_DbRuns.Sort()
        m_DbPipelines.Sort()
        m_DbImages.Sort()
        m_DbSpreadsheets.Sort()
        m_Folders.Sort()

    End Sub


    ''' <summary>
    ''' Reloads the four item lists unconditionally but leaves the refresh times and the child
    ''' folder list unchanged.
    ''' </summary>
    Friend Sub RefreshAllContents()

        RefreshDbRuns()
        RefreshDbPipelines()
        RefreshDbImages()
        RefreshDbSpreadsheets()

    End Sub

    Friend Sub RefreshDbSpreadsheets()

        m_DbSpreadsheets.Clear()
        m_DbSpreadsheets = New List(Of DatabaseSpreadsheet)

        Dim RS As FutureRecordSet
        ' The first instance supplies the field list and table name for the query and then
        ' receives the first row. After each row a fresh instance is created, so every list entry
        ' is a separate object.
        Dim NewDbItem As New DatabaseSpreadsheet(Database)
        RS = Database.OpenReadOnlyRecordSet("SELECT " & NewDbItem.SqlFieldsForReadPropertiesFromDatabase & " FROM " & NewDbItem.MainTableSpecification.Name & " WHERE FolderID = " & ID & " ORDER BY Name")

        While Not RS.EOF

            NewDbItem.ReadPropertiesFromRecordSet(RS)
            m_DbSpreadsheets.Add(NewDbItem)
            ' Each loaded item is also added to or updated in the database-wide dictionary, so
            ' that dictionary reflects the latest read.
            Database.AddOrUpdateDatabaseSpreadsheetsDictionary(NewDbItem)

            RS.MoveNext()
            NewDbItem = New DatabaseSpreadsheet(Database)

        End While
        ' The loop ends at EOF. With no rows the list stays empty and the recordset is still
        ' closed.
        RS.Close()

    End Sub

    Public ReadOnly Property DbSpreadsheets As List(Of DatabaseSpreadsheet)
        Get

            ' Lazy reload: the list is reread only when a refresh has been required after its last
            ' load, and the time is stamped after the reload.
            If m_TimeOfLastRefreshOfDbSpreadsheets < m_TimeOfLastRequirementForRefresh Then
                RefreshDbSpreadsheets()
                m_TimeOfLastRefreshOfDbSpreadsheets = Now
            End If

            Return m_DbSpreadsheets

        End Get

    End Property


    Public ReadOnly Property DbPipelines As List(Of DatabasePipeline)
        Get

            If m_TimeOfLastRefreshOfDbPipelines < m_TimeOfLastRequirementForRefresh Then
                RefreshDbPipelines()
                m_TimeOfLastRefreshOfDbPipelines = Now
            End If
            Return m_DbPipelines

        End Get
    End Property


    ''' <summary>
    ''' Same pattern as RefreshDbSpreadsheets: one query filtered by this folder's ID and ordered by
    ''' name, one new instance per row, and each item registered in the pipelines dictionary.
    ''' </summary>
    Friend Sub RefreshDbPipelines()

        m_DbPipelines.Clear()
        m_DbPipelines = New List(Of DatabasePipeline)

        Dim RS As FutureRecordSet
        Dim NewDbItem As New DatabasePipeline(Database)
        RS = Database.OpenReadOnlyRecordSet("SELECT " & NewDbItem.SqlFieldsForReadPropertiesFromDatabase & " FROM " & NewDbItem.MainTableSpecification.Name & " WHERE FolderID = " & ID & " ORDER BY Name")

        While Not RS.EOF

            NewDbItem.ReadPropertiesFromRecordSet(RS)
            m_DbPipelines.Add(NewDbItem)
            Database.AddOrUpdateDatabasePipelinesDictionary(NewDbItem)

            RS.MoveNext()
            NewDbItem = New DatabasePipeline(Database)

        End While
        RS.Close()

    End Sub

    Public ReadOnly Property DbRuns As List(Of DatabaseRun)
        Get

            If m_TimeOfLastRefreshOfDbRuns < m_TimeOfLastRequirementForRefresh Then
                RefreshDbRuns()
                m_TimeOfLastRefreshOfDbRuns = Now
            End If
            Return m_DbRuns

        End Get
    End Property

    ''' <summary>
    ''' Unlike the other refresh methods, this keeps the same list object, queries the Runs table
    ''' directly ordered by RunName, and builds each run through
    ''' Database.GetDatabaseRunFromRecordSet.
    ''' </summary>
    Friend Sub RefreshDbRuns()

        Dim RS As FutureRecordSet

        m_DbRuns.Clear()

        RS = Database.OpenReadOnlyRecordSet("SELECT * FROM Runs WHERE FolderID = " & ID & " ORDER BY RunName")
        Dim NewDbRun As DatabaseRun

        While Not RS.EOF

            NewDbRun = Database.GetDatabaseRunFromRecordSet(RS)
            m_DbRuns.Add(NewDbRun)
            Database.AddOrUpdateDatabaseRunsDictionary(NewDbRun)
            RS.MoveNext()

        End While
        RS.Close()

    End Sub

    ''' <summary>
    ''' Same pattern as the other refresh methods, reading images for this folder's ID and
    ''' registering each one in the images dictionary.
    ''' </summary>
    Friend Sub RefreshDbImages()

        m_DbImages.Clear()
        m_DbImages = New List(Of DatabaseImage)

        Dim RS As FutureRecordSet
        Dim NewDbItem As New DatabaseImage(Database)
        RS = Database.OpenReadOnlyRecordSet("SELECT " & NewDbItem.SqlFieldsForReadPropertiesFromDatabase & " FROM " & NewDbItem.MainTableSpecification.Name & " WHERE FolderID = " & ID & " ORDER BY Name")

        While Not RS.EOF

            NewDbItem.ReadPropertiesFromRecordSet(RS)
            m_DbImages.Add(NewDbItem)
            Database.AddOrUpdateDatabaseImagesDictionary(NewDbItem)

            RS.MoveNext()
            NewDbItem = New DatabaseImage(Database)

        End While
        RS.Close()

    End Sub

    Public ReadOnly Property DbImages As List(Of DatabaseImage)
        Get

            If m_TimeOfLastRefreshOfDbImages < m_TimeOfLastRequirementForRefresh Then
                RefreshDbImages()
                m_TimeOfLastRefreshOfDbImages = Now
            End If

            Return m_DbImages

        End Get
    End Property

    Public Overrides ReadOnly Property DatabaseItemType As String
        Get
            Return "Folder"
        End Get
    End Property

    'Constructor for a real Folder in the database
    Public Sub New(Parent_Folder As Folder, Optional NewFolderName As String = "")

        'Call the private empty contructor
        MyClass.New(Parent_Folder.Database)

        ' The check loop rescans all siblings from the start after each rename. It repeats until a
        ' full pass finds no sibling with the candidate name, so the final name is unique among
        ' the parent's current children. FolderNameExists is False exactly when a clash was found.
        If NewFolderName = "" Then NewFolderName = "New Folder"
        Dim FolderNameExists As Boolean

        Do
            FolderNameExists = True
            For Each FolderDb In Parent_Folder.Folders
                If FolderDb.Name = NewFolderName Then
                    NewFolderName = Utilities.NameIncrementedByOne(NewFolderName)
                    FolderNameExists = False
                    Exit For
                End If
            Next
        Loop While FolderNameExists = False

        m_ParentFolderID = Parent_Folder.ID
        m_Name = NewFolderName

        'add folder to the database and to the id dictionary
        Dim FoldersDictionary As ConcurrentDictionary(Of String, Folder)
        FoldersDictionary = Database.Folders

        ' The insert must come before TryAdd, because the ID is only known after
        ' WritePropertiesToDatabase reads it back.
        WritePropertiesToDatabase()

        FoldersDictionary.TryAdd(ID, Me)
        ' Adds the new folder to the parent's Folders list and re-sorts it.
        AddToParentFolderCollection()

    End Sub


    Friend Sub WritePropertiesToDatabase()
        Dim Insert As New SqlInsertion(Database)
        Insert.TableName = "FutureFolders"
        Insert.AddField("FolderName", Name, FutureDataType.ftString)
        ' The parent ID is written as an integer column, so CInt requires ParentFolderID to
        ' convert to a whole number.
        Insert.AddField("FolderParent", CInt(ParentFolderID), FutureDataType.ftInteger)

        Insert.AddField("DateCreated", Now, FutureDataType.ftDate)
        Insert.AddField("Owner", FutureApp.UserName, FutureDataType.ftString)
        Insert.AddField("LastModified", Now, FutureDataType.ftDate)

        Insert.SubmitSingleRecordImmediately()

        ' The new ID is found by name and parent rather than returned by the insert. This depends
        ' on names being unique under one parent, which the constructor's rename loop provides.
        ReadIdFromDatabaseWithNameAndParent(Name, ParentFolderID)

    End Sub

    ''' <summary>
    ''' Sets placeholder values that ReadPropertiesFromRecordSet overwrites when loading from a
    ''' record, and that the other constructor overwrites before writing a new row.
    ''' </summary>
    Public Sub New(ParentDatabase As FUTUREDatabase)

        'call constructor of ancestor
        MyBase.New(ParentDatabase)

        m_DateCreated = Now
        m_DateLastModified = m_DateCreated
        m_ID = -1000
        m_Name = "DB:"
        m_ParentFolderID = -1
        m_WritePermission = True
        m_ReadPermission = True

    End Sub

    Friend Overrides Sub ReadPropertiesFromRecordSet(RS As FutureRecordSet)

        'Read the properties from the recordset
        m_TimePropertiesReadFromDatabase = Now
        m_ID = RS.Fields("FolderID").Value
        m_ParentFolderID = RS.Fields("FolderParent").Value
        m_Name = RS.Fields("FolderName").Value

        ' Null date columns leave the existing values, which are the constructor's Now times for a
        ' freshly made instance.
        If Not IsDBNull(RS.Fields("LastModified").Value) Then
            m_DateLastModified = RS.Fields("LastModified").Value
        End If


        If Not IsDBNull(RS.Fields("DateCreated").Value) Then
            m_DateCreated = RS.Fields("DateCreated").Value
        End If

        ' The Owner column is stored as the last-modified-by value, with a null read as an empty
        ' string.
        m_LastModifiedBy = Utilities.RemoveDBNullsFromString(RS.Fields("Owner").Value, "")

        m_TimePropertiesReadFromDatabase = Now

    End Sub

    Private Sub ReadIdFromDatabaseWithNameAndParent(ShortName As String, Parent_ID As String)

        Dim SqlString As String
        Dim RS As FutureRecordSet
        ' Single quotes in the name are doubled so the string literal stays intact. If no row
        ' matches, reading the field depends on the recordset's behaviour at EOF.
        SqlString = "SELECT FolderID FROM FutureFolders WHERE FolderName = '" & Replace(ShortName, "'", "''") & "' AND FolderParent = " & Parent_ID
        RS = Database.OpenReadOnlyRecordSet(SqlString)
        m_ID = RS.Fields("FolderID").Value
        RS.Close()

    End Sub

    Public Overrides Sub Rename(NewName As String, CheckForNameClash As Boolean)

        Dim SqlString As New System.Text.StringBuilder

        'Remove trailing spaces
        NewName = Trim$(NewName)

        'Check if the name is already the same as current (to cut down on unnecessary writes to the database)
        If NewName = Name Then Exit Sub

        'Check that the new name does not conflict with an existing folder (as some parts of the system assume folders with same database will have different short names)
        If CheckForNameClash Then
            ' Only siblings under the same parent are checked. The head folder has no parent, so
            ' its renames skip the check.
            If ParentFolder IsNot Nothing Then
                For Each FolderDb In ParentFolder.Folders
                    If FolderDb.Name = NewName Then
                        If FolderDb IsNot Me Then
                            Throw New FUTUREException("New name clashes with existing folder")
                        End If
                    End If
                Next
            End If
        End If

        m_Name = NewName
        ' Rewrites every column for this folder, which also sets LastModified to now and Owner to
        ' the current user.
        UpdatePropertiesInDatabase()

        ' The parent's list is re-sorted because a renamed folder may move position. The
        ' null-conditional skips this for the head folder.
        ParentFolder?.Folders.Sort()

    End Sub

    Protected Overrides Sub SubmitDeletionCommandToDatabase()

        Dim DeleteSql As String
        ' The row is matched by name and parent rather than by FolderID, which relies on the same
        ' uniqueness under one parent.
        DeleteSql = "DELETE FROM FutureFolders WHERE FolderName = '" & Replace(Name, "'", "''") & "' AND FolderParent = " & ParentFolderID
        Database.Execute(DeleteSql, True)

    End Sub

    Public Overrides Sub DeleteFromDatabase()

        'Check whether OK to delete
        If IsBackupFolder Then
            Throw New ApplicationException("Folder '" & LongName & "' is the system folder holding previous versions of Models etc and so cannot be deleted. ")
        End If

        If IsHeadFolder Then
            Throw New ApplicationException("The head folder of a database cannot be deleted. ")
        End If

        If WritePermission = False Then
            Throw New ApplicationException("You do not have permission to delete folder '" & Name & "'")
        End If

        'First delete all of the contents of the folder
        For Each dbItem In GetAllDbItems()
            dbItem.DeleteFromDatabase()
        Next

        'Now instruct database to remove files and properties of items held in folder
        MyBase.DeleteFromDatabase()

    End Sub

    Protected Overrides Sub RemoveFromParentDatabaseDictionary()

        Dim RemovedComponent As Folder = Nothing
        Database.Folders.TryRemove(ID, RemovedComponent)

    End Sub

    Public Overrides Function Paste(DestinationFolder As Folder) As DatabaseItem

        Dim NewFolder As Folder

        'Move folder if this is the folder that is to be cut and database is same
        If Database.Address = DestinationFolder.Database.Address And CutCopyStatus = CutCopyStates.ftCut Then

            ' Moving a folder into itself or into one of its descendants would detach that part of
            ' the tree, so it is refused before any change is made.
            If DestinationFolder Is Me OrElse DestinationFolder.IsDescendantOf(Me) = True Then
                Throw New ApplicationException("Cannot paste folder '" & Name & "' into folder '" & DestinationFolder.Name & "', since the latter is contained within the former.")
            End If

            ChangeParentFolder(DestinationFolder)
            Return Me

        Else    'Copy folder contents (can only be one level deep at any time)

            If DestinationFolder Is Me OrElse DestinationFolder.IsDescendantOf(Me) = True Then
                Throw New ApplicationException("Cannot paste folder '" & Name & "' into folder '" & DestinationFolder.Name & "', since the latter is contained within the former.")
            End If

            'Copy the folder itself and all components
            NewFolder = New Folder(DestinationFolder, Name)

            For Each dbItem In GetAllDbItems()
                ' The cut or copy state is passed to each child item before its Paste. Child
                ' folders then repeat this same logic into the new folder.
                dbItem.CutCopyStatus = CutCopyStatus
                dbItem.Paste(NewFolder)
            Next
            ' For a cut into another database, the original is removed only after all its contents
            ' have been pasted.
            If CutCopyStatus = CutCopyStates.ftCut Then DeleteFromDatabase()

        End If

        Return NewFolder

    End Function

    Friend Overrides Sub ChangeParentFolder(NewParentFolder As Folder)

        ' Moving to the current parent does nothing, which avoids a needless update and re-sort.
        If Me.m_ParentFolderID = NewParentFolder.ID Then Exit Sub

        ' The order is: leave the old parent's list, update the database row, change the parent
        ' ID, then join the new parent's sorted list. AddToParentFolderCollection goes through
        ' ParentFolder, so it runs only after m_ParentFolderID has changed.
        RemoveFromParentFolderCollection()

        'Change parent folder field in database
        Dim SqlString = "UPDATE " & MainTableSpecification.Name & " SET FolderParent = " & NewParentFolder.ID & " WHERE " & NameOfIdField & " = " & ID
        Database.Execute(SqlString, True)

        'Change parent folder field in application
        m_ParentFolderID = NewParentFolder.ID

        'Place application item in correct location in relevant parent
        AddToParentFolderCollection()

    End Sub

    ''' <summary>
    ''' Reading the four list properties here may trigger their lazy reloads. Child folders come
    ''' last, after runs, pipelines, images and spreadsheets.
    ''' </summary>
    Public Function GetAllDbItems() As List(Of DatabaseItem)

        Dim Result As New List(Of DatabaseItem)
        Result.AddRange(DbRuns)
        Result.AddRange(DbPipelines)
        Result.AddRange(DbImages)
        Result.AddRange(DbSpreadsheets)
        Result.AddRange(Folders)

        Return Result

    End Function

    Public ReadOnly Property Folders As List(Of Folder)
        Get
            Return m_Folders
        End Get
    End Property

    Friend Sub ReadSizeOfThisAndLowerFolders()

        ' The flag is set before the work starts, so a repeated call returns at once even while
        ' the totals are being computed.
        If m_SizeHasBeenRead = True Then Exit Sub
        m_SizeHasBeenRead = True

        'Now determine total size including contents
        Dim Stuff As DatabaseItem
        Dim ContentsList As List(Of DatabaseItem)
        ContentsList = GetAllDbItems()
        Dim TotalSizeBytes As Long = 0
        ' Children are sized first so their Size_Bytes are final before being summed.
        ' GetAllDbItems includes the child folders, so each child's total is added into this
        ' folder's total.
        For Each FolderDb In Folders
            FolderDb.ReadSizeOfThisAndLowerFolders()
        Next
        For Each Stuff In ContentsList
            TotalSizeBytes += Stuff.Size_Bytes
        Next
        Size_Bytes = TotalSizeBytes

    End Sub


    Friend Sub UpdatePropertiesInDatabase()

        Dim SqlString As String

        ' Single quotes in the name and user name are doubled. DateCreated is written back
        ' unchanged, while LastModified is set to the current time.
        SqlString = "UPDATE FutureFolders SET FolderParent = " & ParentFolderID & " , FolderName = '" & Replace(Name, "'", "''") & "', LastModified = " & Database.FormatDateForSQL(Now) & ", DateCreated = " & Database.FormatDateForSQL(DateCreated) & ", Owner = '" & Replace(FutureApp.UserName, "'", "''") & "' WHERE FolderID = " & ID
        Database.Execute(SqlString, True)

    End Sub

End Class
