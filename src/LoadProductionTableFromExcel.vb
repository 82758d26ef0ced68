''' <summary>
''' Lets the user pick an Excel workbook and cell range, then turns that range into a DataTable for
''' the LoadProductionTable base form, passing ExcelFile as the data source type. The file box is
''' filled by the browse dialog or by typing. Validating rejects paths that don't exist.
''' SetNewXLFile then stores the accepted text in the box's Tag and may suggest a run name.
''' ValidateEntries checks that both boxes are filled and the file exists. ReadDataIntoDataTable
''' reads the range, requires at least one row and eight columns, renames the columns by position
''' and converts the DatePoint column, setting dataLoadSuccessful only when all of that succeeds.
''' </summary>
Friend Class LoadProductionTableFromExcel
    Inherits LoadProductionTable

    Private Sub ExcelFileBrowseButton_Click(sender As Object, e As EventArgs) Handles ExcelFileBrowseButton.Click
        Dim curs As Cursor
        Try
            curs = Cursors.WaitCursor
            SetMicePointers(curs)

            Dim ofd As OpenFileDialog = New FutureOpenFileDialog("ExcelDirectory").OFD

            ofd.Title = "Select Excel File To Import"
            ofd.CheckFileExists = True
            ' The file is checked again after the dialog closes, so only an existing path reaches
            ' the text box.
            If ofd.ShowDialog(fMainForm) = DialogResult.OK Then
                If My.Computer.FileSystem.FileExists(ofd.FileName) Then
                    ' Enter filename into edit box with correct directory
                    ExcelFileTextBox.Text = ofd.FileName
                    ' SetNewXLFile updates the Tag, so the Validated handler that follows sees no
                    ' change and does not repeat this work.
                    SetNewXLFile()
                End If
            End If
            ofd = Nothing
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            ' The Finally block restores the default cursor even when the dialog or SetNewXLFile
            ' throws.
            curs = Cursors.Default
            SetMicePointers(curs)
        End Try
    End Sub

    Private Sub ExcelFileTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ExcelFileTextBox.Validating

        Try
            Dim t As TextBox = CType(sender, TextBox)

            ' An empty box is accepted here, and ValidateEntries reports it later. A missing file
            ' cancels the focus change, so the user stays in the box until it is corrected or
            ' cleared.
            If t.Text = "" OrElse My.Computer.FileSystem.FileExists(t.Text) Then
                ErrorProvider1.SetError(t, "")
            Else
                e.Cancel = True
                t.SelectAll()
                ErrorProvider1.SetError(t, "File Not Found")
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    Private Sub ExcelFileTextBox_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles ExcelFileTextBox.Validated
        Dim curs As Cursor
        Try
            curs = Cursors.WaitCursor
            SetMicePointers(curs)

            ' Tag holds the text from the last SetNewXLFile call, so that call runs again only
            ' when the path has actually changed.
            If Not ExcelFileTextBox.Text.Equals(CStr(ExcelFileTextBox.Tag)) Then
                SetNewXLFile()
            End If

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            curs = Cursors.Default
            SetMicePointers(curs)
        End Try
    End Sub


    Private Sub SetNewXLFile()
        Dim FLName As String = ExcelFileTextBox.Text
        ToolStripStatusLabel1.Text = "Preparing Excel File..."
        ' Refresh repaints the form so the status text appears before the synchronous work below.
        Refresh()

        ' A run name is suggested only when it is blank and a database is given, so a name the
        ' user typed is never overwritten. For example, folder LongName "Field A" and file
        ' "C:\data\wells.xlsx" give "Field A\wells".
        If Len(FLName) > 0 AndAlso Len(RunNameTextBox.Text) = 0 AndAlso Len(DatabaseTextBox.Text) > 0 Then
            ' Try to guess at the database/run name for saving the spectre
            Dim dbFromTextBox As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(DatabaseTextBox.Text)
            Dim f As Folder = Nothing
            If dbFromTextBox IsNot Nothing Then
                ' The recent save-spectre folder is looked up only for a database that resolves
                ' from the text box. Otherwise f stays Nothing and the bare file name is used.
                f = dbFromTextBox.DatabaseFolderFromId(dbFromTextBox.RecentFolderID(FUTUREDatabase.RecentFolderTypes.SaveSpectre))
            End If
            If f IsNot Nothing Then
                RunNameTextBox.Text = f.LongName & "\" & System.IO.Path.GetFileNameWithoutExtension(FLName)
            Else
                RunNameTextBox.Text = System.IO.Path.GetFileNameWithoutExtension(FLName)
            End If
            DetermineIfSpectreExistsAndSetEnablingAccordingly()
        End If

        ' Set the tag value for checking in the Validated routine
        ExcelFileTextBox.Tag = ExcelFileTextBox.Text

        ToolStripStatusLabel1.Text = "Ready"
        Refresh()

    End Sub

    Protected Overrides ReadOnly Property sourceFileName() As String
        Get
            Return ExcelFileTextBox.Text
        End Get
    End Property


    Private Sub SelectRangeButton_Click(sender As Object, e As EventArgs) Handles SelectRangeButton.Click
        Try
            If Len(ExcelFileTextBox.Text) > 0 Then
                ExcelUtilities.ShowSelectRangeDialog(ExcelFileTextBox.Text, ExcelRangeTextBox.Text)
            Else
                EvvezoTaskDialog.EvvezoMessageBox.Show("Please specify an Excel File.")
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Protected Overrides Sub ValidateEntries()
        MyBase.ValidateEntries()

        ' Checks run in order, and the first failure is thrown as the message. File existence is
        ' checked last.
        If Len(ExcelFileTextBox.Text) = 0 Then Throw New ApplicationException("Please specify the excel file to import from.")

        If Len(ExcelRangeTextBox.Text) = 0 Then Throw New ApplicationException("Please specify the excel range to import from.")

        If Not My.Computer.FileSystem.FileExists(ExcelFileTextBox.Text) Then Throw New ApplicationException("Error encountered while accessing '" & ExcelFileTextBox.Text & "'.")

    End Sub

    Protected Overrides Function ReadDataIntoDataTable() As DataTable
        Dim dt As DataTable

        ' The options export the results of formulas rather than the formulas themselves, and keep
        ' dates as OLE numbers, which are converted afterwards.
        Dim option1 = Syncfusion.XlsIO.ExcelExportDataTableOptions.ComputedFormulaValues Or Syncfusion.XlsIO.ExcelExportDataTableOptions.PreserveOleDate

        dt = ExcelUtilities.GetDataTableFromXLSIORange(ExcelFileTextBox.Text, ExcelRangeTextBox.Text, option1)

        If dt.Rows.Count = 0 Then Throw New ApplicationException("The specified range did not contain any rows.")

        ' Columns must be renamed before the conversion, because the conversion looks up the
        ' column by the name "DatePoint".
        AssignColumnNames(dt)
        dt.ConvertColumnOADateToDate("DatePoint")

        ' This flag is reached only if the read, the row check and the renaming all succeed
        ' without throwing.
        dataLoadSuccessful = True
        Return dt
    End Function

    Private Sub AssignColumnNames(ByVal dt As DataTable)
        ' Assign appropriate names to the columns of data:

        If dt.Columns.Count < 8 Then Throw New ApplicationException("Import from Excel requires at least 8 columns.")

        ' Easier to manage this thru code
        ' At present, the first eight columns are critical. Catch fewer columns.

        Dim i As Integer
        ' Columns are named by position only: 0 to 10 get fixed names, and any later columns keep
        ' their original names. For example, a nine-column range gets Name through OperatingDays
        ' and has no pressure columns.
        For i = 0 To dt.Columns.Count - 1
            Select Case i
                Case 0
                    dt.Columns(i).ColumnName = "Name"
                Case 1
                    dt.Columns(i).ColumnName = "DatePoint"
                Case 2
                    dt.Columns(i).ColumnName = "Oil"
                Case 3
                    dt.Columns(i).ColumnName = "Gas"
                Case 4
                    dt.Columns(i).ColumnName = "Water"
                Case 5
                    dt.Columns(i).ColumnName = "LiftGas"
                Case 6
                    dt.Columns(i).ColumnName = "InjectionGas"
                Case 7
                    dt.Columns(i).ColumnName = "InjectionWater"
                Case 8
                    dt.Columns(i).ColumnName = "OperatingDays"
                Case 9
                    dt.Columns(i).ColumnName = "ReservoirOrInPressure"
                Case 10
                    dt.Columns(i).ColumnName = "OutPressure"
                Case Else
                    ' Ignore

            End Select
        Next

    End Sub


    Public Sub New()
        ' The base form is told its data source is an Excel file.
        MyBase.New(LoadProductionTable.DataSourceTypes.ExcelFile)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        FormTools.ApplyOSFont(Me)

        AddHandler ExcelFileTextBox.KeyDown, AddressOf RevertToPreviousEntry


        Me.dgvColumnHeaders.ClearSelection()
    End Sub

    ''' <summary>
    ''' This changes only the grid header text; nothing in this class reads optionRate when loading
    ''' data.
    ''' </summary>
    Private Sub optionRate_CheckedChanged(sender As Object, e As EventArgs) Handles optionRate.CheckedChanged
        Try
            If optionRate.Checked Then
                OpDaysColumn.HeaderText = "Uptime Fraction"
            Else
                OpDaysColumn.HeaderText = "Operating Days"
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub
End Class
