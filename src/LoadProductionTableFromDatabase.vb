' Imports a production table from a database into the application. The user picks a database file,
' names a query, view or table, and the overridden members supply this form's validation and
' reading steps to the inherited loading form. ValidateEntries checks both fields and that a
' connection can be opened. ReadDataIntoDataTable selects rows that have a well and a date, saves
' the chosen source to the user settings, and renames columns to the names the base class uses. On
' load, the fields are refilled from those settings, so the last successful source reappears.
Imports System.ComponentModel
Imports System.IO
Friend Class LoadProductionTableFromDatabase
    Inherits LoadProductionTable


    Private Sub SourceDBBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SourceDBBrowseButton.Click

        Dim defaultCursor As Cursor
        Try
            ' The wait cursor stays up while the dialog is built, and Finally restores the default
            ' cursor even if the dialog throws.
            defaultCursor = Windows.Forms.Cursors.WaitCursor
            Utilities.SetMicePointers(defaultCursor)
            Dim ofd = (New FutureOpenFileDialog("OFMDirectory")).OFD
            ofd.FileName = ""
            ofd.Title = "Specify production (e.g. OFM) database address"
            ofd.CheckFileExists = True
            ' An OK result is not enough on its own; the chosen path must still exist before it
            ' replaces the text box contents.
            If ofd.ShowDialog(fMainForm) = System.Windows.Forms.DialogResult.OK AndAlso My.Computer.FileSystem.FileExists(ofd.FileName) Then
                SourceDBTextBox.Text = ofd.FileName
            End If
            ofd = Nothing
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            defaultCursor = Cursors.Default
            Utilities.SetMicePointers(defaultCursor)
        End Try

    End Sub

    Private Sub SourceDBTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SourceDBTextBox.Validating

        Try
            Dim sourceTextBox As TextBox = CType(sender, TextBox)

            ' An empty box passes here so the user can leave the field, and ValidateEntries
            ' rejects it later. A non-existent path cancels validation, which keeps focus in the
            ' box.
            If sourceTextBox.Text = "" OrElse My.Computer.FileSystem.FileExists(sourceTextBox.Text) Then
                ErrorProvider1.SetError(sourceTextBox, "")
            Else
                e.Cancel = True
                sourceTextBox.SelectAll()
                ErrorProvider1.SetError(sourceTextBox, "File Not Found")
            End If

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    Public Sub New()

        ' Tells the base form that this variant reads from a database rather than a file.
        MyBase.New(DataSourceTypes.Database)
        InitializeComponent()
        FormTools.ApplyOSFont(Me)
        'Add any initialization after the InitializeComponent() call.
        AddHandler SourceDBTextBox.KeyDown, AddressOf RevertToPreviousEntry
    End Sub

    Protected Overrides ReadOnly Property sourceFileName As String
        Get
            Return SourceDBTextBox.Text
        End Get
    End Property


    Protected Overrides Sub ValidateEntries()

        Dim k As Integer

        MyBase.ValidateEntries()

        ' Both fields are required. The connection attempt below is made only when both are filled
        ' in.
        If Len(SourceDBTextBox.Text) = 0 Then Throw New ApplicationException("Please specify the database to import from.")
        If Len(SourceDBQueryTextBox.Text) = 0 Then Throw New ApplicationException("Please specify the database query/view or table to import from.")

        ' A Nothing result from GenericDatabaseFromAddress is treated as a failed connection.
        If FutureApp.GenericDatabaseFromAddress(SourceDBTextBox.Text) Is Nothing Then
            Throw New ApplicationException("Unable to connect to database '" & SourceDBTextBox.Text & "'")
        Else
            ' see if the table name has spaces
            Dim queryChars As Char() = Trim(SourceDBQueryTextBox.Text).ToCharArray()
            ' The name is trimmed first, so surrounding spaces are allowed. An inner space, as in
            ' "Monthly Prod", is rejected.
            For k = 0 To queryChars.Length - 1
                If Char.IsWhiteSpace(queryChars(k)) Then
                    Throw New ApplicationException("The query/view name cannot contain spaces")
                End If
            Next
        End If

    End Sub

    Protected Overrides Function ReadDataIntoDataTable() As System.Data.DataTable
        Dim db As GenericDatabase = FutureApp.GenericDatabaseFromAddress(SourceDBTextBox.Text)
        Dim viewName = Trim(SourceDBQueryTextBox.Text)

        ' the name is pasted into the SQL text, so reject statement separators, quotes and comments
        If viewName.IndexOfAny(New Char() {";"c, "'"c}) >= 0 OrElse viewName.Contains("--") OrElse viewName.Contains("/*") Then
            Throw New ApplicationException("The query/view name '" & viewName & "' contains characters that are not allowed.")
        End If

        ' The source must expose Well and OFMdate columns. Rows missing either value are dropped,
        ' DISTINCT removes rows that are identical in every column, and the ordering groups each
        ' well's records by date.
        Dim productionData = db.OpenDataTable("SELECT DISTINCT * FROM " & viewName & " WHERE NOT ((Well IS NULL) OR (OFMdate IS NULL)) ORDER BY Well, OFMdate", Nothing)
        If productionData.Rows.Count = 0 Then Throw New ApplicationException("Query/View '" & viewName & "' was executed in the production database, but gave no results.")

        ' The settings are saved only after a non-empty result, so a failed or empty query never
        ' replaces the remembered source.
        MyFutureUserSettings.DatabaseForLoadingHistoricalData = db.Address
        MyFutureUserSettings.QueryNameForHistoricalData = viewName

        AssignColumnNames(productionData)

        db = Nothing
        dataLoadSuccessful = True
        Return productionData
    End Function

    ''' <summary>
    ''' Matching ignores case because each name is upper-cased, so "TotalGas" becomes "Gas". Columns
    ''' with no match keep their names.
    ''' </summary>
    Private Sub AssignColumnNames(dt As DataTable)
        Dim hasPressure, hasFuturePressure As Boolean
        For k = 0 To dt.Columns.Count - 1
            Select Case dt.Columns(k).ColumnName.ToUpper
                Case "WELL" : dt.Columns(k).ColumnName = "Name"
                Case "OFMDATE" : dt.Columns(k).ColumnName = "DatePoint"
                Case "OIL" : dt.Columns(k).ColumnName = "Oil"
                Case "TOTALGAS" : dt.Columns(k).ColumnName = "Gas"
                Case "WATER" : dt.Columns(k).ColumnName = "Water"
                Case "DAYS" : dt.Columns(k).ColumnName = "OperatingDays"
                Case "GASINJ" : dt.Columns(k).ColumnName = "InjectionGas"
                Case "WATERINJ" : dt.Columns(k).ColumnName = "InjectionWater"
                Case "GASLIFT" : dt.Columns(k).ColumnName = "LiftGas"
                Case "FBHP"
                    dt.Columns(k).ColumnName = "ReservoirOrInPressure"
                    hasPressure = True
                Case "FTHP"
                    dt.Columns(k).ColumnName = "OutPressure"
                    hasFuturePressure = True
            End Select
        Next
        ' If the source has no pressure columns, nullable Double columns are added so both
        ' pressure columns always exist. Existing rows get DBNull in them.
        If Not hasPressure Then _
            dt.Columns.Add("ReservoirOrInPressure", Type.GetType("System.Double")).AllowDBNull = True
        If Not hasFuturePressure Then _
            dt.Columns.Add("OutPressure", Type.GetType("System.Double")).AllowDBNull = True

    End Sub

    Protected Overrides Sub LoadProductionTable_Load(sender As Object, e As EventArgs)

        Try
            ' Stops the load logic when the form is opened in the designer.
            If m_CreatedInDesigner Then Exit Sub
            MyBase.LoadProductionTable_Load(sender, e)

            ' The run name is filled only when a database name is already shown and the active
            ' model has a historical entry.
            If Len(Me.DatabaseTextBox.Text) > 0 Then
                If (FutureApp.ActiveModel IsNot Nothing) AndAlso (FutureApp.ActiveModel.HistoricalSpectre IsNot Nothing) Then RunNameTextBox.Text = FutureApp.ActiveModel.HistoricalSpectre.LongName
            End If
            SourceDBTextBox.Text = MyFutureUserSettings.DatabaseForLoadingHistoricalData
            SourceDBQueryTextBox.Text = MyFutureUserSettings.QueryNameForHistoricalData

            ' Each load resets both options to these defaults.
            optionTimePeriod.Checked = True
            HistoricalCheckBox.Checked = True

            DetermineIfSpectreExistsAndSetEnablingAccordingly()
            FormTools.ConstrainSizeToVisibleScreenArea(Me)

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

End Class
