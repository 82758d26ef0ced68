' Keeps the in-memory state of one database record (ID, name, parent folder, dates, size,
' permissions) and mirrors changes such as rename, move, copy and delete into its table with SQL
' built from the subclass's table specification and ID column. Subclasses supply the table, the ID
' column name, the query for runs that use the item, and how the item joins and leaves folder and
' database collections; the base class calls these hooks around its SQL changes. Properties come
' from ReadPropertiesFromDatabase or ReadPropertiesFromRecordSet, which also repair a blank ID or
' name. Paste and CreateCopy share a set of IDs already handled in the current paste to decide
' whether to move, copy or skip items across folders and databases. A small login class builds
' connection strings for file DSN, UDL or Jet-style data sources.
Option Explicit On

''' <summary>
''' Items sort and compare by Name, ignoring case, through CompareTo and the relational operators
''' below.
''' </summary>
Public MustInherit Class DatabaseItem
    Implements IComparable
    ''' <summary>
    ''' Owning database; every SQL statement in this class is run through it.
    ''' </summary>
    Protected m_Database As FUTUREDatabase
    ''' <summary>
    ''' Total number of rows returned by the subclass query for runs that use this item, filled by
    ''' GetInfoOnRunsUsingMeAsInput.
    ''' </summary>
    Private m_NumberOfRunsUsingMeAsInput As Integer
    ''' <summary>
    ''' Long names of at most the first ten runs from that query, used to build the message when
    ''' deletion is refused.
    ''' </summary>
    Private m_LongNamesOfSomeRunsUsingMeAsInput As System.Collections.Specialized.StringCollection
    ''' <summary>
    ''' Checked by the two run-info getters, which run the lookup whenever it is False.
    ''' </summary>
    Private m_HaveLookedUpInfoOnRunsUsingMe As Boolean = False
    ' Properties that are read from the database.
    ' These must all be initialized, even non-numeric ones, because otherwise they can change value between the FutureRS opening and closing
    ' (google Uninitialised Variables in Monitor values)
    Private m_IsMissingFromDatabase As Boolean = False
    ''' <summary>
    ''' Set once the record's row has been deleted; DeleteFromDatabase returns at once when it is
    ''' True, so a second delete does nothing.
    ''' </summary>
    Protected m_IsDeletedFromDatabase As Boolean = False

    ''' <summary>
    ''' Clipboard state read by Paste: ftCut moves (or copies then deletes across databases), any
    ''' other state copies.
    ''' </summary>
    Public Enum CutCopyStates
        ftNothing
        ftCut
        ftCopy
    End Enum
    Public CutCopyStatus As CutCopyStates

    ''' <summary>
    ''' Refresh interval in minutes; IsNeedingRefresh uses the database's own interval instead.
    ''' </summary>
    Public Const PropertiesNeedRefreshedAfterMinutes As Double = 1.0
    ''' <summary>
    ''' Permission rule kinds; only ftList causes the permission getters to load lists from the
    ''' database.
    ''' </summary>
    Public Enum RunPermissionRules
        ftPublic
        ftList
        ftPrivate
    End Enum


    ' Permissions etc
    Protected Friend m_WritePermissionRule As RunPermissionRules = RunPermissionRules.ftPublic
    Protected Friend m_ReadPermissionRule As RunPermissionRules = RunPermissionRules.ftPublic
    ''' <summary>
    ''' When True and the relevant rule is ftList, the permission getters call
    ''' ReadPermissionListsFromDatabase before returning.
    ''' </summary>
    Protected m_PermissionListsNeedToBeRead As Boolean = False
    ''' <summary>
    ''' Read and write permission both default to granted until a subclass or list lookup changes
    ''' them.
    ''' </summary>
    Protected m_ReadPermission As Boolean = True
    Protected m_WritePermission As Boolean = True

    ''' <summary>
    ''' An empty value means the item sits in the database default folder; see ParentFolderID.
    ''' </summary>
    Protected m_ParentFolderID As String = "" ' -REPLACES FolderKey
    Protected m_Name As String
    Protected m_NamePriorToBackupOrDelete As String
    Protected m_ID As String
    Protected m_LastModifiedBy As String = ""
    ''' <summary>
    ''' Date.MinValue marks properties that have never been read from the database.
    ''' </summary>
    Protected m_TimePropertiesReadFromDatabase As Date = Date.MinValue
    Public Description As String
    ''' <summary>
    ''' Size defaults to 10000 bytes, the same default ReadPropertiesFromRecordSet uses when
    ''' FileSize is null.
    ''' </summary>
    Public Size_Bytes As Long = 10000
    Public ReadOnly Property Size_MB() As Long
        Get
            ' Integer division, so sizes round down: 5,000,000 bytes gives 5,000,000 \ 1,048,576 =
            ' 4 MB.
            Return Size_Bytes \ (1024 * 1024)
        End Get
    End Property
    Public Overridable Function GetSizeAsString_InKB() As String
        ' Whole kilobytes rounded down, with thousands separators: 2,500,000 bytes gives 2441,
        ' shown as "2,441".
        Return (Size_Bytes \ 1024).ToString("#,##0")
    End Function
    Friend ReadOnly Property IsDeletedFromDatabase() As Boolean
        Get
            Return m_IsDeletedFromDatabase
        End Get
    End Property
    ''' <summary>
    ''' Address of the source the item was loaded from; read from the LoadedFromAddress column.
    ''' </summary>
    Protected m_LoadedFromAddress As String ' -REPLACES SourceDBKey
    Public Property LoadedFromAddress as string
        get
            return m_LoadedFromAddress
        end get
        set(value as String)
            m_LoadedFromAddress = value
        End Set
                End Property
    Protected m_DateLastModified As Date
    ''' <summary>
    ''' FromOADate(0) is 30 December 1899, the same fallback date ReadPropertiesFromRecordSet uses
    ''' for a null DateLoaded.
    ''' </summary>
    Protected m_DateCreated As Date = Date.FromOADate(0)
    Public ReadOnly Property NamePriorToBackupOrDelete() As String
        Get
            Return m_NamePriorToBackupOrDelete
        End Get
    End Property

    ''' <summary>
    ''' Path built by joining the parent folder's LongName and this Name with a backslash, e.g.
    ''' parent "Root\Fields" and name "Well" give "Root\Fields\Well".
    ''' </summary>
    Public Overridable ReadOnly Property LongName() As String
        Get
            Return ParentFolder.LongName & "\" & Name
        End Get
    End Property

    ''' <summary>
    ''' Falls back to the database head folder when ParentFolderID is not a key of Database.Folders,
    ''' so this getter does not return Nothing for an unknown folder ID.
    ''' </summary>
    Public Overridable ReadOnly Property ParentFolder() As Folder
        Get
            Dim Parent As Folder = Nothing
            If Not Database.Folders.TryGetValue(ParentFolderID, Parent) Then
                Parent = Database.HeadFolder
            End If
            Return Parent
        End Get
    End Property

    ''' <summary>
    ''' Changes only the in-memory ID; no SQL is run, so the row keeps its old ID until something
    ''' writes it.
    ''' </summary>
    Friend Sub SetNewID()
        m_ID = System.Guid.NewGuid.ToString
    End Sub

    ''' <summary>
    ''' Sets the in-memory ID without touching the row; callers must keep the two consistent
    ''' themselves.
    ''' </summary>
    Friend Sub SetIdInObjectButNotInDatabase(ByVal IdToBeSet As String)
        m_ID = IdToBeSet
    End Sub

    ' Doubles single quotes so that a value can be placed inside a quoted SQL string
    Private Shared Function SqlQuoted(ByVal Value As String) As String
        ' Each single quote becomes two, e.g. it's becomes it''s, so the value cannot end the
        ' surrounding SQL string literal.
        Return Replace(Value, "'", "''")
    End Function

    ''' <summary>
    ''' Builds a fresh name collection each call; an empty subclass query means no runs use the item
    ''' and no database call is made.
    ''' </summary>
    Private Sub GetInfoOnRunsUsingMeAsInput()
        m_LongNamesOfSomeRunsUsingMeAsInput = New Specialized.StringCollection
        If SqlForInfoOnRunsUsingMeAsInput = "" Then
            m_NumberOfRunsUsingMeAsInput = 0
            Exit Sub
        End If
        ' The count is the full row count, but only the first ten rows are resolved to names: 25
        ' rows give a count of 25 and at most 10 names.
        Dim RSs As DataTable = CType(Database, GenericDatabase).OpenDataTable(SqlForInfoOnRunsUsingMeAsInput, Nothing)
        m_NumberOfRunsUsingMeAsInput = RSs.Rows.Count
        Dim R As DatabaseRun
        Dim NumberOfUnitsRunsToRead As Integer = 10
        If m_NumberOfRunsUsingMeAsInput < NumberOfUnitsRunsToRead Then NumberOfUnitsRunsToRead = m_NumberOfRunsUsingMeAsInput
        ' Rows are indexed from zero, hence i - 1; the loop bound never exceeds the row count, so
        ' no row index is out of range.
        For i As Integer = 1 To NumberOfUnitsRunsToRead
            ' Reads the "Run" column, treating null as an empty ID; rows whose run cannot be found
            ' add no name, so the collection may hold fewer than ten.
            R = Database.DatabaseRunFromId(RemoveDBNullsFromString(RSs.Rows(i - 1).Item("Run"), ""))
            If Not R Is Nothing Then m_LongNamesOfSomeRunsUsingMeAsInput.Add(R.LongName)
        Next i
        RSs.Dispose()
    End Sub
    ''' <summary>
    ''' Runs the lookup first whenever the looked-up flag is False, then returns the stored count.
    ''' </summary>
    Public ReadOnly Property NumberOfRunsUsingMeAsInput() As Integer
        Get
            If Not m_HaveLookedUpInfoOnRunsUsingMe Then GetInfoOnRunsUsingMeAsInput()
            Return m_NumberOfRunsUsingMeAsInput
        End Get
    End Property
    Public ReadOnly Property LongNamesOfSomeRunsUsingMeAsInput() As System.Collections.Specialized.StringCollection
        Get
            If Not m_HaveLookedUpInfoOnRunsUsingMe Then GetInfoOnRunsUsingMeAsInput()
            Return m_LongNamesOfSomeRunsUsingMeAsInput
        End Get
    End Property


    Friend Sub SetLongName(ByVal NewLongName As String, ByVal AlsoUpdateDatabase As Boolean)
    End Sub
    ''' <summary>
    ''' Does nothing when the new folder is already the parent, so no SQL is run and collections are
    ''' untouched.
    ''' </summary>
    Friend Overridable Sub ChangeParentFolder(ByVal NewParentFolder As Folder)
        If m_ParentFolderID = NewParentFolder.ID Then Exit Sub
        ' Removal runs while m_ParentFolderID still holds the old folder, and the add below runs
        ' after it holds the new one, so the overrides see the right folder each time.
        RemoveFromParentFolderCollection()
        Dim SQLString As String = "UPDATE " & MainTableSpecification.Name
        SQLString = SQLString & " SET FolderID = '" & SqlQuoted(NewParentFolder.ID) & "' WHERE " & NameOfIdField & " = '" & SqlQuoted(ID) & "'"
        ' The row's FolderID is updated before the in-memory ID changes; if Execute throws, the
        ' item stays out of its old folder collection with its old folder ID.
        Database.Execute(SQLString, True)
        m_ParentFolderID = NewParentFolder.ID
        AddToParentFolderCollection()
    End Sub


    ' Paste from a Clipboard
    Public Overridable Function Paste(ByVal DestinationFolder As Folder) As DatabaseItem
        ' Compares database addresses to choose between a move within one database and a copy,
        ' optionally followed by delete, across databases.
        Dim Pasted As DatabaseItem
        If Database.Address <> DestinationFolder.Database.Address Then ' Pasting to a different database
            Pasted = CreateCopy(DestinationFolder)
            ' Across databases a cut is a copy followed by deleting the source, which throws if
            ' runs still use the item, after the copy has already been made.
            If CutCopyStatus = CutCopyStates.ftCut Then DeleteFromDatabase()
        Else ' Pasting to the same database
            If CutCopyStatus = CutCopyStates.ftCut Then
                ' Within one database a cut is a move: the same object is returned with only its
                ' folder changed.
                ChangeParentFolder(DestinationFolder)
                Return Me
            Else ' copy and paste within same database. Create a copy of this item in the new folder
                Pasted = CreateCopy(DestinationFolder)
            End If
        End If
        Return Pasted
    End Function
    ' Create (without deleting from clipboard), by creating a new record in the database
    Public Overridable Function CreateCopy(ByVal DestinationFolder As Folder) As DatabaseItem
        ' Copies the source row column by column into the destination table through SqlInsertion,
        ' replacing folder, ID and name, then reloads the folder and returns the new item by ID.
        Dim NewID As String
        Dim OriginalRecordsRS As DataTable
        Dim CopySql As String
        Dim TableName As String
        Dim OaRsCopy As SqlInsertion
        Dim RsColumn As DataColumn
        ' Column index arrays hold indexes 0 to 150, so the source table must have no more than
        ' 151 columns.
        Const MaxNumberOfColumns As Integer = 150
        Dim i As Integer, j As Integer
        Dim ActualField(MaxNumberOfColumns) As Integer
        Dim FieldExists As Boolean
        Dim FieldType(MaxNumberOfColumns) As FutureDataType
        Dim WritingDifferentRecord As Boolean
        Dim ToBeCopiedToDifferentDatabase As Boolean
        Dim ExistingCopy As DatabaseItem
        Dim NewName As String
        Dim CopyCount As Integer
        Dim ClashFound As Boolean = False
        ' The first time an ID is met in the current paste it is recorded; a later hit marks the
        ' call as repeated, which only suppresses the duplicate warning below.
        If FutureApp.IDsOfItemsAlreadyProcessedInThisPaste.Contains(ID) Then
            WritingDifferentRecord = True
        Else
            WritingDifferentRecord = False
            FutureApp.IDsOfItemsAlreadyProcessedInThisPaste.Add(ID)
        End If
        ' Within one database the copy needs a fresh GUID; across databases the ID is kept so the
        ' same item can be recognised in both.
        If Database.Address = DestinationFolder.Database.Address Then  'copy and paste within same database. Create new ID to paste to
            ToBeCopiedToDifferentDatabase = False
            NewID = System.Guid.NewGuid.ToString
        Else 'Copying to another database, retain ID
            ToBeCopiedToDifferentDatabase = True
            NewID = ID
        End If
        Select Case DestinationFolder.Database.DatabaseType
            Case Else
        End Select
        If ToBeCopiedToDifferentDatabase Then
            ' Across databases, an item already holding this ID in the destination is returned
            ' instead of copied, with a logged warning unless this ID was already handled in this
            ' paste.
            ExistingCopy = CType(DestinationFolder.Database.DatabaseItemFromId(ID), DatabaseItem)
            If Not ExistingCopy Is Nothing Then
                If WritingDifferentRecord = False Then
                    FutureApp.ErrorEncounteredAndReportedOnlyToLog = True
                    WriteToLog("Warning - The database item '" & Name & "' will not be copied  because it already exists in the database, at " & ExistingCopy.LongName, True, Nothing, Utilities.LogEntry.EntryTypes.Information)
                End If
                Return ExistingCopy
            End If
        End If
        ' Finds a free name in the destination folder: "Well" clashes become "Well - Copy", then
        ' "Well - Copy(2)", "Well - Copy(3)" and so on.
        NewName = Name
        CopyCount = 0
        ' The folder is reloaded first so the clash check sees items added since it was last read.
        DestinationFolder.RefreshAllContents()
        Do
            ExistingCopy = DestinationFolder.DatabaseItemFromName(NewName)
            If Not ExistingCopy Is Nothing Then
                ClashFound = True
                CopyCount += 1
                If CopyCount = 1 Then
                    NewName = Name & " - Copy"
                Else
                    NewName = Name & " - Copy(" & CopyCount & ")"
                End If
            Else
                ClashFound = False
            End If
        Loop While ClashFound
        With MainTableSpecification
            TableName = .Name

            OaRsCopy = New SqlInsertion(DestinationFolder.Database)
            OaRsCopy.TableName = TableName
            ' Reads the source row from the source database while the insertion targets the
            ' destination database.
            CopySql = "SELECT * FROM " & TableName & " WHERE " & NameOfIdField & " = '" & SqlQuoted(ID) & "'"
            OriginalRecordsRS = CType(Database, GenericDatabase).OpenDataTable(CopySql, Nothing)
            ' With no source row nothing is inserted, and the lookup by NewID after the refresh
            ' decides what is returned.
            If OriginalRecordsRS.Rows.Count > 0 Then
                j = 0
                For i = 0 To OriginalRecordsRS.Columns.Count - 1
                    ActualField(i) = -1
                    Dim tempVar As String = OriginalRecordsRS.Columns.Item(i).ColumnName
                    ' Columns named "Number" are never copied.
                    If tempVar = "Number" Then GoTo NextField ' skip any numeric columns such as crystal
                    ' Only columns found in the table specification are copied; ActualField maps
                    ' each source column to its insertion position, or -1 when skipped.
                    Dim ColumnSpec As FUTUREDatabase.ColumnSpecification = .FindColumnFromName(OriginalRecordsRS.Columns.Item(i).ColumnName)
                    If ColumnSpec IsNot Nothing Then
                        ActualField(i) = j
                        FieldType(i) = ColumnSpec.Future_DataType
                        ' FolderID, the ID column (within one database) and Name get the new
                        ' values; every other column, including the ID across databases, is copied
                        ' as is.
                        If LCase(tempVar) = "folderid" Then ' paste into a different folder
                            OaRsCopy.AddField(ColumnSpec.Name, DestinationFolder.ID, FieldType(i))
                        ElseIf LCase(tempVar) = LCase(NameOfIdField) And Not ToBeCopiedToDifferentDatabase Then
                            OaRsCopy.AddField(ColumnSpec.Name, NewID, FieldType(i))
                        ElseIf LCase(tempVar) = "name" Then
                            OaRsCopy.AddField(ColumnSpec.Name, NewName, FieldType(i))
                        Else ' copying to another db retains the old id
                            OaRsCopy.AddField(ColumnSpec.Name, OriginalRecordsRS.Rows(0).Item(tempVar), FieldType(i))
                        End If
                        j += 1
                    End If
NextField:

                Next i
                ' The single assembled record is written once, after all fields are added.
                OaRsCopy.SubmitSingleRecordImmediately()
            End If
            OriginalRecordsRS.Dispose()
        End With
        ' The destination folder is reloaded so the inserted row can be found by
        ' DatabaseItemFromID.
        DestinationFolder.RefreshAllContents()
        Return DestinationFolder.DatabaseItemFromID(NewID)
    End Function


    ''' <summary>
    ''' Refuses deletion while runs use the item, unless omit-checks is on and the user is an
    ''' administrator; both must hold.
    ''' </summary>
    Public Overridable Sub DeleteFromDatabase()
        If IsDeletedFromDatabase Then Exit Sub
        If NumberOfRunsUsingMeAsInput > 0 And Not (FutureApp.OmitChecksWhenDeletingDbItems And Database.Administrator) Then
            ' The message shows the full count but lists at most ten run names, each on its own
            ' line.
            Dim s As String = LongName & " is used as input by " & NumberOfRunsUsingMeAsInput & " Models/Scenarios, including the following, so you cannot delete it until you have deleted them."
            For Each s2 As String In LongNamesOfSomeRunsUsingMeAsInput
                s = s & vbLf & s2
            Next s2
            Throw New ApplicationException(s)
        End If
        ' The row is deleted first, then the item leaves its folder collection and the database
        ' dictionary, and only then is it marked deleted.
        SubmitDeletionCommandToDatabase()
        If Not ParentFolder Is Nothing Then RemoveFromParentFolderCollection()
        RemoveFromParentDatabaseDictionary()
        m_IsDeletedFromDatabase = True
    End Sub

    ''' <summary>
    ''' Deletes the row whose ID column equals this item's ID; overrides can change what deleting
    ''' means in the database.
    ''' </summary>
    Protected Overridable Sub SubmitDeletionCommandToDatabase()
        Dim SQLString As String = "DELETE FROM " & MainTableSpecification.Name
        SQLString = SQLString & " WHERE " & NameOfIdField & " = '" & SqlQuoted(ID) & "'"
        Database.Execute(SQLString, True)
    End Sub

    ''' <summary>
    ''' Skips the run-usage check and, unlike DeleteFromDatabase, does not remove the item from the
    ''' database dictionary.
    ''' </summary>
    Friend Overridable Sub DeleteFromDatabaseWithoutChecks()
        If Not ParentFolder Is Nothing Then RemoveFromParentFolderCollection()
        Dim SQLString As String = "DELETE FROM " & MainTableSpecification.Name
        SQLString = SQLString & " WHERE " & NameOfIdField & " = '" & SqlQuoted(ID) & "'"
        Database.Execute(SQLString, True)
        m_IsDeletedFromDatabase = True
    End Sub

    ''' <summary>
    ''' Trims the name, rejects single quotes and backslashes, optionally checks for a clash in the
    ''' parent folder, then updates the row and the in-memory name.
    ''' </summary>
    Public Overridable Sub Rename(ByVal NewName As String, ByVal CheckForNameClash As Boolean)
        ' Leading and trailing spaces are dropped, e.g. "  Well A " becomes "Well A".
        NewName = Trim(NewName)
        If InStr(NewName, "'") > 0 Then Throw New FUTUREException("Database Item name cannot contain a single quote,', since this has a special meaning in SQL")
        If InStr(NewName, "\") > 0 Then Throw New FUTUREException("Database Item name cannot contain a back-slash,\, since this is used as a folder separator")
        If CheckForNameClash Then
            Dim ExistingItem As DatabaseItem = ParentFolder.DatabaseItemFromName(NewName)
            ' Renaming to the item's own current name is allowed because the found item is this
            ' object.
            If ExistingItem IsNot Nothing AndAlso ExistingItem IsNot Me Then Throw New FUTUREException("There already exists a Database Item of that name")
        End If
        Database.Execute("UPDATE " & MainTableSpecification.Name & " SET Name = '" & SqlQuoted(NewName) & "' WHERE " & NameOfIdField & " = '" & SqlQuoted(ID) & "'", True)
        ' The in-memory name changes only after the UPDATE succeeds.
        m_Name = NewName
    End Sub

    ' Method which in most cases reads values from database and populates these property variables of this object
    Protected Overridable Sub ReadPermissionListsFromDatabase()
        Throw New NotImplementedException("ReadPermissionListsFromDatabase not implemented in base class. Please contact Evvezo - tel +44 00 0000 0000 or email support@vendor.example. ")
    End Sub


    Public Overridable Property WritePermissionRule() As RunPermissionRules
        Get
            Err.Raise(7000, "DatabaseItem.WritePermissionRule", "Error in code (base class code used). Contact Evvezo.")
            Return RunPermissionRules.ftPublic
        End Get
        Set(ByVal Value As RunPermissionRules)
            Err.Raise(7000, "DatabaseItem.WritePermissionRule", "Error in code (base class code used). Contact Evvezo.")
        End Set
    End Property

    Public Overridable Property ReadPermissionRule() As RunPermissionRules
        Get
            Err.Raise(7000, "DatabaseItem.WritePermissionRule", "Error in code (base class code used). Contact Evvezo.")
            Return RunPermissionRules.ftPublic
        End Get
        Set(ByVal Value As RunPermissionRules)
            Err.Raise(7000, "DatabaseItem.WritePermissionRule", "Error in code (base class code used). Contact Evvezo.")
        End Set
    End Property

    ''' <summary>
    ''' An empty stored folder ID is reported as the database default folder ID rather than as
    ''' empty.
    ''' </summary>
    Public ReadOnly Property ParentFolderID() As String
        Get
            If m_ParentFolderID = "" Then
                Return Database.DefaultFolderId
            Else
                Return m_ParentFolderID
            End If
        End Get
    End Property

    Public Shared Function ShortNameFromLongNameString(ByVal LongName As String) As String
        ' Returns the part of the LongName after the last backslash
        If LongName Is Nothing Then Return Nothing
        ' LastIndexOf gives -1 when there is no backslash, so Substring(0) returns the whole
        ' string; "A\B\C" gives "C" and "A\" gives "".
        Dim p As Integer = LongName.LastIndexOf("\"c)
        Return LongName.Substring(p + 1)

    End Function

    Public ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property


    Public ReadOnly Property ID() As String
        Get
            Return m_ID
        End Get
    End Property

    ''' <summary>
    ''' For ftPublic and ftPrivate the stored value is returned with no lookup.
    ''' </summary>
    Public Overridable ReadOnly Property ReadPermission() As Boolean
        Get
            ' Checks whether the user has permission, and if not whether they are in a user list which has been specifically permitted permission,
            ' read a value for permission from them and uses that to set ReadPermission
            If m_ReadPermissionRule = RunPermissionRules.ftList And m_PermissionListsNeedToBeRead Then ReadPermissionListsFromDatabase()
            Return m_ReadPermission
        End Get
    End Property

    ''' <summary>
    ''' As for ReadPermission, only the ftList rule with lists pending triggers a lookup.
    ''' </summary>
    Public Overridable ReadOnly Property WritePermission() As Boolean
        Get
            ' Checks whether the user has permission, and if not whether they are in a user list which has been specifically permitted permission,
            ' read a value for permission from them and uses that to set WritePermission
            If m_WritePermissionRule = RunPermissionRules.ftList And m_PermissionListsNeedToBeRead Then ReadPermissionListsFromDatabase()
            Return m_WritePermission
        End Get
    End Property

    ''' <summary>
    ''' Leaves ID, name and folder unset; they are expected to be filled by
    ''' ReadPropertiesFromRecordSet.
    ''' </summary>
    Friend Sub New(ByVal ParentDatabase As FUTUREDatabase)
        m_Database = ParentDatabase
    End Sub

    ''' <summary>
    ''' Creates a brand-new item: fresh GUID, created and modified times set to now, name taken
    ''' after the last backslash of LongName.
    ''' </summary>
    Friend Sub New(ByVal ParentDatabase As FUTUREDatabase, ByVal LongName As String)
        m_DateCreated = Now
        m_DateLastModified = m_DateCreated
        m_ID = System.Guid.NewGuid.ToString

        m_Database = ParentDatabase

        m_Name = ShortNameFromLongNameString(LongName)

        ' The folder is found from the long name, falling back to the head folder when none
        ' matches.
        Dim ParentFolder As Folder = ParentDatabase.DatabaseFolderFromLongNameOfItemWithin(LongName)
        If ParentFolder Is Nothing Then ParentFolder = ParentDatabase.HeadFolder
        m_ParentFolderID = ParentFolder.ID
        ' Called only after m_ParentFolderID is set, so the item joins the folder it was just
        ' assigned to.
        AddToParentFolderCollection()
    End Sub

    Public ReadOnly Property Database() As FUTUREDatabase
        Get
            Return m_Database
        End Get
    End Property

    ' True if the contents of the item as in the database have not changed since loading, false if they have
    Protected Overridable ReadOnly Property IsUnchangedFrom(ByVal OlderItem As DatabaseItem) As Boolean
        Get
            ' Same ID and same last-modified time count as unchanged; nothing else is compared.
            If OlderItem.ID = ID And OlderItem.DateLastModified = DateLastModified Then Return True
            Return False
        End Get
    End Property

    ' Returns a reference to the FUTUREDatabaseItem in the current database with the same LongName as this item.
    Friend Overridable Function GetCurrentDbItemWithMyLongName() As DatabaseItem
        ' The base version returns this same object.
        Return Me
    End Function
    Friend ReadOnly Property IsMissingFromDatabase() As Boolean
        Get
            Return m_IsMissingFromDatabase
        End Get
    End Property


    ''' <summary>
    ''' Default selects every column; an override must still return the columns
    ''' ReadPropertiesFromRecordSet reads.
    ''' </summary>
    Friend Overridable ReadOnly Property SqlFieldsForReadPropertiesFromDatabase() As String
        Get
            Return "*"
        End Get
    End Property
    Friend Sub ReadPropertiesFromDatabase(ByVal ForId As String)
        Dim RS As FutureRecordSet
        ' Looks up one row by ID in the subclass table.
        RS = Database.OpenReadOnlyRecordSet("SELECT " & SqlFieldsForReadPropertiesFromDatabase & " FROM " & MainTableSpecification.Name & " WHERE " & NameOfIdField & " = '" & SqlQuoted(ForId) & "'")
        If RS.EOF = False Then
            ReadPropertiesFromRecordSet(RS)
        Else 'Database item does not exist in the database
            ' With no matching row nothing is read and the item is only flagged as missing.
            m_IsMissingFromDatabase = True
        End If
    End Sub

    ' Can be overridden to read extra properties not covered in the version below
    Friend Overridable Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet)
        ' The read time is stamped first; IsNeedingRefresh compares against it.
        m_TimePropertiesReadFromDatabase = Now
        m_ID = RemoveDBNullsFromString(RS.Fields(NameOfIdField).Value, "")
        m_ParentFolderID = RemoveDBNullsFromString(RS.Fields("FolderID").Value, "")
        m_Name = RemoveDBNullsFromString(RS.Fields("Name").Value, "")
        Description = RemoveDBNullsFromString(RS.Fields("Description").Value, "")
        ' Null dates fall back to 30 December 1899, the same day as Date.FromOADate(0).
        m_DateLastModified = RemoveDBNullsFromDate(RS.Fields("FileLastModified").Value, #12/30/1899#)
        m_DateCreated = RemoveDBNullsFromDate(RS.Fields("DateLoaded").Value, #12/30/1899#)
        m_LastModifiedBy = RemoveDBNullsFromString(RS.Fields("Owner").Value, "")
        m_LoadedFromAddress = RemoveDBNullsFromString(RS.Fields("LoadedFromAddress").Value, "")
        ' A null FileSize falls back to 10000, matching the field's initial value.
        Size_Bytes = RemoveDBNullsFromInteger(RS.Fields("FileSize").Value, 10000)
        ' Runs after all fields are read so it can use both the ID and the name just loaded.
        EnsureItemHasValidIdsAndName()
    End Sub

    ''' <summary>
    ''' Repairs a blank ID (name first, else a new GUID) in both object and row, and gives a blank
    ''' name a generated one.
    ''' </summary>
    Private Sub EnsureItemHasValidIdsAndName()
        If m_ID = "" Then
            If m_Name <> "" Then
                m_ID = m_Name
            Else
                m_ID = System.Guid.NewGuid.ToString
            End If

            Dim SQLString As String
            ' The row is located by Name because its ID is blank, and its folder is reset to the
            ' database default folder.
            SQLString = "UPDATE " & MainTableSpecification.Name & " SET " & NameOfIdField & " = '" & SqlQuoted(m_ID) & "', FolderID = '" & SqlQuoted(Database.DefaultFolderId) & "' WHERE Name = '" & SqlQuoted(m_Name) & "'"
            Database.Execute(SQLString, True)
        End If
        ' A blank name becomes "Needs_Naming_" followed by the ID, written without a clash check.
        If m_Name = "" Then Rename("Needs_Naming_" & ID, False)
    End Sub
    Public Overridable Sub Open()
    End Sub

    ''' <summary>
    ''' Chooses an image-list index from the item's exact type and, for runs, from its run type; any
    ''' other type gets Unknown.
    ''' </summary>
    Public Function GetImageForDBType() As Image
        Dim db As DatabaseItem = Me
        Dim ImageIndex As ImageIndexForDbItem = ImageIndexForDbItem.Unknown
        ' Matching is on the exact runtime type, so a subclass of one of these types falls to Case
        ' Else.
        Select Case Me.GetType()
            Case GetType(DatabaseRun)
                With db
                    Select Case CType(db, DatabaseRun).RunType
                        Case DatabaseRun.RunTypes.Model
                            ImageIndex = ImageIndexForDbItem.Model
                        Case DatabaseRun.RunTypes.Scenario
                            ImageIndex = ImageIndexForDbItem.Scenario
                        Case DatabaseRun.RunTypes.Forecast
                            ImageIndex = ImageIndexForDbItem.Forecast
                        Case DatabaseRun.RunTypes.HistoricalSpectre, DatabaseRun.RunTypes.WellTestSpectre
                            ImageIndex = ImageIndexForDbItem.HistoricalOrWellTestSpectre
                        Case DatabaseRun.RunTypes.Spectre
                            ImageIndex = ImageIndexForDbItem.Spectre
                        Case Else
                            ImageIndex = ImageIndexForDbItem.Unknown
                    End Select
                End With
            Case GetType(DatabaseSpreadsheet)
                ImageIndex = ImageIndexForDbItem.Spreadsheet
            Case GetType(DatabasePipeline)
                ImageIndex = ImageIndexForDbItem.Pipeline
            Case GetType(DatabaseImage)
                ImageIndex = ImageIndexForDbItem.Image
            Case GetType(Folder)
                ImageIndex = ImageIndexForDbItem.Folder
            Case Else
                ImageIndex = ImageIndexForDbItem.Unknown
        End Select

        Dim img As Image
        ' A browser form is created only to reach its large image list and is disposed when the
        ' Using block ends.
        Using FrmBrowser As New EvvezoBrowser
            img = FrmBrowser.ListViewLargeImageList.Images(CInt(ImageIndex))
        End Using
        Return img
    End Function

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' Case-insensitive, culture-aware name comparison: "alpha" sorts before "Beta"; a
        ' non-DatabaseItem argument fails in CType.
        Return String.Compare(Name, CType(obj, DatabaseItem).Name, StringComparison.CurrentCultureIgnoreCase)
    End Function

    ''' <summary>
    ''' Equality goes through Equals, not CompareTo, so two items whose names differ only in case
    ''' compare 0 yet need not be equal.
    ''' </summary>
    Public Shared Operator =(ByVal left As DatabaseItem, ByVal right As DatabaseItem) As Boolean
        ' Two Nothing operands are equal; Nothing on the left equals only Nothing.
        If Object.ReferenceEquals(left, Nothing) Then Return Object.ReferenceEquals(right, Nothing)
        Return left.Equals(right)
    End Operator

    Public Shared Operator <>(ByVal left As DatabaseItem, ByVal right As DatabaseItem) As Boolean
        Return Not (left = right)
    End Operator

    ''' <summary>
    ''' Nothing sorts before any item: Nothing &lt; item is True, Nothing &lt; Nothing is False.
    ''' </summary>
    Public Shared Operator <(ByVal left As DatabaseItem, ByVal right As DatabaseItem) As Boolean
        If Not Object.ReferenceEquals(left, Nothing) Then Return left.CompareTo(right) < 0
        Return Not Object.ReferenceEquals(right, Nothing)
    End Operator

    ''' <summary>
    ''' Nothing on the left is always less than or equal to the right operand.
    ''' </summary>
    Public Shared Operator <=(ByVal left As DatabaseItem, ByVal right As DatabaseItem) As Boolean
        If Object.ReferenceEquals(left, Nothing) Then Return True
        Return left.CompareTo(right) <= 0
    End Operator

    ''' <summary>
    ''' Nothing on the left is never greater than anything.
    ''' </summary>
    Public Shared Operator >(ByVal left As DatabaseItem, ByVal right As DatabaseItem) As Boolean
        If Not Object.ReferenceEquals(left, Nothing) Then Return left.CompareTo(right) > 0
        Return False
    End Operator

    ''' <summary>
    ''' Nothing on the left is greater than or equal only to Nothing.
    ''' </summary>
    Public Shared Operator >=(ByVal left As DatabaseItem, ByVal right As DatabaseItem) As Boolean
        If Object.ReferenceEquals(left, Nothing) Then Return Object.ReferenceEquals(right, Nothing)
        Return left.CompareTo(right) >= 0
    End Operator

    Public ReadOnly Property LastModifiedBy() As String
        Get
            Return m_LastModifiedBy
        End Get
    End Property

    Public ReadOnly Property DateLastModified() As Date
        Get
            Return m_DateLastModified
        End Get
    End Property

    Public ReadOnly Property DateCreated() As Date
        Get
            Return m_DateCreated
        End Get
    End Property

    Public ReadOnly Property TimePropertiesReadFromDatabase() As Date
        Get
            Return m_TimePropertiesReadFromDatabase
        End Get
    End Property

    Public ReadOnly Property IsNeedingRefresh() As Boolean
        Get
            ' Stale when the last read is older than the database refresh interval, or earlier
            ' than the time the database last required folders and runs to be refreshed.
            If (Now - TimePropertiesReadFromDatabase > FUTUREDatabase.FoldersRefreshInterval) Or (TimePropertiesReadFromDatabase < Database.TimeOfLastRequirementForFoldersAndRunsRefresh) Then Return True
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Called by ChangeParentFolder and the delete methods to take the item out of its current
    ''' folder's collection.
    ''' </summary>
    Protected MustOverride Sub RemoveFromParentFolderCollection()
    ''' <summary>
    ''' Called by ChangeParentFolder and the creating constructor once m_ParentFolderID holds the
    ''' target folder.
    ''' </summary>
    Protected MustOverride Sub AddToParentFolderCollection()
    ''' <summary>
    ''' Query whose rows carry a "Run" column of run IDs; an empty string means no runs can use the
    ''' item.
    ''' </summary>
    Protected MustOverride ReadOnly Property SqlForInfoOnRunsUsingMeAsInput() As String
    ''' <summary>
    ''' Called only by DeleteFromDatabase, after the row is deleted.
    ''' </summary>
    Protected MustOverride Sub RemoveFromParentDatabaseDictionary()
    ''' <summary>
    ''' Supplies the table name used in every SQL statement and the column specifications CreateCopy
    ''' uses to pick fields.
    ''' </summary>
    Friend MustOverride ReadOnly Property MainTableSpecification() As FUTUREDatabase.DatabaseTableSpecification

    ''' <summary>
    ''' Name of the ID column used in every WHERE clause and read by ReadPropertiesFromRecordSet.
    ''' </summary>
    Friend MustOverride ReadOnly Property NameOfIdField() As String
    Public MustOverride ReadOnly Property DatabaseItemType() As String


End Class
' Holds information to log into a database
Friend Class DatabaseLogin
    ''' <summary>
    ''' Path of the database file, DSN file or UDL file, depending on the flags below.
    ''' </summary>
    Public DBfile As String
    Public UserName As String
    Public Password As String
    ''' <summary>
    ''' When both flags are True, the DSN form wins because it is tested first.
    ''' </summary>
    Public fileIsDSN As Boolean
    Public fileIsUDL As Boolean

    ReadOnly Property LoginString() As String
        Get
            ' Three connection-string shapes: file DSN with credentials, UDL file name only, or a
            ' Jet OLE DB data source with credentials.
            If fileIsDSN Then
                Return "FileDSN=" & DBfile & ";UID=" & UserName & ";PWD=" & Password
            ElseIf fileIsUDL Then
                ' The UDL form carries no credentials here; the ADO.NET form below adds them.
                Return "File Name=" & DBfile
            Else
                Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & DBfile & _
    ";Jet OLEDB:System database=;User Id=" & UserName & "; Password=" & Password
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same shapes as LoginString, but the DSN and UDL forms add a 120-second connection timeout,
    ''' and the UDL form adds the user ID and password.
    ''' </summary>
    ReadOnly Property ADONETLoginString() As String
        Get
            If fileIsDSN Then
                Return "FileDSN=" & DBfile & ";UID=" & UserName & ";PWD=" & Password + "; Connection Timeout=120"
            ElseIf fileIsUDL Then
                Return "File Name=" & DBfile + "; User ID=" & UserName & "; Password=" & Password + "; Connection Timeout=120"
            Else
                ' The Jet form is identical to the one LoginString returns.
                Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & DBfile & _
    ";Jet OLEDB:System database=;User Id=" & UserName & "; Password=" & Password
            End If
        End Get
    End Property

End Class
