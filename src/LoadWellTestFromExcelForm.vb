' Loads well test rates and pressures from an Excel range into the CumulativesandPressures rows of
' a well test spectre, pairing each test with cumulatives taken from a chosen historical spectre.
' The dialog collects an Excel file and range, a database, the target spectre and the historical
' spectre. The target spectre is created when it is not found. Pressing OK runs LoadWellTestData.
' It reads and validates the sheet, optionally converts metric units, deletes old rows if asked,
' then builds one insert per well and date through a single SqlInsertion template. All rows are
' sent together at the end, after which the spectre's dates, properties and size are written, and
' a failed load keeps the dialog open so the inputs can be corrected.
Imports Syncfusion.XlsIO

Public Class LoadWellTestFromExcelForm

    ''' <summary>
    ''' Zero-based column positions expected in the Excel range. The read rejects ranges with fewer
    ''' than nine columns, and columns beyond ChokeSize are ignored.
    ''' </summary>
    Private Enum WellTestColumnIndices
        WellName = 0
        DatePoint = 1
        OilRate = 2
        WaterRate = 3
        TotalGasRate = 4
        LiftGasRate = 5
        FBHP = 6
        FTHP = 7
        ChokeSize = 8
    End Enum

    ''' <summary>
    ''' Kept private so outside code builds the form through the model constructor. It wires the OK
    ''' and Cancel buttons to close the dialog and sets each browse control's mode, with the two
    ''' spectre browsers tied to spectre recent-folder lists.
    ''' </summary>
    Private Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        FormTools.ApplyOSFont(Me)
        ' Add any initialization after the InitializeComponent() call.
        Me.AcceptButton = OK_Button
        Me.CancelButton = Cancel_Button
        CancelButton.DialogResult = DialogResult.Cancel
        OK_Button.DialogResult = DialogResult.OK
        ' On Mono the button's result would close the dialog before OkButton_Click could keep it open (see EditRunEntityForm.New).
        If Type.GetType("Mono.Runtime") IsNot Nothing Then OK_Button.DialogResult = DialogResult.None
        ExcelBrowseControl.Initialize("ExcelImportFiles", ftrBrowserMode.Open, "")
        DatabaseBrowseControl.Initialize("Databases", ftrBrowserMode.Open, "")
        WelltestBrowseControl.Initialize(ftrBrowserMode.SaveAs, "", FUTUREDatabase.RecentFolderTypes.SaveSpectre, EvvezoBrowser.TypesToOpen.Spectres, False)
        HistoricalSpectreBrowseControl.Initialize(ftrBrowserMode.Open, "", FUTUREDatabase.RecentFolderTypes.LoadHistoricalSpectre, EvvezoBrowser.TypesToOpen.Spectres, False)
    End Sub

    Public Sub New(activeFUTUREModel As Model)
        Me.New()
        ' Prefills the database and spectre names only when a model is given and its database is
        ' not the one used for new runs; otherwise the browse controls start empty.
        If activeFUTUREModel IsNot Nothing AndAlso activeFUTUREModel.Database IsNot FutureApp.DBForNewRuns Then
            ApplySpectreSettingsFromModel(activeFUTUREModel)
        End If
    End Sub

    ''' <summary>
    ''' Copies the model's database address and spectre long names into the browse controls; a
    ''' spectre that is Nothing leaves its control untouched.
    ''' </summary>
    Private Sub ApplySpectreSettingsFromModel(referenceModel As Model)
        With referenceModel
            DatabaseBrowseControl.Text = .Database.Address
            If .WellTestSpectre IsNot Nothing Then
                WelltestBrowseControl.Text = .WellTestSpectre.LongName
            End If
            If .HistoricalSpectre IsNot Nothing Then
                HistoricalSpectreBrowseControl.Text = .HistoricalSpectre.LongName
            End If
        End With
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        'none needed for a Future Base Modal Form
    End Sub

    ''' <summary>
    ''' Runs the whole load synchronously. On success DialogResult OK closes the form. On a returned
    ''' error or an exception it is set to None so the dialog stays open with the user's entries,
    ''' and after a returned error the status label is also cleared.
    ''' </summary>
    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Dim errorMessage As String
        Try
            If Me.LoadWellTestData(errorMessage) Then
                EvvezoTaskDialog.EvvezoMessageBox.Show("WellTest data successfully loaded.")
                Me.DialogResult = DialogResult.OK
            Else
                EvvezoTaskDialog.EvvezoMessageBox.Show(errorMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                UpdateStatusLabel("")
                Me.DialogResult = DialogResult.None
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            Me.DialogResult = DialogResult.None
        End Try
    End Sub

    Private Sub SelectRangeButton_Click(sender As Object, e As EventArgs) Handles SelectRangeButton.Click
        Try
            With ExcelRangeTextBox
                ExcelUtilities.ShowSelectRangeDialog(ExcelBrowseControl.Text, .Text)
            End With
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Binds both spectre browsers to the database typed in, so their DBItem lookups resolve inside
    ''' it. When the address gives no database or opening throws, both are disabled so no spectre
    ''' can be picked from a database that no longer matches the entry.
    ''' </summary>
    Private Sub DatabaseBrowseControl_EntryChanged(sender As Object, e As EventArgs) Handles DatabaseBrowseControl.EntryChanged
        Try
            Dim db As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(DatabaseBrowseControl.Text)
            If db IsNot Nothing Then
                WelltestBrowseControl.SetDatabase(db)
                HistoricalSpectreBrowseControl.SetDatabase(db)
                WelltestBrowseControl.Enabled = True
                HistoricalSpectreBrowseControl.Enabled = True
            Else
                WelltestBrowseControl.Enabled = False
                HistoricalSpectreBrowseControl.Enabled = False
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            WelltestBrowseControl.Enabled = False
            HistoricalSpectreBrowseControl.Enabled = False
        End Try
    End Sub

    Private Function ReadExcelDataIntoDatatable(ByRef errorMessage As String) As DataTable
        ' ComputedFormulaValues brings in formula results rather than formulas, and
        ' PreserveOleDate keeps dates as OLE automation numbers so the date column can be
        ' converted explicitly below.
        Dim excelImportOptions As Syncfusion.XlsIO.ExcelExportDataTableOptions = (ExcelExportDataTableOptions.ComputedFormulaValues Or ExcelExportDataTableOptions.PreserveOleDate)
        Dim dataFromExcel As DataTable = ExcelUtilities.GetDataTableFromXLSIORange(ExcelBrowseControl.Text, ExcelRangeTextBox.Text, excelImportOptions)
        ' Returns Nothing with errorMessage set for an empty range or fewer than nine columns, so
        ' the caller must check for Nothing before using the table.
        If dataFromExcel.Rows.Count = 0 Then
            errorMessage = "The specified range did not contain any rows."
            Return Nothing
        ElseIf dataFromExcel.Columns.Count < 9 Then
            errorMessage = "Well test data from Excel requires 9 data columns."
            Return Nothing
        Else
            ' Turns the OLE date numbers in column 1 into DateTime values, which LoadWellTestData
            ' checks per row and later reads with DirectCast.
            dataFromExcel.ConvertColumnOADateToDate(WellTestColumnIndices.DatePoint)
            Return (dataFromExcel)
        End If
    End Function

    ''' <summary>
    ''' Prefers the run picked in the browser; if none is picked, a new DatabaseRun is built in the
    ''' given database with the typed name. Either way its run type is set to well test spectre
    ''' before it is returned.
    ''' </summary>
    Private Function GetWellTestSpectre(dbToOpen As FUTUREDatabase) As DatabaseRun
        Dim wellTestSpectre As DatabaseRun = TryCast(WelltestBrowseControl.DBItem, DatabaseRun)
        If wellTestSpectre Is Nothing Then
            wellTestSpectre = New DatabaseRun(dbToOpen, WelltestBrowseControl.Text)
        End If
        wellTestSpectre.SetRunTypetoWellTestSpectre()
        Return (wellTestSpectre)
    End Function

    ''' <summary>
    ''' Unlike the well test spectre, the historical spectre is never created here: only a run
    ''' already chosen in its browser is returned, otherwise Nothing.
    ''' </summary>
    Private Function GetHistoricalSpectre() As DatabaseRun
        Return TryCast(HistoricalSpectreBrowseControl.DBItem, DatabaseRun)
    End Function

    ''' <summary>
    ''' Builds the insertion template reused for every row. Run is fixed to the spectre ID and
    ''' UptimeFraction stays 1.0. Every other field is overwritten for each row in LoadWellTestData
    ''' before that row is submitted to the group.
    ''' </summary>
    Private Function GetSQLInsertionString(DatabaseToWriteTo As FUTUREDatabase, runID As String) As SqlInsertion
        Dim sqlInserter As SqlInsertion = New SqlInsertion(DatabaseToWriteTo)
        sqlInserter.TableName = "CumulativesandPressures"
        sqlInserter.AddField("Run", runID, FutureDataType.ftString)
        sqlInserter.AddField("Name", "Dummy", FutureDataType.ftString)
        sqlInserter.AddField("DatePoint", Now, FutureDataType.ftDate)
        sqlInserter.AddField("Oil", 0.0, FutureDataType.ftdouble)
        sqlInserter.AddField("Gas", 0.0, FutureDataType.ftdouble)
        sqlInserter.AddField("Water", 0.0, FutureDataType.ftdouble)
        sqlInserter.AddField("InjectionGas", 0.0, FutureDataType.ftdouble)
        sqlInserter.AddField("InjectionWater", 0.0, FutureDataType.ftdouble)
        sqlInserter.AddField("LiftGas", 0.0, FutureDataType.ftdouble)
        sqlInserter.AddField("OperatingDays", 0.0, FutureDataType.ftdouble)
        sqlInserter.AddField("OilPerCalendarDay", 0.0, FutureDataType.ftdouble)
        sqlInserter.AddField("GasPerCalendarDay", 0.0, FutureDataType.ftdouble)
        sqlInserter.AddField("WaterPerCalendarDay", 0.0, FutureDataType.ftdouble)
        sqlInserter.AddField("LiftGasPerCalendarDay", 0.0, FutureDataType.ftdouble)
        sqlInserter.AddField("UptimeFraction", 1.0, FutureDataType.ftdouble)
        sqlInserter.AddField("ReservoirOrInPressure", 1.0, FutureDataType.ftdouble)
        sqlInserter.AddField("OutPressure", 1.0, FutureDataType.ftdouble)
        sqlInserter.AddField("Choke_64thInch", 0.0, FutureDataType.ftdouble)
        sqlInserter.AddField("ProducedGas", 0.0, FutureDataType.ftdouble)
        sqlInserter.AddField("ProducedGasPerCalendarDay", 0.0, FutureDataType.ftdouble)
        Return sqlInserter
    End Function

    ''' <summary>
    ''' Ordinal comparison keeps names that differ only in case apart, and LoadWellTestData rejects
    ''' such data before calling this. A DBNull name comes back as Nothing through Field(Of String).
    ''' </summary>
    Private Function GetDistinctWellNames(dt As DataTable, colIndexOfNames As Integer) As List(Of String)
        Return dt.AsEnumerable().[Select](Function(r) r.Field(Of String)(colIndexOfNames)).Distinct(StringComparer.Ordinal).ToList()
    End Function

    ''' <summary>
    ''' Refresh repaints at once, because the load runs on the UI thread and the label would
    ''' otherwise not change until it finishes.
    ''' </summary>
    Private Sub UpdateStatusLabel(statusMessage As String)
        LoadWellTestStatusLabel.Text = statusMessage
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Multiplies columns 2 to 7 in place by fixed factors, leaving the well name, date and choke
    ''' columns alone. For example, 100 sm³/day of oil becomes 628.98224 stb/day, 10 ksm³/day of gas
    ''' becomes 353.15 kscf/day and 200 bar becomes about 2900.75 psi. Cells that are not numeric,
    ''' such as blanks, are skipped and keep their value.
    ''' </summary>
    Protected Sub ConvertFromMetric(dt As DataTable)
        'Data in the well-test excel spreadsheet may be in one of two formats:
        'Field  = stb/day (liquid), kscf/day (gas), psia
        'Metric = sm³(liquids), ksm³(gas), bar
        Dim col As Integer
        Dim row As Integer
        Dim conversionFactor As Double
        Dim val As Object

        For col = 0 To dt.Columns.Count - 1
            conversionFactor = 1.0
            Select Case col
                Case 2, 3
                    'data elements that need converting from sm³/day into stb/day
                    conversionFactor = 6.2898224
                Case 4, 5
                    'data elements that need converting from ksm3/day into kscf/day
                    conversionFactor = 35.315
                Case 6, 7
                    'data elements that need converting from bar into psi
                    conversionFactor = 14.503774
            End Select

            If conversionFactor <> 1.0 Then
                For row = 0 To dt.Rows.Count - 1
                    val = dt.Rows(row).Item(col)
                    If IsNumeric(val) Then
                        dt.Rows(row).Item(col) = conversionFactor * CDbl(val)
                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns False with errorMessage set for each expected failure. The read, case, date,
    ''' database and spectre checks all happen before the first delete, so a rejected file leaves
    ''' the database as it was. Unexpected exceptions propagate to OkButton_Click.
    ''' </summary>
    Private Function LoadWellTestData(ByRef errorMessage As String) As Boolean
        ' maxTestDate starts high and is lowered to the earliest date inserted, while minTestDate
        ' starts low and is raised to the latest. With tests on 3 Jan and 10 Feb they end as 3 Jan
        ' and 10 Feb and become the start and end dates. If nothing is inserted they keep MaxValue
        ' and MinValue.
        Dim maxTestDate As DateTime = DateTime.MaxValue
        Dim minTestDate As DateTime = DateTime.MinValue
        errorMessage = String.Empty

        UpdateStatusLabel($"Reading file {ExcelBrowseControl.Text}...")
        Dim dt As DataTable = ReadExcelDataIntoDatatable(errorMessage)

        If dt Is Nothing Then
            If String.IsNullOrEmpty(errorMessage) Then errorMessage = "Problems were encountered reading the specified excel file."
            Return False
        End If

        ' Case duplicates are refused because the per-well DataView RowFilter follows the table's
        ' CaseSensitive setting, which is off by default. Without this check, "WellA" and "wella"
        ' would each pick up both sets of rows.
        If dt.IsCaseSensitiveDuplicatePresent(WellTestColumnIndices.WellName) Then
            errorMessage = "Welltest data contains well names that differ only in the use of upper/lower case."
            Return False
        End If

        ' Every row with a well name must hold a DateTime before anything is deleted or written.
        ' Rows without a name are never loaded.
        For Each checkRow As DataRow In dt.Rows
            If Not IsDBNull(checkRow.Item(WellTestColumnIndices.WellName)) AndAlso Not TypeOf checkRow.Item(WellTestColumnIndices.DatePoint) Is DateTime Then
                errorMessage = "Welltest data contains a row with a missing or invalid date."
                Return False
            End If
        Next

        UpdateStatusLabel($"Opening database {DatabaseBrowseControl.Text}...")
        Dim theFUTUREdb As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(DatabaseBrowseControl.Text)
        If theFUTUREdb Is Nothing Then
            errorMessage = $"Could not open database '{DatabaseBrowseControl.Text}'."
            Return False
        End If

        Dim wellTestSpectre As DatabaseRun = GetWellTestSpectre(theFUTUREdb)
        Dim historicalSpectre As DatabaseRun = GetHistoricalSpectre()
        Dim currentTestDate As DateTime
        Dim Oil As Double
        Dim Water As Double
        Dim TotalGas As Double
        Dim LiftGas As Double
        Dim FBHP As Double
        Dim FTHP As Double
        Dim NoOfDatalinesInserted As Integer = 0
        Dim NoHistoricaldataCount As Integer = 0
        Dim LastMissingWell As String = Nothing


        If wellTestSpectre Is Nothing Then
            errorMessage = "Unable To find or create the specified Welltest spectre"
            Return False
        End If
        If historicalSpectre Is Nothing Then
            errorMessage = "Unable To find the specified historical spectre"
            Return False
        End If

        'Convert the entire data Table so it That it only contains Field units: stb/day (liquid), kscf/day (gas) psia
        'so that it matches both the units of the excel spreadsheet and the internal units of the cumulatives and pressures table
        If Me.OptionMetricUnits.Checked Then ConvertFromMetric(dt)

        Dim distinctWellNames As List(Of String) = Me.GetDistinctWellNames(dt, WellTestColumnIndices.WellName)
        ' One inserter collects rows for all wells and nothing is inserted until SubmitGroup after
        ' the loop, whereas the deletes below run immediately.
        Dim sqlInserter As SqlInsertion = GetSQLInsertionString(theFUTUREdb, wellTestSpectre.ID)
        Dim view As DataView

        If OptionDeleteAll.Checked Then
            ' Removes every row of the target run before loading, so the spectre ends up holding
            ' only this file's data.
            theFUTUREdb.Execute("DELETE FROM CumulativesandPressures WHERE Run = '" & wellTestSpectre.ID & "'", True)
        End If

        Dim numberOfWells As Integer = distinctWellNames.Count
        Dim WellCount As String = numberOfWells.ToString()
        Dim wellIndex As Integer
        Dim currentWell As String
        Dim quotedWell As String
        ' Turned into the inclusive upper bound for the loop, while WellCount keeps the real count
        ' for the status text. With no wells the loop runs 0 To -1 and does nothing.
        numberOfWells -= 1
        For wellIndex = 0 To numberOfWells
            currentWell = distinctWellNames.Item(wellIndex)
            ' Single quotes are doubled for both the RowFilter expression and the SQL delete, so
            ' Well'A is matched as 'Well''A'.
            quotedWell = Replace(currentWell, "'", "''")
            UpdateStatusLabel("Reading well data ( " & (wellIndex + 1).ToString & " of " & WellCount & ") '" & currentWell & "'...")
            'sort the table contents by date
            view = dt.DefaultView
            ' The filter and sort are set on the table's DefaultView, which is reused for every
            ' well, so each pass replaces the previous well's filter.
            view.RowFilter = dt.Columns(WellTestColumnIndices.WellName).ColumnName & " = '" & quotedWell & "'"
            view.Sort = dt.Columns(WellTestColumnIndices.DatePoint).ColumnName & " ASC"

            If optionDeleteWell.Checked Then
                ' Clears only the rows of wells present in this file; other wells already in the
                ' run are kept.
                theFUTUREdb.Execute("DELETE FROM CumulativesandPressures WHERE Run = '" & wellTestSpectre.ID & "' AND Name = '" & quotedWell & "'", True)
            End If
            'other variables that need to be initialised Then
            Dim setOfCumsAndRates As SetOfCumulativesOrRatesAsXYFns = Nothing  'if no cum exists at a particular date, we cannot derive cumulative rates of flow

            Dim databaseProfile As DatabaseProductionProfile
            ' Cumulatives come from the historical spectre under the same well name. A well with
            ' no historical data is still loaded with its cumulative fields written as zero, and
            ' it is counted for the closing warning.
            databaseProfile = historicalSpectre.GetDatabaseProfile(currentWell)
            If databaseProfile.NoDataFound Then
                'log an error if no existing cumulatives data was found for the well
                Utilities.WriteToLog(currentWell & " - WARNING during Load Well Test data. This well has test data, but no loaded historical data.", False, Nothing, Utilities.LogEntry.EntryTypes.Calculation_Warning)
                NoHistoricaldataCount += 1
                LastMissingWell = currentWell
            Else
                setOfCumsAndRates = databaseProfile.CumulativesAsXYfnsOfTime
            End If

            Dim lastTestDate As DateTime = DateTime.MinValue
            For Each row As DataRowView In view
                ' DirectCast needs the date column to already hold DateTime values, as converted
                ' at read time. Data with a blank or text cell was rejected before any delete.
                currentTestDate = DirectCast(row.Item(WellTestColumnIndices.DatePoint), DateTime)
                Oil = Utilities.RemoveNonNumericFromDouble(row.Item(WellTestColumnIndices.OilRate), 0.0)
                Water = Utilities.RemoveNonNumericFromDouble(row.Item(WellTestColumnIndices.WaterRate), 0.0)
                TotalGas = Utilities.RemoveNonNumericFromDouble(row.Item(WellTestColumnIndices.TotalGasRate), 0.0)
                LiftGas = Utilities.RemoveNonNumericFromDouble(row.Item(WellTestColumnIndices.LiftGasRate), 0.0)
                FBHP = Utilities.RemoveNonNumericFromDouble(row.Item(WellTestColumnIndices.FBHP), 0.0)
                FTHP = Utilities.RemoveNonNumericFromDouble(row.Item(WellTestColumnIndices.FTHP), 0.0)

                ' Rows are sorted by date, so this keeps the first row for each date and skips
                ' later rows with the same date. For dates 1 Mar, 1 Mar and 5 Mar, two rows are
                ' inserted.
                If currentTestDate > lastTestDate Then
                    lastTestDate = currentTestDate
                    If currentTestDate < maxTestDate Then maxTestDate = currentTestDate
                    If currentTestDate > minTestDate Then minTestDate = currentTestDate
                    With sqlInserter
                        .ChangeValue(EvvezoStandardHeader.Name, currentWell)
                        .ChangeValue(EvvezoStandardHeader.DatePoint, currentTestDate)
                        If setOfCumsAndRates IsNot Nothing Then
                            ' Each cumulative is evaluated at the test date as an OLE date number.
                            ' ProducedGas is cumulative total gas minus cumulative lift gas, so
                            ' 500 and 120 give 380.
                            .ChangeValue(EvvezoStandardHeader.Oil, setOfCumsAndRates.Oil.F(currentTestDate.ToOADate, True, True, Double.NaN))
                            Dim totalgasAtTestDate As Double = setOfCumsAndRates.TotalGas.F(currentTestDate.ToOADate, True, True, Double.NaN)
                            .ChangeValue(EvvezoStandardHeader.Gas, totalgasAtTestDate)
                            .ChangeValue(EvvezoStandardHeader.Water, setOfCumsAndRates.Water.F(currentTestDate.ToOADate, True, True, Double.NaN))
                            .ChangeValue(EvvezoStandardHeader.InjectionGas, setOfCumsAndRates.InjectionGas.F(currentTestDate.ToOADate, True, True, Double.NaN))
                            .ChangeValue(EvvezoStandardHeader.InjectionWater, setOfCumsAndRates.InjectionWater.F(currentTestDate.ToOADate, True, True, Double.NaN))
                            Dim LiftGasAtTestDate As Double = setOfCumsAndRates.LiftGas.F(currentTestDate.ToOADate, True, True, Double.NaN)
                            .ChangeValue(EvvezoStandardHeader.LiftGas, LiftGasAtTestDate)
                            .ChangeValue(EvvezoStandardHeader.OperatingDays, setOfCumsAndRates.OperatingDays.F(currentTestDate.ToOADate, True, True, Double.NaN))
                            .ChangeValue("ProducedGas", totalgasAtTestDate - LiftGasAtTestDate)
                        Else
                            .ChangeValue(EvvezoStandardHeader.Oil, 0.0)
                            .ChangeValue(EvvezoStandardHeader.Gas, 0.0)
                            .ChangeValue(EvvezoStandardHeader.Water, 0.0)
                            .ChangeValue(EvvezoStandardHeader.InjectionGas, 0.0)
                            .ChangeValue(EvvezoStandardHeader.InjectionWater, 0.0)
                            .ChangeValue(EvvezoStandardHeader.LiftGas, 0.0)
                            .ChangeValue(EvvezoStandardHeader.OperatingDays, 0.0)
                            .ChangeValue("ProducedGas", 0.0)
                        End If
                        ' Test rates and pressures are the values cleaned by
                        ' RemoveNonNumericFromDouble with 0.0 as the fallback.
                        ' ProducedGasPerCalendarDay is the total gas rate minus the lift gas rate,
                        ' so 900 and 150 give 750.
                        .ChangeValue(EvvezoStandardHeader.OilPerCalendarDay, Oil)
                        .ChangeValue(EvvezoStandardHeader.GasPerCalendarDay, TotalGas)
                        .ChangeValue(EvvezoStandardHeader.WaterPerCalendarDay, Water)
                        .ChangeValue(EvvezoStandardHeader.LiftGasPerCalendarDay, LiftGas)
                        .ChangeValue(EvvezoStandardHeader.ReservoirOrInPressure, FBHP)
                        .ChangeValue(EvvezoStandardHeader.OutPressure, FTHP)
                        ' The choke value only has DBNull replaced by 0.0, unlike the other
                        ' numbers, which pass through RemoveNonNumericFromDouble.
                        .ChangeValue(EvvezoStandardHeader.Choke_64thInch, Utilities.RemoveDBNulls(row.Item(WellTestColumnIndices.ChokeSize), 0.0))
                        .ChangeValue("ProducedGasPerCalendarDay", TotalGas - LiftGas)
                    End With
                    ' Adds the current field values to the pending group; the next accepted row
                    ' then overwrites the same template fields.
                    sqlInserter.SubmitCurrentValuesToGroup()
                    NoOfDatalinesInserted += 1
                End If
            Next
            view = Nothing 'the finalization of the view by the garbage collector, cleans up the event handler
        Next

        UpdateStatusLabel("Writing WellTest spectre to database...")
        ' Everything collected for all wells is written here in one submission.
        sqlInserter.SubmitGroup()
        distinctWellNames = Nothing
        dt.Dispose()
        dt = Nothing
        historicalSpectre = Nothing

        ' Receives the earliest inserted date as the start and, on the next line, the latest as
        ' the end.
        wellTestSpectre.SetStartDate(maxTestDate)  'is not written into the spectre properites because it is below the level of an entire datasource
        wellTestSpectre.SetEndDate(minTestDate)    'ditto

        ' The description records the source file path and today's date.
        wellTestSpectre.WriteSpectrePropertiesToDB("Loaded from Excel file " & ExcelBrowseControl.Text & vbCr & "on " & ToFUTUREStoredDateAndTimeFormat(DateAndTime.Today), ExcelBrowseControl.Text)
        wellTestSpectre.SubmitProfilesWriteCompleteCommand()
        ' The spectre size is the number of rows inserted, which leaves out rows skipped for
        ' repeated dates.
        wellTestSpectre.UpdateSizeOfSpectreOrForecastToDB(NoOfDatalinesInserted)
        theFUTUREdb.RaiseGuiNeedsUpdatingEvent(Me)
        ' A single missing well is named in the message. For several wells only the count is
        ' given, and the per-well warnings written earlier are in the session log.
        If NoHistoricaldataCount > 0 Then
            Dim displayMessage As String
            If NoHistoricaldataCount = 1 Then
                displayMessage = "Well '" & LastMissingWell & "' has test data, but no loaded historical data. "
            Else
                displayMessage = NoHistoricaldataCount.ToString & " wells have test data, but no loaded historical data. See Session Log for details. "
            End If
            EvvezoTaskDialog.EvvezoMessageBox.Show(displayMessage, "Missing historical data", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        UpdateStatusLabel("Completed")
        Return True
    End Function

End Class
