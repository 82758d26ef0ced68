' Event handlers and helpers for a modal dialog that resamples production profiles into a
' spreadsheet workbook, which it can preview or save. Picking a database passes it to the model
' browsers. Picking a model fills the forecast dropdown from m_ListOfProfileRuns and fills the
' entity table, then starts a background thread that rebuilds m_ProfilesCollection from the
' checked forecasts. That collection is shared between the worker and the UI, and
' m_ProfilesCollectionLock guards its rebuild. Preview reloads the collection synchronously when
' its count no longer matches the chosen entities times the checked forecasts; Save uses it as it
' stands. The unit-system, multiplier and orientation choices are stored in fields that
' GetProfileQuantitiesNamesArray and the export read later.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports MathNet.Numerics
Imports Syncfusion.XlsIO

Partial Public Class ResampleDataAndResultsForm
    Inherits FutureBaseModalForm

    ''' <summary>
    ''' Lock shared by the background rebuild in UpdateProfilesCollection and its failure path, so a
    ''' clear on error cannot interleave with a load that is filling the collection.
    ''' </summary>
    Private ReadOnly m_ProfilesCollectionLock As New Object


    ''' <summary>
    '''     Generates an array of strings, containing names of available quantities.
    ''' </summary>
    Private Function GetProfileQuantitiesNamesArray() As String()
        'create array of quantity names (use local variables to generate the names that include unit specific parts)
        Dim arrayOfProfileQuantities(73) As String
        ' Builds the 74 unit-labelled quantity names in a fixed index order (0 to 73). From slot
        ' 50 onwards the assignments are grouped by quantity rather than by index, but every slot
        ' gets exactly one string, so callers can rely on the positions.
        Dim oilRateUnits As String
        Dim gasRateUnits As String
        Dim waterRateUnits As String
        Dim oilResRateUnits As String
        Dim oilVolUnits As String
        Dim gasVolUnits As String
        Dim waterVolUnits As String
        Dim oilResVolUnits As String
        Dim pressureUnits As String
        Dim kilowatt As String = "kW"
        Dim GHGrateUnit As String = "tonne CO₂e/day"
        Dim powerKWdayUnit = "kW-day"
        Dim GHGcumUnit As String = "tonne CO₂e"
        Dim resOilVolString As String


        ' The unit system picks metric or field base units. Each volume unit gets a prefix from
        ' UnitPrefix, driven by the exponent field that ExpMultComboBox_SelectedIndexChanged
        ' stores. Gas passes True as the second argument; oil and water pass False.
        If m_UnitSystem.IsMetric Then
            oilRateUnits = UnitPrefix(m_OilExpMult, False) & "sm³/day"
            gasRateUnits = UnitPrefix(m_GasExpMult, True) & "sm³/day"
            waterRateUnits = UnitPrefix(m_WaterExpMult, False) & "sm³/day"
            oilResRateUnits = UnitPrefix(m_OilExpMult, False) & "rm³/day"

            oilVolUnits = UnitPrefix(m_OilExpMult, False) & "sm³"
            gasVolUnits = UnitPrefix(m_GasExpMult, True) & "sm³"
            waterVolUnits = UnitPrefix(m_WaterExpMult, False) & "sm³"
            resOilVolString = UnitPrefix(m_OilExpMult, False) & "rm³"

            pressureUnits = "bara"
        Else
            oilRateUnits = UnitPrefix(m_OilExpMult, False) & "stb/day"
            gasRateUnits = UnitPrefix(m_GasExpMult, True) & "scf/day"
            waterRateUnits = UnitPrefix(m_WaterExpMult, False) & "stb/day"
            oilResRateUnits = UnitPrefix(m_OilExpMult, False) & "rb/day"

            oilVolUnits = UnitPrefix(m_OilExpMult, False) & "stb"
            gasVolUnits = UnitPrefix(m_GasExpMult, True) & "scf"
            waterVolUnits = UnitPrefix(m_WaterExpMult, False) & "stb"
            resOilVolString = UnitPrefix(m_OilExpMult, False) & "rb"

            pressureUnits = "psia"
        End If

        arrayOfProfileQuantities(0) = "Oil Rate (" & oilRateUnits & ")"
        arrayOfProfileQuantities(1) = "Condensate (part of oil) Rate (" & oilRateUnits & ")"
        arrayOfProfileQuantities(2) = "Total Gas Rate (" & gasRateUnits & ")"
        arrayOfProfileQuantities(3) = "Produced Gas Rate (" & gasRateUnits & ")"
        arrayOfProfileQuantities(4) = "Solution Gas Rate (" & gasRateUnits & ")"
        arrayOfProfileQuantities(5) = "Water Rate (" & waterRateUnits & ")"
        arrayOfProfileQuantities(6) = "Lift Gas Rate (" & gasRateUnits & ")"
        arrayOfProfileQuantities(7) = "Gas Injection Rate (" & gasRateUnits & ")"
        arrayOfProfileQuantities(8) = "Water Injection Rate (" & waterRateUnits & ")"
        arrayOfProfileQuantities(9) = "Uptime (fraction)"
        arrayOfProfileQuantities(10) = "Active Wells"

        arrayOfProfileQuantities(11) = "Oil Cumulative (" & oilVolUnits & ")"
        arrayOfProfileQuantities(12) = "Condensate (part of oil) Cumulative (" & oilVolUnits & ")"
        arrayOfProfileQuantities(13) = "Total Gas Cumulative (" & gasVolUnits & ")"
        arrayOfProfileQuantities(14) = "Produced Gas Cumulative (" & gasVolUnits & ")"
        arrayOfProfileQuantities(15) = "Solution Gas Cumulative (" & gasVolUnits & ")"
        arrayOfProfileQuantities(16) = "Water Cumulative (" & waterVolUnits & ")"
        arrayOfProfileQuantities(17) = "Lift Gas Cumulative (" & gasVolUnits & ")"
        arrayOfProfileQuantities(18) = "Gas Injection Cumulative (" & gasVolUnits & ")"
        arrayOfProfileQuantities(19) = "Water Injection Cumulative (" & waterVolUnits & ")"
        arrayOfProfileQuantities(20) = "Operating Days Cumulative (days)"

        arrayOfProfileQuantities(21) = "Abandoned Wells"
        arrayOfProfileQuantities(22) = "Flowing Wells"
        arrayOfProfileQuantities(23) = "Producing Wells"
        arrayOfProfileQuantities(24) = "Injecting Wells"
        arrayOfProfileQuantities(25) = "Shut-in Wells"

        arrayOfProfileQuantities(26) = "Oil Capacity (" & oilRateUnits & ")"
        arrayOfProfileQuantities(27) = "Total Gas Capacity (" & gasRateUnits & ")"
        arrayOfProfileQuantities(28) = "Produced Gas Capacity (" & gasRateUnits & ")"
        arrayOfProfileQuantities(29) = "Water Capacity (" & waterRateUnits & ")"
        ' Liquid capacity reuses the water rate units, because no separate liquid unit string is
        ' built.
        arrayOfProfileQuantities(30) = "Liquid Capacity (" & waterRateUnits & ")"
        arrayOfProfileQuantities(31) = "Lift Gas Capacity (" & gasRateUnits & ")"
        arrayOfProfileQuantities(32) = "Gas Injection Capacity (" & gasRateUnits & ")"
        arrayOfProfileQuantities(33) = "Water Injection Capacity (" & waterRateUnits & ")"

        ' Pressure labels take only the unit system into account; no multiplier prefix is applied
        ' to them.
        arrayOfProfileQuantities(34) = "Manifold/BHP/Reservoir Pressure (" & pressureUnits & ")"
        arrayOfProfileQuantities(35) = "Pipe-End/THP Pressure (" & pressureUnits & ")"
        arrayOfProfileQuantities(36) = "Well Local Reservoir Pressure (" & pressureUnits & ")"

        arrayOfProfileQuantities(37) = "Gas Specific Gravity"
        arrayOfProfileQuantities(38) = "Gas C1 (mole fraction)"
        arrayOfProfileQuantities(39) = "Gas C2 (mole fraction)"
        arrayOfProfileQuantities(40) = "Gas C3 (mole fraction)"
        arrayOfProfileQuantities(41) = "Gas C4 (mole fraction)"
        arrayOfProfileQuantities(42) = "Gas C5 (mole fraction)"
        arrayOfProfileQuantities(43) = "Gas C6 (mole fraction)"
        arrayOfProfileQuantities(44) = "Gas C7+ (mole fraction)"
        arrayOfProfileQuantities(45) = "Gas CO2 (mole fraction)"
        arrayOfProfileQuantities(46) = "Gas N2 (mole fraction)"
        arrayOfProfileQuantities(47) = "Gas H2S (ppm)"
        arrayOfProfileQuantities(48) = "Gas Other (mole fraction)"
        arrayOfProfileQuantities(49) = "Oil Specific Gravity"

        ' The user-defined quantity takes its name and both units from fields, so these labels
        ' change whenever m_UdfName, m_UdfRateUnit or m_UdfCumUnit change.
        arrayOfProfileQuantities(51) = m_UdfName & " Cumulative (" & m_UdfCumUnit & ")"
        arrayOfProfileQuantities(50) = m_UdfName & " Rate (" & m_UdfRateUnit & ")"
        arrayOfProfileQuantities(52) = m_UdfName & " Capacity (" & m_UdfRateUnit & ")"

        ' The power and greenhouse-gas rows are laid out in blocks: rates in 53 to 56, cumulatives
        ' in 57 to 60, capacities in 61 to 64. Rates use kW and cumulatives use kW-day.
        arrayOfProfileQuantities(57) = "Power Supplied Cumulative (" & powerKWdayUnit & ")"
        arrayOfProfileQuantities(53) = "Power Supplied (" & kilowatt & ")"
        arrayOfProfileQuantities(61) = "Power Supplied Capacity (" & kilowatt & ")"

        arrayOfProfileQuantities(58) = "Power Used Cumulative (" & powerKWdayUnit & ")"
        arrayOfProfileQuantities(54) = "Power Used (" & kilowatt & ")"
        arrayOfProfileQuantities(62) = "Power Used Capacity (" & kilowatt & ")"

        arrayOfProfileQuantities(59) = "Power Generated Cumulative (" & powerKWdayUnit & ")"
        arrayOfProfileQuantities(55) = "Power Generated (" & kilowatt & ")"
        arrayOfProfileQuantities(63) = "Power Generated Capacity (" & kilowatt & ")"

        arrayOfProfileQuantities(60) = "Greenhouse Gases Cumulative (" & GHGcumUnit & ")"
        arrayOfProfileQuantities(56) = "Greenhouse Gases Rate (" & GHGrateUnit & ")"
        arrayOfProfileQuantities(64) = "Greenhouse Gases Capacity (" & GHGrateUnit & ")"

        arrayOfProfileQuantities(66) = "Voidage Cumulative (" & resOilVolString & ")"
        arrayOfProfileQuantities(65) = "Voidage Rate (" & oilResRateUnits & ")"
        arrayOfProfileQuantities(67) = "Voidage Capacity (" & oilResRateUnits & ")"

        arrayOfProfileQuantities(69) = "Replacement Cumulative (" & resOilVolString & ")"
        arrayOfProfileQuantities(68) = "Replacement Rate (" & oilResRateUnits & ")"
        arrayOfProfileQuantities(70) = "Replacement Capacity (" & oilResRateUnits & ")"

        arrayOfProfileQuantities(72) = "LiftGas Used Cumulative (" & gasVolUnits & ")"
        arrayOfProfileQuantities(71) = "LiftGas Used Rate (" & gasRateUnits & ")"
        arrayOfProfileQuantities(73) = "LiftGas Used Capacity (" & gasRateUnits & ")"

        Return arrayOfProfileQuantities
    End Function

    ''' <summary>
    ''' Builds the header row for a sheet from a table's column names. Names that DateTime.TryParse
    ''' accepts (current culture) become OLE Automation date numbers, so the spreadsheet can treat
    ''' them as date serials. Any other name, such as "Entity", stays text.
    ''' </summary>
    Private Function InitializeColumnHeadersArrayFromDataTable(sourcedt As DataTable) As Object(,)
        ' Fill the column names at the top first row. Take the profiles from the table to decide if we work with dates or periods.
        Dim headersArray(1, sourcedt.Columns.Count) As Object
        ' VB array bounds are upper bounds, so the array has two rows and Columns.Count + 1
        ' columns. Only row 0 is filled; every other cell stays Nothing.
        Dim NewtimeString As String
        Dim dateVal As DateTime
        For i As Integer = 0 To sourcedt.Columns.Count - 1
            NewtimeString = sourcedt.Columns(i).ColumnName

            If DateTime.TryParse(NewtimeString, dateVal) Then
                'convert the date to number when feeding to the array.
                headersArray(0, i) = dateVal.ToOADate()
            Else
                'keep the string 
                headersArray(0, i) = NewtimeString
            End If

        Next

        Return headersArray

    End Function

    ''' <summary>
    ''' Resolves the typed address to a database and hands it to both the model browser and the
    ''' well-info browser, even when it is Nothing. Both browsers are enabled only when a database
    ''' was found, and both are disabled if resolving it throws.
    ''' </summary>
    Private Sub DatabaseBrowseControl_EntryChanged(sender As Object, e As EventArgs) Handles DatabaseBrowseControl.EntryChanged
        Try
            Dim DB As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(DatabaseBrowseControl.Text)

            ModelBrowseControl.SetDatabase(DB)
            WellInfoSrcBrowse.SetDatabase(DB)

            If DB Is Nothing Then
                ModelBrowseControl.Enabled = False
                WellInfoSrcBrowse.Enabled = False
            Else
                ModelBrowseControl.Enabled = True
                WellInfoSrcBrowse.Enabled = True
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            ModelBrowseControl.Enabled = False
            WellInfoSrcBrowse.Enabled = False
        End Try
    End Sub
    ''' <summary>
    ''' Same flow for the database that supplies dates. The dates array is refreshed whether or not
    ''' a database was found.
    ''' </summary>
    Private Sub DateDBBrowseControl_EntryChanged(sender As Object, e As EventArgs) Handles DateDBBrowseControl.EntryChanged
        Try
            Dim DB As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(DateDBBrowseControl.Text)

            DateModelBrowseControl.SetDatabase(DB)

            If DB Is Nothing Then

                DateModelBrowseControl.Enabled = False
            Else

                DateModelBrowseControl.Enabled = True
            End If
            UpdateDatesArrayFromDBRun()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            DateModelBrowseControl.Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' TryCast leaves m_DbRun as Nothing for any item that is not a DatabaseRun.
    ''' UpdateForecastsList must run before UpdateEntitiesSelection, because the entity enabling
    ''' test reads m_ListOfProfileRuns.Count.
    ''' </summary>
    Private Sub ModelBrowseControl_EntryChanged(sender As Object, e As EventArgs) Handles ModelBrowseControl.EntryChanged
        Try
            Dim EntitySelectionChanged As Boolean = False
            m_DbRun = TryCast(ModelBrowseControl.DBItem, DatabaseRun)
            UpdateForecastsList(m_DbRun)
            UpdateEntitiesSelection(m_DbRun)
            ' The warning appears only when a run was picked but it has no profile runs; clearing
            ' the selection stays silent.
            If m_ListOfProfileRuns.Count = 0 AndAlso Not m_DbRun Is Nothing Then
                EvvezoTaskDialog.ShowWarningMessage(Me, $"There are no available production profiles for '{m_DbRun.LongName}'.", "", "", "")
            End If

            ' If the dialog is not initializing, reload profiles
            If Not m_initializing Then
                EntitySelectionChanged = True
            End If

            ' With m_DbRun Nothing, the null-conditional yields no value, which the If treats as
            ' False, so the non-IsSpectre branch runs. For IsSpectre runs, dates are forced into
            ' columns and the rows option is locked.
            If m_DbRun?.IsSpectre Then
                ' we are handling spectre files.
                WellInfoModelLabel.Visible = True
                WellInfoSrcBrowse.Visible = True
                DatesInColumnsOption.Checked = True
                DatesInRowsOptions.Enabled = False
            Else
                WellInfoModelLabel.Visible = False
                WellInfoSrcBrowse.Visible = False
                DatesInRowsOptions.Enabled = True
            End If

            ' Reloading is skipped while m_initializing is set, so building the form does not
            ' start a background load.
            If EntitySelectionChanged Then
                UpdateProfilesCollection_Async()
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the date entity table from the chosen date model, then rebuilds the dates array
    ''' from that selection.
    ''' </summary>
    Private Sub dateModelBrowseControl_EntryChanged(sender As Object, e As EventArgs) Handles DateModelBrowseControl.EntryChanged
        Try
            UpdateDateEntitiesSelection(TryCast(DateModelBrowseControl.DBItem, DatabaseRun))
            UpdateDatesArrayFromDBRun()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The table is enabled only when the run has profile runs and the table lists at least one
    ''' item. Otherwise the selection is cleared, so stale chosen items cannot enter the count check
    ''' in IsProfileCountConsistent.
    ''' </summary>
    Private Sub UpdateEntitiesSelection(sourceDBRun As DatabaseRun)
        ' this method will enable/disable the entity selection 
        If sourceDBRun Is Nothing Then
            EntitiesListTable.ClearDataSource()
        Else
            EntitiesListTable.FillTable(sourceDBRun, Nothing, EvvezoFilteredSelectionEntities.ListTypes.EntitiesWithProfiles)
        End If

        If m_ListOfProfileRuns.Count > 0 AndAlso EntitiesListTable.TotalItemCount > 0 Then
            EntitiesListTable.Enabled = True
            EntityListLabel.Enabled = True
        Else
            EntitiesListTable.ClearSelection()
            EntitiesListTable.Enabled = False
            EntityListLabel.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The enabling test reads m_ListOfProfileRuns, which comes from the main model run, not from
    ''' this date run, so it reflects whatever the main model last loaded.
    ''' </summary>
    Private Sub UpdateDateEntitiesSelection(sourceDBRun As DatabaseRun)
        ' this method will enable/disable the entity selection  
        If sourceDBRun Is Nothing Then
            DateEntityListTable.DataSource = Nothing
        Else
            DateEntityListTable.FillTable(sourceDBRun, Nothing, EvvezoListTable.ListTypes.EntitiesWithProfiles)
        End If

        If m_ListOfProfileRuns.Count > 0 AndAlso DateEntityListTable.RowCount > 0 Then
            DateEntityListTable.Enabled = True
            DateEntityListLabel.Enabled = True
        Else
            DateEntityListTable.ClearSelection()
            DateEntityListTable.Enabled = False
            DateEntityListLabel.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' With no run, the existing list is cleared in place rather than replaced, so the dropdown's
    ''' DataSource keeps pointing at the same list object.
    ''' </summary>
    Private Sub UpdateForecastsList(newDBRun As DatabaseRun, Optional selectAll As Boolean = True)

        If Not newDBRun Is Nothing Then
            'Generate the profile run list
            m_ListOfProfileRuns = newDBRun.GetProfileRuns
        Else
            m_ListOfProfileRuns.Clear()
        End If
        forecastsDropDown.DataSource = m_ListOfProfileRuns
        forecastsDropDown.Enabled = True
        selectForecastLabel.Enabled = True
        ' Runs whose IsSpectre is true are shown by Name under the label "Spectre"; others are
        ' shown by CaseName under "Forecast".
        If newDBRun?.IsSpectre Then
            forecastsDropDown.DisplayMember = "Name"
            selectForecastLabel.Text = "Spectre"
        Else
            forecastsDropDown.DisplayMember = "CaseName"
            selectForecastLabel.Text = "Forecast"
        End If
        forecastsDropDown.CheckedItems.Clear()

        ' Every profile run starts checked, so by default the export covers all forecasts of the
        ' model.
        For Each dbrun As DatabaseRun In m_ListOfProfileRuns
            forecastsDropDown.CheckedItems.Add(dbrun)
        Next


        ' With zero or one run there is nothing to choose, so the dropdown is disabled; a single
        ' run still stays checked.
        If m_ListOfProfileRuns.Count < 2 Then
            forecastsDropDown.Enabled = False
            selectForecastLabel.Enabled = False
        End If

    End Sub


    ' a click on a metric/fields option 
    Private Sub UnitSystemChanged(sender As Object, e As EventArgs) Handles OptionMetricUnits.CheckedChanged, OptionFieldUnits.CheckedChanged
        ' do nothing if initializing
        Try
            ' Toggling a radio pair raises CheckedChanged on both buttons. The Checked test below
            ' lets only the newly checked button update m_UnitSystem.IsMetric.
            If m_initializing Then
                Exit Sub
            End If
            If DirectCast(sender, RadioButton).Checked Then
                If OptionFieldUnits.Checked Then
                    m_UnitSystem.IsMetric = False
                ElseIf OptionMetricUnits.Checked Then

                    m_UnitSystem.IsMetric = True
                End If
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub ExpMultComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles OilMultComboBox.SelectedIndexChanged, WaterMultComboBox.SelectedIndexChanged, GasMultComboBox.SelectedIndexChanged
        ' set the multiplier based on the ComboBox values...
        Try
            ' Maps the multiplier text to a power-of-ten exponent and stores it for the combo that
            ' raised the event. For example, "10^6, MM" picked in GasMultComboBox sets
            ' m_GasExpMult to 6, which GetProfileQuantitiesNamesArray then turns into a gas unit
            ' prefix.
            Dim EditCombo As ComboBox
            Dim NewExpMult As Integer
            ' This is an exact type test, so a control derived from ComboBox would be rejected
            ' too.
            If sender.GetType Is GetType(ComboBox) Then
                EditCombo = DirectCast(sender, ComboBox)
            Else
                Throw New ArgumentException("Export to Excel dialog error in casting unit multiplier. Please contact Evvezo Ltd.")
            End If

            Select Case CStr(EditCombo.SelectedItem)
                Case "10^3, M or k"
                    NewExpMult = 3
                Case "10^6, MM"
                    NewExpMult = 6
                Case "10^9, B"
                    NewExpMult = 9
                Case "10^12, T"
                    NewExpMult = 12
                ' An empty selection maps to exponent 0. Any unknown text throws, so the stored
                ' multiplier stays unchanged and the handler reports the error.
                Case "" ' do not allow skiping this switch
                    NewExpMult = 0
                Case Else
                    Throw New ArgumentException("Export to Excel dialog error in selecting unit multiplier. Please contact Evvezo Ltd.")
            End Select
            If EditCombo Is OilMultComboBox Then
                m_OilExpMult = NewExpMult
            ElseIf EditCombo Is GasMultComboBox Then
                m_GasExpMult = NewExpMult
            ElseIf EditCombo Is WaterMultComboBox Then
                m_WaterExpMult = NewExpMult
            Else
                Throw New ArgumentException("Export to Excel dialog error in setting unit multiplier. Please contact Evvezo Ltd.")
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads only when focus leaves the list or the chosen items have been read, not on every
    ''' intermediate change.
    ''' </summary>
    Private Sub EntityNameListBox_LeaveOrSelectionReadFromList(sender As Object, e As EventArgs) Handles forecastsDropDown.Leave, EntitiesListTable.ChosenItemsReadFromList, EntitiesListTable.Leave
        'we want to avoid reading profiles while the listbox values still change
        Try
            UpdateProfilesCollection_Async()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the latest worker in m_UpdatingProfilesCollectionThread, so later calls, the selection
    ''' handler and form closing can interrupt it.
    ''' </summary>
    Private Sub UpdateProfilesCollection_Async()
        ' Thread.Interrupt only raises ThreadInterruptedException in the old thread when it
        ' blocks, waits or sleeps, so a load that never blocks runs to the end before the new
        ' one starts filling the collection.
        If Not m_UpdatingProfilesCollectionThread Is Nothing Then
            m_UpdatingProfilesCollectionThread.Interrupt()
        End If

        m_UpdatingProfilesCollectionThread = New Threading.Thread(AddressOf UpdateProfilesCollection)
        m_UpdatingProfilesCollectionThread.Name = "Running UpdateProfileCollection (reading profiles from database)"
        m_UpdatingProfilesCollectionThread.Start()
    End Sub

    ''' <summary>
    ''' Runs on the worker started by UpdateProfilesCollection_Async, or directly on the UI thread
    ''' from PreviewButton_Click. Under the lock it empties the collection, resets the no-data
    ''' counter, then calls AddProfilesToCollection once for each checked forecast.
    ''' </summary>
    Friend Sub UpdateProfilesCollection()
        Try
            SyncLock m_ProfilesCollectionLock
            m_ProfilesCollection.Clear()
            m_NumNoDataProfiles = 0

            For Each dbrun As DatabaseRun In forecastsDropDown.CheckedItems
                'read profile database items that match the profile name.

                AddProfilesToCollection(dbrun)

            Next
            End SyncLock

            ' An interrupted load ends silently and leaves whatever part of m_ProfilesCollection
            ' it had filled; a failing load empties the collection and reports the error.
            m_UpdatingProfilesCollectionThread = Nothing
        Catch ex As Threading.ThreadInterruptedException

        Catch ex As Exception
            SyncLock m_ProfilesCollectionLock
                m_ProfilesCollection.Clear()
            End SyncLock
            ' When running on the worker, the error report is posted to the UI thread with
            ' BeginInvoke; when called from the UI thread, it is shown directly.
            If InvokeRequired Then
                BeginInvoke(New Action(Sub() Utilities.ErrorsFromGUI(True, ex, "", Nothing)))
            Else
                Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' The collection is current when chosen entities times checked forecasts equals loaded
    ''' profiles plus profiles without data. For example, 3 entities and 2 forecasts give 6, which
    ''' matches 5 loaded plus 1 without data.
    ''' </summary>
    Private Function IsProfileCountConsistent() As Boolean
        If EntitiesListTable.GetChosenItemsCount * forecastsDropDown.CheckedItems.Count = ProfilesCollection.Count + m_NumNoDataProfiles Then
            Return True
        Else
            Return False
        End If
    End Function


    ' While updating a property that returns the database profiles to databaseEntity list, interrupt the thread.
    Private Sub EntityNameListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles EntitiesListTable.ChosenItemsChanged
        ' Each change to the chosen entities abandons the running load. A new one starts from the
        ' Leave or ChosenItemsReadFromList handler, or from Preview's consistency check.
        Try
            If Not m_UpdatingProfilesCollectionThread Is Nothing Then
                m_UpdatingProfilesCollectionThread.Interrupt()
                m_UpdatingProfilesCollectionThread = Nothing
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Preview builds an in-memory workbook with one default sheet and lets ResampleAndWriteToExcel
    ''' fill it. The viewer opens only if that call set m_ResamplingSuccessful. The engine's Using
    ''' block releases the workbook, and Finally always restores the cursor.
    ''' </summary>
    Private Sub PreviewButton_Click(sender As Object, e As EventArgs) Handles PreviewButton.Click
        Try
            Utilities.SetToWaitCursor()

            'update the database profiles collection if the number of databaseprofiles is not equal to the chosen entities times chosen forecasts.
            If Not IsProfileCountConsistent() Then

                ' Reloads synchronously on the UI thread, so the preview uses a collection that
                ' matches the current selections.
                UpdateProfilesCollection()
            End If

            If ProfilesCollection.Count = 0 Then
                EvvezoTaskDialog.ShowInformationMessage(Me, "No production profiles available.", "", "", "")
            Else
                Using xlsioengine As New ExcelEngine
                    Dim XLSIOapp As Syncfusion.XlsIO.IApplication = xlsioengine.Excel
                    XLSIOapp.DefaultVersion = ExcelVersion.Xlsx

                    Dim tempXLSIOBook As IWorkbook = XLSIOapp.Workbooks.Create(New String() {DEFAULT_SHEETNAME})

                    ResampleAndWriteToExcel(tempXLSIOBook, True)

                    If m_ResamplingSuccessful Then
                        Using previewform As New ExcelViewer(tempXLSIOBook, ExcelViewer.ViewMode.ViewExcel)
                            previewform.ShowDialog(Me)
                        End Using
                    End If

                    tempXLSIOBook = Nothing
                End Using
            End If


        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            Utilities.SetToDefaultCursor()
        End Try
    End Sub

    ''' <summary>
    ''' Unlike Preview, Save does not run the consistency check; it exports whatever the collection
    ''' holds at that moment.
    ''' </summary>
    Private Sub SaveToExcelButton_Click(sender As Object, e As EventArgs) Handles SaveToExcelButton.Click
        Try

            ' m_ProfilesCollection and the quantities listBox collections are in sync
            ' a_ProfilesCollection now contains the exported profiles and the corresponding data
            'We can now save the data to an excel file

            If ProfilesCollection.Count = 0 Then
                EvvezoTaskDialog.ShowInformationMessage(Me, "No production profiles available.", "", "", "")
            Else
                Dim excelFilePath As String = FileUtilities.ShowSaveFileDialog("Save to Excel File", m_excelfilename, MyFutureUserSettings.GetMRU("ExcelExportFiles"), False)
                ' A blank path from the dialog counts as cancel. An accepted path is remembered in
                ' m_excelfilename and becomes the dialog's default next time.
                If Not String.IsNullOrWhiteSpace(excelFilePath) Then
                    m_excelfilename = excelFilePath
                    Utilities.SetToWaitCursor()

                    Using xlsioengine As New ExcelEngine
                        Dim XLSIOapp As Syncfusion.XlsIO.IApplication = xlsioengine.Excel
                        XLSIOapp.DefaultVersion = ExcelVersion.Xlsx

                        Dim xlsIOBook As IWorkbook = ExcelUtilities.GetOrCreateXLSIOWorkbook(XLSIOapp, m_excelfilename, New String() {DEFAULT_SHEETNAME})

                        ResampleAndWriteToExcel(xlsIOBook, True)

                        ' The file is written only when resampling succeeded, so a failed resample
                        ' leaves the target file untouched.
                        If m_ResamplingSuccessful Then
                            ExcelUtilities.SaveXLSIOWorkbook(xlsIOBook, True, True)
                        End If

                        xlsIOBook = Nothing
                    End Using
                End If
            End If

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            Utilities.SetToDefaultCursor()
        End Try
    End Sub

    ''' <summary>
    ''' m_TransposeTable is False for dates in columns and True for dates in rows. Only the button
    ''' that became checked updates it.
    ''' </summary>
    Private Sub DisplayOptionCheckedChanged(sender As Object, e As EventArgs) Handles DatesInColumnsOption.CheckedChanged, DatesInRowsOptions.CheckedChanged
        'setting the table orientation.
        Try
            Dim EditBox As RadioButton
            If sender.GetType Is GetType(RadioButton) Then
                EditBox = DirectCast(sender, RadioButton)
            Else
                Throw New ApplicationException("Export to Excel dialog error in casting table display options. Please contact Evvezo Ltd.")
            End If

            If EditBox.Checked Then
                If sender Is DatesInColumnsOption Then
                    m_TransposeTable = False
                ElseIf sender Is DatesInRowsOptions Then
                    m_TransposeTable = True
                End If
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' After fitting the form to the visible screen, it preselects the entities named in
    ''' NamesToBeSelectedAtFormLoad and clears the default cell selection in the time-step grid.
    ''' </summary>
    Private Sub ResampleDataAndResultsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            FormTools.ConstrainSizeToVisibleScreenArea(Me)

            ' selecting the desired entities 
            EntitiesListTable.ChooseListedItems(NamesToBeSelectedAtFormLoad)

            'clearing the cell selection on the time steps.
            UcDateIntervalStep1.dgvTimeStepCollection.ClearSelection()

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' The well-info model browser can be used only while well information is requested.
    ''' </summary>
    Private Sub WellInformationCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles WellInformationCheckBox.CheckedChanged
        ' enable the model for which the well information is given.
        Try
            If WellInformationCheckBox.Checked Then
                WellInfoModelLabel.Enabled = True
                WellInfoSrcBrowse.Enabled = True
            Else
                WellInfoModelLabel.Enabled = False
                WellInfoSrcBrowse.Enabled = False
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Drops the cached model, so the next read of ModelForWellInfo resolves it again from the new
    ''' browser entry.
    ''' </summary>
    Private Sub WellInfoSrcBrowse_EntryChanged(sender As Object, e As EventArgs) Handles WellInfoSrcBrowse.EntryChanged
        Try
            m_ModelForWellInfo = Nothing
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' On closing, any pending load is interrupted and forgotten, then the shared collections and
    ''' run references are cleared. m_ListOfProfileRuns is the list bound to the forecast dropdown.
    ''' </summary>
    Private Sub ResampleDataAndResultsForm_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try
            'If not stopped - it interferes with the following line that resets    the cursor
            If Not m_UpdatingProfilesCollectionThread Is Nothing Then ' this may not interrupt if being updated !
                m_UpdatingProfilesCollectionThread.Interrupt()
                m_UpdatingProfilesCollectionThread = Nothing
            End If
            m_ProfilesCollection.Clear()
            m_DbRun = Nothing
            m_ModelForWellInfo = Nothing
            m_ListOfProfileRuns.Clear()
            GC.Collect()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Resolved lazily and cached. IsSpectre runs take the well-info browser's item, forecast runs
    ''' use their ParentRun, and any other run is used as is. It returns Nothing while no run is
    ''' loaded. In this file only WellInfoSrcBrowse_EntryChanged and form closing reset the cache.
    ''' </summary>
    Friend ReadOnly Property ModelForWellInfo As DatabaseRun
        Get
            If m_ModelForWellInfo Is Nothing AndAlso Not m_DbRun Is Nothing Then
                If m_DbRun.IsSpectre Then
                    Dim WellInfoDB As String = WellInfoSrcBrowse.Text
                    m_ModelForWellInfo = TryCast(WellInfoSrcBrowse.DBItem, DatabaseRun)
                ElseIf m_DbRun.RunType = DatabaseRun.RunTypes.Forecast Then
                    m_ModelForWellInfo = m_DbRun.ParentRun
                Else
                    m_ModelForWellInfo = m_DbRun
                End If
            End If
            Return m_ModelForWellInfo
        End Get
    End Property

