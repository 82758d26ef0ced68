' Holds one stored image as a database item, loading its bytes lazily and handing it out as an
' Image or a thumbnail. The metadata query leaves out the ImageFile column, so opening a database
' does not pull every image's bytes. The bytes are fetched by a separate query on the first read
' of ImageFile. ReadImageFromFile fills the bytes and file metadata from disk, and
' WritePropertiesToDatabase inserts all of it as a single row in the Images table.
Imports System
Imports System.Drawing
Imports System.IO


Public Class DatabaseImage
    Inherits DatabaseItem

#Region "Local variables"

    Private m_ImageFile() As Byte

#End Region

#Region "Database Interaction"


    ''' <summary>
    ''' Removes this item by ID from the database-wide image dictionary; the removed instance
    ''' returned through discard is not used.
    ''' </summary>
    Protected Overrides Sub RemoveFromParentDatabaseDictionary()
        Dim discard As DatabaseImage
        Database.DatabaseImages.TryRemove(Me.ID, discard)
    End Sub

    Protected Overrides ReadOnly Property SqlForInfoOnRunsUsingMeAsInput As String
        Get
            ' Lists each run whose GUINetworks rows name this image as the background, so the item
            ' can report where it is used; single quotes in the ID are doubled for the SQL
            ' literal.
            Return "SELECT DISTINCT Run FROM GUINetworks WHERE BackgroundImageGuid ='" & ID.ToString.Replace("'", "''") & "'"
        End Get
    End Property


    Protected Overrides Sub RemoveFromParentFolderCollection()
        ParentFolder.DbImages.Remove(Me)
    End Sub

    Protected Overrides Sub AddToParentFolderCollection()
        ParentFolder.DbImages.Add(Me)
    End Sub

    'When saving a database, the formatting on each value is applied by the SQLinsertion object as determined by the settings
    'in the table specification

    Friend Overrides ReadOnly Property SqlFieldsForReadPropertiesFromDatabase As String
        Get
            ' ImageFile is deliberately absent here; the bytes are loaded on demand by
            ' ReadImageFileFromDatabase.
            Return "ImageGUID, Name, FolderID, LoadedFromAddress, FileSize, FileLastModified, Owner, DateLoaded, Description"
        End Get
    End Property


    ''' <summary>
    ''' Sets ImageFile to Nothing both when no row matches the ID and when the stored column is DB
    ''' null.
    ''' </summary>
    Private Sub ReadImageFileFromDatabase()
        Dim SqlString As String = "SELECT ImageFile FROM Images WHERE ImageGUID = '" & ID.ToString.Replace("'", "''") & "'"
        Dim ImagesDataTable As DataTable = CType(Database, GenericDatabase).OpenDataTable(SqlString, Nothing)
        If ImagesDataTable.Rows.Count > 0 Then
            'The other properties that are stored in the database are read separately so we don't
            'need to read all the image files when initially opening a database with lots of images
            If IsDBNull(ImagesDataTable.Rows.Item(0).Item("ImageFile")) Then
                ImageFile = Nothing
            Else
                ImageFile = CType(ImagesDataTable.Rows.Item(0).Item("ImageFile"), Byte())
            End If
        Else
            ImageFile = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Nothing means "not loaded yet", so an image with no stored bytes re-runs the query on every
    ''' get; assigning a value bypasses the database entirely.
    ''' </summary>
    Public Property ImageFile As Byte()
        Get
            'this property is only filled on the first get
            If m_ImageFile Is Nothing Then ReadImageFileFromDatabase()
            Return m_ImageFile
        End Get
        Set(ByVal Value As Byte())
            m_ImageFile = Value
        End Set
    End Property

    ''' <summary>
    ''' The MemoryStream is left open because Image.FromStream needs its stream for the lifetime of
    ''' the returned image.
    ''' </summary>
    Public Function GetImage() As Image
        If ImageFile IsNot Nothing Then
            Dim ms As MemoryStream = New MemoryStream(ImageFile)
            Return Image.FromStream(ms)
        Else
            Return Nothing
        End If
    End Function

    Friend Overrides ReadOnly Property MainTableSpecification As FUTUREDatabase.DatabaseTableSpecification
        Get
            Return Database.ImagesMainTable
        End Get
    End Property

    Friend Overrides ReadOnly Property NameOfIdField As String
        Get
            Return "ImageGUID"
        End Get
    End Property


