''' <summary>
''' Stores an Excel workbook in a database, as a spreadsheet that spreadsheet calculations of
''' models in that database can use. An existing spreadsheet of the same name is replaced after
''' confirmation.
''' </summary>
Partial Friend Class ImportSpreadsheetForCalculationsForm
    Inherits FutureBaseModalForm

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        FUTURE.FormTools.ApplyOSFont(Me)

        ' The spreadsheet-name browser is opened in SaveAs mode for Spreadsheets, so it picks a
        ' name to write to. It has no database until DatabaseBrowseControl_EntryChanged calls
        ' SetDatabase.
        ExcelFileBrowseControl.Initialize("ExcelImportFiles", ftrBrowserMode.Open, "")
        DatabaseBrowseControl.Initialize("Databases", ftrBrowserMode.Open, "")
        DBItemBrowseControl.Initialize(ftrBrowserMode.SaveAs, "", FUTUREDatabase.RecentFolderTypes.SaveTemplate, EvvezoBrowser.TypesToOpen.Spreadsheets, False)
    End Sub

    Private Sub ImportSpreadsheetForCalculationsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Any error is swallowed, so a failure while looking up the active model never stops the
        ' form from loading.
        Try
            ' The active model's database is offered first; without an active model the field is left empty.
            Dim activeModel = fMainForm.GetActiveModel(True)
            If activeModel IsNot Nothing Then DatabaseBrowseControl.Text = activeModel.Database.Address
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ExcelFileBrowseControl_EntryChanged(sender As Object, e As EventArgs) Handles ExcelFileBrowseControl.EntryChanged
        Try
            ' The file name (without extension) is offered as the spreadsheet name, unless a name was typed.
            If String.IsNullOrWhiteSpace(DBItemBrowseControl.Text) AndAlso ExcelFileBrowseControl.Text <> "" Then
                DBItemBrowseControl.Text = IO.Path.GetFileNameWithoutExtension(ExcelFileBrowseControl.Text)
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub DatabaseBrowseControl_EntryChanged(sender As Object, e As EventArgs) Handles DatabaseBrowseControl.EntryChanged
        Try
            Dim fdb As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(DatabaseBrowseControl.Text)
            ' If no database comes back for the typed address, the name browser is disabled so no
            ' name can be picked without a database to look in.
            If fdb IsNot Nothing Then
                DBItemBrowseControl.Enabled = True
                DBItemBrowseControl.SetDatabase(fdb)
            Else
                DBItemBrowseControl.Enabled = False
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            ' An exception leaves the name browser disabled, just as an unknown address does.
            DBItemBrowseControl.Enabled = False
        End Try
    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        Try
            SetMicePointers(Cursors.WaitCursor)
            ' Any validation failure or a declined overwrite throws out of ImportSpreadsheet. The
            ' success message and field clearing are then skipped, and the error is reported in
            ' the Catch.
            Dim imported As DatabaseSpreadsheet = ImportSpreadsheet()
            SetMicePointers(Cursors.Default)
            EvvezoTaskDialog.ShowInformationMessage(fMainForm, $"'{ExcelFileBrowseControl.Text}' successfully imported to '{DBItemBrowseControl.Text}'.", "", "Import Spreadsheet", "")
            ' This tells the GUI that the database holding the new spreadsheet needs updating,
            ' with this form as the sender.
            imported.Database.RaiseGuiNeedsUpdatingEvent(Me)
            ' The dialog stays open for another import; the database choice is kept.
            ExcelFileBrowseControl.Text = ""
            DBItemBrowseControl.Text = ""
            DescriptionTextBox.Text = ""
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Function ImportSpreadsheet() As DatabaseSpreadsheet
        ' The database, the file's existence and the name are checked in that order, each throwing
        ' a FUTUREException. Nothing is deleted or written until all three pass.
        Dim db = FutureApp.FutureDatabaseFromAddress(DatabaseBrowseControl.Text)
        If db Is Nothing Then Throw New FUTUREException("Please specify a valid database where the spreadsheet will be stored.")
        Dim excelFileName As String = ExcelFileBrowseControl.Text
        If Not My.Computer.FileSystem.FileExists(excelFileName) Then Throw New FUTUREException($"'{excelFileName}' does not exist.")
        Dim longName As String = DBItemBrowseControl.Text
        If String.IsNullOrWhiteSpace(longName) Then Throw New FUTUREException("Please specify a valid database location/name for the imported spreadsheet.")

        ' This looks for a spreadsheet already stored in the chosen database under the same long
        ' name.
        Dim existing As DatabaseSpreadsheet = db.DatabaseSpreadsheetFromLongName(longName, False)
        If existing IsNot Nothing Then
            If EvvezoTaskDialog.EvvezoMessageBox.Show("Are you sure you want to overwrite the existing spreadsheet?",
                                                      "Confirm Overwrite", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then
                ' Declining throws, so the existing spreadsheet stays as it is and nothing new is
                ' written.
                Throw New FUTUREException("Please specify, for the spreadsheet, a different location/name in the database.")
            End If
            ' The old spreadsheet is removed before the new one is written under the same long
            ' name.
            existing.DeleteFromDatabase()
        End If
        Dim spreadsheet As New DatabaseSpreadsheet(db, longName)
        spreadsheet.Description = DescriptionTextBox.Text
        spreadsheet.SetExcelFile(New IO.FileInfo(excelFileName))
        ' The spreadsheet is written to the database first, then put in the database's in-memory
        ' dictionary so later lookups by long name find it.
        spreadsheet.WritePropertiesToDatabase()
        db.AddOrUpdateDatabaseSpreadsheetsDictionary(spreadsheet)
        Return spreadsheet
    End Function
End Class
