' Resamples production profiles read from database runs and writes them into an Excel workbook
' through Syncfusion XlsIO, with an older SpreadsheetGear writer kept alongside. The constructor
' prepares the form controls. AddProfilesToCollection fills the shared m_ProfilesCollection, which
' the ProfilesCollection property exposes only after joining any background update thread.
' ResampleAndWriteToExcel is the entry point: it can run the work on an invariant-culture thread,
' takes dates from DatesToBeUsedForResampling and quantity rows from GetIncludedIndices, and hands
' both to the workbook writer. The writer lays out headers and one block per profile, and starts a
' new sheet when rows run out.
Imports System.Collections.ObjectModel
Imports System.Threading
Partial Public Class ResampleDataAndResultsForm
    Inherits FutureBaseModalForm

    ''' <summary>
    ''' Power-of-ten exponents for oil volumes, passed only to GetResampledTable_DEPRECATED together
    ''' with m_UnitSystem; they start at 0.
    ''' </summary>
    Private m_OilExpMult As Integer = 0
    Private m_GasExpMult As Integer = 0
    Private m_WaterExpMult As Integer = 0
    ''' <summary>
    ''' Data source of the forecasts drop-down, shown by CaseName; the control is bound to this same
    ''' list instance, so the field must not be replaced by a new list.
    ''' </summary>
    Private m_ListOfProfileRuns As New List(Of DatabaseRun)

    Sub New()
        ' m_initializing stays True until the last line of the constructor, so control events
        ' raised while the controls are filled in below can tell that setup is still running.
        m_initializing = True
        InitializeComponent()
        FormTools.ApplyOSFont(Me)
        With Me.forecastsDropDown
            .AllowSelectAll = True
            .ComboBoxMode = Syncfusion.WinForms.ListView.Enums.ComboBoxMode.MultiSelection
            .DelimiterChar = ", "
            .ShowToolTip = True
            .DropDownControl.ShowButtons = False
            .DisplayMember = "CaseName"
            .DataSource = m_ListOfProfileRuns
        End With
        Syncfusion.Windows.Forms.SkinManager.SetVisualStyle(Me.forecastsDropDown, "Office2019Colorful")
        m_initializing = True
        m_UnitSystem = New UnitsLabel(False)

        m_ProfilesCollection = New List(Of DatabaseProductionProfile)
        ' Column 0 of row 0 is made editable below so the start date seeded from the active model
        ' can be changed.
        UcDateIntervalStep1.dgvTimeStepCollection.Columns(2).HeaderText = "Interval length"
        UcDateIntervalStep1.dgvTimeStepCollection.Columns(4).Visible = False
        UcDateIntervalStep1.dgvTimeStepCollection(0, 0).ReadOnly = False
        Me.DatabaseBrowseControl.Initialize("Databases", ftrBrowserMode.Open, "")
        Me.ModelBrowseControl.Initialize(ftrBrowserMode.Open, "", FUTUREDatabase.RecentFolderTypes.OpenRun, EvvezoBrowser.TypesToOpen.All, False)
        Me.WellInfoSrcBrowse.Initialize(ftrBrowserMode.Open, "", FUTUREDatabase.RecentFolderTypes.ExportToExcel, EvvezoBrowser.TypesToOpen.Models, False)
        Me.DateDBBrowseControl.Initialize("Databases", ftrBrowserMode.Open, "")
        Me.DateModelBrowseControl.Initialize(ftrBrowserMode.Open, "", FUTUREDatabase.RecentFolderTypes.OpenRun, EvvezoBrowser.TypesToOpen.All, False)

        ' ActiveModel is read without an argument and with False, and both results must be
        ' non-null before the database address, model name and date range are copied into the
        ' controls; otherwise the browse boxes start empty.
        If Not Module1.FutureApp.ActiveModel Is Nothing AndAlso Not Module1.FutureApp.ActiveModel(False) Is Nothing Then
            Me.DatabaseBrowseControl.Text = Module1.FutureApp.ActiveModel(False).Database.Address
            Me.ModelBrowseControl.Text = Module1.FutureApp.ActiveModel(False).LongName
            Me.UcDateIntervalStep1.dgvTimeStepCollection(0, 0).Value = Module1.FutureApp.ActiveModel.StartDate
            Me.UcDateIntervalStep1.dgvTimeStepCollection(1, 0).Value = Module1.FutureApp.ActiveModel.EndDate

            Me.WellInfoSrcBrowse.Text = Me.ModelBrowseControl.Text
        Else
            Me.DatabaseBrowseControl.Text = ""
            Me.ModelBrowseControl.Text = ""
            Me.WellInfoSrcBrowse.Text = ""
        End If
        Me.DateDBBrowseControl.Text = ""
        Me.DateModelBrowseControl.Text = ""

        ' All three multiplier combos get the same five entries, so a selected index means the
        ' same power of a thousand for oil, gas and water.
        InitializeUnitComboboBox(OilMultComboBox)
        InitializeUnitComboboBox(GasMultComboBox)
        InitializeUnitComboboBox(WaterMultComboBox)

        OilMultComboBox.SelectedIndex = 0 '[10^0 or None (Bbl, McF or Stb)]
        GasMultComboBox.SelectedIndex = 1 ' 10^3, M (Mbbl, MMcf or Mstb)

        WaterMultComboBox.SelectedIndex = 0
        UpdateMultiplierEnabling()
        m_initializing = False
    End Sub
    ''' <summary>
    ''' Items are cleared before they are added, so calling this twice leaves five entries, not ten;
    ''' BeginUpdate and EndUpdate keep the list from repainting after each Add.
    ''' </summary>
    Private Sub InitializeUnitComboboBox(ByVal xComboBox As Windows.Forms.ComboBox)
        With xComboBox
            'Add blank line for multiplier to have no unit multiplication
            .BeginUpdate()
            With .Items
                .Clear()
                ' Index 0 is the blank entry, meaning no scaling; indices 1 to 4 follow in rising
                ' powers of a thousand as their labels show.
                .Add("")             ' no multiplier
                .Add("10^3, M or k")
                .Add("10^6, MM")
                .Add("10^9, B")
                .Add("10^12, T")
            End With
            .EndUpdate()
        End With
    End Sub

    Friend ReadOnly Property ProfilesCollection As ReadOnlyCollection(Of DatabaseProductionProfile)
        Get
            ' Any thread still refilling the collection is joined first, so callers never see a
            ' half-built list; a caller on that same thread would block here.
            If Not m_UpdatingProfilesCollectionThread Is Nothing Then
                'need First to update the profile collection from source database for new case thread
                m_UpdatingProfilesCollectionThread.Join()
            End If
            Return m_ProfilesCollection.AsReadOnly
        End Get
    End Property


    ''' <summary>
    ''' Walks a run tree depth first: a run with no sub-runs contributes one profile per chosen
    ''' entity, while a run with sub-runs contributes only through its non-Scenario children,
    ''' recursively.
    ''' </summary>
    Private Sub AddProfilesToCollection(ByVal dbRun As DatabaseRun)
        If dbRun.GetSubRuns.Count = 0 Then
            'read Only ProfileParameters from current run 
            Dim profileCount As Integer
            ' The SortedSet drops duplicate entity names and puts them in order, so each entity is
            ' read once per leaf run, in alphabetical order.
            Dim chosenEntities As New SortedSet(Of String)(Me.EntitiesListTable.GetChosenItemNames)
            For Each entity As String In chosenEntities
                'Create a new profile for our collection using the parameters specified by the user
                Dim thisProfile As DatabaseProductionProfile
                thisProfile = Module1.FutureApp.GetDatabaseProfile(dbRun, entity, True)
                ' Profiles with no data are counted in m_NumNoDataProfiles and left out of the
                ' collection, so the collection count plus that counter equals the number of
                ' entities read.
                If thisProfile.NoDataFound = True Then
                    Me.m_NumNoDataProfiles += 1
                Else
                    Me.m_ProfilesCollection.Add(thisProfile)
                End If
                profileCount += 1
                ' After every tenth profile the thread sleeps for 1 ms, giving other threads a
                ' chance to run during long reads; for 25 entities it sleeps twice.
                If profileCount = 10 Then
                    Thread.Sleep(1)
                    profileCount = 0
                End If
            Next
        Else
            For Each r As DatabaseRun In dbRun.GetSubRuns
                If r.RunType <> DatabaseRun.RunTypes.Scenario Then
                    ' recursive call to populate sub run profiles
                    AddProfilesToCollection(r)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes every profile as a block of rows under a seven-row header, filling sheets in turn and
    ''' opening a new one when the next block would pass the workbook's last row.
    ''' </summary>
    Friend Sub ResampleProductionProfilesAndWriteToExcelWorkbook(ByVal DestinationWorkBook As Syncfusion.XlsIO.IWorkbook,
                                                                 ByVal datesArray() As DateTime,
                                                                 ByVal IncludedIndices As List(Of Integer))

        ' The collection is rebuilt before use if its count no longer matches; reading
        ' ProfilesCollection then waits for that rebuild to finish.
        If Not Me.IsProfileCountConsistent Then
            Me.UpdateProfilesCollection()
        End If
        If ProfilesCollection.Count = 0 Then
            Exit Sub ' Nothing to resample and write. Exit without doing anything.
        End If
        Dim strSheetName As String = Me.DEFAULT_SHEETNAME '"FUTURE_Resampled_Data"

        Dim xMaxrow As Int32 = DestinationWorkBook.MaxRowCount
        Dim xMaxCol As Int32 = DestinationWorkBook.MaxColumnCount
        ' startRow begins past the last row, so for the first profile endRow is always greater
        ' than xMaxrow and the first sheet is created and given its header inside the loop.
        Dim startRow As Integer = xMaxrow + 10
        Dim WellInfoCols As Integer
        Dim NumberOfCategorisations As Integer
        ' Well information adds six fixed columns plus one per categorisation of ModelForWellInfo;
        ' with two categorisations WellInfoCols is 8.
        If WellInformationCheckBox.Checked Then
            WellInfoCols = 6
            If Not Me.ModelForWellInfo Is Nothing Then
                NumberOfCategorisations = Me.ModelForWellInfo.Categorisations.Count
                WellInfoCols += NumberOfCategorisations
            End If
        End If

        Dim lastDateCol As Integer
        Dim datesToUse() As DateTime 'Work out which dates to use (either passed in, or first entity's dates array)
        ' In transposed mode the dates run across row 7 from column 4, so the width depends on the
        ' date count; otherwise the selected quantities run across it.
        If Me.m_TransposeTable Then
            If Not datesArray Is Nothing Then
                datesToUse = datesArray
            Else
                datesToUse = Me.ProfilesCollection.First.DatesArray
            End If
            lastDateCol = 3 + datesToUse.Length
        Else
            lastDateCol = 3 + IncludedIndices.Count
        End If
        ' For example, 12 transposed dates give lastDateCol 15, and with 8 well-info columns
        ' lastCol is 24; the check fails only when that passes the workbook's column limit.
        Dim lastCol As Integer = 1 + lastDateCol + WellInfoCols
        If lastCol > xMaxCol Then
            Throw New FUTUREException("Too many dates to fit in a row in  .xlsx Worksheet. Try 'Dates in a Column' option or reduce the number of time-steps.")
        End If

        ' Must run before GetResampledProfileData, which is called for each profile below.
        SetConversionFactorsAndUnitStrings()


        Dim thisProfileData As ProfileData
        Dim ParentFieldCol, ParentReservoirCol, ParentNodeCol, ParentProjectCol, ParentProjectGroupCol, WellStartDateCol As Integer

        For Each thisProfile As DatabaseProductionProfile In Me.ProfilesCollection
            ' Passing Nothing for datesArray leaves the choice of dates to GetResampledProfileData
            ' for each profile.
            thisProfileData = Me.GetResampledProfileData(thisProfile, datesArray)

            ' Transposed blocks have one row per selected quantity; otherwise there is one row per
            ' resampled date.
            Dim numDataRows As Integer
            If Me.m_TransposeTable Then
                numDataRows = IncludedIndices.Count
            Else
                numDataRows = thisProfileData.Dates.Length
            End If
            Dim ColumnQuantityNames() As String = Me.GetProfileQuantitiesNamesArray

            ' DestinationWorkSheet, FullRange, and the parent and start-date column numbers are
            ' declared without a value, so as Visual Basic locals they keep their values from the
            ' previous pass; only a new sheet changes them.
            Dim endRow As Integer = startRow + numDataRows - 1

            Dim DestinationWorkSheet As Syncfusion.XlsIO.IWorksheet
            Dim FullRange As Syncfusion.XlsIO.IMigrantRange

            ' Rows 1 to 7 hold the header, so one profile needs 7 + numDataRows rows; a block that
            ' cannot fit even on a fresh sheet throws at once, and limits under 66000 rows get the
            ' .xls message.
            If 7 + numDataRows > xMaxrow Then
                'Then the dates in rows option has been chosen for a table that is too long for a worksheet, so throw exception
                If xMaxrow < 66000 Then
                    Throw New FUTUREException("Single profile is too big to fit into a .xls (Excel 97) WorkSheet. Try using a .xlsx or .xlsb Workbook")
                Else
                    Throw New FUTUREException("Single profile is too big to fit into a .xlsx Worksheet. Try reducing number of time-steps or contact Evvezo Ltd.")
                End If
            End If

            ' With a limit of 1,048,576 rows, a block from row 1,048,570 to 1,048,600 does not
            ' fit, so writing moves to a new sheet starting at row 8.
            If endRow > xMaxrow Then
                DestinationWorkSheet = ExcelUtilities.FindOrCreateXLSIOWorkSheet(DestinationWorkBook, strSheetName, True)
                FullRange = DestinationWorkSheet.MigrantRange
                startRow = 8
                endRow = startRow + numDataRows - 1
                ' The name is advanced only after the current sheet is found or created, so the
                ' next overflow asks for a different sheet.
                strSheetName = Utilities.NameIncrementedByOne(strSheetName)

                With DestinationWorkSheet
                    ' The three header strings go in vertically from A1, filling A1 to A3.
                    .ImportArray(Me.GetDataHeader, 1, 1, True)
                    .SetText(7, 1, "Run Name")
                    .SetText(7, 2, "Entity Name")
                    FullRange(7, 1, 7, lastCol).CellStyle.Font.Bold = True
                    .SetColumnWidth(1, 54.14)
                    .SetColumnWidth(2, 12)
                    For colCount As Integer = 4 To lastCol
                        .SetColumnWidth(colCount, 11)
                    Next
                    If Me.m_TransposeTable Then
                        .SetText(7, 3, "Flow Parameters")

                        ' Dates are stored as OLE Automation numbers with a date format, so Excel
                        ' treats them as dates and not as text.
                        FullRange(7, 4, 7, lastDateCol).NumberFormat = "d-mmm-yyyy"
                        .SetColumnWidth(3, 32)
                        For colCount As Integer = 4 To lastDateCol
                            .SetNumber(7, colCount, datesToUse(colCount - 4).ToOADate)
                        Next
                    Else
                        .SetText(7, 3, "Dates")
                        .SetColumnWidth(3, 14)
                        For colCount As Integer = 4 To lastDateCol
                            .SetText(7, colCount, ColumnQuantityNames(IncludedIndices(colCount - 4)))
                        Next
                    End If
                    If Me.WellInformationCheckBox.Checked Then
                        Dim thisColumn As Integer = lastDateCol
                        If Not Me.ModelForWellInfo Is Nothing Then
                            If Me.ModelForWellInfo.Categorisations.Count > 0 Then
                                For Each thisCat As String In Me.ModelForWellInfo.Categorisations
                                    thisColumn += 1
                                    .SetText(7, thisColumn, thisCat)
                                Next
                            End If
                        End If
                        ' Six well-info columns follow any categorisation columns; with no
                        ' categorisations ParentFieldCol is lastDateCol + 1.
                        ParentFieldCol = thisColumn + 1
                        ParentReservoirCol = thisColumn + 2
                        ParentNodeCol = thisColumn + 3
                        ParentProjectCol = thisColumn + 4
                        ParentProjectGroupCol = thisColumn + 5
                        WellStartDateCol = thisColumn + 6
                        .SetText(7, ParentFieldCol, "Parent Field Name")
                        .SetText(7, ParentReservoirCol, "Parent Reservoir Name")
                        .SetText(7, ParentNodeCol, "Parent Node Name")
                        .SetText(7, ParentProjectCol, "Parent Project Name")
                        .SetText(7, ParentProjectGroupCol, "Parent Project Group Name")
                        .SetText(7, WellStartDateCol, "Well Start Date")
                    End If
                End With
            End If

            ' Run and entity names are repeated on every row of the block so each row can stand
            ' alone when filtered or sorted.
            FullRange(startRow, 1, endRow, 1).Text = thisProfileData.RunName
            FullRange(startRow, 2, endRow, 2).Text = thisProfileData.EntityName
            ' Keeps only the rows whose indices were chosen, in the order of IncludedIndices,
            ' before the import from column 4.
            Dim selectedDataArray(,) As Double = GetSelectedData(thisProfileData.Numbers, IncludedIndices)
            ExcelUtilities.ImportArray(DestinationWorkSheet, selectedDataArray, startRow, 4, Me.m_TransposeTable)

            ' CurrentDataIndex steps down the block row by row, naming each row by its quantity
            ' when transposed or dating it otherwise.
            Dim CurrentDataIndex As Integer = 0
            If m_TransposeTable Then
                For rowCount As Integer = startRow To endRow
                    DestinationWorkSheet.SetText(rowCount, 3, ColumnQuantityNames(IncludedIndices(CurrentDataIndex)))
                    CurrentDataIndex += 1
                Next
            Else
                For rowCount As Integer = startRow To endRow
                    DestinationWorkSheet.SetNumber(rowCount, 3, thisProfileData.Dates(CurrentDataIndex).ToOADate)
                    CurrentDataIndex += 1
                Next
                FullRange(startRow, 3, endRow, 3).NumberFormat = "d-mmm-yyyy"
            End If
            If WellInformationCheckBox.Checked Then
                ' Runs from 1 to NumberOfCategorisations, which is 0 when ModelForWellInfo is
                ' Nothing, so no category columns are written then.
                For colCount As Integer = 1 To NumberOfCategorisations
                    Dim column As Integer = lastDateCol + colCount
                    FullRange(startRow, column, endRow, column).Text = thisProfileData.CategoryNames(colCount - 1)
                Next
                FullRange(startRow, ParentFieldCol, endRow, ParentFieldCol).Text = thisProfileData.ParentField
                FullRange(startRow, ParentReservoirCol, endRow, ParentReservoirCol).Text = thisProfileData.ParentReservoir
                FullRange(startRow, ParentNodeCol, endRow, ParentNodeCol).Text = thisProfileData.ParentNode
                FullRange(startRow, ParentProjectCol, endRow, ParentProjectCol).Text = thisProfileData.ParentProject
                FullRange(startRow, ParentProjectGroupCol, endRow, ParentProjectGroupCol).Text = thisProfileData.ParentProjectGroup
                ' Only start dates strictly between 1900 and 2200 are written; any other value
                ' leaves the well start date cells empty.
                If thisProfileData.StartDate > #1/1/1900# And thisProfileData.StartDate < #1/1/2200# Then
                    FullRange(startRow, WellStartDateCol, endRow, WellStartDateCol).NumberFormat = "d-mmm-yyyy"
                    FullRange(startRow, WellStartDateCol, endRow, WellStartDateCol).Number = thisProfileData.StartDate.ToOADate
                End If
            End If
            ' The next profile starts on the row right after this block, with no gap.
            startRow = endRow + 1
        Next
        ' Reached only when every profile was written without an exception, so callers can read
        ' m_ResamplingSuccessful to tell whether the output is complete.
        Me.m_ResamplingSuccessful = True

    End Sub

    ''' <summary>
    ''' Builds a new array holding only the chosen rows in the given order, keeping every column;
    ''' indices {11, 13} over a 74 by 30 source give a 2 by 30 result.
    ''' </summary>
    Private Function GetSelectedData(ByVal source2DArray(,) As Double, ByVal selectedIndices As List(Of Integer)) As Double(,)
        'Note: This deals with arrays re-sampled by the ResampleProductionProfile class, not the source profile arrays
        Dim upperCol As Integer = source2DArray.GetUpperBound(1)
        ' An empty index list gives an upper bound of -1, which makes an array with no rows.
        Dim destinationArray(selectedIndices.Count - 1, upperCol) As Double
        For row As Integer = 0 To selectedIndices.Count - 1
            For column As Integer = 0 To upperCol
                destinationArray(row, column) = source2DArray(selectedIndices(row), column)
            Next
        Next
        Return destinationArray

    End Function
    ''' <summary>
    ''' Packs whole per-profile tables onto SpreadsheetGear sheets by row budget, then merges each
    ''' sheet's tables and writes them under a header.
    ''' </summary>
    Friend Sub ResampleProductionProfilesAndWriteToExcelWorksheet_DEPRECATED(ByVal ProductionProfiles As ReadOnlyCollection(Of DatabaseProductionProfile),
                                                                             ByVal DestinationWorkSheet As SpreadsheetGear.IWorksheet,
                                                                             ByVal datesArray() As DateTime)

        'This procedure is deprecated. It doesn't work exactly the same way and doesn't match the new database schema.
        If ProductionProfiles.Count = 0 Then
            Exit Sub ' Nothing to resample and write. Exit without doing anything.
        End If

        Dim sourceDataTable, resampledDatatable As DataTable
        Dim currentRow As DataRow
        Dim thisResampledArray(,) As Object
        Dim ResampledArraysList As New List(Of DataTable)
        Dim ResampledArraysWSheetList As New List(Of Tuple(Of SpreadsheetGear.IWorksheet, List(Of DataTable)))
        Dim columnNamesDataTable As DataTable
        Dim currentTuple As Tuple(Of SpreadsheetGear.IWorksheet, List(Of DataTable))
        Dim CurrentDestSheet As SpreadsheetGear.IWorksheet = DestinationWorkSheet
        Dim CurrentDestWb As SpreadsheetGear.IWorkbook = CurrentDestSheet.Workbook
        ' Six rows are held back for the header, so each sheet has room for the workbook's maximum
        ' row index minus six data rows.
        Dim xMaxRow As Integer = Utilities.MaxExcelRowIndex(CurrentDestWb) - 6
        Dim spaceRemaining As Integer = xMaxRow

        Dim ResampledProfile As DatabaseProductionProfile
        For Each ResampledProfile In ProductionProfiles
            resampledDatatable = GetResampledTable_DEPRECATED(ResampledProfile, datesArray, m_UnitSystem, m_OilExpMult, m_GasExpMult, m_WaterExpMult, True, Me.m_TransposeTable)

            Dim numRows As Integer = resampledDatatable.Rows.Count
            ' With a budget of 100 and tables of 60 rows, the first table fits and leaves 40; the
            ' second does not fit, so the first sheet is closed and the second table starts sheet
            ' _2 with 40 rows left.
            If numRows <= spaceRemaining Then
                ResampledArraysList.Add(resampledDatatable)
                spaceRemaining -= numRows
            Else
                If numRows > xMaxRow Then 'Then the dates in rows option has been chosen for a table that is too long for a worksheet, so throw exception
                    If xMaxRow < 66000 Then
                        Throw New ApplicationException("Single profile is too big to fit into a .xls (Excel 97) WorkSheet. Try using a .xlsx or .xlsb Workbook")
                    Else
                        Throw New ApplicationException("Single profile is too big to fit into a .xlsx Worksheet. Try reducing number of time-steps or contact Evvezo Ltd.")
                    End If
                End If
                currentTuple = New Tuple(Of SpreadsheetGear.IWorksheet, List(Of DataTable))(CurrentDestSheet, ResampledArraysList)
                ResampledArraysWSheetList.Add(currentTuple)
                ' The list already has one entry here, so the first extra sheet gets the suffix
                ' _2, the next _3, and so on.
                CurrentDestSheet = ADONETUtilities.FindOrCreateExcelSheetSSG(CurrentDestWb, DestinationWorkSheet.Name & "_" & (ResampledArraysWSheetList.Count + 1), True)
                ResampledArraysList = New List(Of DataTable)
                ResampledArraysList.Add(resampledDatatable)
                spaceRemaining = xMaxRow - numRows
            End If
        Next
        currentTuple = New Tuple(Of SpreadsheetGear.IWorksheet, List(Of DataTable))(CurrentDestSheet, ResampledArraysList)
        ResampledArraysWSheetList.Add(currentTuple)

        For Each currentTuple In ResampledArraysWSheetList
            CurrentDestSheet = currentTuple.Item1
            ResampledArraysList = currentTuple.Item2
            ' The first table on each sheet receives the rows of the others, so its columns give
            ' the header row and its rows become all the data for that sheet.
            columnNamesDataTable = ResampledArraysList.Item(0)
            For tableCount As Integer = 1 To ResampledArraysList.Count - 1
                sourceDataTable = ResampledArraysList.Item(tableCount)
                For Each currentRow In sourceDataTable.Rows
                    columnNamesDataTable.ImportRow(currentRow)
                Next
            Next
            thisResampledArray = columnNamesDataTable.To2DArray(False) ' Do not include column names for top row of data

            Dim dataHeader2DArray(,) As String = InitializeDataHeader2DArray_OLDFORMAT()
            Dim ColumnHeadersArray(,) As Object = InitializeColumnHeadersArrayFromDataTable(columnNamesDataTable)

            With CurrentDestSheet
                .Range("A1:B3").Value = dataHeader2DArray


                ' The last column index is capped at the workbook's column limit, so wider tables
                ' are cut off at the right edge.
                Dim lastCol As Integer = columnNamesDataTable.Columns.Count - 1
                If lastCol > Utilities.MaxExcelColumnIndex(.Workbook) Then lastCol = Utilities.MaxExcelColumnIndex(.Workbook)
                Dim endRow As Integer = columnNamesDataTable.Rows.Count + 6
                Dim arrayRange As SpreadsheetGear.IRange

                If Me.m_TransposeTable Then
                    ' SpreadsheetGear indices start at 0, so row 6 here is worksheet row 7 and
                    ' data starts on row 8, matching the XlsIO layout.
                    arrayRange = .Range(6, 0, 6, lastCol)
                    Utilities.FillRangeWithArray(arrayRange, False, ColumnHeadersArray, 0, 0)
                    .Range(6, 0, 6, lastCol).Font.Bold = True
                    .Range(6, 3, 6, lastCol).NumberFormat = "d-mmm-yyyy"
                    .Range(6, 0, 6, 0).ColumnWidth = 54.14
                    .Range(6, 1, 6, 1).ColumnWidth = 12
                    .Range(6, 2, 6, 2).ColumnWidth = 32
                    .Range(6, 3, 6, lastCol).ColumnWidth = 11
                    arrayRange = .Range(7, 0, endRow, lastCol)
                    Utilities.FillRangeWithArray(arrayRange, False, thisResampledArray, 0, 0)
                Else
                    arrayRange = .Range(6, 0, 6, lastCol)
                    Utilities.FillRangeWithArray(arrayRange, False, ColumnHeadersArray, 0, 0)
                    .Range(6, 0, 6, lastCol).Font.Bold = True
                    arrayRange = .Range(7, 0, endRow, lastCol)
                    Utilities.FillRangeWithArray(arrayRange, False, thisResampledArray, 0, 0)
                    .Range(7, 2, endRow, 2).NumberFormat = "d-mmm-yyyy"
                End If

            End With
        Next
    End Sub
    ''' <summary>
    ''' Starting a new thread and joining it at once blocks the caller, but number and date
    ''' formatting then follow the invariant culture whatever the user's settings.
    ''' </summary>
    Friend Sub ResampleAndWriteToExcel(ByVal destinationWorkbook As Syncfusion.XlsIO.IWorkbook, ByVal runInInvariantCultureThread As Boolean)
        If runInInvariantCultureThread Then 'Start the processing into a new thread configured with the "invariant culture", to ensure standardised behaviour
            Dim xThread As New Thread(AddressOf ResampleAndWriteToExcel)
            ' An empty culture name gives the invariant culture.
            xThread.CurrentCulture = Globalization.CultureInfo.CreateSpecificCulture("") ' Force the culture of this thread to the "Invariant Culture"
            xThread.Start(destinationWorkbook)
            xThread.Join()
        Else
            ' The cast to Object picks the other overload, the one that can also be handed to a
            ' thread as its start method.
            ResampleAndWriteToExcel(CObj(destinationWorkbook))
        End If
    End Sub
    Friend Sub ResampleAndWriteToExcel(ByVal destinationWorkbook As Object)
        Try
            ' The flag is cleared before any work, so a failure at any point leaves it False for
            ' the caller.
            m_ResamplingSuccessful = False
            Dim DestinationWorkbook1 = TryCast((destinationWorkbook), Syncfusion.XlsIO.IWorkbook)
            If Not DestinationWorkbook1 Is Nothing Then
                Me.ResampleProductionProfilesAndWriteToExcelWorkbook(DestinationWorkbook1, Me.DatesToBeUsedForResampling, GetIncludedIndices())
            Else
                Throw New FutureException("FUTURES needs a valid Excel workbook to write the resampled data to.")
            End If
        Catch ex As Exception
            ' Every exception, including the invalid-workbook one above, is reported here and not
            ' passed on to the caller.
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Function GetIncludedIndices() As List(Of Integer)
        Dim selectedOption As IncludedIndices
        ' The radio buttons are checked in a fixed order, and when none of the three named ones is
        ' checked, every quantity is included.
        If ForReImportOption.Checked Then
            selectedOption = IncludedIndices.ForReImport
        ElseIf RatesOption.Checked Then
            selectedOption = IncludedIndices.Rates
        ElseIf CumulativesOption.Checked Then
            selectedOption = IncludedIndices.Cumulatives
        Else
            selectedOption = IncludedIndices.IncludeAll
        End If
        Return GetIncludedIndices(selectedOption)
    End Function
    Private Function GetIncludedIndices(ByVal selectedOption As IncludedIndices) As List(Of Integer)
        Dim result As List(Of Integer)
        Select Case selectedOption
            Case IncludedIndices.ForReImport
                result = New List(Of Integer)({11, 13, 16, 17, 18, 19, 20, 34, 35})
            Case IncludedIndices.Rates
                result = New List(Of Integer)({0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 50, 53, 54, 55, 56, 65, 68, 71})
            Case IncludedIndices.Cumulatives
                result = New List(Of Integer)({11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 51, 57, 58, 59, 60, 66, 69, 72})
            Case Else
                ' Including all quantities gives indices 0 to 73, 74 rows in all.
                result = Enumerable.Range(0, 74).ToList
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Picks the dates in priority order: user-specified steps, then m_DatesArray, then the first
    ''' profile's own dates in dates-in-rows mode; Nothing leaves the dates for
    ''' GetResampledProfileData to choose.
    ''' </summary>
    Friend ReadOnly Property DatesToBeUsedForResampling As DateTime()
        Get
            Dim datesArray As DateTime()
            If Me.SpecifyDatesOption.Checked Then
                datesArray = Me.UcDateIntervalStep1.ActualSetOfTimespecification.DatesOfAllSteps
            ElseIf Me.DatesFromSpectreOption.Checked Then
                datesArray = Me.m_DatesArray
            ElseIf Me.DatesInRowsOptions.Checked And Me.ProfilesCollection.Count > 0 Then
                datesArray = Me.ProfilesCollection.First.DatesArray
            Else
                datesArray = Nothing
            End If
            Return datesArray
        End Get
    End Property

    ''' <summary>
    ''' Only some of the cells in the 4 by 3 array are set; the rest stay Nothing.
    ''' </summary>
    Private Function InitializeDataHeader2DArray_OLDFORMAT() As String(,)
        Dim result(3, 2) As String
        Try
            result(0, 0) = "Production profile for run " & Me.ModelBrowseControl.Text
            result(1, 0) = "Created by Evvezo FUTURES on " & Now
            result(2, 0) = "DATABASE"
            result(2, 1) = Me.DatabaseBrowseControl.Text
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            ' The result is assigned in Finally, so the partly filled array is still returned
            ' after an error is reported.
            InitializeDataHeader2DArray_OLDFORMAT = result
        End Try
    End Function
    ''' <summary>
    ''' Gives the three header lines written from A1 on each new XlsIO sheet; Now is formatted by
    ''' the current thread's culture, which is invariant when the work runs on the thread started
    ''' above.
    ''' </summary>
    Private Function GetDataHeader() As String()
        Return {$"Production profile for run {Me.ModelBrowseControl.Text}",
                $"Created by Evvezo FUTURES on {Now}",
                $"DATABASE: {Me.DatabaseBrowseControl.Text}"}
    End Function
End Class
