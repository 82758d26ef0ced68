' Imports an image file from disk into a database as a named image item, through a modal form. The
' user picks an image file, a database and an item name. Changing the image file proposes a
' default item name, and changing the database points the item browser at that database. OK runs
' LoadImageToDatabase, which gets the target from GetDbImage (asking before any overwrite), reads
' the file, deletes any replaced image and writes the new image's properties; a shared success
' flag tells the click handler whether to report success. With a fixed database the database
' browser is disabled, the form closes after one import and ImageGUID exposes the new image's
' identifier; otherwise the fields clear for another import.
Option Strict Off
Option Explicit On
Imports FutureUtilities

Partial Friend Class LoadImage
	Inherits FutureBaseModalForm

    ''' <summary>
    ''' Holds the image built by GetDbImage during the latest import; after a successful import,
    ''' OKButton_Click uses its database to raise the GUI update event.
    ''' </summary>
    Private DbImageForSubmission As DatabaseImage
    ''' <summary>
    ''' Set by GetDbImage only when the user confirms an overwrite; LoadImageToDatabase deletes it
    ''' once the new file has been read, then clears it.
    ''' </summary>
    Private m_ImageToReplace As DatabaseImage = Nothing
	''' <summary>
	''' Reset at the start of each LoadImageToDatabase call and set only after properties are
	''' written, because that method reports its own errors instead of throwing them to the caller.
	''' </summary>
	Private m_LoadImageDataWasSuccessful As Boolean = False

    Private m_IsSingleUseForFixedDatabase As Boolean = False
    Private m_fixedDatabase As FUTUREDatabase = Nothing
    ''' <summary>
    ''' Stays Guid.Empty unless an import into a fixed database succeeds.
    ''' </summary>
    Private m_ImageGUID As Guid = Guid.Empty

    Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

        FUTURE.FormTools.ApplyOSFont(Me)


		fMainForm.SetHelpTopicID(Me, HelpTopics.Load_Images_That_Accompany_Futures_or_Runs)

        ImageFileBrowseControl.Initialize("ImageFiles", ftrBrowserMode.Open, "")
        DatabaseBrowseControl.Initialize("Databases", ftrBrowserMode.Open, "")
        DBItemBrowseControl.Initialize(ftrBrowserMode.SaveAs, "", FUTUREDatabase.RecentFolderTypes.SaveImage, EvvezoBrowser.TypesToOpen.Images, False)

    End Sub

    ''' <summary>
    ''' Passing Nothing behaves like the parameterless constructor, so the form stays in
    ''' repeated-import mode.
    ''' </summary>
    Public Sub New(fixedDatabase As FUTUREDatabase)
		Me.New()
        If fixedDatabase IsNot Nothing Then
            m_IsSingleUseForFixedDatabase = True
            m_fixedDatabase = fixedDatabase
            DatabaseBrowseControl.Enabled = False
        End If

    End Sub


    Private Sub ImageFileBrowseControl_EntryChanged(sender As Object, e As EventArgs) Handles ImageFileBrowseControl.EntryChanged

        Try
            TryToSupplyDefaultForImageName()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Prefills the database from the fixed database, or else from the active model's database when
    ''' there is one; any exception here is dropped so the form still opens.
    ''' </summary>
    Private Sub LoadImage_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        Try
            If m_fixedDatabase IsNot Nothing Then
                DatabaseBrowseControl.Text = m_fixedDatabase.Address
            Else
                Dim activeModel = fMainForm.GetActiveModel(True)


                ' The null-conditional index yields Nothing when there is no active model, so the
                ' second index is evaluated only when a model exists.
                If activeModel?(False) IsNot Nothing Then
                    DatabaseBrowseControl.Text = activeModel(False).Database.Address
                End If

            End If
        Catch ex As Exception

        End Try

	End Sub


    ''' <summary>
    ''' Gets an image object.  The image may already exist in the database
    ''' </summary>
    Private Function GetDbImage(db As FUTUREDatabase, dbImageLongName As String) As DatabaseImage
        ' Cleared first so that a replacement confirmed on an earlier, failed attempt is not
        ' deleted by this one.
        m_ImageToReplace = Nothing
        If Len(dbImageLongName) = 0 Then
            Throw New FUTUREException("Please specify a valid database location/name for the imported image.")
        End If
        Dim dbimage = db.DatabaseImageFromLongName(dbImageLongName, False)
        If dbimage Is Nothing Then
            dbimage = New DatabaseImage(db, dbImageLongName)
        Else
            If dbimage.DatabaseItemType <> "Image" Then
                'The database item already exists but is not an image file
                Throw New FUTUREException($"'{dbImageLongName}' exists in the database but is not an Image file.")
            End If

            'Overwrite existing image with this name (delete the existing image)
            If EvvezoTaskDialog.EvvezoMessageBox.Show("Are you sure you want to overwrite the existing image?",
                                                        "Confirm Overwrite", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                ' The existing image is marked for deletion only after the user answers Yes, and
                ' is deleted once the new image has been read. Declining throws, so nothing is written.
                m_ImageToReplace = dbimage
            Else
                Throw New FUTUREException("Please specify, for the image, a different location/name in the database.")
            End If
            ' A fresh image object is created under the same name rather than reusing the
            ' existing one.
            dbimage = New DatabaseImage(db, dbImageLongName)
        End If
        ' A final check that a usable image object exists before it is returned.
        If dbimage Is Nothing Then Throw New FUTUREException($"Error encountered while creating '{dbImageLongName}'.")
        Return dbimage
    End Function

    Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
        Try
            Dim System_Cursor As System.Windows.Forms.Cursor
            System_Cursor = Cursors.WaitCursor
            SetMicePointers(System_Cursor)
            LoadImageToDatabase()
            ' LoadImageToDatabase handles its own exceptions, so this flag, not an exception,
            ' decides whether success is shown.
            If m_LoadImageDataWasSuccessful Then
                EvvezoTaskDialog.ShowInformationMessage(fMainForm, $"'{ImageFileBrowseControl.Text}' successfully imported to '{DBItemBrowseControl.Text}'.", "", "Load Image", "")

                DbImageForSubmission.Database.RaiseGuiNeedsUpdatingEvent(Me)

                If m_fixedDatabase IsNot Nothing Then
                    DialogResult = DialogResult.OK
                    Close()
                Else
                    ' Clearing the file and item name but keeping the database lets another image
                    ' go into the same database.
                    ImageFileBrowseControl.Text = ""
                    DBItemBrowseControl.Text = ""
                End If
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            ' Runs on success and on error, so the wait cursor is always restored.
            Dim System_Cursor As System.Windows.Forms.Cursor
            System_Cursor = Cursors.Default
            SetMicePointers(System_Cursor)
        End Try
    End Sub

    Private Sub LoadImageToDatabase()
        Try
            m_LoadImageDataWasSuccessful = False


            ' The database is checked only as an existing file at the typed address before it is
            ' opened.
            If Not My.Computer.FileSystem.FileExists(DatabaseBrowseControl.Text) Then
                Throw New FUTUREException("Please specify a valid database where the data will be stored.")
            End If

			Dim db = FutureApp.FutureDatabaseFromAddress(DatabaseBrowseControl.Text)
			If db Is Nothing Then
                Throw New FUTUREException($"Error encountered while opening database file '{DatabaseBrowseControl.Text}'.")
            End If

            Dim dbImageLongName As String = DBItemBrowseControl.Text
			Dim imageFileName As String = ImageFileBrowseControl.Text

            'Validation for image file
            If Not My.Computer.FileSystem.FileExists(imageFileName) Then _
                Throw New FUTUREException($"'{imageFileName}' does not exist.")

            'Get the Image
            DbImageForSubmission = GetDbImage(db, dbImageLongName)

            'Read image from file; write properties to database
            DbImageForSubmission.ReadImageFromFile(imageFileName)
            ' The old image is deleted only after ReadImageFromFile has succeeded, so a file that
            ' cannot be read leaves the existing image in place.
            If m_ImageToReplace IsNot Nothing Then
                m_ImageToReplace.DeleteFromDatabase() 'Deletes from database
                m_ImageToReplace = Nothing
            End If
            DbImageForSubmission.WritePropertiesToDatabase()

			If m_fixedDatabase IsNot Nothing Then
				' New Guid throws if the ID is not in a GUID format; the catch below then reports
				' it and the success flag stays False.
				m_ImageGUID = New Guid(DbImageForSubmission.ID)
			End If

            m_LoadImageDataWasSuccessful = True

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the item name only when it is blank, so a name the user typed is kept. For example,
    ''' the file C:\pics\logo.png with a recent image folder whose LongName is Images\Logos gives
    ''' Images\Logos\logo.png; with no database or folder, it gives logo.png.
    ''' </summary>
    Private Sub TryToSupplyDefaultForImageName()
		If String.IsNullOrWhiteSpace(DBItemBrowseControl.Text) Then


			Dim imageFileName As String = IO.Path.GetFileName(ImageFileBrowseControl.Text)

			If Not String.IsNullOrWhiteSpace(imageFileName) Then
                'Use database address from browser control, because the database may still be unset here.
                Dim db = FutureApp.FutureDatabaseFromAddress(DatabaseBrowseControl.Text)
                Dim newImageName As String

                'Get default subfolder from database.
                If db IsNot Nothing Then

					Dim imageSubFolder = db.DatabaseFolderFromId(db.RecentFolderID(FUTUREDatabase.RecentFolderTypes.SaveImage))
					If imageSubFolder IsNot Nothing Then
						newImageName = $"{imageSubFolder.LongName}\"
					End If
				End If
				' When no folder was found, newImageName is still Nothing, and VB concatenation
				' treats it as an empty string.
				newImageName &= imageFileName


				DBItemBrowseControl.Text = newImageName

			End If
		End If
	End Sub

    ''' <summary>
    ''' The item browser is enabled only when the address opens as a database, and it is then
    ''' pointed at that database for browsing and saving.
    ''' </summary>
    Private Sub DatabaseBrowseControl_EntryChanged(sender As Object, e As EventArgs) Handles DatabaseBrowseControl.EntryChanged
        Try
            Dim fdb As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(DatabaseBrowseControl.Text)
            If fdb IsNot Nothing Then
                DBItemBrowseControl.Enabled = True
                DBItemBrowseControl.SetDatabase(fdb)
            Else
                DBItemBrowseControl.Enabled = False
            End If

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            DBItemBrowseControl.Enabled = False
        End Try

    End Sub
    ''' <summary>
    ''' When this form is being used as a 'single use' form with a fixed database, 
    ''' this property holds the identifier.
    ''' When it is Guid.Empty, the action was canceled or something else went wrong
    ''' </summary>
    Public ReadOnly Property ImageGUID() As Guid
        Get
            ' Outside fixed-database mode this always returns Guid.Empty, whatever the field
            ' holds.
            If m_fixedDatabase IsNot Nothing Then
                Return m_ImageGUID
            Else
                Return Guid.Empty
            End If
        End Get
    End Property

End Class
