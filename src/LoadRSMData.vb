' Imports an RSM summary file into production profiles, one for each chosen entity. The file may
' be tab-separated or fixed-width. When a path is entered or browsed, the text box handlers first
' work out the layout and column width, because every later parse depends on them, then list the
' entity names found under WOPT or GOPT headers. On import, ReadDataIntoDBProfiles creates a
' profile for each selected entity and runs GetRSMData on a worker thread that it waits for. That
' method builds the shared date axis with GetRSMDates, rescans the file so ReadRSMDataBlock can
' fill the profiles from each recognised header block, then derives operating days and cumulative
' lift gas and collapses duplicate dates.
Imports System.IO
Imports System.ComponentModel
Friend Class LoadRSMData

#Region " Dim'd Variables and public functions "

    ''' <summary>
    ''' Width in characters of one fixed-width column, counting its single leading separator
    ''' character, so 13 means a separator plus 12 characters of text. It is set to 0 before the
    ''' layout is detected and stays 0 for the tab-separated layout, which ParseLine handles without
    ''' it.
    ''' </summary>
    Friend ColumnWidth As Integer
    Private m_RSMformatType As RSMformatTypes
    ''' <summary>
    ''' For tab-separated lines this is the widest row seen so far, and ParseLine pads shorter rows
    ''' up to it so column indexes stay valid. The fixed-width branch of ParseLine also writes to
    ''' it, but only ever lowers it.
    ''' </summary>
    Private MaxNumberOfColumnsEncountered As Integer = 0
    ''' <summary>
    ''' Filled from the list box selection in ReadDataIntoDBProfiles and read by ReadRSMDataBlock,
    ''' which drops any column whose entity is not in this collection.
    ''' </summary>
    Private selectedEntityNames As System.Collections.Specialized.StringCollection

    ''' <summary>
    ''' ParseLine reads the layout through this property, so GetRSMFileTypeAndColumnWidth must run
    ''' on a file before any line of it is parsed.
    ''' </summary>
    Private ReadOnly Property RSMformatType() As RSMformatTypes
        Get
            Return m_RSMformatType
        End Get
    End Property
#End Region


#Region " Private Subs and Functions "
    ''' <summary>
    ''' Excel means tab-separated lines, Lotus, Standard and Narrow are fixed-width layouts, and
    ''' Unknown is the value before any file has been examined or after the path is cleared.
    ''' </summary>
    Private Enum RSMformatTypes
        Excel
        Lotus
        Standard
        Narrow
        Unknown
    End Enum

    ''' <summary>
    ''' Shows a wait cursor while the user picks a file, and the Finally block puts the default
    ''' cursor back even when the dialog or the loading step throws.
    ''' </summary>
    Private Sub RSMBrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RSMBrowseButton.Click
        Dim myCursor As Cursor
        Try
            myCursor = Cursors.WaitCursor
            SetMicePointers(myCursor)
            Dim fod As OpenFileDialog = New FutureOpenFileDialog("RSM_FileOpenDirectory").OFD
            fod.Title = "Select RSM File To Import"
            If fod.ShowDialog(fMainForm) = Windows.Forms.DialogResult.OK Then
                If My.Computer.FileSystem.FileExists(fod.FileName) Then
                    RSMTextBox.Text = fod.FileName
                    ' Setting Text from code does not raise the focus-change validation events, so
                    ' the Validated handler is called directly; the FileExists check above stands
                    ' in for the Validating handler.
                    RSMTextBox_Validated(RSMTextBox, New EventArgs)
                End If
            End If
            fod = Nothing
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            myCursor = Cursors.Default
            SetMicePointers(myCursor)
        End Try
    End Sub

    ''' <summary>
    ''' A blank path or an existing file passes. Anything else cancels the focus change, selects the
    ''' text so it can be retyped, and shows "File Not Found" beside the box.
    ''' </summary>
    Private Sub RSMTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RSMTextBox.Validating

        'this event gets called as you navigate away from this text box.
        Try
            Dim RSM_textbox As TextBox
            RSM_textbox = CType(sender, TextBox)
            If RSM_textbox.Text = "" OrElse My.Computer.FileSystem.FileExists(RSM_textbox.Text) Then
                ErrorProvider1.SetError(RSM_textbox, "")
            Else
                e.Cancel = True
                RSM_textbox.SelectAll()
                ErrorProvider1.SetError(RSM_textbox, "File Not Found")
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the entity list when the path has changed: it detects the layout, fills the names,
    ''' may default the run name, and then enables or disables the entity controls to match what was
    ''' found.
    ''' </summary>
    Private Sub RSMTextBox_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RSMTextBox.Validated
        Dim myCursor As Cursor
        Dim RDB As FUTUREDatabase
        Dim newSpectre As Folder = Nothing
        Try
            myCursor = Cursors.WaitCursor
            SetMicePointers(myCursor)
            ' Tag holds the last path that was processed, so tabbing away from an unchanged path
            ' does not parse the file again.
            If RSMTextBox.Text.Equals(CStr(RSMTextBox.Tag)) = False Then
                If Len(RSMTextBox.Text) > 0 Then
                    ' Must come before FillEntityNameBox, because entity names are read through
                    ' ParseLine, which needs the format type and ColumnWidth set here.
                    GetRSMFileTypeAndColumnWidth(RSMTextBox.Text)
                    FillEntityNameBox(RSMTextBox.Text)
                    If EntitiesListBox.Items.Count > 0 Then
                        ' The run name is filled in only when the user has left it blank and a
                        ' database address is given, so a typed run name is never overwritten.
                        If Len(RunNameTextBox.Text) = 0 AndAlso Len(DatabaseTextBox.Text) > 0 Then
                            RDB = FutureApp.FutureDatabaseFromAddress(DatabaseTextBox.Text)
                            If Not RDB Is Nothing Then
                                newSpectre = RDB.DatabaseFolderFromId(RDB.RecentFolderID(FUTUREDatabase.RecentFolderTypes.SaveSpectre))
                            End If
                            If Not newSpectre Is Nothing Then
                                ' With a recent save folder whose long name is "Wells" and a file
                                ' "C:\runs\case1.rsm", the run name becomes "Wells\case1".
                                RunNameTextBox.Text = newSpectre.LongName & "\" & Path.GetFileNameWithoutExtension(RSMTextBox.Text)
                            Else
                                RunNameTextBox.Text = Path.GetFileNameWithoutExtension(RSMTextBox.Text)
                            End If
                            DetermineIfSpectreExistsAndSetEnablingAccordingly()
                        End If
                    Else
                        ' No entity names were found, so the user is warned and the entity
                        ' controls are disabled below.
                        EvvezoTaskDialog.EvvezoMessageBox.Show("'" & My.Computer.FileSystem.GetName(RSMTextBox.Text) & "' is empty or is not a valid RSM file.", "Invalid RSM File", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                Else
                    ' An empty path clears the list and resets the layout to Unknown.
                    EntitiesListBox.Items.Clear()
                    m_RSMformatType = RSMformatTypes.Unknown
                End If
                If EntitiesListBox.Items.Count > 0 Then
                    EntitiesListBox.Enabled = True          'if entities were found, enable this entities listbox
                    EntitiesLabel.Enabled = True
                    SelectAllButton.Enabled = True
                Else
                    EntitiesLabel.Enabled = False           'otherwise, disable the listbox.
                    EntitiesListBox.Enabled = False
                    SelectAllButton.Enabled = False
                End If
                ' Recorded even when the file held no entities, so the same invalid path is not
                ' reported again until it is changed.
                RSMTextBox.Tag = RSMTextBox.Text
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            myCursor = Cursors.Default
            SetMicePointers(myCursor)
        End Try
    End Sub

    ''' <summary>
    ''' The base form takes the import source path from the RSM text box.
    ''' </summary>
    Protected Overrides ReadOnly Property sourceFileName() As String
        Get
            Return RSMTextBox.Text
        End Get
    End Property

    ''' <summary>
    ''' Selects every entity row one at a time.
    ''' </summary>
    Private Sub SelectAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllButton.Click
        Dim rowCounter As Integer
        Try
            For rowCounter = 0 To EntitiesListBox.Items.Count - 1
                EntitiesListBox.SetSelected(rowCounter, True)
            Next rowCounter
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' The base checks run first. Each problem here is raised as an ApplicationException whose
    ''' message is written for the user.
    ''' </summary>
    Protected Overrides Sub ValidateEntries()

        MyBase.ValidateEntries()
        If Len(RSMTextBox.Text) = 0 Then
            Throw New ApplicationException("Please specify an RSM file to import from.")
        End If
        If EntitiesListBox.SelectedItems.Count = 0 Then
            Throw New ApplicationException("Please select the entities to import.")
        End If
    End Sub

    ''' <summary>
    ''' Creates one empty profile for each selected entity, named after it, and records the same
    ''' names in selectedEntityNames for ReadRSMDataBlock. It then runs GetRSMData on a new thread
    ''' and blocks until that thread ends.
    ''' </summary>
    Protected Overrides Sub ReadDataIntoDBProfiles()
        Dim columnCounter As Integer
        Dim newProfile As DatabaseProductionProfile
        ' Cleared first so names from an earlier import do not leak into this one.
        selectedEntityNames.Clear()
        For columnCounter = 0 To EntitiesListBox.SelectedItems.Count - 1
            selectedEntityNames.Add(CStr(EntitiesListBox.SelectedItems(columnCounter)))
            newProfile = New DatabaseProductionProfile
            newProfile.EntityName = CStr(EntitiesListBox.SelectedItems(columnCounter))
            DBProfiles.Add(newProfile)
        Next columnCounter
        Dim threadToReadRSM As New System.Threading.Thread(AddressOf GetRSMData)
        ' Sets the worker thread's culture before it starts, so the date and number parsing in
        ' GetRSMData follows this culture instead of the calling thread's.
        threadToReadRSM.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("")
        threadToReadRSM.Start()
        ' Join makes this method return only after loading has finished. Failures are reported
        ' inside GetRSMData, not thrown back to this method.
        threadToReadRSM.Join()
    End Sub

    Private Sub GetRSMFileTypeAndColumnWidth(ByVal RSMFileName As String)
        Dim reader As StreamReader, lineFromRSM As String
        Dim columnCounter As Integer
        reader = New StreamReader(RSMFileName)
        ColumnWidth = 0
        ' Peek returns the first character code without consuming it. A leading line break means
        ' the tab-separated layout, and a leading space means the Lotus layout with a fixed
        ' 13-character pitch.
        Select Case reader.Peek
            Case 13, 10  'carriage return or line feed
                m_RSMformatType = RSMformatTypes.Excel
                reader.Close()
                Exit Sub
            Case 32 'space
                m_RSMformatType = RSMformatTypes.Lotus
                ColumnWidth = 1 + 12
                reader.Close()
                Exit Sub
            Case Else
                ' The first ten lines are skipped, so only the rows after them are measured.
                For columnCounter = 1 To 10
                    reader.ReadLine()
                Next columnCounter
                Dim charCounter As Integer, previousColumnStart As Integer
                Dim spaceChars As Integer, expectedColumnChars As Integer, irregularColumnChars As Boolean
                Dim expectedSpaceChars As Integer
                Dim irregularSpaceChars As Boolean
                ' These counters and the expected widths are declared outside the line loop, so
                ' they gather evidence from all five sampled lines together.
                Dim column15CharsCount As Integer, column13CharsCount As Integer, column10CharsCount As Integer
                Dim totalColumnCount As Integer
                Dim inColumn As Boolean

                For columnCounter = 11 To 15
                    lineFromRSM = If(reader.ReadLine(), "")

                    ' Resets for each line so the first gap is measured only from the second token
                    ' of that line. A missing line reads as empty and adds nothing.
                    previousColumnStart = -1
                    spaceChars = -1
                    inColumn = True
                    For charCounter = 0 To lineFromRSM.Length - 1
                        If inColumn Then
                            If Char.IsWhiteSpace(lineFromRSM.Chars(charCounter)) = False Then
                                ' On the start of a new token, the distance from the previous
                                ' token's start is one column pitch. The first such distance
                                ' becomes the expected width, and any later distance that differs
                                ' marks the token starts as irregular.
                                If previousColumnStart > -1 Then
                                    If expectedColumnChars > 0 Then
                                        If expectedColumnChars <> charCounter - previousColumnStart Then
                                            irregularColumnChars = True
                                        End If
                                    Else
                                        expectedColumnChars = charCounter - previousColumnStart
                                    End If
                                    totalColumnCount += 1
                                    ' Only pitches of 10, 13 and 15 characters are tallied for the
                                    ' fallback vote below.
                                    Select Case charCounter - previousColumnStart
                                        Case 10
                                            column10CharsCount += 1
                                        Case 13
                                            column13CharsCount += 1
                                        Case 15
                                            column15CharsCount += 1
                                    End Select
                                End If
                                previousColumnStart = charCounter
                                inColumn = False
                            End If
                        Else
                            ' Uses the same measure on the starts of whitespace runs. This catches
                            ' files whose text is right-aligned, where token starts shift but the
                            ' gaps between tokens stay regular.
                            If Char.IsWhiteSpace(lineFromRSM.Chars(charCounter)) Then
                                If spaceChars > -1 Then
                                    If expectedSpaceChars > 0 Then
                                        If expectedSpaceChars <> charCounter - spaceChars Then
                                            irregularSpaceChars = True
                                        End If
                                    Else
                                        expectedSpaceChars = charCounter - spaceChars
                                    End If
                                    totalColumnCount += 1
                                    Select Case charCounter - spaceChars
                                        Case 10
                                            column10CharsCount += 1
                                        Case 13
                                            column13CharsCount += 1
                                        Case 15
                                            column15CharsCount += 1
                                    End Select
                                End If
                                spaceChars = charCounter
                                inColumn = True
                            End If
                        End If
                    Next charCounter
                Next columnCounter
                reader.Close()
                ' Regular token starts win first, then regular whitespace starts. If both are
                ' irregular, a pitch that accounts for more than half of all measured gaps is
                ' used. For example, 11 gaps of 10 out of 20 gives 22 > 20 and a width of 10.
                If irregularColumnChars = False Then
                    ColumnWidth = expectedColumnChars
                ElseIf irregularSpaceChars = False Then
                    ColumnWidth = expectedSpaceChars
                Else
                    ' If neither measure is regular and no pitch holds a majority, the import
                    ' stops with an ApplicationException.
                    If (2 * column10CharsCount) > totalColumnCount Then
                        ColumnWidth = 1 + 9
                    ElseIf (2 * column13CharsCount) > totalColumnCount Then
                        ColumnWidth = 1 + 12
                    ElseIf (2 * column15CharsCount) > totalColumnCount Then
                        ColumnWidth = 1 + 14
                    Else
                        Throw New ApplicationException("Irregular columns. For assistance, please email support@vendor.example, with the RSM file attached, if this is possible.")
                    End If
                End If
        End Select

        ' A 10-character pitch is the Narrow layout, and any other measured width is Standard. The
        ' Excel and Lotus cases never reach this point because they exit early.
        If ColumnWidth = 1 + 9 Then
            m_RSMformatType = RSMformatTypes.Narrow
            Return
        End If
        m_RSMformatType = RSMformatTypes.Standard
        Return

    End Sub

    ''' <summary>
    ''' Splits one line into trimmed cells using the layout found by GetRSMFileTypeAndColumnWidth:
    ''' tab-separated cells for Excel, otherwise fixed-width slices of ColumnWidth characters.
    ''' </summary>
    Private Function ParseLine(ByVal lineToParse As String) As String()
        Dim numberOfParsedColumns As Integer

        Dim parsedLine() As String


        If RSMformatType = RSMformatTypes.Excel Then
            Dim columnCounter As Integer
            parsedLine = Split(lineToParse, Chr(9))
            For columnCounter = 0 To UBound(parsedLine)
                parsedLine(columnCounter) = parsedLine(columnCounter).Trim
            Next
            ' Short tab-separated rows are padded to the widest row seen so far. The added cells
            ' are Nothing, not empty strings.
            If parsedLine.Length < MaxNumberOfColumnsEncountered Then
                ReDim Preserve parsedLine(MaxNumberOfColumnsEncountered - 1)
            Else
                MaxNumberOfColumnsEncountered = parsedLine.Length
            End If
            Return parsedLine
        End If

        ' A partial column at the end of the line is dropped. For example, a 40-character line
        ' with width 13 gives Floor(3.07) = 3 columns.
        numberOfParsedColumns = CInt(Math.Floor(lineToParse.Length / ColumnWidth))
        If numberOfParsedColumns < MaxNumberOfColumnsEncountered Then
            MaxNumberOfColumnsEncountered = numberOfParsedColumns
        End If
        ReDim parsedLine(numberOfParsedColumns - 1)
        Dim columnNumber As Integer
        For columnNumber = 0 To numberOfParsedColumns - 1
            ' Column n starts one character after n times ColumnWidth, skipping the separator, and
            ' takes ColumnWidth - 1 characters. With width 13, column 2 is characters 27 to 38.
            ' The last slice ends at ColumnWidth times the column count, which never passes the
            ' line length.
            parsedLine(columnNumber) = lineToParse.Substring((1 + ColumnWidth * columnNumber), ColumnWidth - 1).Trim
            ' Double quotes are stripped, so a quoted name compares equal to the plain keywords
            ' and entity names.
            parsedLine(columnNumber) = parsedLine(columnNumber).Replace(Chr(34), "")
        Next
        Return parsedLine
    End Function
    ''' <summary>
    ''' Replaces the list box items with the names from GetRSMEntityNames, keeping the order in
    ''' which they first appear in the file.
    ''' </summary>
    Private Sub FillEntityNameBox(ByVal RSMFileName As String)
        Dim entityCollection As New System.Collections.Specialized.StringCollection
        entityCollection = GetRSMEntityNames(RSMFileName)
        Dim ename As String
        Dim enumerator As System.Collections.Specialized.StringEnumerator
        EntitiesListBox.Items.Clear()
        enumerator = entityCollection.GetEnumerator
        While enumerator.MoveNext
            ename = enumerator.Current
            EntitiesListBox.Items.Add(ename)
        End While
    End Sub

    ''' <summary>
    ''' Returns the first profile whose EntityName equals the given name using a case-sensitive
    ''' comparison, or Nothing if none does. Callers skip columns that have no profile.
    ''' </summary>
    Private Function GetDBProfileByEntityName(ByVal entityName As String) As DatabaseProductionProfile
        Dim profile As DatabaseProductionProfile
        For Each profile In DBProfiles
            If profile.EntityName.Equals(entityName) Then Return profile
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the date axis for the whole file: it finds the DATE, TIME or YEARS header in the
    ''' first five lines, skips to the first data row, and reads dates until a row ends the series.
    ''' At most 32000 dates are returned.
    ''' </summary>
    Private Function GetRSMDates(ByVal RSMfilename As String) As DateTime()
        Dim RSMReader As StreamReader
        Dim lineFromRSM As String
        Dim dblValue As Double
        Dim oldDateValue As Double
        Dim parsedColumns() As String
        Dim linesSearched As Integer
        Dim columnCounter As Integer
        Dim resultDates() As DateTime
        Dim foundDateColumn As Boolean
        Dim foundTimeColumn As Boolean
        Dim foundYearsColumn As Boolean
        Dim DateColumn As Integer = -1
        Dim TimeColumn As Integer = -1

        RSMReader = New StreamReader(RSMfilename)
        'make sure the variable is present in this file
        For linesSearched = 0 To 4
            ' Only the first five lines are searched for the header. Scanning of a line stops at a
            ' "SUMMARY" cell.
            lineFromRSM = RSMReader.ReadLine
            parsedColumns = ParseLine(lineFromRSM)
            For columnCounter = 0 To UBound(parsedColumns)
                If parsedColumns(columnCounter) = "SUMMARY" Then
                    Exit For
                End If
                If parsedColumns(columnCounter) = "DATE" Then
                    foundDateColumn = True
                    DateColumn = columnCounter
                End If
                ' TIME takes priority over YEARS: finding TIME clears the YEARS flag, and YEARS is
                ' ignored once TIME has been seen.
                If parsedColumns(columnCounter) = "TIME" Then
                    foundTimeColumn = True
                    foundYearsColumn = False
                    TimeColumn = columnCounter
                End If
                If foundTimeColumn = False And parsedColumns(columnCounter) = "YEARS" Then
                    foundYearsColumn = True
                    TimeColumn = columnCounter
                End If
            Next
            If foundDateColumn Or foundTimeColumn Or foundYearsColumn Then
                Exit For
            End If
        Next
        If (foundDateColumn Or foundTimeColumn Or foundYearsColumn) = False Then
            RSMReader.Close()
            Throw New ApplicationException("FUTURES did not find a DATE, TIME or YEARS column in the RSM file.")
        End If

        ' Without a DATE column, the TIME or YEARS column also serves as the column that marks
        ' data rows.
        If DateColumn = -1 Then
            DateColumn = TimeColumn
        End If
        ' Header rows are skipped until the marker column holds something that parses as a date or
        ' a number, or until the file ends.
        Do Until RSMReader.Peek < 0
            parsedColumns = ParseLine(RSMReader.ReadLine)
            If DateColumn > UBound(parsedColumns) OrElse (IsDate(parsedColumns(DateColumn)) = False And IsNumeric(parsedColumns(DateColumn)) = False) Then
                'Loops until the start of the data is found.
            Else
                Exit Do
            End If
        Loop
        ' Raises an error when no data row was found, and also when the first data row is the last
        ' line of the file.
        If RSMReader.Peek < 0 Then
            RSMReader.Close()
            Throw New ApplicationException("FUTURES failed to find valid data in the RSM file.")
        End If
        ' maxRecordPlus1 is both the loop limit and the final length of the array. It starts at
        ' 32000 and drops to the index of the first row that ends the series.
        Dim maxRecordPlus1 As Integer = 32000
        ReDim resultDates(32000)
        Dim dataPoint As Integer = 0
        ' A DATE cell is converted directly. A TIME value is passed as days to Date.FromOADate,
        ' and a YEARS value is first multiplied by 365.25, so a YEARS value of 2 becomes 730.5
        ' days after the OLE epoch.
        If foundDateColumn Then
            resultDates(0) = CDate(parsedColumns(DateColumn))
        Else
            If foundTimeColumn Then
                resultDates(0) = Date.FromOADate(ftCDbl(parsedColumns(TimeColumn)))
            Else
                resultDates(0) = Date.FromOADate(365.25 * ftCDbl(parsedColumns(TimeColumn)))
            End If
        End If
        ' oldDateValue holds the previous row's TIME or YEARS value, which is used to refine dates
        ' that are close together.
        If TimeColumn >= 0 Then
            oldDateValue = ftCDbl(parsedColumns(TimeColumn))
        End If
        Do
            ' The end of the file reads as an empty line, which ends the dates as a short row does.
            parsedColumns = ParseLine(If(RSMReader.ReadLine, ""))
            dataPoint += 1
            ' A row too short to reach the date column ends the series at this index, so that row
            ' is excluded.
            If UBound(parsedColumns) >= DateColumn Then
                If foundDateColumn Then
                    If IsDate(parsedColumns(DateColumn)) Then
                        resultDates(dataPoint) = CDate(parsedColumns(DateColumn))
                        ' When consecutive DATE values are less than 25 days apart, the date is
                        ' rebuilt as the previous date plus the TIME difference in days, or the
                        ' YEARS difference times 365.25. For example, YEARS going from 2.00 to
                        ' 2.01 adds 3.6525 days.
                        If (resultDates(dataPoint) - resultDates(dataPoint - 1)).TotalDays < 25 Then
                            If foundTimeColumn Then
                                dblValue = ftCDbl(parsedColumns(TimeColumn)) - oldDateValue
                                ' A zero step becomes 0.1 day, so repeated time values still
                                ' produce a strictly later date.
                                If dblValue = 0 Then dblValue = 0.1
                            ElseIf foundYearsColumn Then
                                dblValue = 365.25 * (ftCDbl(parsedColumns(TimeColumn)) - oldDateValue)
                                If dblValue = 0 Then dblValue = 0.1
                            Else
                                'this is just a default number designed to stop it moving forward
                                dblValue = -999.25
                            End If
                            ' The negative default from the branch without TIME or YEARS fails
                            ' this test, so the parsed DATE value is kept as it is.
                            If dblValue > 0 Then
                                resultDates(dataPoint) = resultDates(dataPoint - 1).AddDays(dblValue)
                            End If
                        End If
                        If TimeColumn >= 0 Then
                            oldDateValue = ftCDbl(parsedColumns(TimeColumn))
                        End If
                        ' A date earlier than the one before it ends the series there. Equal dates
                        ' are kept, and GetRSMData later marks them as duplicates.
                        If resultDates(dataPoint - 1) > resultDates(dataPoint) Then
                            maxRecordPlus1 = dataPoint
                        End If
                    Else
                        ' A cell that is not a date also ends the series at this row.
                        maxRecordPlus1 = dataPoint
                    End If
                Else
                    If IsNumeric(parsedColumns(DateColumn)) Then
                        ' Without a DATE column, each row's TIME or YEARS value is converted the
                        ' same way as the first row's.
                        If foundTimeColumn Then
                            resultDates(dataPoint) = Date.FromOADate(ftCDbl(parsedColumns(TimeColumn)))
                        Else
                            resultDates(dataPoint) = Date.FromOADate(365.25 * ftCDbl(parsedColumns(TimeColumn)))
                        End If
                        If resultDates(dataPoint - 1) > resultDates(dataPoint) Then
                            maxRecordPlus1 = dataPoint
                        End If
                    Else
                        maxRecordPlus1 = dataPoint
                    End If
                End If
            Else
                maxRecordPlus1 = dataPoint
            End If
        Loop While dataPoint < maxRecordPlus1
        RSMReader.Close()
        ' Trims the array to the rows accepted, so its upper bound is maxRecordPlus1 - 1.
        ReDim Preserve resultDates(maxRecordPlus1 - 1)
        Return resultDates
    End Function


    ''' <summary>
    ''' Runs on the worker thread started by ReadDataIntoDBProfiles. Any exception is reported
    ''' through ErrorsFromGUI, and dataLoadSuccessful is set only if every step completes.
    ''' </summary>
    Private Sub GetRSMData()
        Try
            Dim RSMReader As StreamReader
            Dim lineFromRSM As String
            Dim resultDates() As DateTime
            Dim datesChanged As Boolean
            Dim dbProfile As DatabaseProductionProfile
            Dim columnCounter As Integer
            Dim fileNameAndPath As String
            Dim highDateIndex As Integer

            ' GetRSMDates also checks the file format.
            datesChanged = False


            fileNameAndPath = RSMTextBox.Text

            'if the dates are changed we have to recalculate active days and use the new dates array.

            resultDates = GetRSMDates(fileNameAndPath)
            ' highDateIndex is the last date index. Every profile array is sized to it, and the
            ' loops below stop one before it.
            highDateIndex = resultDates.GetUpperBound(0)

            ' A single date is rejected, because the operating-day calculation below needs at
            ' least one interval.
            If highDateIndex = 0 Then
                Throw New ApplicationException("No data found in RSM file.")
            End If
            ' Equal neighbouring dates set datesChanged so they can be collapsed at the end. A
            ' decreasing pair raises an error.
            For columnCounter = 0 To highDateIndex - 1
                If resultDates(columnCounter + 1) <= resultDates(columnCounter) Then
                    If resultDates(columnCounter + 1) = resultDates(columnCounter) Then
                        datesChanged = True
                    Else
                        Throw New ApplicationException("RSM file contains dates that are not in chronological order.")
                    End If
                End If
            Next columnCounter
            ' Every profile is sized and given the same dates before any values are read.
            For Each dbProfile In DBProfiles
                dbProfile.ReDimArrays(highDateIndex, False)
                dbProfile.DatesArray = resultDates
            Next
            ' The file is read a second time. Each line containing any recognised keyword starts a
            ' header block, and ReadRSMDataBlock reads that block's remaining lines from the same
            ' reader, so this loop continues after the block.
            RSMReader = New StreamReader(fileNameAndPath)
            Using RSMReader
                Do While RSMReader.Peek >= 0
                    lineFromRSM = RSMReader.ReadLine
                    If VarNameExists(lineFromRSM, False) Then
                        ReadRSMDataBlock(lineFromRSM, RSMReader, resultDates)
                    End If
                Loop
            End Using
            ' UserDefinedFluid holds the WOPR rate and LiftGas holds the WGLIR rate while this
            ' loop turns them into operating days and cumulative lift gas. The rate slots are
            ' overwritten as they are used.
            For Each dbProfile In DBProfiles
                Dim monthsVariable As Double, monthsCumulative As Double, tempDaysVariable As Double, liftGasVariable As Double
                For columnCounter = 0 To highDateIndex - 1
                    monthsCumulative = (dbProfile.Dates(columnCounter + 1) - dbProfile.Dates(columnCounter)).TotalDays
                    ' With a nonzero oil rate at the start of an interval, operating days are the
                    ' oil volume produced in the interval divided by that rate, capped at the
                    ' length of the interval. The rate slot is then zeroed.
                    If dbProfile.UserDefinedFluid.Cumulative(columnCounter) <> 0 Then
                        ' For example, oil going from 1000 to 1600 at a rate of 20 gives 30 days.
                        ' In a 28-day interval the cap limits this to 28.
                        monthsVariable = (dbProfile.Oil.Cumulative(columnCounter + 1) - dbProfile.Oil.Cumulative(columnCounter)) / dbProfile.UserDefinedFluid.Cumulative(columnCounter)
                        If monthsVariable > monthsCumulative Then
                            monthsVariable = monthsCumulative
                        End If
                        dbProfile.CumulativeOperatingDays(columnCounter + 1) = dbProfile.CumulativeOperatingDays(columnCounter) + monthsVariable
                        dbProfile.UserDefinedFluid.Cumulative(columnCounter) = 0
                    Else
                        ' Without a rate, the interval counts as fully operating or as not
                        ' operating at all, depending on whether the cumulatives show activity.
                        If dbProfile.CumulativesShowActivityInPeriod(columnCounter) Then
                            dbProfile.CumulativeOperatingDays(columnCounter + 1) = dbProfile.CumulativeOperatingDays(columnCounter) + monthsCumulative
                        Else
                            dbProfile.CumulativeOperatingDays(columnCounter + 1) = dbProfile.CumulativeOperatingDays(columnCounter)
                        End If
                    End If
                    ' tempDaysVariable receives the previous index's lift gas rate before the
                    ' current rate is saved and its slot overwritten.
                    tempDaysVariable = liftGasVariable
                    liftGasVariable = dbProfile.LiftGas.Cumulative(columnCounter)
                    If columnCounter = 0 Then
                        dbProfile.LiftGas.Cumulative(columnCounter) = 0
                    Else
                        ' Cumulative lift gas grows by the previous point's rate times the
                        ' operating days in the interval. For example, a rate of 5 over 10
                        ' operating days adds 50.
                        dbProfile.LiftGas.Cumulative(columnCounter) = dbProfile.LiftGas.Cumulative(columnCounter - 1) + tempDaysVariable * (dbProfile.CumulativeOperatingDays(columnCounter) - dbProfile.CumulativeOperatingDays(columnCounter - 1))
                    End If
                    dbProfile.TotalGas.Cumulative(columnCounter) = dbProfile.ProdGas.Cumulative(columnCounter) + dbProfile.LiftGas.Cumulative(columnCounter)
                    dbProfile.Liquid.Cumulative(columnCounter) = dbProfile.Oil.Cumulative(columnCounter) + dbProfile.Water.Cumulative(columnCounter)
                Next columnCounter
                ' The last point cannot be reached inside the loop. liftGasVariable still holds
                ' the rate from index highDateIndex - 1, which is used for the final interval.
                dbProfile.LiftGas.Cumulative(highDateIndex) = dbProfile.LiftGas.Cumulative(highDateIndex - 1) + liftGasVariable * (dbProfile.CumulativeOperatingDays(highDateIndex) - dbProfile.CumulativeOperatingDays(highDateIndex - 1))
                dbProfile.TotalGas.Cumulative(highDateIndex) = dbProfile.ProdGas.Cumulative(highDateIndex) + dbProfile.LiftGas.Cumulative(highDateIndex)
                dbProfile.Liquid.Cumulative(highDateIndex) = dbProfile.Oil.Cumulative(highDateIndex) + dbProfile.Water.Cumulative(highDateIndex)
                dbProfile.UserDefinedFluid.Cumulative(highDateIndex) = 0
            Next

            'handle duplicate dates.  In the LTP, if you change one variable and the dates, rerun the LTP with the same variable, but change it
            'to the original data.  This code essentially resets the LTP to the simulation data to ensure that duplicate dates don't rear their
            'ugly head in the LTP.  Remember, you can always alter the dates if you decide to go forward with the LTP in its simulation incarnation.
            If datesChanged Then
                ' Each profile is replaced by a copy with its duplicate dates removed, and the
                ' whole list is swapped into m_DBProfiles.
                Dim dbProfileWithoutDuplicateDates As New List(Of DatabaseProductionProfile)
                For Each dbProfile In DBProfiles
                    dbProfileWithoutDuplicateDates.Add(dbProfile.GetProfileWithDuplicateDatesRemoved)
                Next
                m_DBProfiles = dbProfileWithoutDuplicateDates
            End If
            dataLoadSuccessful = True
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Reads one header block of four rows (keywords, units, multipliers and entity names) and then
    ''' one data row per date. Values are scaled and stored in the matching profile arrays. Returns
    ''' False when no column in the block belongs to a selected entity, and then reads no data rows.
    ''' </summary>
    Private Function ReadRSMDataBlock(ByVal varNameLine As String, ByRef RSMreader As StreamReader, ByVal RSMDates() As DateTime) As Boolean
        Dim varNameParts() As String
        Dim unitsParts() As String
        Dim columnMultipliers() As String
        Dim entityNames() As String
        Dim valueParts() As String
        Dim columnCounter As Integer
        Dim ConversionFactors() As Double
        Dim skipKeywords As Integer = -1
        Dim lineCounter As Integer
        Dim newLine As String
        Dim value As Double
        Dim profileToUpdate As DatabaseProductionProfile

        ' The keyword line has already been read by the caller. The next three lines are consumed
        ' here, which moves the shared reader forward.
        varNameParts = ParseLine(varNameLine)
        unitsParts = ParseLine(RSMreader.ReadLine)
        columnMultipliers = ParseLine(RSMreader.ReadLine)
        entityNames = ParseLine(RSMreader.ReadLine)
        ReDim ConversionFactors(varNameParts.Length - 1)

        For columnCounter = 0 To UBound(varNameParts)
            If VarNameExists(varNameParts(columnCounter), True) Then
                ' A multiplier cell that is not empty and does not start with "*" holds the entity
                ' name, and it overrides the name row.
                If Len(columnMultipliers(columnCounter)) > 0 AndAlso columnMultipliers(columnCounter).StartsWith("*") = False Then
                    entityNames(columnCounter) = columnMultipliers(columnCounter)
                End If
                ' Field keywords are mapped to their well equivalents and given the entity
                ' "Field", with FPR becoming WBHP. For example, FOPT becomes WOPT for the Field
                ' profile.
                If varNameParts(columnCounter).StartsWith("F") Then
                    If varNameParts(columnCounter) = "FPR" Then
                        varNameParts(columnCounter) = "WBHP"
                    Else
                        varNameParts(columnCounter) = "W" & varNameParts(columnCounter).Remove(0, 1)
                    End If
                    entityNames(columnCounter) = "Field"
                End If
                ' Group keywords are renamed to the well form in the same way, but keep their own
                ' entity name.
                If varNameParts(columnCounter).StartsWith("G") Then
                    varNameParts(columnCounter) = "W" & varNameParts(columnCounter).Remove(0, 1)
                End If

                ' Columns for unselected entities or unknown keywords are blanked, and every later
                ' step skips blank columns.
                If selectedEntityNames.Contains(entityNames(columnCounter)) Then
                    ConversionFactors(columnCounter) = GetConversionFactor(varNameParts(columnCounter), unitsParts(columnCounter), columnMultipliers(columnCounter))
                    ' Remembers the first kept column, whose numeric cell marks the first data row
                    ' below.
                    If skipKeywords = -1 Then skipKeywords = columnCounter
                Else
                    varNameParts(columnCounter) = ""
                End If
            Else
                varNameParts(columnCounter) = ""
            End If
        Next

        If skipKeywords = -1 Then
            Return False
        End If
        ' Rows are skipped until the first kept column holds a number, which passes over any extra
        ' header lines.
        Do Until RSMreader.Peek < 0
            valueParts = ParseLine(RSMreader.ReadLine)
            If skipKeywords <= UBound(valueParts) AndAlso IsNumeric(valueParts(skipKeywords)) Then
                Exit Do
            End If
        Loop
        If RSMreader.Peek < 0 Then
            Throw New ApplicationException("FUTURES failed to find valid data in the RSM file.")
        End If
        ' ProfileArrays is not used in the loop below.
        Dim ProfileArrays(UBound(varNameParts)) As Double
        ' Exactly one data row is read for each date from GetRSMDates, so every block must have at
        ' least as many rows as the date axis.
        For lineCounter = 0 To UBound(RSMDates)
            For columnCounter = 0 To UBound(varNameParts)
                If Len(varNameParts(columnCounter)) > 0 Then
                    profileToUpdate = GetDBProfileByEntityName(entityNames(columnCounter))
                    If profileToUpdate IsNot Nothing Then
                        ' A non-numeric cell is treated as 0, but only on the first data row.
                        If lineCounter = 0 AndAlso IsNumeric(valueParts(columnCounter)) = False Then valueParts(columnCounter) = CStr(0)
                        value = ConversionFactors(columnCounter) * ftCDbl(valueParts(columnCounter))
                        ' Rates are stored in cumulative slots: WGLIR goes into LiftGas and WOPR
                        ' into UserDefinedFluid, and GetRSMData converts both afterwards.
                        Select Case varNameParts(columnCounter)
                            Case "WOPT"
                                profileToUpdate.Oil.Cumulative(lineCounter) = value
                            Case "WGPT"
                                profileToUpdate.ProdGas.Cumulative(lineCounter) = value
                            Case "WWPT"
                                profileToUpdate.Water.Cumulative(lineCounter) = value
                            Case "WGIT"
                                profileToUpdate.InjectionGas.Cumulative(lineCounter) = value
                            Case "WWIT"
                                profileToUpdate.InjectionWater.Cumulative(lineCounter) = value
                            Case "WBHP"
                                profileToUpdate.ReservoirOrInPressure(lineCounter) = value
                            Case "WTHP"
                                profileToUpdate.OutPressure(lineCounter) = value
                            Case "WGLIR"
                                profileToUpdate.LiftGas.Cumulative(lineCounter) = value
                            Case "WOPR"
                                profileToUpdate.UserDefinedFluid.Cumulative(lineCounter) = value
                        End Select
                    End If
                End If
            Next columnCounter
            ' At the end of the file the previous row's cells are kept, so any remaining dates
            ' repeat the last values.
            newLine = RSMreader.ReadLine
            If newLine IsNot Nothing Then
                valueParts = ParseLine(newLine)
            End If
        Next lineCounter
        Return True
    End Function
    ''' <summary>
    ''' With exactMatch, only whole-keyword equality counts. Otherwise a line containing any keyword
    ''' as a substring counts, which is how GetRSMData spots header lines.
    ''' </summary>
    Private Function VarNameExists(ByVal lineToSearch As String, ByVal exactMatch As Boolean) As Boolean
        Dim validVars() As String = {"WOPT", "WGPT", "WWPT", "WGIT", "WWIT", _
                    "WBHP", "WTHP", "WGLIR", "FOPT", "FGPT", "FWPT", "FGIT", "FWIT", "FPR", "FGLIR", _
                    "GOPT", "GGPT", "GWPT", "GGIT", "GWIT", "WOPR", "GOPR"}
        Dim validVar As String
        For Each validVar In validVars
            If exactMatch Then
                If lineToSearch = validVar Then
                    Return True
                End If
            Else
                If lineToSearch.Contains(validVar) Then
                    Return True
                End If
            End If
        Next
        Return False

    End Function


    ''' <summary>
    ''' The second character of the keyword selects the quantity: G for gas, O or W for oil and
    ''' water, anything else for pressure. The factor stays 1 when the units cell holds the named
    ''' unit, and a fixed factor is used otherwise.
    ''' </summary>
    Private Function GetConversionFactor(ByVal varName As String, ByVal unitsName As String, ByVal multString As String) As Double
        Dim conversionFactor As Double = 1
        Select Case varName.Chars(1)
            Case "G"c
                If unitsName <> "MSCF" And unitsName <> "MSCF/DAY" Then
                    conversionFactor = 0.035315
                End If
            Case "O"c, "W"c
                If unitsName <> "STB" And unitsName <> "STB/DAY" Then
                    conversionFactor = 6.2898224
                End If
            Case Else
                If unitsName <> "PSIA" Then
                    conversionFactor = 14.503774
                End If
        End Select
        ' A power-of-ten multiplier scales the factor further. For example, "WOPT" in "STB" with
        ' "*10**3" gives 1000. Any other cell, including an entity name, leaves the factor
        ' unchanged.
        Select Case multString
            Case "*10**3"
                conversionFactor *= 1000
            Case "*10**6"
                conversionFactor *= 1000000
            Case "*10**9"
                conversionFactor *= 1000000000
            Case "*10**12"
                conversionFactor *= 1000000000000
            Case Else
                'do nothing
        End Select
        Return conversionFactor
    End Function


    ''' <summary>
    ''' Scans the whole file and returns the unique entity names under WOPT or GOPT headers, in the
    ''' order they first appear, with "Field" first if an FOPT line comes before them.
    ''' </summary>
    Private Function GetRSMEntityNames(ByVal RSMFileName As String) As System.Collections.Specialized.StringCollection
        Dim reader As StreamReader, lineFromRSM As String
        Dim valueParts() As String, columnMultipliers() As String, entityNames() As String
        Dim ename As String
        Dim columnCounter As Integer
        Dim resultNames As New System.Collections.Specialized.StringCollection
        Dim first As Boolean

        reader = New StreamReader(RSMFileName)

        ' The flag makes sure "Field" is added at most once, however many lines contain FOPT.
        first = True
        Do Until reader.Peek < 0
            lineFromRSM = reader.ReadLine
            If first AndAlso lineFromRSM.Contains("FOPT") Then
                resultNames.Add("Field")
                first = False
            End If
            ' For a header line, the units row is read and discarded, then the multiplier and name
            ' rows are parsed, so the outer loop continues after the header.
            If lineFromRSM.Contains("WOPT") Or lineFromRSM.Contains("GOPT") Then
                valueParts = ParseLine(lineFromRSM)
                lineFromRSM = reader.ReadLine
                columnMultipliers = ParseLine(reader.ReadLine)
                entityNames = ParseLine(reader.ReadLine)
                For columnCounter = 0 To UBound(valueParts)
                    If valueParts(columnCounter) = "WOPT" Or valueParts(columnCounter) = "GOPT" Then
                        ' The same rule as ReadRSMDataBlock: a multiplier cell that is not a "*"
                        ' factor holds the entity name.
                        If Len(columnMultipliers(columnCounter)) > 0 AndAlso columnMultipliers(columnCounter).StartsWith("*") = False Then
                            ename = columnMultipliers(columnCounter)
                        Else
                            ename = entityNames(columnCounter)
                        End If
                        ' StringCollection.Contains is case-sensitive, so names differing only in
                        ' case are listed separately.
                        If resultNames.Contains(ename) = False Then resultNames.Add(ename)
                    End If
                Next columnCounter
            End If
        Loop
        reader.Close()

        Return resultNames
    End Function

    ''' <summary>
    ''' The form is created for the Simulation data source type. The layout stays Unknown and
    ''' selectedEntityNames stays empty until a file is validated and an import is run.
    ''' </summary>
    Public Sub New()
        MyBase.New(DataSourceTypes.Simulation)
        InitializeComponent()
        ApplyOSFont(Me)
        AddHandler RSMTextBox.KeyDown, AddressOf RevertToPreviousEntry
        m_RSMformatType = RSMformatTypes.Unknown
        selectedEntityNames = New System.Collections.Specialized.StringCollection
        sourceUnitsFrame.Visible = False
        TypeOfDataFrame.Visible = False
    End Sub
#End Region

End Class
