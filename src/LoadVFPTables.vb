' Imports a Visual FoxPro (VFP) tubing or pipeline table from one or more text files into a
' pipeline item in a database. The browse handlers collect the source file names, the target
' database and the pipeline name. OK runs LoadVfpData on a worker thread and waits for it to
' finish. For each file, LoadVfpData gets or replaces the pipeline with GetDBPipe and cuts the
' text into '/'-terminated records with ReadTextFile. It then reads axis values with ReadXiValues
' and fills the flat pressure matrix with ReadYValues. The table type and the target pipeline live
' in fields that this chain shares, so they are reset before each file.
Imports System.IO
Imports System.Text
Imports System.Threading
Imports EvvezoTaskDialog
Imports EvvezoDropdownBrowseMRU
Imports System.ComponentModel

Friend Class LoadVFPTables

    ''' <summary>
    ''' Pipeline being filled for the current file; LoadVfpData sets it, GetConversionFactors and
    ''' ReadYValues consult it, and OKButton_Click raises the database update event through it
    ''' afterwards.
    ''' </summary>
    Private DbPipelineForSubmission As DatabasePipeline
    ''' <summary>
    ''' Set by ReadTextFile from the first VFPPROD or VFPINJ keyword; it must be Unknown before each
    ''' file is read, or the keyword scan would treat every line as data.
    ''' </summary>
    Private VFPTableType As DatabasePipeline.VFPTableTypes
    ''' <summary>
    ''' A length of one means single-file mode, where the name comes from the text box at load time;
    ''' a greater length holds every file from a multi-selection.
    ''' </summary>
    Private m_TextFileNames(0) As String
    ''' <summary>
    ''' Written by the worker thread and read by OKButton_Click only after Join, so no success
    ''' message appears when loading failed.
    ''' </summary>
    Private m_LoadVfpDataWasSuccessful As Boolean

#Region " Open File Button Click "
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        FormTools.ApplyOSFont(Me)
        fMainForm.SetHelpTopicID(Me, 1028)

        'Add any initialization after the InitializeComponent() call.
        DatabaseBrowseControl.Initialize("Databases", ftrBrowserMode.Open, "")
        ' The pipeline picker saves into the folder remembered for pipeline saves, and stays
        ' disabled until a database address resolves (see DatabaseBrowseControl_EntryChanged).
        PipelineBrowseControl.Initialize(ftrBrowserMode.SaveAs, "", FUTUREDatabase.RecentFolderTypes.SavePipeline, EvvezoBrowser.TypesToOpen.Pipelines, False)

    End Sub

    Private Sub browseTextFileButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles browseTextFileButton.Click
        Dim VFPOpenFileDialog As OpenFileDialog
        Dim iCount As Integer, i As Integer
        Try
            Utilities.SetMicePointers(Cursors.WaitCursor)
            VFPOpenFileDialog = New FutureOpenFileDialog("VFPDirectory").OFD
            VFPOpenFileDialog.Multiselect = True
            VFPOpenFileDialog.FileName = ""
            VFPOpenFileDialog.Title = "Specify the file(s) containing the VFP table(s)"
            VFPOpenFileDialog.CheckFileExists = True
            If VFPOpenFileDialog.ShowDialog(fMainForm) = Windows.Forms.DialogResult.OK Then
                ' The default pipeline name is derived here, from the first selected file, before
                ' the text box may be replaced by the multiple-selection placeholder below.
                If My.Computer.FileSystem.FileExists(VFPOpenFileDialog.FileName) Then
                    VFPFileNameTextBox.Text = VFPOpenFileDialog.FileName
                    TryToSupplyDefaultForPipelineName()
                End If
            Else
                Exit Sub
            End If
            iCount = VFPOpenFileDialog.FileNames.Count
            ' With several files, each pipeline is later named after its own file inside the
            ' chosen folder. With one file, the array shrinks back to a single slot that
            ' LoadVfpData fills from the text box.
            If iCount > 1 Then
                ReDim m_TextFileNames(iCount - 1)
                For i = 0 To iCount - 1
                    m_TextFileNames(i) = VFPOpenFileDialog.FileNames(i)
                Next
                VFPFileNameTextBox.Text = "<Multiple selection>"
            Else
                ReDim m_TextFileNames(0)
            End If
            VFPOpenFileDialog = Nothing
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            Utilities.SetMicePointers(Cursors.Default)
        End Try
    End Sub

    Private Sub DatabaseBrowseControl_EntryChanged(sender As Object, e As EventArgs) Handles DatabaseBrowseControl.EntryChanged
        Try
            ' An address that resolves to no database leaves the pipeline picker disabled, so no
            ' pipeline can be named against a missing database.
            Dim db As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(DatabaseBrowseControl.Text)
            If db IsNot Nothing Then
                PipelineBrowseControl.Enabled = True
                PipelineBrowseControl.SetDatabase(db)
            Else
                PipelineBrowseControl.Enabled = False
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
            PipelineBrowseControl.Enabled = False
        End Try
    End Sub

    Private Sub LoadVFPTables_Load(eventSender As Object, eventArgs As EventArgs) Handles Me.Load
        Try
            Dim m As Model = fMainForm.GetActiveModel(True)
            ' Prefills the database from the active model when there is one; any failure is
            ' ignored and the field keeps its value.
            If m?(False) IsNot Nothing Then
                DatabaseBrowseControl.Text = m(False).Database.Address
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns a fresh pipeline object for the long name. An existing item of another type raises
    ''' an error. An existing pipeline is deleted and recreated only after the user confirms;
    ''' declining raises an error that stops the whole import.
    ''' </summary>
    Private Function GetDBPipe(ByVal db As FUTUREDatabase, ByVal dbPipeLongName As String) As DatabasePipeline
        If Len(dbPipeLongName) = 0 Then
            Throw New ApplicationException("Please specify a valid pipeline name for the imported data.")
        End If
        GetDBPipe = db.DatabasePipelineFromLongName(dbPipeLongName, False)
        If GetDBPipe Is Nothing Then
            GetDBPipe = New DatabasePipeline(db, dbPipeLongName)
        Else
            If GetDBPipe.DatabaseItemType <> "Pipeline" Then
                Throw New FUTUREException(String.Format("'{0}' exists in the database but is not a Pipeline file.", dbPipeLongName))
            Else
                If EvvezoMessageBox.Show("Are you sure you want to overwrite the existing pipeline?", "Confirm Overwrite", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    GetDBPipe.DeleteFromDatabase()
                Else
                    Throw New FUTUREException("Please specify a different pipeline name or folder in the database.")
                End If
                GetDBPipe = New DatabasePipeline(db, dbPipeLongName)
            End If
        End If
        If GetDBPipe Is Nothing Then
            Throw New FUTUREException(String.Format("Error encountered while creating '{0}'.", dbPipeLongName))
        End If
    End Function

    Private Function ReadTextFile(ByVal VFPFilename As String) As String()
        ' The whole file is read at once; an empty file is rejected before any parsing.
        Dim sb As New StringBuilder(File.ReadAllText(VFPFilename))
        Dim LineArray() As String
        Dim linebuffer As String
        Dim pos As Integer
        If sb.Length = 0 Then
            Throw New ApplicationException("'" & VFPFilename & "' contains no data.")
        End If
        ' Line feeds become carriage returns so that Windows, Unix and old Mac line endings all
        ' split on one character. Empty pieces from CR LF pairs are harmless because they append
        ' only blanks.
        sb.Replace("" & vbLf, "" & vbCr)
        sb.Replace("" & vbTab, " ")
        LineArray = Split(sb.ToString, vbCr)
        sb.Clear()

        For i As Integer = 0 To UBound(LineArray)
            linebuffer = LineArray(i).ToUpper
            linebuffer = linebuffer.Replace("" & vbCr, "")
            linebuffer = linebuffer.Trim
            ' Everything after '--' is a comment and is dropped. Text after the first '/' on a
            ' line is cut away too, leaving the '/' itself as the record terminator.
            pos = linebuffer.IndexOf("--")
            If pos > -1 Then linebuffer = linebuffer.Remove(pos)
            pos = linebuffer.IndexOf("/")
            If pos > -1 AndAlso pos < (linebuffer.Length - 1) Then linebuffer = linebuffer.Remove(pos + 1)
            ' Lines before the first VFPPROD or VFPINJ keyword are skipped. The keyword line sets
            ' the table type and keeps whatever follows the keyword, such as table number and
            ' units.
            If VFPTableType = DatabasePipeline.VFPTableTypes.Unknown Then
                If linebuffer.StartsWith("VFPPROD") Then
                    VFPTableType = DatabasePipeline.VFPTableTypes.Prod
                    linebuffer = linebuffer.Replace("VFPPROD", "")
                    sb.Append(" " & linebuffer)
                ElseIf linebuffer.StartsWith("VFPINJ") Then
                    VFPTableType = DatabasePipeline.VFPTableTypes.Inj
                    linebuffer = linebuffer.Replace("VFPINJ", "")
                    sb.Append(" " & linebuffer)
                End If
            Else
                'VFPPROD or VFPINJ encountered so end
                If (linebuffer.StartsWith("VFPPROD") Or linebuffer.StartsWith("VFPINJ")) Then Exit For
                ' Lines are joined with spaces into one stream, so a record may span several lines
                ' and only '/' separates records.
                sb.Append(" " & linebuffer)
            End If
        Next
        'MELPredictor currently insists on something being in the VFP text file....even if its just a dash.
        'MELPredictor also insists that the VFP text contains nothing more than the '/' mark at the end of the data.
        'MELPredictor does NOT accept any other type of comment marker.
        If (sb.Length = 0 Or VFPTableType = DatabasePipeline.VFPTableTypes.Unknown) Then Throw New ApplicationException("'" & VFPFilename & "' does not contains any valid VFPPROD or VFPINJ data.")
        ' Splitting on '/' gives record 0 as the header after the keyword, records 1 to 5 as axis
        ' values, and the pressure rows after them.
        ReadTextFile = Split(sb.ToString, "/")
    End Function

    ''' <summary>
    ''' Element 0 is never set and the axes use elements 1 to 5. A header mentioning METRIC takes
    ''' the pipeline's metric-to-field factors; otherwise each factor is 1, leaving values
    ''' unchanged.
    ''' </summary>
    Private Function GetConversionFactors(ByVal linebuffer As String) As Double()
        Dim cf(5) As Double
        If linebuffer.ToUpper.Contains("METRIC") Then
            cf = DbPipelineForSubmission.GetMetricToFieldConversionFactors()
        Else
            For i As Integer = 1 To 5
                cf(i) = 1
            Next
        End If
        Return cf
    End Function

    ''' <summary>
    ''' Every numeric word is scaled and added, so the count returned equals the number of axis
    ''' points. Blank words from repeated spaces fail IsNumeric and are skipped.
    ''' </summary>
    Private Function ReadXiValues(ByVal linebuffer As String, ByVal conversionFactor As Double, ByRef XiValuesCollection As List(Of Double)) As Integer
        Dim Wordsbuf() As String
        Dim i As Integer
        Dim count As Integer = 0

        XiValuesCollection.Clear()
        Wordsbuf = linebuffer.Split(" "c)
        For i = 0 To Wordsbuf.GetUpperBound(0)
            If IsNumeric(Wordsbuf(i)) Then
                count += 1
                XiValuesCollection.Add(conversionFactor * ftCDbl(Wordsbuf(i)))
            End If
        Next
        Return count
    End Function

    ''' <summary>
    ''' For five-axis tables the first four numbers of a record are indices and the rest are
    ''' pressures. For THP/FLO tables only the first number is an index. Asterisk repeats are
    ''' expanded first, so each repeated value takes its own slot.
    ''' </summary>
    Private Sub ReadYValues(ByVal linebuffer As String, ByVal conversionFactor As Double, ByVal NumOfPointsVector() As Integer, ByRef inletPressValues() As Double)
        Dim Wordsbuf() As String
        Dim i As Integer
        Dim count As Integer = 0
        Dim pos As Integer, IndexThp As Integer, IndexWfr As Integer, IndexGfr As Integer, IndexAlq As Integer

        Wordsbuf = ExpandAsterisksInEclipseFormat(linebuffer.Split(" "c))

        For i = 0 To UBound(Wordsbuf)
            If IsNumeric(Wordsbuf(i)) Then
                count += 1
                If Not DbPipelineForSubmission.IsFunctionOfThpAndFloOnly Then
                    If (count > 4) Then
                        inletPressValues(count + pos) = conversionFactor * ftCDbl(Wordsbuf(i))
                    Else
                        Select Case count
                            Case 1
                                IndexAlq = CInt(Wordsbuf(i))
                            Case 2
                                IndexGfr = CInt(Wordsbuf(i))
                            Case 3
                                IndexWfr = CInt(Wordsbuf(i))
                            Case 4
                                IndexThp = CInt(Wordsbuf(i))
                                ' Offset of the row's first value minus 5, because the first value
                                ' arrives with count 5. Example with NumOfPointsVector 1 to 4 = 3,
                                ' 2, 2, 2 and indices Alq 1, Gfr 2, Wfr 1, Thp 2: pos = 1*3*2*2*2
                                ' + 0 + 1*3*2 + 0 - 5 = 25, so values 5 to 7 land in slots 30 to
                                ' 32.
                                pos = (IndexThp - 1) * NumOfPointsVector(1) * NumOfPointsVector(2) * NumOfPointsVector(3) * NumOfPointsVector(4) + (IndexWfr - 1) * NumOfPointsVector(1) * NumOfPointsVector(2) * NumOfPointsVector(3) + (IndexGfr - 1) * NumOfPointsVector(1) * NumOfPointsVector(2) + (IndexAlq - 1) * NumOfPointsVector(1) - 5
                        End Select
                    End If
                Else
                    If (count > 1) Then
                        inletPressValues(count + pos) = conversionFactor * ftCDbl(Wordsbuf(i))
                    Else
                        IndexThp = CInt(Wordsbuf(i))
                        ' Example with three FLO points and index 2: pos = (2-1)*3 - 2 = 1, so
                        ' values with count 2, 3 and 4 fill slots 3, 4 and 5, the second block of
                        ' three.
                        pos = (IndexThp - 1) * NumOfPointsVector(1) - 2
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' A word n*v becomes n copies of v; words without '*' pass through unchanged. A bare 'n*'
    ''' yields n empty words, which the IsNumeric check in ReadYValues skips.
    ''' </summary>
    Private Shared Function ExpandAsterisksInEclipseFormat(ByVal WordArray() As String) As String()
        'Eclipse format
        'E.g.:
        'ADEPTH
        '  21* 400 /
        '  21* 0.00E-03 0.16E-03 0.25E-03 /
        'PORORATX
        '  21* 1.000000 /
        'will produce : NTSFUN = 21 and TCOL = a list of 21 depths
        Dim NumWordsInvolvingAsterisks As Integer = WordArray.GetUpperBound(0)
        ' Counting starts at the upper bound, and each repeat adds n-1. Example: words 2, 3*5, 7
        ' give 2+2 = 4, an array of five: 2, 5, 5, 5, 7.
        Dim NumWordsExpandedTotal As Integer = NumWordsInvolvingAsterisks
        Dim NonAsterisksStrings(NumWordsInvolvingAsterisks) As String
        Dim NumOfConsecutiveWords(NumWordsInvolvingAsterisks) As Integer
        Dim k As Integer

        For tmi As Integer = 0 To NumWordsInvolvingAsterisks
            'Check if word contains asterisk
            Dim strSplitResults() As String = WordArray(tmi).Split("*"c)
            If strSplitResults.GetUpperBound(0) > 0 Then
                'This word contains an asterisk, must expand word
                NumOfConsecutiveWords(tmi) = CInt(strSplitResults(0))
                NonAsterisksStrings(tmi) = strSplitResults(1)
                NumWordsExpandedTotal += (NumOfConsecutiveWords(tmi) - 1)
            Else
                'No asterisk found
                NumOfConsecutiveWords(tmi) = 1
                NonAsterisksStrings(tmi) = WordArray(tmi)
            End If
        Next

        Dim ExpandedWordArray(NumWordsExpandedTotal) As String
        For i As Integer = 0 To NumWordsInvolvingAsterisks
            For tmi As Integer = 0 To NumOfConsecutiveWords(i) - 1
                ExpandedWordArray(k) = NonAsterisksStrings(i)
                k += 1
            Next
        Next

        ExpandAsterisksInEclipseFormat = ExpandedWordArray
    End Function

    Private Sub OKButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OKButton.Click
        Dim loadVFPTablesThread As Thread
        VFPTableType = DatabasePipeline.VFPTableTypes.Unknown
        Try
            Utilities.SetMicePointers(Cursors.WaitCursor)
            ' The worker uses the culture created from an empty name, so numbers in the file parse
            ' the same way whatever the user's regional settings. Join keeps the UI thread waiting
            ' until the import ends.
            loadVFPTablesThread = New Thread(AddressOf LoadVfpData) With {.CurrentCulture = Globalization.CultureInfo.CreateSpecificCulture("")}
            loadVFPTablesThread.Start()
            loadVFPTablesThread.Join()
            If m_LoadVfpDataWasSuccessful = False Then Exit Sub
            ' The message uses the text box name for one file and the file count for a
            ' multi-selection.
            If m_TextFileNames.Count = 1 Then
                EvvezoMessageBox.Show("'" & VFPFileNameTextBox.Text & "' successfully imported to '" & PipelineBrowseControl.Text & "'.", "Load VFP Table", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                EvvezoMessageBox.Show(m_TextFileNames.Count.ToString & " tubing/pipeline tables successfully imported.", "Load VFP Table", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' The database is told to refresh its views only after every file has been written.
            DbPipelineForSubmission.Database.RaiseGuiNeedsUpdatingEvent(Me)
            VFPFileNameTextBox.Text = ""
            PipelineBrowseControl.Text = ""
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            Utilities.SetMicePointers(Cursors.Default)
        End Try
    End Sub

    Private Sub LoadVfpData()
        Dim NumOfPointsVector(5) As Integer
        Dim ConversionFactors(5) As Double
        Dim tmLists(5) As List(Of Double)
        Dim BHPMatrix() As Double
        Dim i, j, k As Integer
        Dim TextFilenames() As String
        Dim DBPipeName As String
        Dim dbFolderName As String = ""
        Dim fileinfo As IO.FileInfo

        Try
            m_LoadVfpDataWasSuccessful = False
            ' The database address must name an existing file before it is resolved into a
            ' database object.
            If Not My.Computer.FileSystem.FileExists(DatabaseBrowseControl.Text) Then
                Throw New FUTUREException("Please specify a valid database where the data will be stored.")
            End If
            Dim db As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(DatabaseBrowseControl.Text)
            If db Is Nothing Then
                Throw New FUTUREException(String.Format("Error encountered while opening database file '{0}'.", DatabaseBrowseControl.Text))
            End If
            If m_TextFileNames.Count = 1 Then
                m_TextFileNames(0) = VFPFileNameTextBox.Text
            Else
                ' In multi-file mode the pipeline field names an item whose folder receives one
                ' pipeline per file, called after that file's name.
                Dim dbFolder As Folder = db.DatabaseFolderFromLongNameOfItemWithin(PipelineBrowseControl.Text)
                If dbFolder Is Nothing Then
                    Throw New FUTUREException("Need to choose suitable directory within FUTURES database")
                Else
                    dbFolderName = dbFolder.LongName & "\"
                End If
            End If
            For filenameIndex As Integer = 0 To m_TextFileNames.Count - 1
                Dim TextFilename As String
                ' Table type is reset for each file, because ReadTextFile only detects it while it
                ' is Unknown.
                VFPTableType = DatabasePipeline.VFPTableTypes.Unknown
                If m_TextFileNames.Count = 1 Then
                    DBPipeName = PipelineBrowseControl.Text
                    TextFilename = VFPFileNameTextBox.Text
                Else
                    TextFilename = m_TextFileNames(filenameIndex)
                    fileinfo = My.Computer.FileSystem.GetFileInfo(TextFilename)
                    DBPipeName = dbFolderName & fileinfo.Name
                End If
                If Not My.Computer.FileSystem.FileExists(TextFilename) Then
                    Throw New FUTUREException(String.Format("'{0}' does not exist.", TextFilename))
                End If
                ' GetDBPipe may delete an existing pipeline before this file has been parsed.
                DbPipelineForSubmission = GetDBPipe(db, DBPipeName)
                TextFilenames = ReadTextFile(TextFilename)

                '''''''Establish variable types
                DbPipelineForSubmission.ReadVFPVariableTypes(TextFilenames(0), VFPTableType)

                '''''''Read unit conversions, Xi values and Yi values
                ConversionFactors = GetConversionFactors(TextFilenames(0))
                ' j becomes the product of the axis point counts, which is the size of the flat
                ' pressure matrix. Example: 3, 2, 2, 2, 2 points give 48 slots.
                j = 1
                Dim loopLimit As Integer
                If DbPipelineForSubmission.IsFunctionOfThpAndFloOnly Then
                    loopLimit = 2
                Else
                    loopLimit = 5
                End If
                ' Axis records are taken in file order: record 1 is FLO, 2 is THP, and for full
                ' tables 3 to 5 are WFR, GFR and ALQ.
                For i = 1 To loopLimit
                    tmLists(i) = New List(Of Double)
                    NumOfPointsVector(i) = ReadXiValues(TextFilenames(i), ConversionFactors(i), tmLists(i))
                    j *= NumOfPointsVector(i)
                Next

                ReDim BHPMatrix(j - 1)
                ' Pressure rows hold one value per FLO point. A THP/FLO table has one row per THP
                ' value in records 3 onwards; a full table has total/NFLO rows from record 6
                ' onwards. Example: 48/3 = 16 rows in records 6 to 21.
                If DbPipelineForSubmission.IsFunctionOfThpAndFloOnly Then
                    j = 3
                    k = NumOfPointsVector(2) + 2
                Else
                    k = CInt(j / NumOfPointsVector(1) + 5)
                    j = 6
                End If
                For i = j To k
                    ' Pressure rows reuse factor 2, the THP factor, since both axes are pressures.
                    ReadYValues(TextFilenames(i), ConversionFactors(2), NumOfPointsVector, BHPMatrix)
                Next

                With DbPipelineForSubmission
                    .LoadedFromAddress = Trim(TextFilename)
                    .FLO_values = tmLists(1).ToArray
                    .THP_values = tmLists(2).ToArray
                    If Not .IsFunctionOfThpAndFloOnly Then
                        .WFR_values = tmLists(3).ToArray
                        .GFR_values = tmLists(4).ToArray
                        .ALQ_values = tmLists(5).ToArray
                    End If
                    .BHP_values = BHPMatrix
                    ' Each file's pipeline is written before the next file starts, so an error on
                    ' a later file leaves earlier imports saved.
                    .WritePropertiesToDatabase()
                End With
            Next
            m_LoadVfpDataWasSuccessful = True
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

#End Region

    Private Sub VFPFileNameTextBox_Validating(sender As Object, e As CancelEventArgs) Handles VFPFileNameTextBox.Validating
        Try
            ' Typing a name replaces a multi-selection with single-file mode; the placeholder text
            ' itself keeps the selected list.
            If VFPFileNameTextBox.Text = "<Multiple selection>" Then Exit Sub
            ReDim m_TextFileNames(0)
            TryToSupplyDefaultForPipelineName()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the pipeline field only when it is blank. The default is the database's recent
    ''' pipeline-save folder, followed by a backslash and the VFP file's name. If no such folder
    ''' exists, the bare file name is used.
    ''' </summary>
    Private Sub TryToSupplyDefaultForPipelineName()
        Dim pipeFilename As String
        Dim pipeDatabase As FUTUREDatabase
        Dim pipePathWithFilename As String
        Dim pipeRecentDir As Folder
        If String.IsNullOrWhiteSpace(PipelineBrowseControl.Text) Then
            pipeFilename = Path.GetFileName(VFPFileNameTextBox.Text)
            If Not String.IsNullOrWhiteSpace(pipeFilename) Then
                pipeDatabase = FutureApp.FutureDatabaseFromAddress(DatabaseBrowseControl.Text)
                If pipeDatabase IsNot Nothing Then
                    pipeRecentDir = pipeDatabase.DatabaseFolderFromId(pipeDatabase.RecentFolderID(FUTUREDatabase.RecentFolderTypes.SavePipeline))
                    If pipeRecentDir IsNot Nothing Then
                        pipePathWithFilename = String.Format("{0}\", pipeRecentDir.LongName)
                    End If
                End If
                pipePathWithFilename = pipePathWithFilename & pipeFilename
                PipelineBrowseControl.Text = pipePathWithFilename
            End If
        End If
    End Sub

End Class