#End Region

#Region "Constructors"

    Friend Sub New(ParentDatabase As FUTUREDatabase)
        MyBase.New(ParentDatabase)
    End Sub

    Friend Sub New(ParentDatabase As FUTUREDatabase, LongName As String)
        MyBase.New(ParentDatabase, LongName)
    End Sub

#End Region

#Region "Reading Properties From the File System"

    ''' <summary>
    ''' Throws ApplicationException for a missing file; otherwise copies the whole file into memory
    ''' and records its full path, length and last write time before setting the bytes.
    ''' </summary>
    Public Sub ReadImageFromFile(ByVal FileName As String)
        Dim finfo As System.IO.FileInfo = New System.IO.FileInfo(FileName)
        If Not finfo.Exists Then Throw New ApplicationException("Cannot import image file '" & FileName & "' since it does not exist")
        Dim fstream As FileStream = New FileStream(FileName, FileMode.Open, FileAccess.Read)
        Dim ms As MemoryStream = New MemoryStream()
        'copy from the filestream to the memory stream
        fstream.CopyTo(ms)
        'populate properties of file where they are available
        LoadedFromAddress = finfo.FullName
        Size_Bytes = finfo.Length
        ' Written to the backing field directly rather than through a property.
        m_DateLastModified = finfo.LastWriteTime
        'finally, populate the image array.
        ImageFile = ms.ToArray()
        'close and dispose
        fstream.Close()
        fstream.Dispose()
        ms.Close()
        ms.Dispose()
    End Sub

#End Region

    Public Overrides ReadOnly Property DatabaseItemType As String
        Get
            Return "Image"
        End Get
    End Property

    ''' <summary>
    ''' Reading ImageFile here triggers the lazy load if the bytes were never fetched. Owner and
    ''' DateLoaded take the current user and time at each write, not values read earlier.
    ''' </summary>
    Friend Sub WritePropertiesToDatabase()
        Dim ins As New SqlInsertion(Database) With {.TableName = "Images"}
        ins.AddField("ImageGUID", ID, FutureDataType.ftString)
        ins.AddField("ImageFile", ImageFile, FutureDataType.ftBinaryLargeObject)
        ins.AddField("FolderID", ParentFolderID, FutureDataType.ftDouble)
        ins.AddField("Name", Name, FutureDataType.ftString)
        ins.AddField("Description", Description, FutureDataType.ftString)
        ins.AddField("LoadedFromAddress", LoadedFromAddress, FutureDataType.ftString)
        ' The byte count is converted to Double to match the ftDouble column type.
        ins.AddField("FileSize", CDbl(Size_Bytes), FutureDataType.ftDouble)
        ins.AddField("FileLastModified", DateLastModified, FutureDataType.ftDate)
        ins.AddField("Owner", FutureApp.UserName, FutureDataType.ftString)
        ins.AddField("DateLoaded", Now, FutureDataType.ftDate)
        ins.SubmitSingleRecordImmediately()
    End Sub

    ''' <summary>
    ''' The source image is disposed by Using once the thumbnail, a separate Image, has been
    ''' produced; returns Nothing when there are no bytes.
    ''' </summary>
    Public Function GetThumbnail(width As Integer, height As Integer) As Image

        Dim imCallBack As Image.GetThumbnailImageAbort
        imCallBack = New Image.GetThumbnailImageAbort(AddressOf ThumbnailCallback) 'https://docs.microsoft.com/en-us/dotnet/api/system.drawing.image.getthumbnailimage?view=netframework-4.8
        Using sourceImage As Image = GetImage()
            If sourceImage IsNot Nothing Then
                Return sourceImage.GetThumbnailImage(width, height, imCallBack, IntPtr.Zero)
            Else
                Return Nothing
            End If
        End Using

    End Function

    ''' <summary>
    ''' Returning False tells GetThumbnailImage never to abort.
    ''' </summary>
    Public Function ThumbnailCallback() As Boolean
        Return False
    End Function
End Class