#Region "Export for reimport into FUTURE"


    ''' <summary>
    ''' Shows a notice when more than one forecast is checked, then applies the multiplier lock for
    ''' re-import.
    ''' </summary>
    Private Sub ForReImportOption_CheckedChanged(sender As Object, e As EventArgs) Handles ForReImportOption.CheckedChanged
        Try
            If ForReImportOption.Checked Then
                If forecastsDropDown.CheckedItems.Count > 1 Then
                    EvvezoTaskDialog.ShowInformationMessage(Me, "The excel file will be valid for FUTURES import if it contains only one forecast.", "", "", "")
                End If
            End If
            UpdateMultiplierEnabling()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Choosing re-import sets the combos to fixed positions 0, 1 and 0. Setting SelectedIndex
    ''' raises SelectedIndexChanged, so the stored exponents update through
    ''' ExpMultComboBox_SelectedIndexChanged. The combos are then disabled, so the user cannot
    ''' change them while re-import is on.
    ''' </summary>
    Private Sub UpdateMultiplierEnabling()
        Dim isEnabled = Not ForReImportOption.Checked
        If ForReImportOption.Checked Then
            OilMultComboBox.SelectedIndex = 0
            GasMultComboBox.SelectedIndex = 1
            WaterMultComboBox.SelectedIndex = 0
        End If
        OilMultComboBox.Enabled = isEnabled
        GasMultComboBox.Enabled = isEnabled
        WaterMultComboBox.Enabled = isEnabled

    End Sub

#End Region

#Region "FormResize"

    ''' <summary>
    ''' Stretches the entity table down to 3 pixels above the panel's bottom edge, but never below
    ''' its minimum height. For example, a 400-pixel panel with the table at Y 100 gives a height of
    ''' 297; with a minimum of 320 the height becomes 320. Resize errors are ignored.
    ''' </summary>
    Private Sub Panel2_Resize(sender As Object, e As EventArgs) Handles Panel2.Resize
        Try
            'resize the entity list box
            Dim lowbound As Integer = (Panel2.ClientSize.Height - 3)
            If lowbound - EntitiesListTable.Location.Y < EntitiesListTable.MinimumSize.Height Then
                EntitiesListTable.Height = EntitiesListTable.MinimumSize.Height
            Else
                EntitiesListTable.Height = lowbound - EntitiesListTable.Location.Y
            End If
        Catch
        End Try
    End Sub

#End Region

End Class
