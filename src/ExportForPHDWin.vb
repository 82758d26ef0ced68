''' <summary>
''' Exports the monthly production and injection volumes of a stored run, well by well, either into
''' a table of an output database or to a text file in one of two comma-separated layouts chosen by
''' radio buttons. Load fills in the source database, the run and the external run name from the
''' active model. The browse buttons and text boxes set the source and the destination, and each
''' text change drops the cached database so it is reopened from the typed address. The OK handler
''' checks the run, writes a header, then calls WriteCaseProfiles once per case. WriteCaseProfiles
''' subtracts cumulative curves month by month and adds rows to the shared string builder or to a
''' grouped SQL insertion. CSV text reaches disk only after every case has been processed.
''' </summary>
Friend Class ExportForPHDWin
    Inherits FutureBaseModalForm

    ''' <summary>
    ''' Source database holding the run to export. It is cached by Load or by the first OK, and
    ''' cleared whenever the database box text changes, so that a new address is resolved again.
    ''' </summary>
    Private m_FutureDB As FUTUREDatabase
    ''' <summary>
    ''' Destination database, used only for database output. okButton_Click opens it from the output
    ''' box text when it is Nothing, and outputDbTextBox_TextChanged resets it.
    ''' </summary>
    Private m_OutputDB As FUTUREDatabase
    ''' <summary>
    ''' Collects the whole CSV text across every WriteCaseProfiles call of one export. It is created
    ''' when the header is written and released after the file is saved.
    ''' </summary>
    Private m_CsvStringBuilder As System.Text.StringBuilder

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        FormTools.ApplyOSFont(Me)

    End Sub

    ''' <summary>
    ''' Format version written into the header of both CSV layouts, right after the fixed name
    ''' token. It is the fourth comma-separated token in the formatted layout, which starts with the
    ''' [A] tag, and the third in the simple layout.
    ''' </summary>
    Private ReadOnly Property CsvToPHDWinFileFormatVersion As Integer
        Get
            Return 1
        End Get
    End Property

    Private Sub browse_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles browse.Click

        ' Any error jumps to L0, which reports it and restores the normal cursor, so the wait
        ' cursor set below is never left on screen.
        On Error GoTo L0

        Dim oldPointer As Cursor = Windows.Forms.Cursors.WaitCursor
        Call SetMicePointers(oldPointer)

        Dim fodWell As New FutureOpenFileDialog()
        With fodWell.OFD

            .FileName = "" 'vbNullString messes up on some systems
            .Title = "Specify database"

            Call .ShowDialog(fMainForm)

            ' An empty file name means the dialog was cancelled; the box keeps its previous
            ' address and the cursor is reset before leaving.
            If Len(.FileName) = 0 Then
                oldPointer = Cursors.Default
                Call SetMicePointers(oldPointer)
                Exit Sub
            Else
                ' Setting the text fires DBBox_TextChanged, which empties the run box and drops
                ' the cached source database.
                dbBox.Text = .FileName
            End If

        End With

        oldPointer = Cursors.Default
        Call SetMicePointers(oldPointer)

        Exit Sub

L0:
        Call ErrorsFromGUI(True, Nothing, "", Nothing)

        oldPointer = Cursors.Default
        Call SetMicePointers(oldPointer)

    End Sub

    Private Sub cancelbutton_Renamed_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cancelbutton_Renamed.Click

        On Error Resume Next

        Call Me.Close()

    End Sub

    Private Sub DBBox_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles dbBox.TextChanged

        On Error Resume Next

        ' The selected run belonged to the old database, so it is cleared. The cache is set to
        ' Nothing so okButton_Click reopens the database from the new address.
        Call futureRunBox.Clear()
        m_FutureDB = Nothing

    End Sub

    Private Sub ExportForPHDWin_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load

        ' Errors are ignored, so a missing active model or an unreadable export table leaves the
        ' boxes partly filled instead of stopping the dialog from opening.
        On Error Resume Next

        Call ConstrainSizeToVisibleScreenArea(Me)

        Dim rs As FutureRecordSet
        Dim strSQL As String
        ' ReSharper disable once IdentifierTypo
        Dim ActiveModel As Run

        ActiveModel = FutureApp.ActiveModel

        ' With no model open every box stays empty, and the user must browse for a database and a
        ' run.
        If ActiveModel Is Nothing Then Exit Sub

        ' This assignment fires DBBox_TextChanged, which sets the cache to Nothing; the cache is
        ' therefore set on the next line, after the event has run.
        dbBox.Text = ActiveModel.Database.Address
        m_FutureDB = ActiveModel.Database

        ' When no source run is known the run box stays empty.
        If Not ActiveModel.DatabaseRunOpenedFrom(False) Is Nothing Then
            futureRunBox.Text = ActiveModel.DatabaseRunOpenedFrom(False).LongName
        End If

        If Not ActiveModel.Database Is Nothing Then

            ' Reads the external run name saved by an earlier database export so it need not be
            ' typed again. If there are several distinct names only the first row is used, and
            ' DISTINCT without ORDER BY gives the rows no fixed order.
            strSQL = "SELECT DISTINCT RunNameForPHDWin FROM ExportForPHDWin"

            rs = ActiveModel.Database.OpenReadOnlyRecordSet(strSQL)

            ' EOF or BOF set means the query returned no rows, so the name box is left unchanged.
            If Not (rs.EOF Or rs.BOF) Then

                'only want first record
                rs.MoveFirst()

                pHDWinRunBox.Text = rs.Fields("RunNameForPHDWin").Value

            End If

            rs.Close()
            rs = Nothing

        End If

    End Sub

    Private Sub okButton_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles okbutton.Click

        Dim SqlText As String
        Dim RunForExport As DatabaseRun
        Dim FutureRunName As String 'long name of FUTURES run to be exported
        Dim PhdWinRunName As String 'name of PHDWin run (1-10 characters)

        Dim ExportStart As DateTime
        Dim ExportTimeTaken As TimeSpan

        Dim oldPointer As Cursor

        Try

            ' Start time for the elapsed-time message shown at the end.
            ExportStart = Now

            oldPointer = Windows.Forms.Cursors.WaitCursor
            Call SetMicePointers(oldPointer)


            'Check that a FUTURES run has been selected

            FutureRunName = Trim(futureRunBox.Text)
            PhdWinRunName = Trim(pHDWinRunBox.Text)

            ' The cache is Nothing after the database box was edited, or when Load found no active
            ' model; the address in dbBox is then resolved again.
            If m_FutureDB Is Nothing Then

                'try to open database using current address
                m_FutureDB = FutureApp.FutureDatabaseFromAddress(dbBox.Text)

                If m_FutureDB Is Nothing Then

                    EvvezoTaskDialog.EvvezoMsgBox("Unable to connect to database " & dbBox.Text, MsgBoxStyle.ApplicationModal, "Evvezo FUTURES")
                    oldPointer = Windows.Forms.Cursors.Default
                    Call SetMicePointers(oldPointer)
                    Exit Sub

                End If

            End If

            ' The run is found by its long name; an empty or mistyped name gives Nothing and the
            ' message below. Exit Sub inside Try still runs Finally, which restores the cursor.
            RunForExport = m_FutureDB.DatabaseRunFromLongName(FutureRunName)

            If RunForExport Is Nothing Then

                EvvezoTaskDialog.EvvezoMsgBox("Unable to find the run '" & FutureRunName & "'", MsgBoxStyle.Exclamation, "Evvezo FUTURES")
                Exit Sub

            ElseIf Not RunForExport.ReadPermission Then

                EvvezoTaskDialog.EvvezoMsgBox("You do not have read permission for the run '" & FutureRunName & "'.", MsgBoxStyle.Exclamation, "Evvezo FUTURES")
                Exit Sub

            End If
            'Exit code if Future run not found, or if run found but
            'user does not have read permissions

            If CsvOutputRadioButton.Checked Then

                'File will be saved as a formatted comma-separated-variable file (*.fut)

                If Not outputFileTextBox.Text.Contains(".") Then
                    ' The extension is added only when the text has no dot at all, so a name such
                    ' as out.txt keeps its own extension.
                    outputFileTextBox.Text = Trim(outputFileTextBox.Text) & ".fut"
                End If

                ' Declining leaves the existing file untouched, because nothing has been written
                ' yet.
                If My.Computer.FileSystem.FileExists(outputFileTextBox.Text) Then

                    If EvvezoTaskDialog.EvvezoMsgBox("The existing file " & outputFileTextBox.Text & " will be over-written. Do you wish to proceed?", MsgBoxStyle.YesNo,
                                                       "Over-writing existing file") = MsgBoxResult.No Then
                        Exit Sub
                    End If

                End If

                'clear existing file contents
                My.Computer.FileSystem.WriteAllText(outputFileTextBox.Text, "FUTURES ExportToPHDWin - write in progress", False)

                ' The file has just been cut down to a one-line in-progress marker. If the export
                ' fails before the final write, the file shows that marker rather than old
                ' profiles.
                Dim FutureVersionString As String = FutureApp.VersionString

                'Insert header
                m_CsvStringBuilder = New System.Text.StringBuilder("[A], FUTUREVersion=" & FutureVersionString & " ,EvvezoLtd," & CsvToPHDWinFileFormatVersion)
                m_CsvStringBuilder.Append(",DateOfExport=" & DateAsIso8601String(Today))
                m_CsvStringBuilder.Append(",ExportedBy=" & FutureApp.UserName)
                m_CsvStringBuilder.Append(",SourceDatabase=" & m_FutureDB.Address)
                m_CsvStringBuilder.Append(",RunAddress=" & RunForExport.LongName)
                m_CsvStringBuilder.Append(",FutureRunID=" & RunForExport.ID)

                ' DataOrder names the column order of every [P] row written by WriteCaseProfiles;
                ' ProdGas there is total gas minus lift gas. No line break is added here, because
                ' each [H] and [P] row starts with AppendLine, which ends the line before it.
                m_CsvStringBuilder.Append(",DataOrder=Oil;TotalGas;ProdGas;InjGas;InjWater;ProdWater;LiftGas;OpDays")

            ElseIf SimpleCsvRadioButton.Checked Then

                'File will be saved as a comma-separated-variable file (*.csv)

                If Not outputFileTextBox.Text.Contains(".") Then
                    ' Same extension rule as the formatted layout, but with .csv.
                    outputFileTextBox.Text = Trim(outputFileTextBox.Text) & ".csv"
                End If

                If My.Computer.FileSystem.FileExists(outputFileTextBox.Text) Then

                    If EvvezoTaskDialog.EvvezoMsgBox("The existing file " & outputFileTextBox.Text & " will be over-written. Do you wish to proceed?", MsgBoxStyle.YesNo,
                                                       "Over-writing existing file") = MsgBoxResult.No Then
                        Exit Sub
                    End If

                End If

                'clear existing file contents
                My.Computer.FileSystem.WriteAllText(outputFileTextBox.Text, "FUTURES ExportToPHDWin - write in progress", False)

                Dim FutureVersionString As String = FutureApp.VersionString

                'Insert header
                m_CsvStringBuilder = New System.Text.StringBuilder("FUTUREVersion=" & FutureVersionString & " ,EvvezoLtd," & CsvToPHDWinFileFormatVersion)
                m_CsvStringBuilder.Append(",DateOfExport=" & DateAsIso8601String(Today))
                m_CsvStringBuilder.Append(",ExportedBy=" & FutureApp.UserName)
                m_CsvStringBuilder.Append(",SourceDatabase=" & m_FutureDB.Address)
                m_CsvStringBuilder.Append(",RunAddress=" & RunForExport.LongName)
                m_CsvStringBuilder.Append(",FutureRunID=" & RunForExport.ID)
                ' Ends the metadata line. The column names follow, and each data row adds its own
                ' line break before its values, so the file has no trailing newline.
                m_CsvStringBuilder.AppendLine()

                ' Twelve column names, matching the order of the twelve values that
                ' WriteCaseProfiles writes per row in simple CSV mode.
                m_CsvStringBuilder.Append("FutureForecastName, PHDWinRunName, EntityName, DateAtStartOfMonth, Oil, TotalGas, ProdGas, InjGas, InjWater, ProdWater, LiftGas, OpDays")

            Else
                'File will be saved to a FUTURES database

                If m_OutputDB Is Nothing Then

                    'try to open database using current address
                    m_OutputDB = FutureApp.FutureDatabaseFromAddress(outputFileTextBox.Text)

                    ' Opened the same way as the source: the output database stays cached until
                    ' the output box text changes.
                    If m_OutputDB Is Nothing Then

                        EvvezoTaskDialog.EvvezoMsgBox("Unable to connect to database " & outputFileTextBox.Text, MsgBoxStyle.ApplicationModal, "Evvezo FUTURES")
                        oldPointer = Windows.Forms.Cursors.Default
                        Call SetMicePointers(oldPointer)
                        Exit Sub

                    End If

                End If

                'Clear previous content of ExportForPHDWin
                If deletePreviousContentCheckBox.Checked Then
                    ' Removes every row of the export table, including rows left by earlier
                    ' exports, before the new rows are queued. The checkbox is only visible for
                    ' database output.
                    SqlText = "DELETE FROM ExportForPHDWin"
                    Call m_OutputDB.Execute(SqlText, True)
                End If

            End If

            ' A model run is exported case by case, with the model as the parent of each profile
            ' run. A forecast run is exported alone, with its parent run supplying the wells and
            ' the history. Any other run type writes only the CSV header, or nothing for database
            ' output.
            Select Case RunForExport.RunType
                Case DatabaseRun.RunTypes.Model

                    For Each SingleCaseModel As FUTURE.DatabaseRun In RunForExport.GetProfileRuns
                        Call WriteCaseProfiles(SingleCaseModel, RunForExport)
                    Next

                Case DatabaseRun.RunTypes.Forecast

                    Call WriteCaseProfiles(RunForExport, RunForExport.ParentRun)

            End Select

            ' Both CSV layouts keep all text in memory until this point, so the file is replaced
            ' in one write. ASCII encoding turns any non-ASCII characters in names into question
            ' marks.
            If CsvOutputRadioButton.Checked Or SimpleCsvRadioButton.Checked Then

                'All data saved to csv object - write this to file
                My.Computer.FileSystem.WriteAllText(outputFileTextBox.Text, m_CsvStringBuilder.ToString(), False, System.Text.Encoding.ASCII)

                m_CsvStringBuilder = Nothing

            Else

                ' Called before the elapsed time is taken, so the reported time includes this wait
                ' on the output database.
                Call m_OutputDB.PauseUntilBackgroundTransactionsExecuted("Export to PHDWin")

            End If

            ExportTimeTaken = Now - ExportStart

            oldPointer = Cursors.Default
            Call SetMicePointers(oldPointer)

            Dim TimeTakenMsg As String = "Data successfully written to ExportForPHDWin table" & vbLf & "Time taken = "

            ' Only the Minutes and Seconds parts of the TimeSpan are used; a 75-second export
            ' reads "1 mins; 15 secs".
            If ExportTimeTaken.Minutes > 0 Then
                TimeTakenMsg &= CStr(ExportTimeTaken.Minutes) & " mins; "
            End If

            TimeTakenMsg &= CStr(ExportTimeTaken.Seconds) & " secs"
            EvvezoTaskDialog.EvvezoMsgBox(TimeTakenMsg, MsgBoxStyle.ApplicationModal, "Evvezo FUTURES")

        Catch ex As Exception
            ' Errors from reading the source or from either writer end up here. A CSV file that
            ' was already cut down keeps the in-progress marker.
            Call ErrorsFromGUI(True, ex, "", Nothing)

        Finally
            ' Restores the cursor on every path, including the Exit Sub returns inside Try.
            oldPointer = Cursors.Default
            Call SetMicePointers(oldPointer)

        End Try

    End Sub

    ''' <summary>
    ''' Writes one case's monthly volumes for each well listed for ParentRun, in the format chosen
    ''' by the radio buttons. Each month's volume is the cumulative at the next month's start minus
    ''' the cumulative at this month's start. Months before the case profile begins come from the
    ''' parent's historical profile, if there is one. Database rows are queued in one SqlInsertion
    ''' group and submitted at the end; CSV text is appended to m_CsvStringBuilder.
    ''' </summary>
    Private Sub WriteCaseProfiles(ByVal CaseToWrite As DatabaseRun, ByVal ParentRun As DatabaseRun)

        Dim rs As FutureRecordSet
        Dim strSQL As String
        ' ReSharper disable once IdentifierTypo
        Dim CaseName As String = CaseToWrite.LongName
        ' ReSharper disable once IdentifierTypo
        Dim PHDWinCaseName As String

        Dim EndOfPeriod As Date
        Dim Oil, TotalGas, InjGas, InjWater, Water, LiftGas, OpDays As Double

        ' The history variables are declared outside the well loop and are set again only when a
        ' well has history.
        Dim HistoricalSpectreProducer As DatabaseProductionProfile = Nothing

        Dim HistoricalCumOil As XyFunction = Nothing
        Dim HistoricalCumGas As XyFunction = Nothing
        Dim HistoricalCumWater As XyFunction = Nothing
        Dim HistoricalCumInjGas As XyFunction = Nothing
        Dim HistoricalCumInjWater As XyFunction = Nothing
        Dim HistoricalCum_LiftGas As XyFunction = Nothing
        Dim HistoricalCumOpDays As XyFunction = Nothing

        Dim EndOfHistory As Date

        Dim Producer As DatabaseProductionProfile
        Dim ProfileStartDate As Date

        Dim CumOil As XyFunction
        Dim CumGas As XyFunction
        Dim CumWater As XyFunction
        Dim CumInjGas As XyFunction
        Dim CumInjWater As XyFunction
        Dim Cum_LiftGas As XyFunction
        Dim CumOpDays As XyFunction


        Dim InsertionAllFields As FUTURE.SqlInsertion

        ' Read once per case. In CSV modes commas in names become underscores, so a name cannot
        ' split into extra fields.
        PHDWinCaseName = Trim(pHDWinRunBox.Text)

        If CsvOutputRadioButton.Checked Or SimpleCsvRadioButton.Checked Then

            'Remove commas from names
            CaseName = CaseName.Replace(",", "_")
            PHDWinCaseName = PHDWinCaseName.Replace(",", "_")

        End If

        ' Wells come from the parent run, not from the case. Doubling single quotes keeps the run
        ' ID a valid SQL string literal.
        strSQL = "SELECT DISTINCT Well AS Name, Reservoir FROM GUIWells " & "WHERE Run = '" & CStr(ParentRun.ID).Replace("'", "''") & "'"

        rs = m_FutureDB.OpenReadOnlyRecordSet(strSQL)

        ' The Do ... Loop Until below reads a row before it tests EOF, so an empty well list is
        ' rejected here. The exception ends the whole export through the caller's Catch.
        If rs.EOF Then
            rs.Close()
            Throw New ApplicationException("No wells found in the run " & CaseName)
        End If

        rs.MoveFirst()

        If FutureDbOutputRadioButton.Checked Then

            'Write to FUTURES Database

            InsertionAllFields = New SqlInsertion(m_OutputDB)

            ' Fields are registered once per case, with initial values. Each month replaces them
            ' with ChangeValue and queues one row.
            InsertionAllFields.TableName = "ExportForPHDWin"
            InsertionAllFields.AddField("RunNameForFUTURE", CaseName, FutureDataType.ftString)
            InsertionAllFields.AddField("RunNameForPHDWin", PHDWinCaseName, FutureDataType.ftString)
            InsertionAllFields.AddField("EntityName", "Dummy6984783", FutureDataType.ftString)
            InsertionAllFields.AddField("DateAtStartOfMonth", Date.MinValue, FutureDataType.ftDate)
            InsertionAllFields.AddField("Oil", 0.0, FutureDataType.ftDouble)
            InsertionAllFields.AddField("TotalGas", 0.0, FutureDataType.ftDouble)
            InsertionAllFields.AddField("ProducedGas", 0.0, FutureDataType.ftDouble)
            InsertionAllFields.AddField("InjectionGas", 0.0, FutureDataType.ftDouble)
            InsertionAllFields.AddField("InjectionWater", 0.0, FutureDataType.ftDouble)
            InsertionAllFields.AddField("ProducedWater", 0.0, FutureDataType.ftDouble)
            InsertionAllFields.AddField("LiftGas", 0.0, FutureDataType.ftDouble)
            InsertionAllFields.AddField("OperatingDays", 0.0, FutureDataType.ftDouble)


        End If

        Do 'next entity

            'Calculate the case name only once per entity,
            'before checking for data
            Dim EntityName As String
            ' The stored well name is used to look up profiles, while PhdwinEntityName holds the
            ' label that is written out.
            EntityName = CStr(rs.Fields("Name").Value)
            Dim PhdwinEntityName As String = EntityName

            If Not (ParentRun Is Nothing) Then

                ' Optional prefix and suffix: well W1 in reservoir R, for case Low, becomes
                ' R_W1_Low when both boxes are checked.
                If fieldNamePrefixCheckBox.Checked Then
                    PhdwinEntityName = rs.Fields("Reservoir").Value & "_" & PhdwinEntityName
                End If

                If caseNameSuffixCheckBox.Checked Then
                    PhdwinEntityName = PhdwinEntityName & "_" & CaseToWrite.CaseName
                End If

            End If

            If CsvOutputRadioButton.Checked Or SimpleCsvRadioButton.Checked Then
                'Remove commas from names
                PhdwinEntityName = PhdwinEntityName.Replace(",", "_")
                EntityName = EntityName.Replace(",", "_")
            Else
                ' In database mode the label is set once per well and reused by every row for that
                ' well.
                InsertionAllFields.ChangeValue("EntityName", PhdwinEntityName)
            End If

            'Dummy date settings
            Dim FirstForecastMonth As Date = Date.MaxValue
            ' These defaults make the month loop run zero times when there is neither history nor
            ' case data, because the start is MaxValue and the end is MinValue. When only history
            ' exists, FirstForecastDate stays at MaxValue, which sends every month to the
            ' historical branch.
            Dim FirstForecastDate As Date = Date.MaxValue
            Dim LastForecastMonth As Date = Date.MinValue
            Dim HistoricalProfileFound As Boolean = False

            If Not (ParentRun.HistoricalSpectre Is Nothing) Then
                ' The historical profile is looked up by the same well name in the parent run.
                HistoricalSpectreProducer = ParentRun.HistoricalSpectre.GetDatabaseProfile(EntityName)

                If Not HistoricalSpectreProducer.NoDataFound Then HistoricalProfileFound = True

            End If

            If HistoricalProfileFound Then

                With HistoricalSpectreProducer
                    ' Months start from the first date of the historical profile, moved back to
                    ' the 1st of its month. By default they run up to the parent run's start date.
                    EndOfHistory = .Dates(0)
                    HistoricalCumOil = .CumulativesAsXYfnsOfTime.Oil
                    HistoricalCumGas = .CumulativesAsXYfnsOfTime.TotalGas
                    HistoricalCumWater = .CumulativesAsXYfnsOfTime.Water
                    ' ReSharper disable once IdentifierTypo
                    HistoricalCumInjGas = .CumulativesAsXYfnsOfTime.InjectionGas
                    HistoricalCumInjWater = .CumulativesAsXYfnsOfTime.InjectionWater
                    HistoricalCum_LiftGas = .CumulativesAsXYfnsOfTime.LiftGas
                    HistoricalCumOpDays = .CumulativesAsXYfnsOfTime.OperatingDays

                    FirstForecastMonth = DateSerial(Year(EndOfHistory), Month(EndOfHistory), 1)
                    LastForecastMonth = ParentRun.StartDate

                End With

            End If

            'Case profile
            Producer = CaseToWrite.GetDatabaseProfile(EntityName)

            If Not Producer.NoDataFound Then

                ' When the case profile has data, its last date becomes the end of the loop, and
                ' FirstForecastDate marks the 1st of the month in which the case profile begins.
                ProfileStartDate = Producer.Dates(0)

                With Producer

                    LastForecastMonth = .Dates(.UpperBound)
                    CumOil = .CumulativesAsXYfnsOfTime.Oil
                    CumGas = .CumulativesAsXYfnsOfTime.TotalGas
                    CumWater = .CumulativesAsXYfnsOfTime.Water
                    CumInjGas = .CumulativesAsXYfnsOfTime.InjectionGas
                    CumInjWater = .CumulativesAsXYfnsOfTime.InjectionWater
                    Cum_LiftGas = .CumulativesAsXYfnsOfTime.LiftGas
                    CumOpDays = .CumulativesAsXYfnsOfTime.OperatingDays

                End With

                FirstForecastDate = DateSerial(Year(ProfileStartDate), Month(ProfileStartDate), 1)

                ' Without history the loop starts at the case profile's first month, so the
                ' historical branch below is never taken.
                If Not HistoricalProfileFound Then
                    FirstForecastMonth = FirstForecastDate
                End If

            End If

            ' A well is written when the case has data, or when it has only history and the
            ' include-historical box is checked. Otherwise it gets no rows.
            If Not Producer.NoDataFound Or (HistoricalProfileFound And IncludeHistoricalWellsCheckBox.Checked) Then

                If CsvOutputRadioButton.Checked Then
                    'add line to show hist entity name
                    Dim builder As System.Text.StringBuilder = m_CsvStringBuilder
                    builder.AppendLine()
                    ' The [H] row gives the label used by the following [P] rows, then the stored
                    ' well name.
                    builder.Append("[H]," & PhdwinEntityName & "," & EntityName)
                End If

                'Write to FUTURES database or CSV file the months' profiles
                Do While FirstForecastMonth < LastForecastMonth

                    ' Each pass covers one calendar month, from its 1st to the 1st of the next
                    ' month. The loop runs while the month start is before LastForecastMonth, so a
                    ' last date of 15 June still gives a June row, but a last date of 1 June does
                    ' not.
                    EndOfPeriod = DateAdd(DateInterval.Month, 1, FirstForecastMonth)

                    ' Months that start before the case profile's first month use the historical
                    ' cumulatives, called with True as the second argument; the case curves are
                    ' called with False.
                    If FirstForecastMonth < FirstForecastDate Then

                        'In the historical period
                        Oil = HistoricalCumOil.f(ftCDbl(EndOfPeriod), True, True, Double.NaN) - HistoricalCumOil.f(ftCDbl(FirstForecastMonth), True, True, Double.NaN)
                        LiftGas = HistoricalCum_LiftGas.f(ftCDbl(EndOfPeriod), True, True, Double.NaN) - HistoricalCum_LiftGas.f(ftCDbl(FirstForecastMonth), True, True, Double.NaN)

                        TotalGas = HistoricalCumGas.f(ftCDbl(EndOfPeriod), True, True, Double.NaN) - HistoricalCumGas.f(ftCDbl(FirstForecastMonth), True, True, Double.NaN)
                        Water = HistoricalCumWater.f(ftCDbl(EndOfPeriod), True, True, Double.NaN) - HistoricalCumWater.f(ftCDbl(FirstForecastMonth), True, True, Double.NaN)
                        InjGas = HistoricalCumInjGas.f(ftCDbl(EndOfPeriod), True, True, Double.NaN) - HistoricalCumInjGas.f(ftCDbl(FirstForecastMonth), True, True, Double.NaN)
                        InjWater = HistoricalCumInjWater.f(ftCDbl(EndOfPeriod), True, True, Double.NaN) - HistoricalCumInjWater.f(ftCDbl(FirstForecastMonth), True, True, Double.NaN)
                        ' Operating days are clamped at zero, so a falling cumulative never gives
                        ' negative days; the volumes are not clamped.
                        OpDays = Max(HistoricalCumOpDays.f(ftCDbl(EndOfPeriod), True, True, Double.NaN) - HistoricalCumOpDays.f(ftCDbl(FirstForecastMonth), True, True, Double.NaN), 0.0)

                    Else

                        'In the forecast period
                        Oil = CumOil.f(ftCDbl(EndOfPeriod), False, True, Double.NaN) - CumOil.f(ftCDbl(FirstForecastMonth), False, True, Double.NaN)
                        LiftGas = Cum_LiftGas.f(ftCDbl(EndOfPeriod), False, True, Double.NaN) - Cum_LiftGas.f(ftCDbl(FirstForecastMonth), False, True, Double.NaN)

                        TotalGas = CumGas.f(ftCDbl(EndOfPeriod), False, True, Double.NaN) - CumGas.f(ftCDbl(FirstForecastMonth), False, True, Double.NaN)
                        Water = CumWater.f(ftCDbl(EndOfPeriod), False, True, Double.NaN) - CumWater.f(ftCDbl(FirstForecastMonth), False, True, Double.NaN)
                        InjGas = CumInjGas.f(ftCDbl(EndOfPeriod), False, True, Double.NaN) - CumInjGas.f(ftCDbl(FirstForecastMonth), False, True, Double.NaN)
                        InjWater = CumInjWater.f(ftCDbl(EndOfPeriod), False, True, Double.NaN) - CumInjWater.f(ftCDbl(FirstForecastMonth), False, True, Double.NaN)
                        OpDays = Max(CumOpDays.f(ftCDbl(EndOfPeriod), False, True, Double.NaN) - CumOpDays.f(ftCDbl(FirstForecastMonth), False, True, Double.NaN), 0.0)

                        'Check if part of month involved history (pre-forecast data)
                        If FirstForecastMonth < ProfileStartDate And HistoricalProfileFound Then

                            ' Example: the case profile starts on the 17th. The month starting on
                            ' the 1st takes case volumes from the 1st to the next month's 1st,
                            ' then adds history from the 1st to the 17th.
                            Oil += (HistoricalCumOil.f(ftCDbl(ProfileStartDate), True, True, Double.NaN) - HistoricalCumOil.f(ftCDbl(FirstForecastMonth), True, True, Double.NaN))
                            LiftGas += (HistoricalCum_LiftGas.f(ftCDbl(ProfileStartDate), True, True, Double.NaN) - HistoricalCum_LiftGas.f(ftCDbl(FirstForecastMonth), True, True, Double.NaN))

                            TotalGas += (HistoricalCumGas.f(ftCDbl(ProfileStartDate), True, True, Double.NaN) - HistoricalCumGas.f(ftCDbl(FirstForecastMonth), True, True, Double.NaN))
                            Water += (HistoricalCumWater.f(ftCDbl(ProfileStartDate), True, True, Double.NaN) - HistoricalCumWater.f(ftCDbl(FirstForecastMonth), True, True, Double.NaN))
                            InjGas += (HistoricalCumInjGas.f(ftCDbl(ProfileStartDate), True, True, Double.NaN) - HistoricalCumInjGas.f(ftCDbl(FirstForecastMonth), True, True, Double.NaN))
                            InjWater += (HistoricalCumInjWater.f(ftCDbl(ProfileStartDate), True, True, Double.NaN) - HistoricalCumInjWater.f(ftCDbl(FirstForecastMonth), True, True, Double.NaN))
                            OpDays += Max(HistoricalCumOpDays.f(ftCDbl(ProfileStartDate), True, True, Double.NaN) - HistoricalCumOpDays.f(ftCDbl(FirstForecastMonth), True, True, Double.NaN), 0.0)

                        End If

                    End If

                    If CsvOutputRadioButton.Checked Then

                        'Add to the csvString
                        With m_CsvStringBuilder
                            'start new line
                            .AppendLine()
                            ' A [P] row holds the label, the month start in ISO 8601 form, then
                            ' eight values in the header's DataOrder.
                            .Append("[P]")

                            'At least one field must be present
                            .Append("," & PhdwinEntityName)
                            .Append("," & DateAsIso8601String(FirstForecastMonth))
                            .Append("," & Oil.ToString)
                            .Append("," & TotalGas.ToString)
                            ' Produced gas is derived as total gas minus lift gas; 500 total and
                            ' 120 lift write 380.
                            .Append("," & (TotalGas - LiftGas).ToString)
                            .Append("," & InjGas.ToString)
                            .Append("," & InjWater.ToString)
                            .Append("," & Water.ToString)
                            .Append("," & LiftGas.ToString)
                            .Append("," & OpDays.ToString)

                        End With

                    ElseIf SimpleCsvRadioButton.Checked Then

                        'Add to the csvString
                        With m_CsvStringBuilder

                            .AppendLine()
                            ' The simple layout repeats the case name and the external run name on
                            ' every row instead of using [H] rows.
                            .Append(CaseName)
                            .Append("," & PHDWinCaseName)
                            .Append("," & PhdwinEntityName)
                            .Append("," & DateAsIso8601String(FirstForecastMonth))
                            .Append("," & Oil.ToString)
                            .Append("," & TotalGas.ToString)
                            .Append("," & (TotalGas - LiftGas).ToString)
                            .Append("," & InjGas.ToString)
                            .Append("," & InjWater.ToString)
                            .Append("," & Water.ToString)
                            .Append("," & LiftGas.ToString)
                            .Append("," & OpDays.ToString)

                        End With

                    Else

                        'Write to the database
                        InsertionAllFields.ChangeValue("DateAtStartOfMonth", FirstForecastMonth)
                        ' Only the values change here. SubmitCurrentValuesToGroup queues a row
                        ' from them, and SubmitGroup sends the group after the last well.
                        InsertionAllFields.ChangeValue("Oil", Oil)
                        InsertionAllFields.ChangeValue("LiftGas", LiftGas)
                        InsertionAllFields.ChangeValue("TotalGas", TotalGas)
                        InsertionAllFields.ChangeValue("ProducedGas", TotalGas - LiftGas)
                        InsertionAllFields.ChangeValue("ProducedWater", Water)
                        InsertionAllFields.ChangeValue("InjectionGas", InjGas)
                        InsertionAllFields.ChangeValue("InjectionWater", InjWater)
                        InsertionAllFields.ChangeValue("OperatingDays", OpDays)

                        'Add to the insertion set
                        Call InsertionAllFields.SubmitCurrentValuesToGroup()

                    End If

                    ' Moves on to the next month start.
                    FirstForecastMonth = EndOfPeriod

                Loop 'Do While

            End If

            'Go to the next entity (producer) in the recordset
            rs.MoveNext()

        Loop Until rs.EOF

        'execute the insertions
        If FutureDbOutputRadioButton.Checked Then InsertionAllFields.SubmitGroup()

        'close and destroy recordset
        rs.Close()
        rs = Nothing

    End Sub

    Private Sub runBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles runBrowse.Click

        On Error Resume Next

        ' Opens the run picker for the address in dbBox and puts the chosen run into the run box;
        ' errors are ignored.
        Call ShowOpenRunDialog(futureRunBox, dbBox.Text, FUTUREDatabase.RecentFolderTypes.ExportForPHDWin, EvvezoBrowser.TypesToOpen.Models, False)

    End Sub

    Private Sub browseOutputDbButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles browseOutputFileButton.Click

        Try

            ' The output box holds a file path for either CSV layout and a database address
            ' otherwise.
            If CsvOutputRadioButton.Checked Or SimpleCsvRadioButton.Checked Then

                'file is CSV - show dialog to get csv file
                Dim SaveFileDialog1 As New SaveFileDialog()

                SaveFileDialog1.FileName = "" 'vbNullString messes up on some systems

                If CsvOutputRadioButton.Checked Then
                    SaveFileDialog1.Title = "Save formatted CSV profiles as"
                Else
                    SaveFileDialog1.Title = "Save simple CSV profiles as"
                End If

                ' There is no overwrite prompt here, because okButton_Click asks before it
                ' overwrites a file.
                SaveFileDialog1.OverwritePrompt = False
                SaveFileDialog1.InitialDirectory = MyFutureUserSettings.PHDWinCsvDirectory

                If CsvOutputRadioButton.Checked Then
                    SaveFileDialog1.Filter = "FUTURES CSV Export to PHDWin Files (*.fut*)|*.fut*|" & "All files (*.*)|*.*"
                Else
                    SaveFileDialog1.Filter = "Simple CSV Files (*.csv*)|*.csv*|" & "All files (*.*)|*.*"
                End If

                Call SaveFileDialog1.ShowDialog(fMainForm)

                If Len(SaveFileDialog1.FileName) = 0 Then
                    Dim tmpCursor As Cursor = Windows.Forms.Cursors.Default
                    Call SetMicePointers(tmpCursor)
                    Exit Sub
                Else
                    ' The chosen folder becomes the starting folder next time.
                    MyFutureUserSettings.PHDWinCsvDirectory = My.Computer.FileSystem.GetParentPath(SaveFileDialog1.FileName)
                End If

                'Add .csv file extension if required
                If Not SaveFileDialog1.FileName.Contains(".") Then
                    ' Same extension rule as okButton_Click: an extension is added only when the
                    ' name has no dot.
                    If CsvOutputRadioButton.Checked Then
                        SaveFileDialog1.FileName = Trim(SaveFileDialog1.FileName) & ".fut"
                    Else
                        SaveFileDialog1.FileName = Trim(SaveFileDialog1.FileName) & ".csv"
                    End If
                End If

                ' Setting the box fires outputDbTextBox_TextChanged, which clears any cached
                ' output database.
                outputFileTextBox.Text = SaveFileDialog1.FileName

            Else
                'file is a database - show dialog to get database
                Dim fodWell As New FutureOpenFileDialog("PHDWinFutureDirectory")
                With fodWell.OFD

                    .FileName = "" 'vbNullString messes up on some systems
                    .Title = "Specify database"

                    Call .ShowDialog(fMainForm)

                    If Len(.FileName) = 0 Then
                        Dim tmpCursor As Cursor = Windows.Forms.Cursors.Default
                        Call SetMicePointers(tmpCursor)
                        Exit Sub
                    Else
                        outputFileTextBox.Text = .FileName
                    End If

                End With

            End If

        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)

        End Try

    End Sub

    Private Sub outputDbTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles outputFileTextBox.TextChanged

        Try

            ' The next OK reopens the output database from the new text.
            m_OutputDB = Nothing

        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)

        End Try

    End Sub

    Private Sub CsvOutputRadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles _
        CsvOutputRadioButton.CheckedChanged,
        SimpleCsvRadioButton.CheckedChanged,
        FutureDbOutputRadioButton.CheckedChanged

        Try

            Dim radioButton As Windows.Forms.RadioButton = DirectCast(sender, Windows.Forms.RadioButton)

            ' CheckedChanged fires for the button being cleared as well as for the one being set,
            ' so only the newly checked button updates the label.
            If Not radioButton.Checked Then Exit Sub

            If radioButton Is CsvOutputRadioButton Then

                outputFileLabel.Text = "Output File Name (.fut)"
                deletePreviousContentCheckBox.Visible = False

            ElseIf radioButton Is SimpleCsvRadioButton Then

                outputFileLabel.Text = "Output File Name (.csv)"
                deletePreviousContentCheckBox.Visible = False

            Else

                outputFileLabel.Text = "FUTURES database for output"
                ' The option to delete previous rows applies only to database output.
                deletePreviousContentCheckBox.Visible = True

            End If

        Catch ex As Exception
            Call ErrorsFromGUI(True, ex, "", Nothing)

        End Try

    End Sub

End Class
