' Holds one spreadsheet stored in the database as a row of the Spreadsheets table. The row keeps
' the raw file bytes plus the file's name, size, date and extension. The bytes are read from the
' database lazily through ExcelBytes, or loaded from disk by SetExcelFile. They can be written to
' any path or to a cached temporary file, which DeleteTemporaryFile removes.
' WritePropertiesToDatabase inserts the row. The base class hooks link the item into the database
' dictionary and the parent folder's collection.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Drawing
Imports System.IO
Imports System.ComponentModel.Design.ObjectSelectorEditor
Imports SpreadsheetGear


''' <summary>
''' Represents a spreadsheet stored in FUTURE.
''' </summary>
''' <remarks></remarks>
Public Class DatabaseSpreadsheet
    Inherits DatabaseItem

#Region "Variables"
    Private m_FolderPath As String
    Private m_DBformat As Integer
    Private m_xlShortName As String = ""
    Private m_xlSize As Long
    Private m_xlLastModified As DateTime
    Private m_ExcelBytes() As Byte
    Public FileExtension As String = ""
    ''' <summary>
    ''' An empty string means no temporary file currently exists for this item.
    ''' </summary>
    Private m_LocationOfTemporaryFile As String = ""
#End Region

#Region "Abstract Methods and Properties specified in base class DatabaseItem"

    Protected Overrides Sub RemoveFromParentDatabaseDictionary()
        Dim spSheet As DatabaseSpreadsheet = Nothing
        ' The removed item lands in spSheet and is discarded. An ID that is not present just
        ' returns False without raising.
        Database.DatabaseSpreadsheets.TryRemove(ID, spSheet)
    End Sub
    Protected Overrides ReadOnly Property SqlForInfoOnRunsUsingMeAsInput As String
        Get
            ' Single quotes are doubled so the ID stays inside the SQL literal, for example ab'c
            ' becomes 'ab''c'.
            Return "SELECT DISTINCT Run FROM SpreadsheetCalculations WHERE DbSpreadsheetId ='" & Replace(ID, "'", "''") & "'"
        End Get
    End Property
    Protected Overrides Sub RemoveFromParentFolderCollection()
        ParentFolder.DbSpreadsheets.Remove(Me)
    End Sub
    Protected Overrides Sub AddToParentFolderCollection()
        ParentFolder.DbSpreadsheets.Add(Me)
    End Sub
    Friend Overrides ReadOnly Property MainTableSpecification As FUTUREDatabase.DatabaseTableSpecification
        Get
            Return Database.SpreadsheetsMainTable
        End Get
    End Property
    Friend Overrides ReadOnly Property NameOfIdField As String
        Get
            Return "SpreadsheetID"
        End Get
    End Property
#End Region


#Region "Constructors"
    Public Sub New(ParentDatabase As FUTUREDatabase)
        MyBase.New(ParentDatabase)
    End Sub
    Friend Sub New(ParentDatabase As FUTUREDatabase, LongName As String)
        MyBase.New(ParentDatabase, LongName)
    End Sub
#End Region

    Friend Overrides ReadOnly Property SqlFieldsForReadPropertiesFromDatabase As String
        Get
            ' The ExcelFile blob is not in this list, so reading properties does not pull the file
            ' contents. They come later from ReadExcelBytes.
            Return "SpreadsheetID, Name, FolderID, LoadedFromAddress, FileSize, FileLastModified, FileExtension, Owner, DateLoaded, Description"
        End Get
    End Property
    Public ReadOnly Property ExcelBytes As Byte()
        Get
            ' If no row is found, the field stays Nothing and each later read runs the query
            ' again.
            If m_ExcelBytes Is Nothing Then ReadExcelBytes()
            Return m_ExcelBytes
        End Get
    End Property

    Friend Sub ReadExcelBytes()
        Dim RS As FutureRecordSet = Database.OpenReadOnlyRecordSet("SELECT ExcelFile FROM Spreadsheets WHERE SpreadsheetID = '" & Replace(m_ID, "'", "''") & "'")
        If RS.EOF = False Then
            m_ExcelBytes = RS.Fields("ExcelFile").Value
        End If
        ' The record set is closed whether or not a row was returned.
        RS.Close()
        RS = Nothing
    End Sub

    Friend Overrides Sub ReadPropertiesFromRecordSet(RS As FutureRecordSet)
        MyBase.ReadPropertiesFromRecordSet(RS)
        Me.FileExtension = Utilities.RemoveDBNullsFromString(RS.Fields("FileExtension").Value, "xlsx")
    End Sub
    Public ReadOnly Property DBformat() As Integer
        Get
            Return m_DBformat
        End Get
    End Property

    Public ReadOnly Property FolderPath() As String
        Get
            Return m_FolderPath
        End Get
    End Property
    Public Overrides ReadOnly Property DatabaseItemType As String
        Get
            Return "Spreadsheet"
        End Get
    End Property
    Private Sub SetTemplatePropertiesForTemplateNotInDatabase()
        Description = ""
        m_DateLastModified = DateTime.MinValue
        m_LastModifiedBy = FutureApp.UserName
        m_WritePermission = True
        m_ReadPermission = True
        m_TimePropertiesReadFromDatabase = DateTime.MinValue
    End Sub


    Public Sub WriteSpreadsheetToFile(LongName As String)
        ' Reading ExcelBytes here may trigger the database load. Missing or zero-length data
        ' raises before any file is written.
        If (ExcelBytes Is Nothing OrElse ExcelBytes.GetLength(0) = 0) Then
            Throw New ApplicationException(Me.LongName & " does not contain any data. Please contact Product Support - tel 000 0000 0000 or email support@vendor.example. ")
        End If
        ' False overwrites rather than appends, so an existing file at that path is replaced.
        My.Computer.FileSystem.WriteAllBytes(LongName, ExcelBytes, False)
        If Not (My.Computer.FileSystem.FileExists(LongName)) Then
            Throw New ApplicationException("Error encountered while saving to '" & LongName & "'.")
        End If
    End Sub
    Friend ReadOnly Property LocationOfTemporaryFile As String
        Get
            ' Only the first successful read creates and fills the temporary file. Later reads return the
            ' same path without rewriting it, so bytes set afterwards through SetExcelBytes are
            ' not in that file.
            If m_LocationOfTemporaryFile = "" Then
                ' GetTempFileName creates an empty file with a unique name, which the write below
                ' overwrites. If the write throws, the field stays empty and the next read starts
                ' over with a new name.
                Dim TempFile As String = My.Computer.FileSystem.GetTempFileName()
                WriteSpreadsheetToFile(TempFile)
                m_LocationOfTemporaryFile = TempFile
            End If
            Return m_LocationOfTemporaryFile
        End Get
    End Property

    Friend Sub DeleteTemporaryFile()
        ' The path is copied because the field is cleared before deleting. If DeleteFile throws,
        ' the property will still create a fresh file next time.
        Dim TempFileToDelete As String = m_LocationOfTemporaryFile
        If m_LocationOfTemporaryFile <> "" Then
            m_LocationOfTemporaryFile = ""
            My.Computer.FileSystem.DeleteFile(TempFileToDelete)
        End If
    End Sub

    Public Sub SetExcelBytes(Excel_Bytes() As Byte)
        ' Only the bytes change. The file name, size and date recorded by SetExcelFile keep their
        ' old values.
        m_ExcelBytes = Excel_Bytes
    End Sub

    Public Sub SetExcelFile(excelFileInfo As FileInfo)
        If excelFileInfo.Exists = False Then Throw New ApplicationException("Spreadsheet '" & Me.Name & "' - Specified Excel file does not exist.")

        If Utilities.IsFileOpen(excelFileInfo.FullName) Then
            ' An open file only produces a warning. The bytes are still read below.
            EvvezoTaskDialog.EvvezoMessageBox.Show("'" & excelFileInfo.FullName & "' is currently in use. The last saved version will be used.", "File In Use", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        With excelFileInfo
            m_xlSize = .Length
            m_xlLastModified = .LastWriteTime
            m_xlShortName = .Name
            ' FileInfo.Extension includes the leading dot, for example ".xlsx" for Book1.xlsx.
            Me.FileExtension = .Extension
        End With

        ' The metadata above is already updated if this read fails.
        m_ExcelBytes = My.Computer.FileSystem.ReadAllBytes(excelFileInfo.FullName)
    End Sub

    Friend Sub WritePropertiesToDatabase()
        Dim SqlIns As New SqlInsertion(Database)
        SqlIns.TableName = "Spreadsheets"
        ' Replacing Nothing with an empty string keeps the Description.Replace call below from
        ' failing.
        If Description Is Nothing Then Description = ""

        Dim dt As Date = Now
        SqlIns.AddField("SpreadsheetID", ID.Replace("'", "''"), FutureDataType.ftString)
        SqlIns.AddField("Name", Name.Replace("'", "''"), FutureDataType.ftString)
        SqlIns.AddField("Description", Description.Replace("'", "''"), FutureDataType.ftString)
        SqlIns.AddField("FolderID", ParentFolder.ID, FutureDataType.ftdouble)
        SqlIns.AddField("LoadedFromAddress", ExcelFileName.Replace("'", "''"), FutureDataType.ftString)
        SqlIns.AddField("FileSize", ExcelFileSize, FutureDataType.ftInteger)
        SqlIns.AddField("FileLastModified", ExcelFileDateModified, FutureDataType.ftDate)
        SqlIns.AddField("FileExtension", FileExtension, FutureDataType.ftString)
        SqlIns.AddField("Owner", FutureApp.UserName.Replace("'", "''"), FutureDataType.ftString)
        ' One timestamp is taken at insert time and stored as DateLoaded.
        SqlIns.AddField("DateLoaded", dt, FutureDataType.ftDate)
        ' Passing ExcelBytes may load the blob from the database first if it was never read.
        SqlIns.AddField("ExcelFile", ExcelBytes, FutureDataType.ftBinaryLargeObject)
        SqlIns.SubmitSingleRecordImmediately()

    End Sub

    ''' <summary>
    ''' Holds only the file name without its folder, and stays empty until SetExcelFile runs.
    ''' </summary>
    Public ReadOnly Property ExcelFileName() As String
        Get
            Return m_xlShortName
        End Get
    End Property

    Public ReadOnly Property ExcelFileSize() As Long
        Get
            Return m_xlSize
        End Get
    End Property

    Public ReadOnly Property ExcelFileDateModified() As Date
        Get
            Return m_xlLastModified
        End Get
    End Property


    ''' <summary>
    ''' The body is empty, so calling Open on a spreadsheet item has no effect.
    ''' </summary>
    Public Overrides Sub Open()
    End Sub

End Class
