' Exports oil and gas production profiles from database runs into a SpreadsheetGear workbook,
' writing data sheets and building charts that point at them. The form collects a database, a run,
' the entities to export, a plot mode (single, double or stacked) and plot options. When OK is
' pressed, ReadPlotOptions copies the controls into m_PlotOptions. Then either CreateLinePlotsSSG
' or CreateStackedProfilesSSG fills the workbook, and the workbook is saved. Line mode runs
' through SingleProfilesByEntitySSG, which recurses through sub-runs and writes one numbered block
' of series per profile that has data. Stacked mode gives each profile run its own sheet, with a
' 12-column block per entity and an area chart for each enabled variable.
Imports EvvezoTaskDialog
Imports SpreadsheetGear
Imports SpreadsheetGear.Charts

Partial Friend Class frmExportToExcel
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' True only while the constructor runs InitializeComponent. During that time PlotOptionChanged
	''' ignores the CheckedChanged events raised when the designer sets the starting state of the
	''' radio buttons.
	''' </summary>
	Private m_Initialising As Boolean
	''' <summary>
	''' Snapshot of the checkbox and option-button state, taken by ReadPlotOptions when OK is
	''' pressed. Every data and chart method below reads its choices from here, not from the
	''' controls, so ReadPlotOptions must run before any of them.
	''' </summary>
	Private m_PlotOptions As PlotOptionsStruct

	''' <summary>
	''' Holds the controls for the second database, run and well list.
	''' SetDoubleProfileControlsVisibility and UseHistoricalsCheckBox_CheckedChanged use it to show,
	''' hide, enable or disable them as one group.
	''' </summary>
	Private m_doubleProfileControls As Collection

    ''' <summary>
    ''' Plot choices copied from the form. They say which chart kinds are built (rates, cumulatives,
    ''' pressure, GOR/BSW, gas composition) and which fluids and injected streams get series. They
    ''' also hold the unit system, gas basis and oil colour, which select the data getters, titles
    ''' and line colours.
    ''' </summary>
    Private Structure PlotOptionsStruct
        Dim Cumulatives As Boolean
        Dim Rates As Boolean
        Dim Oil As Boolean
        Dim Water As Boolean
        Dim Gas As Boolean
        Dim GOR As Boolean
        Dim BSW As Boolean

        Dim InjectionWater As Boolean
        Dim LiftGas As Boolean
        Dim InjectionGas As Boolean
        Dim Pressure As Boolean

        ''' <summary>
        ''' True selects metric units (sm³, ksm³, bar) in sheet titles, axis titles and the _Metric
        ''' data getters. False selects field units (stb, kscf, psi).
        ''' </summary>
        Dim UseMetric As Boolean
        ''' <summary>
        ''' True makes the sheets and series use the ProdGas arrays and "Produced" labels. False
        ''' uses TotalGas and "Total".
        ''' </summary>
        Dim UseProducedNotTotalGas As Boolean
        ''' <summary>
        ''' True draws oil in green and gas in red; False swaps the two colours. The stacked charts
        ''' ignore this setting.
        ''' </summary>
        Dim UseOilGreen As Boolean
        Dim GasComposition As Boolean
    End Structure

    Public Sub New()
		MyBase.New()
		' Raised before InitializeComponent, so radio-button events fired while the designer code
		' builds the controls reach PlotOptionChanged and return at once.
		m_Initialising = True
		InitializeComponent()
        FormTools.ApplyOSFont(Me)
        ' These eight controls make up the second profile's inputs. Collecting them here lets
        ' later code set Visible or Enabled on all of them in a single loop.
        m_doubleProfileControls = New Collection
        With m_doubleProfileControls
            .Add(DB2Label)
            .Add(DBBox2)
            .Add(browseDBaseButton2)
            .Add(LabelSecondRun)
            .Add(RunSelectedTextBox2)
            .Add(BrowseRunsButton2)
            .Add(LabelSecondWell)
            .Add(EvvezoListTable2)
        End With
		' Starts with every option False. Real values arrive only when ReadPlotOptions runs from
		' the OK handler.
		m_PlotOptions = New PlotOptionsStruct
		' Lowered only after every control exists. From here on, changing the plot mode updates
		' the dependent controls.
		m_Initialising = False
    End Sub

	''' <summary>
	''' Lets the user pick the database file for the second profile. The path goes into DBBox2,
	''' which BrowseRunsButton_Click checks before a second run can be browsed.
	''' </summary>
	Private Sub browse3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles browseDBaseButton2.Click
		On Error GoTo ErrHandler
		' The wait cursor stays on while the dialog is open and is put back to default on both
		' normal exits below.
		Dim MouseP As Cursor = Cursors.WaitCursor
		SetMicePointers(MouseP)

		Dim ofd As OpenFileDialog = New FutureOpenFileDialog().OFD
		' Clearing the name first means a cancelled dialog leaves FileName empty. The Len test
		' below treats that as a cancel without looking at the dialog result.
		ofd.FileName = ""
		ofd.Title = "Specify database address"

		ofd.ShowDialog(fMainForm)
		' Cancelled: restore the cursor and leave DBBox2 as it was.
		If Len(ofd.FileName) = 0 Then
			MouseP = Cursors.Default
			SetMicePointers(MouseP)
			Exit Sub
		Else
			DBBox2.Text = ofd.FileName
		End If
		ofd = Nothing

		MouseP = Cursors.Default
		SetMicePointers(MouseP)
		Exit Sub
' Any runtime error in the handler jumps here and is reported through ErrorsFromGUI.
ErrHandler: 
		ErrorsFromGUI(True, Nothing, "", Nothing)
	End Sub

	''' <summary>
	''' Same flow as browse3_Click, but it fills DBBox, the database for the first (or only)
	''' profile. BrowseRunsButton and the OK handler both read it.
	''' </summary>
	Private Sub browse2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles browseDBaseButton.Click

		On Error GoTo ErrHandler
		Dim MouseP As Cursor = Cursors.WaitCursor
		SetMicePointers(MouseP)

		Dim ofd As OpenFileDialog = New FutureOpenFileDialog().OFD
		ofd.FileName = ""
		ofd.Title = "Specify database address"

		ofd.ShowDialog(fMainForm)
		' The name was cleared before the dialog opened, so an empty name means cancel and leaves
		' DBBox unchanged.
		If Len(ofd.FileName) = 0 Then
			MouseP = Cursors.Default
			SetMicePointers(MouseP)
			Exit Sub
		Else
			DBBox.Text = ofd.FileName
		End If
		ofd = Nothing

		MouseP = Cursors.Default
		SetMicePointers(MouseP)
		Exit Sub
ErrHandler: 
		ErrorsFromGUI(True, Nothing, "", Nothing)
	End Sub

	''' <summary>
	''' Picks the output workbook path. The OK handler later passes it to
	''' GetOrCreateSpreadsheetGearWorkbookForWriting and takes its folder as the next default export
	''' folder.
	''' </summary>
	Private Sub browse1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles browse1.Click
		On Error GoTo ErrHandler

		Dim MouseP As Cursor = Cursors.WaitCursor
		SetMicePointers(MouseP)


		Dim ofd As New SaveFileDialog
		ofd.FileName = ""
		ofd.Title = "Save results as"
		' No overwrite prompt is shown, so choosing an existing file is accepted silently at this
		' point.
		ofd.OverwritePrompt = False
		' Five filter entries: xlsx, xlsm, xls, csv and Unicode text. With AddExtension set, a
		' name typed without an extension gets the extension of the selected filter.
		ofd.Filter = "Excel Workbook (*.xlsx)|*.xlsx|Excel Macro-Enabled Workbook (*.xlsm)|*.xlsm|Excel 97-2003 Workbook (*.xls)|*.xls|CSV (Comma delimited) (*.csv)|*.csv|Unicode Text (*.txt)|*.txt"
		ofd.AddExtension = True

		ofd.ShowDialog(fMainForm)
		' Same cancel test as the database browse handlers: the name was cleared above, so empty
		' means nothing was chosen.
		If Len(ofd.FileName) = 0 Then
			MouseP = Cursors.Default
			SetMicePointers(MouseP)
			Exit Sub
		Else
			WorkbookTextBox.Text = ofd.FileName
		End If
		ofd = Nothing

		MouseP = Cursors.Default
		SetMicePointers(MouseP)
		Exit Sub
ErrHandler: 
		ErrorsFromGUI(True, Nothing, "", Nothing)
    End Sub


    ''' <summary>
    ''' Shared handler for both run browse buttons. The sender decides which database textbox must
    ''' be filled and which run textbox receives the chosen run.
    ''' </summary>
    Private Sub BrowseRunsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BrowseRunsButton.Click, BrowseRunsButton2.Click
        Try
            Dim MouseP As Cursor = Cursors.WaitCursor
            SetMicePointers(MouseP)

            If sender Is BrowseRunsButton Then
                ' A run cannot be browsed without a database path. The warning returns early, and
                ' the Finally block still restores the cursor.
                If Len(DBBox.Text) = 0 Then
                    EvvezoMessageBox.Show("Please specify a valid database.", Text, , MessageBoxIcon.Warning)
                    Exit Sub
                End If
                ' The first run textbox is passed in. Its TextChanged event is handled by
                ' RunSelectedTextBox_TextChanged, which rebuilds the first well list from DBBox.
                ShowOpenRunDialog(RunSelectedTextBox, DBBox.Text, FUTUREDatabase.RecentFolderTypes.ExportToExcel, EvvezoBrowser.TypesToOpen.Models, False)
            ElseIf sender Is BrowseRunsButton2 Then
                If Len(DBBox2.Text) = 0 Then
                    EvvezoMessageBox.Show("Please specify a valid database.", Text, , MessageBoxIcon.Warning)
                    Exit Sub
                End If
                ' The same call for the second profile, reading DBBox2 and targeting the second
                ' run textbox and well list.
                ShowOpenRunDialog(RunSelectedTextBox2, DBBox2.Text, FUTUREDatabase.RecentFolderTypes.ExportToExcel, EvvezoBrowser.TypesToOpen.Models, False)
            End If

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            Dim MouseP As Cursor = Cursors.Default
            SetMicePointers(MouseP)
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds a well list whenever either run textbox changes. The sender picks the grid and
    ''' database textbox for the first or second profile. The run is then looked up by its long name
    ''' in that database, and its entities with profiles fill the grid.
    ''' </summary>
    Private Sub RunSelectedTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RunSelectedTextBox.TextChanged, RunSelectedTextBox2.TextChanged
        ' With Resume Next, a bad database path or a failing lookup just moves on, leaving the
        ' grid cleared.
        On Error Resume Next

        Dim EvvezoGrid As EvvezoListTable
        Dim DatabaseTextBox As TextBox
        Dim SelectedRunName As String
        Dim SelectedModel As Boolean = True

        If sender Is RunSelectedTextBox Then
            EvvezoGrid = EvvezoListTable1
            DatabaseTextBox = DBBox
            SelectedRunName = RunSelectedTextBox.Text
        Else
            EvvezoGrid = EvvezoListTable2
            DatabaseTextBox = DBBox2
            SelectedRunName = RunSelectedTextBox2.Text
        End If

        ' Cleared first, so an unknown database or run name ends with an empty list instead of the
        ' previous run's wells.
        EvvezoGrid.RowCount = 0

        ' SelectedModel is set to True above and never changed, so the lookup always runs.
        If SelectedModel Then
            Dim db As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(DatabaseTextBox.Text)

            ' If either the database or the run lookup returns Nothing, the grid stays empty.
            If db IsNot Nothing Then
                Dim run As DatabaseRun = db.DatabaseRunFromLongName(SelectedRunName)
                If run IsNot Nothing Then
                    EvvezoGrid.FillTable(run, Nothing, EvvezoListTable.ListTypes.EntitiesWithProfiles)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' One handler serves the single, double and stacked mode buttons. It updates the controls that
    ''' depend on the mode.
    ''' </summary>
    Private Sub PlotOptionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles OptionButtonDoublePr.CheckedChanged, OptionButtonSinglePr.CheckedChanged, OptionButtonStack.CheckedChanged
        Try
            ' Skips events raised while the constructor is still building the form.
            If m_Initialising Then Exit Sub
            Dim btn As RadioButton
            ' The exact type is compared, so only a plain RadioButton sender is accepted; anything
            ' else is reported as an error.
            If sender.GetType Is GetType(RadioButton) Then
                btn = DirectCast(sender, RadioButton)
            Else
                Throw New ApplicationException("Unrecognized sender in ExportToExcel.PlotOptionChanged.")
            End If
            ' Switching modes raises CheckedChanged on both the button being cleared and the one
            ' being set. Acting only on the checked one runs the update once per change.
            If btn.Checked Then
                SetDoubleProfileControlsVisibility()

                ' Stacked mode only writes cumulatives and rates per stream, so GOR, BSW, pressure
                ' and the colour convention are disabled there. The stacked builders never read
                ' those options.
                CheckBoxGOR.Enabled = Not (OptionButtonStack.Checked)
                CheckBoxBSW.Enabled = Not (OptionButtonStack.Checked)
                CheckBoxPressure.Enabled = Not (OptionButtonStack.Checked)
                ColorConventionFrame.Enabled = Not (OptionButtonStack.Checked)

                ' Historical comparison is offered only in double-profile mode. The box keeps its
                ' Checked state while disabled.
                UseHistoricalsCheckBox.Enabled = OptionButtonDoublePr.Checked
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Shows the second-profile controls only in double mode. It also resizes the first grid: 82
    ''' high when it shares space with the second set, 225 when it stands alone.
    ''' </summary>
    Private Sub SetDoubleProfileControlsVisibility()
        On Error Resume Next
        Dim ctrl As Control
        For Each ctrl In m_doubleProfileControls
            ctrl.Visible = (OptionButtonDoublePr.Checked)
        Next ctrl
        If OptionButtonDoublePr.Checked Then
            EvvezoListTable1.Height = 82
        Else
            EvvezoListTable1.Height = 225
        End If
    End Sub

    ''' <summary>
    ''' When the second profile comes from the first run's historical data, the second database, run
    ''' and list are not needed, so they are disabled while the box is ticked. Their visibility is
    ''' still set by SetDoubleProfileControlsVisibility.
    ''' </summary>
    Private Sub UseHistoricalsCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UseHistoricalsCheckBox.CheckedChanged
        Dim ctrl As Control
        For Each ctrl In m_doubleProfileControls
            ctrl.Enabled = (Not UseHistoricalsCheckBox.Checked)
        Next ctrl
    End Sub


    ''' <summary>
    ''' Restores the saved colour and gas preferences, picks units from the active model, proposes a
    ''' workbook path, and prefills the first database and run from the active model.
    ''' </summary>
    Private Sub frmExportToExcel_Load(ByVal sender As System.Object, ByVal e As EventArgs) Handles MyBase.Load

        ' Keeps the form within the visible screen area before any control values are set.
        FormTools.ConstrainSizeToVisibleScreenArea(Me)

        Try
            ' Any value other than "Red", including an empty setting, selects green oil.
            If MyFutureUserSettings.OilPlotColour = "Red" Then
                OptionOilRed.Checked = True
            Else
                OptionOilGreen.Checked = True
            End If

            ' Any value other than "Produced" selects total gas.
            If MyFutureUserSettings.GasProducedOrTotal = "Produced" Then
                OptionProducedGas.Checked = True
            Else
                OptionTotalGas.Checked = True
            End If

            ' Field units are the default when there is no active model. Metric is chosen only
            ' when the model's Units is something other than "Field".
            If FutureApp.ActiveModel Is Nothing OrElse FutureApp.ActiveModel.Units = "Field" Then
                OptionMetricUnit.Checked = False
                OptionFieldUnit.Checked = True
            Else
                OptionMetricUnit.Checked = True
                OptionFieldUnit.Checked = False
            End If

            With WorkbookTextBox
                ' A default name is built only when the box is empty. It uses the model name as
                ' converted by ConvertNameToExcelSpecification and ends in .xls.
                If .Text = vbNullString Then
                    If FutureApp.ActiveModel IsNot Nothing Then
                        .Text = FutureApp.ExportDirectory & "\FUTURE results for " & FutureApp.ConvertNameToExcelSpecification(FutureApp.ActiveModel.Name) & ".xls"
                    Else
                        .Text = FutureApp.ExportDirectory & "\FUTURE results.xls"
                    End If
                End If
                ' Applied whether the path was just defaulted or was already there.
                .Text = GiveUnusedFileAddress(.Text)
            End With


            ' Both lists start empty. The first is refilled through the run textbox assignment
            ' below.
            EvvezoListTable1.RowCount = 0
            EvvezoListTable2.RowCount = 0
            If FutureApp.ActiveModel IsNot Nothing AndAlso FutureApp.ActiveModel(False) IsNot Nothing Then
                ' DBBox is set before the run name because assigning RunSelectedTextBox.Text
                ' raises TextChanged, and that handler reads DBBox to find the run. The reverse
                ' order would search whatever database DBBox held before.
                DBBox.Text = FutureApp.ActiveModel(False).Database.Address
                RunSelectedTextBox.Text = FutureApp.ActiveModel(False).LongName
            End If

            ' Applies the starting radio state, because PlotOptionChanged ignored the events
            ' raised during construction.
            SetDoubleProfileControlsVisibility()

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Closes the form without exporting. Saved preferences are only written by the OK handler.
    ''' </summary>
    Private Sub CancelButton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelButton_Renamed.Click

        Try
            Me.Close()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Checks the selections, saves the colour and gas preferences, opens or creates the workbook,
    ''' snapshots the options, builds stacked or line output, saves in the background, remembers the
    ''' folder and closes the form.
    ''' </summary>
    Private Sub CommandButtonOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandButtonOK.Click
        Try
            Dim MouseP As Cursor = Cursors.WaitCursor
            SetMicePointers(MouseP)
            ' At least one of rates, cumulatives, pressure or gas composition must be ticked. GOR
            ' or BSW alone does not pass this check.
            If Not CheckBoxRates.Checked And Not CheckBoxCum.Checked And Not CheckBoxPressure.Checked And Not CheckBoxGasComp.Checked Then
                EvvezoMessageBox.Show("You have selected neither Rates, Cumulatives, Pressures, nor Gas Composition to be plotted", Text, , MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' Every mode needs at least one entity selected in the first list.
            If EvvezoListTable1.GetSelectedEntities.Count = 0 Then
                EvvezoMessageBox.Show("Nothing has been chosen to be plotted.", Text, , MessageBoxIcon.Warning)
                Exit Sub
            End If

            If OptionButtonDoublePr.Checked Then
                ' In double mode the second list may be empty only when the first run's historical
                ' data supplies the second profile.
                If EvvezoListTable2.GetSelectedEntities.Count = 0 AndAlso Not UseHistoricalsCheckBox.Checked Then
                    EvvezoMessageBox.Show("Nothing has been chosen to be plotted in the second place.", Text, , MessageBoxIcon.Warning)
                    Exit Sub
                End If
            End If
            ' Preferences are stored as soon as validation passes and before the workbook is
            ' opened, so they persist even if the export later fails.
            If OptionProducedGas.Checked = True Then
                MyFutureUserSettings.GasProducedOrTotal = "Produced"
            Else
                MyFutureUserSettings.GasProducedOrTotal = "Total"

            End If
            If OptionOilRed.Checked = True Then
                MyFutureUserSettings.OilPlotColour = "Red"
            Else
                MyFutureUserSettings.OilPlotColour = "Green"

            End If

            ' The workbook is requested for the path in the box. A Nothing result or an empty path
            ' stops with a message, and Finally resets the cursor.
            Dim XLBook As IWorkbook = GetOrCreateSpreadsheetGearWorkbookForWriting(WorkbookTextBox.Text)
            If Len(WorkbookTextBox.Text) = 0 Or XLBook Is Nothing Then
                EvvezoMessageBox.Show("No excel sheet is created", Text, MessageBoxButtons.OK)
                Exit Sub
            End If

            ' The first profile's run is looked up from the first database and run boxes.
            Dim DBRun As DatabaseRun = GetDBRun(DBBox.Text, RunSelectedTextBox.Text)

            ' Must come before either builder, because both read m_PlotOptions instead of the
            ' controls.
            ReadPlotOptions()

            ' Stacked mode uses only the first run and ignores the second-profile inputs.
            If OptionButtonStack.Checked Then
                CreateStackedProfilesSSG(DBRun, XLBook)
            Else
                Dim DBRun2 As DatabaseRun
                If OptionButtonDoublePr.Checked Then
                    ' With historicals ticked, the second profile is the first run's
                    ' HistoricalSpectre, so DBBox2 and RunSelectedTextBox2 are not read.
                    If UseHistoricalsCheckBox.Checked Then
                        DBRun2 = DBRun.HistoricalSpectre
                    Else
                        DBRun2 = GetDBRun(DBBox2.Text, RunSelectedTextBox2.Text)
                    End If
                Else
                    ' Single mode passes Nothing, so CreateLinePlotsSSG adds series for the first
                    ' run only.
                    DBRun2 = Nothing
                End If
                CreateLinePlotsSSG(DBRun, DBRun2, XLBook)
            End If

            ' Saving starts only after every sheet and chart is built.
            BackgroundSaveExcelWorkbookSGG(XLBook, True, True)

            ' The folder of the chosen path becomes FutureApp.ExportDirectory, which the Load
            ' handler uses the next time it builds a default path.
            FutureApp.ExportDirectory = Directory(WorkbookTextBox.Text)

            ' The form closes only after a successful export. An exception skips this, is reported
            ' by ErrorsFromGUI, and leaves the form open.
            Me.Close()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        Finally
            ' Finally also runs on each early Exit Sub above, so the cursor is restored on every
            ' return.
            Dim MouseP As Cursor = Cursors.Default
            SetMicePointers(MouseP)
        End Try
    End Sub


    ''' <summary>
    ''' Builds line charts for each entity selected in the first list. It finds or creates one chart
    ''' per requested kind and adds series from the first run and, in double mode, from the second
    ''' run or historical data. It then titles and formats each chart. Series numbering continues
    ''' from the first run into the second, so one chart can hold both profiles with distinct
    ''' suffixes and line weights.
    ''' </summary>
    Private Sub CreateLinePlotsSSG(ByVal DBRun As DatabaseRun, ByVal DBRun2 As DatabaseRun, ByVal xlWorkbook As IWorkbook)

        Dim XLRatesChart As IChart
        Dim XLCumsChart As IChart
        Dim XLPressureChart As IChart
        Dim XLGORChart As IChart
        Dim XLCompositionChart As IChart
        Dim ChartTitle As String


        Dim FirstDate As String
        Dim secondDate As String

        Dim productionUnits As String
        Dim GasProductionUnits As String
        Dim PressureUnits As String


        ' Every entity pass asks FindOrCreateExcelChartSSG for the same chart names, such as
        ' "RatesChart".
        For Each entityName As String In EvvezoListTable1.GetSelectedEntities
            ' Reset on each pass, so a chart kind that is switched off stays Nothing and is
            ' skipped by the series and formatting steps.
            XLRatesChart = Nothing
            XLCumsChart = Nothing
            XLPressureChart = Nothing
            XLGORChart = Nothing
            XLCompositionChart = Nothing
            With m_PlotOptions

                If .Rates Then
                    XLRatesChart = ADONETUtilities.FindOrCreateExcelChartSSG(xlWorkbook, "RatesChart", False)

                    If XLRatesChart IsNot Nothing Then
                        XLRatesChart.ChartType = ChartType.LineMarkers
                    End If
                End If

                If .Cumulatives Then
                    XLCumsChart = ADONETUtilities.FindOrCreateExcelChartSSG(xlWorkbook, "CumulativesChart", False)
                    XLCumsChart.ChartType = ChartType.LineMarkers
                End If

                If .Pressure Then
                    XLPressureChart = ADONETUtilities.FindOrCreateExcelChartSSG(xlWorkbook, "PressuresChart", False)
                    XLPressureChart.ChartType = ChartType.LineMarkers
                End If


                ' GOR and BSW share one chart, so either option alone creates it.
                If .GOR = True Or .BSW = True Then
                    XLGORChart = ADONETUtilities.FindOrCreateExcelChartSSG(xlWorkbook, "GORChart", False)
                    XLGORChart.ChartType = ChartType.LineMarkers
                End If

                If .GasComposition Then
                    XLCompositionChart = ADONETUtilities.FindOrCreateExcelChartSSG(xlWorkbook, "CompositionChart", False)
                    XLCompositionChart.ChartType = ChartType.LineMarkers
                End If
            End With
            ' When every series belongs to one entity (single profile or historical comparison),
            ' the title starts with the entity name. With two different wells it starts empty, and
            ' each series line names its own well instead.
            If DBRun2 Is Nothing OrElse UseHistoricalsCheckBox.Checked Then
                ChartTitle = entityName & Environment.NewLine
            Else
                ChartTitle = ""
            End If
            ' The returned count is fed into the second call, so numbering continues. If the first
            ' run yields 2 profiles, the second run's series start at 3.
            Dim SeriesCount As Integer = SingleProfilesByEntitySSG(DBRun, entityName, xlWorkbook, XLRatesChart, XLCumsChart, XLPressureChart, XLGORChart, XLCompositionChart, 0, ChartTitle)
            If DBRun2 IsNot Nothing Then
                Dim well2 As String
                If UseHistoricalsCheckBox.Checked Then
                    well2 = entityName
                Else
                    ' Only the first entity selected in the second list is used, paired against
                    ' every entity of the first list.
                    well2 = EvvezoListTable2.GetSelectedEntities(0)
                End If
                SeriesCount = SingleProfilesByEntitySSG(DBRun2, well2, xlWorkbook, XLRatesChart, XLCumsChart, XLPressureChart, XLGORChart, XLCompositionChart, SeriesCount, ChartTitle)
            End If

            ' The unit strings are set after the series are added; they feed only the axis titles.
            If m_PlotOptions.UseMetric Then
                productionUnits = "sm³"
                GasProductionUnits = "ksm³"
                PressureUnits = "bar"
            Else
                productionUnits = "stb"
                GasProductionUnits = "kscf"
                PressureUnits = "psi"
            End If
            ' FirstDate and secondDate hold axis titles, not dates. In metric, FirstDate reads
            ' "Rates [sm³/day(liquid), ksm³/day(gas)]".
            FirstDate = "Rates [" & productionUnits & "/day(liquid), " & GasProductionUnits & "/day(gas)]"
            secondDate = "Cumulatives [" & productionUnits & " (liquid), " & GasProductionUnits & " (gas)]"
            ' The unit variables are overwritten with full titles in this order because each line
            ' reads the unit values before its own variable is replaced. The GOR line must run
            ' before GasProductionUnits is reused for the composition title. Metric gives "GOR
            ' [ksm³/sm³], BSW".
            PressureUnits = "Pressures [" & PressureUnits & "]"
            productionUnits = "GOR [" & GasProductionUnits & "/" & productionUnits & "], BSW"
            GasProductionUnits = "Gas Composition, GasSpecificGravity, OilDensity"

            ' Charts that were not requested are still Nothing and get no title or formatting.
            If XLRatesChart IsNot Nothing Then
                FormatChartSSG(XLRatesChart, ChartTitle, FirstDate)
            End If
            If XLCumsChart IsNot Nothing Then
                FormatChartSSG(XLCumsChart, ChartTitle, secondDate)
            End If
            If XLPressureChart IsNot Nothing Then
                FormatChartSSG(XLPressureChart, ChartTitle, PressureUnits)
            End If
            If XLGORChart IsNot Nothing Then
                FormatChartSSG(XLGORChart, ChartTitle, productionUnits)
            End If
            If XLCompositionChart IsNot Nothing Then
                FormatChartSSG(XLCompositionChart, ChartTitle, GasProductionUnits)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Adds one profile's data and series per run for the given entity and returns the updated
    ''' series count. A run without sub-runs is read directly. A run with sub-runs is replaced by
    ''' its profile runs, each handled by a recursive call that threads the count and the ByRef
    ''' chart title through. Only profiles with data add a data block, series and a numbered title
    ''' line.
    ''' </summary>
    Private Function SingleProfilesByEntitySSG(ByVal DBRun As DatabaseRun, ByVal entityName As String, ByVal xlWorkbook As IWorkbook, ByVal RatesChart As IChart, ByVal CumsChart As IChart, _
                                                                          ByVal PressureChart As IChart, ByVal GORChart As IChart, ByVal GasCompChart As IChart, ByVal SeriesCount As Integer, ByRef chartTitle As String) As Integer

        Dim run As DatabaseRun
        Dim profile As DatabaseProductionProfile
        Dim XLDataSheet As IWorksheet
        ' A run that has sub-runs is not read itself. Each of its profile runs is visited in turn
        ' and may recurse further.
        If DBRun.GetSubRuns.Count = 0 Then
            profile = FutureApp.GetDatabaseProfile(DBRun, entityName, True)
            ' Historical fallback. When comparing with history, if the historical run has no data
            ' for this entity and is its own historical run, a profile is built on this run from
            ' the actual run's membership for the entity.
            If UseHistoricalsCheckBox.Checked AndAlso profile.NoDataFound AndAlso DBRun.ID = DBRun.HistoricalSpectre.ID Then
                ' The actual run is looked up again from the first database and run boxes.
                Dim actualRun As DatabaseRun = GetDBRun(DBBox.Text, RunSelectedTextBox.Text)
                profile = New DatabaseProductionProfile(DBRun, actualRun.WellMembership(entityName))
                ' The entity name is set by hand, so the sheet header written later shows it.
                profile.EntityName = entityName
            End If
            ' A profile with no data adds no sheet data, no series and no title line, and does not
            ' advance the count.
            If Not profile.NoDataFound Then
                ' Every profile writes to the sheet named "FUTUREData". The series added next find
                ' that sheet by name through the chart's workbook.
                XLDataSheet = ADONETUtilities.FindOrCreateExcelSheetSSG(xlWorkbook, "FUTUREData", False)
                AddSingleProfilesToExcelFileSSG(profile, XLDataSheet, xlWorkbook, RatesChart, CumsChart, PressureChart, GORChart, GasCompChart, SeriesCount)

                ' Incremented after the series were added with seriesCount + 1, so the title
                ' number matches the series suffix. The first profile gives series such as "Oil
                ' Rate_1" and the title line "1) " followed by the run's long name.
                SeriesCount = SeriesCount + 1
                ' In single or historical mode the entity is already at the head of the title, so
                ' each line names only the run. Two-well double mode also names the entity.
                If OptionButtonSinglePr.Checked OrElse UseHistoricalsCheckBox.Checked Then
                    chartTitle = chartTitle & Environment.NewLine & SeriesCount & ") " & DBRun.LongName
                Else
                    chartTitle = chartTitle & Environment.NewLine & SeriesCount & ") " & entityName & " - " & DBRun.LongName
                End If
            End If
        Else
            For Each run In DBRun.GetProfileRuns
                SeriesCount = SingleProfilesByEntitySSG(run, entityName, xlWorkbook, RatesChart, CumsChart, PressureChart, GORChart, GasCompChart, SeriesCount, chartTitle)
            Next run
        End If

        ' Count after this run and all its profile runs have been processed.
        SingleProfilesByEntitySSG = SeriesCount
    End Function

    ''' <summary>
    ''' Writes the profile's data block to the sheet, then adds its series to each chart that was
    ''' created for this entity.
    ''' </summary>
    Private Sub AddSingleProfilesToExcelFileSSG(ByVal profileToAdd As DatabaseProductionProfile, ByVal XLDataSheet As IWorksheet, ByVal xlWorkbook As IWorkbook, ByVal RatesChart As IChart, ByVal CumsChart As IChart, _
                                            ByVal PressureChart As IChart, ByVal GORChart As IChart, ByVal GasCompChart As IChart, ByVal seriesCount As Integer)

        AddSingleProfileEntityDataToExcelSheetSSG(profileToAdd, XLDataSheet, xlWorkbook)

        Dim chartSheetName As String = XLDataSheet.Name
        ' The last data row in the 1-based numbering the chart helpers use. Data starts at
        ' zero-based row 5 (1-based row 6). With UpperBound 11 the data fills zero-based rows
        ' 5–16, so lastRow is 17.
        Dim lastRow As Integer = profileToAdd.UpperBound + 6
        ' Series numbers start at 1. The first profile (seriesCount 0) gets suffix _1 and line
        ' weight 1.
        Dim SeriesNumber As Integer = seriesCount + 1


        ' Each chart helper adds series only for the streams ticked in m_PlotOptions.
        If Not RatesChart Is Nothing Then
            AddEntityDataToRatesChartSSG(chartSheetName, lastRow, RatesChart, SeriesNumber)
        End If

        If Not CumsChart Is Nothing Then
            AddEntityDataToCumsChartSSG(chartSheetName, lastRow, CumsChart, SeriesNumber)
        End If

        If Not PressureChart Is Nothing Then
            AddEntityDataToPressureChartSSG(chartSheetName, lastRow, PressureChart, SeriesNumber)
        End If

        If Not GORChart Is Nothing Then
            AddEntityDataToGORChartSSG(chartSheetName, lastRow, GORChart, SeriesNumber)
        End If

        If Not GasCompChart Is Nothing Then
            AddEntityDataToGasCompChartSSG(chartSheetName, lastRow, GasCompChart, SeriesNumber)
        End If

    End Sub

    ''' <summary>
    ''' Writes one profile to the data sheet. It fills a run/database/entity/time header in A1:B4,
    ''' column titles in row 5 from column D, a units legend in A6:A12, and the date and value
    ''' columns below the titles. The column layout here is what the chart helpers reference.
    ''' </summary>
    Private Sub AddSingleProfileEntityDataToExcelSheetSSG(ByVal profileToAdd As DatabaseProductionProfile, ByVal xlDataSheet As IWorksheet, ByVal xlWorkbook As IWorkbook)
        Dim sheetName As String = xlDataSheet.Name
        ' Kept as a string for the A1 reference below. UpperBound 11 gives "17", so the range is
        ' D6:D17.
        Dim lastRow As String = CStr(profileToAdd.UpperBound + 6)
        With xlDataSheet
            .Cells(0, 0).Value = "Run"
            .Cells(0, 1).Value = profileToAdd.ParentRun.LongName
            .Cells(1, 0).Value = "Database"
            .Cells(1, 1).Value = profileToAdd.ParentRun.Database.Address
            .Cells(2, 0).Value = "Name"
            .Cells(2, 1).Value = profileToAdd.EntityName
            .Cells(3, 0).Value = "Exported on"
            ' Export time uses the program's stored date-and-time text format.
            .Cells(3, 1).Value = ToFUTUREStoredDateAndTimeFormat(Now)

            ' Widens columns A and B for the header labels and values.
            .Cells(0, 0).ColumnWidth = 25
            .Cells(0, 1).ColumnWidth = 18

            ' The four title variants differ only in units and the produced/total gas wording.
            ' Each has 38 entries in the same order.
            Dim rangeArray As Array
            If m_PlotOptions.UseMetric Then
                If m_PlotOptions.UseProducedNotTotalGas Then
                    rangeArray = New String(,) {{"Date", "Oil cum (sm3)", "Gas cum (ksm3)", "Water cum (sm3)", "Oil rate (sm3/day)", _
                        "Gas rate (ksm3/day)", "Water rate (sm3/day)", "GOR (ksm3/sm3)", "Watercut", "Liquid rate (sm3/day)", _
                        "Active wells", "Operating days cum", "Lift gas cum (ksm3)", "Water inj cum (sm3)", "Gas inj cum (ksm3)", _
                        "Lift gas rate (ksm3/day)", "Water inj rate (sm3/day)", "Gas inj rate (ksm3/day)", "ReservoirOrInPressure (bars)", "OutPressure (bars)", "Flowing wells", "Producing wells", "Injecting wells", "Shut-in wells", "Abandoned wells", _
                                                    "Gas C1 (mole fraction)", "Gas C2 (mole fraction)", "Gas C3 (mole fraction)", "Gas C4 (mole fraction)", "Gas C5 (mole fraction)", "Gas C6 (mole fraction)", "Gas C7+ (mole fraction)", _
                                                    "Gas CO2 (mole fraction)", "Gas N2 (mole fraction)", "Gas H2S (ppm)", "Gas Specific gravity (relative to air)", "Oil surface density (kg/m3)", "Gas Other (mole fraction)"}}
                    ' Titles go in zero-based row 4 starting at column 3 (D), directly above the
                    ' data. The 1×38 array has Length 38, so the title row runs from column 3 to
                    ' column 40.
                    Utilities.FillRangeWithArray(.Range(4, 3, 4, 3 + rangeArray.Length - 1), False, CType(rangeArray, String(,)), 0, 0)

                Else


                    ' The metric total-gas titles are the same text as the produced-gas variant
                    ' above.
                    rangeArray = New String(,) {{"Date", "Oil cum (sm3)", "Gas cum (ksm3)", "Water cum (sm3)", "Oil rate (sm3/day)", _
                                "Gas rate (ksm3/day)", "Water rate (sm3/day)", "GOR (ksm3/sm3)", "Watercut", "Liquid rate (sm3/day)", _
                                "Active wells", "Operating days cum", "Lift gas cum (ksm3)", "Water inj cum (sm3)", "Gas inj cum (ksm3)", _
                                "Lift gas rate (ksm3/day)", "Water inj rate (sm3/day)", "Gas inj rate (ksm3/day)", "ReservoirOrInPressure (bars)", "OutPressure (bars)", "Flowing wells", "Producing wells", "Injecting wells", "Shut-in wells", "Abandoned wells", _
                                                            "Gas C1 (mole fraction)", "Gas C2 (mole fraction)", "Gas C3 (mole fraction)", "Gas C4 (mole fraction)", "Gas C5 (mole fraction)", "Gas C6 (mole fraction)", "Gas C7+ (mole fraction)", _
                                                            "Gas CO2 (mole fraction)", "Gas N2 (mole fraction)", "Gas H2S (ppm)", "Gas Specific gravity (relative to air)", "Oil surface density (kg/m3)", "Gas Other (mole fraction)"}}
                    Utilities.FillRangeWithArray(.Range(4, 3, 4, 3 + rangeArray.Length - 1), False, CType(rangeArray, String(,)), 0, 0)

                End If
            Else
                If m_PlotOptions.UseProducedNotTotalGas Then

                    ' Field titles name the gas basis ("Produced" or "Total") and give oil density
                    ' in deg API.
                    rangeArray = New String(,) {{"Date", "Oil cum (stb)", "Produced Gas cum (kscf)", "Water cum (stb)", "Oil rate (stb/day)", _
                                "Produced Gas rate (kscf/day)", "Water rate (stb/day)", "GOR (kscf/stb)", "Watercut", "Liquid rate (stb/day)", _
                                "Active wells", "Operating days cum", "Lift gas cum (kscf)", "Water inj cum (stb)", "Gas inj cum (kscf)", _
                                "Lift gas rate (kscf/day)", "Water inj rate (stb/day)", "Gas inj rate (kscf/day)", "ReservoirOrInPressure (psi)", "OutPressure (psi)", "Flowing wells", "Producing wells", "Injecting wells", "Shut-in wells", "Abandoned wells", _
                                                            "Gas C1 (mole fraction)", "Gas C2 (mole fraction)", "Gas C3 (mole fraction)", "Gas C4 (mole fraction)", "Gas C5 (mole fraction)", "Gas C6 (mole fraction)", "Gas C7+ (mole fraction)", _
                                                            "Gas CO2 (mole fraction)", "Gas N2 (mole fraction)", "Gas H2S (ppm)", "Gas Specific gravity (relative to air)", "Oil surface density (deg API)", "Gas Other (mole fraction)"}}
                    Utilities.FillRangeWithArray(.Range(4, 3, 4, 3 + rangeArray.Length - 1), False, CType(rangeArray, String(,)), 0, 0)

                Else
                    rangeArray = New String(,) {{"Date", "Oil cum (stb)", "Total Gas cum (kscf)", "Water cum (stb)", "Oil rate (stb/day)", _
                                "Total Gas rate (kscf/day)", "Water rate (stb/day)", "GOR (kscf/stb)", "Watercut", "Liquid rate (stb/day)", _
                                "Active wells", "Operating days cum", "Lift gas cum (kscf)", "Water inj cum (stb)", "Gas inj cum (kscf)", _
                                "Lift gas rate (kscf/day)", "Water inj rate (stb/day)", "Gas inj rate (kscf/day)", "ReservoirOrInPressure (psi)", "OutPressure (psi)", "Flowing wells", "Producing wells", "Injecting wells", "Shut-in wells", "Abandoned wells", _
                                                            "Gas C1 (mole fraction)", "Gas C2 (mole fraction)", "Gas C3 (mole fraction)", "Gas C4 (mole fraction)", "Gas C5 (mole fraction)", "Gas C6 (mole fraction)", "Gas C7+ (mole fraction)", _
                                                            "Gas CO2 (mole fraction)", "Gas N2 (mole fraction)", "Gas H2S (ppm)", "Gas Specific gravity (relative to air)", "Oil surface density (deg API)", "Gas Other (mole fraction)"}}
                    Utilities.FillRangeWithArray(.Range(4, 3, 4, 3 + rangeArray.Length - 1), False, CType(rangeArray, String(,)), 0, 0)

                End If
            End If


            ' The units legend goes in zero-based rows 5–11 of column A, next to the data rows.
            If m_PlotOptions.UseMetric Then
                .Cells(5, 0).Value = "UNITS: METRIC"
                .Cells(6, 0).Value = "Liquid Cumulatives: sm3"
                .Cells(7, 0).Value = "Liquid Rates: sm3/day"
                .Cells(8, 0).Value = "Gas Cumulatives: ksm3"
                .Cells(9, 0).Value = "Gas Rates: ksm3/day"
                .Cells(10, 0).Value = "GOR : ksm3/sm3"
                .Cells(11, 0).Value = "Pressure: Bars"
            Else
                .Cells(5, 0).Value = "UNITS: FIELD"
                .Cells(6, 0).Value = "Liquid Cumulatives: stb"
                .Cells(7, 0).Value = "Liquid Rates: stb/day"
                .Cells(8, 0).Value = "Gas Cumulatives: kscf"
                .Cells(9, 0).Value = "Gas Rates: kscf/day"
                .Cells(10, 0).Value = "GOR : kscf/stb"
                .Cells(11, 0).Value = "Pressure: psi"
            End If

            ' Dates in column D, from row 6 to lastRow, get a day-month-year display format.
            xlDataSheet.Range("D6:D" & lastRow).NumberFormat = "d-mmm-yy"
            ' Zero-based last data row. UpperBound 11 gives 16, so each fill below covers rows
            ' 5–16, one row per profile element.
            Dim lastDataRow As Integer = 5 + profileToAdd.UpperBound
            ' Column layout from D (zero-based 3): date; cumulative oil, gas and water in 4–6;
            ' their rates in 7–9; GOR 10; water cut 11; liquid rate 12; active wells 13;
            ' cumulative operating days 14; lift gas, injected water and injected gas cumulatives
            ' in 15–17 and rates in 18–20; pressures in 21–22.
            If m_PlotOptions.UseMetric Then

                Utilities.FillRangeWithArray_1_DimDates(.Range(5, 3, lastDataRow, 3), True, profileToAdd.DatesArray)
                .Cells(5, 3).ColumnWidth = 10
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 4, lastDataRow, 4), True, profileToAdd.Oil.GetArray_Cumulative_Metric)
                ' Column 5 here, and column 8 for rates, holds produced or total gas according to
                ' UseProducedNotTotalGas, matching the title chosen above.
                If m_PlotOptions.UseProducedNotTotalGas Then
                    Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 5, lastDataRow, 5), True, profileToAdd.ProdGas.GetArray_Cumulative_Metric)
                Else
                    Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 5, lastDataRow, 5), True, profileToAdd.TotalGas.GetArray_Cumulative_Metric)
                End If
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 6, lastDataRow, 6), True, profileToAdd.Water.GetArray_Cumulative_Metric)
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 7, lastDataRow, 7), True, profileToAdd.Oil.GetArray_RatePerCalendarDay_Metric(False))
                If m_PlotOptions.UseProducedNotTotalGas Then
                    Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 8, lastDataRow, 8), True, profileToAdd.ProdGas.GetArray_RatePerCalendarDay_Metric(False))
                Else
                    Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 8, lastDataRow, 8), True, profileToAdd.TotalGas.GetArray_RatePerCalendarDay_Metric(False))
                End If
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 9, lastDataRow, 9), True, profileToAdd.Water.GetArray_RatePerCalendarDay_Metric(False))
                ' The first GetArray argument follows the unit system: True in this metric branch,
                ' False in the field branch.
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 10, lastDataRow, 10), True, profileToAdd.PGOR.GetArray(True, 1.0, Double.NaN))
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 11, lastDataRow, 11), True, profileToAdd.BSW.GetArray(True, 1.0, Double.NaN))
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 12, lastDataRow, 12), True, profileToAdd.Liquid.GetArray_RatePerCalendarDay_Metric(False))
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 13, lastDataRow, 13), True, profileToAdd.ActiveWells)
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 14, lastDataRow, 14), True, profileToAdd.CumulativeOperatingDays)
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 15, lastDataRow, 15), True, profileToAdd.LiftGas.GetArray_Cumulative_Metric)
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 16, lastDataRow, 16), True, profileToAdd.InjectionWater.GetArray_Cumulative_Metric)
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 17, lastDataRow, 17), True, profileToAdd.InjectionGas.GetArray_Cumulative_Metric)
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 18, lastDataRow, 18), True, profileToAdd.LiftGas.GetArray_RatePerCalendarDay_Metric(False))
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 19, lastDataRow, 19), True, profileToAdd.InjectionWater.GetArray_RatePerCalendarDay_Metric(False))
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 20, lastDataRow, 20), True, profileToAdd.InjectionGas.GetArray_RatePerCalendarDay_Metric(False))
                ' Metric pressures come from getter methods called with True. The field branch
                ' writes the stored ReservoirOrInPressure and OutPressure arrays directly.
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 21, lastDataRow, 21), True, profileToAdd.GetReservoirOrInPressureArray(True))
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 22, lastDataRow, 22), True, profileToAdd.GetOutPressureArray(True))


            Else

                ' The field branch fills the same columns using the non-metric cumulative and rate
                ' getters.
                Utilities.FillRangeWithArray_1_DimDates(.Range(5, 3, lastDataRow, 3), True, profileToAdd.DatesArray)
                .Cells(5, 3).ColumnWidth = 10
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 4, lastDataRow, 4), True, profileToAdd.Oil.GetCumArray(False))
                If m_PlotOptions.UseProducedNotTotalGas Then
                    Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 5, lastDataRow, 5), True, profileToAdd.ProdGas.GetCumArray(False))
                Else
                    Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 5, lastDataRow, 5), True, profileToAdd.TotalGas.GetCumArray(False))
                End If
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 6, lastDataRow, 6), True, profileToAdd.Water.GetCumArray(False))
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 7, lastDataRow, 7), True, profileToAdd.Oil.GetArray_RatePerCalendarDay(False))
                If m_PlotOptions.UseProducedNotTotalGas Then
                    Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 8, lastDataRow, 8), True, profileToAdd.ProdGas.GetArray_RatePerCalendarDay(False))
                Else
                    Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 8, lastDataRow, 8), True, profileToAdd.TotalGas.GetArray_RatePerCalendarDay(False))
                End If
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 9, lastDataRow, 9), True, profileToAdd.Water.GetArray_RatePerCalendarDay(False))
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 10, lastDataRow, 10), True, profileToAdd.PGOR.GetArray(False, 1.0, Double.NaN))
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 11, lastDataRow, 11), True, profileToAdd.BSW.GetArray(False, 1.0, Double.NaN))
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 12, lastDataRow, 12), True, profileToAdd.Liquid.GetArray_RatePerCalendarDay(False))
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 13, lastDataRow, 13), True, profileToAdd.ActiveWells)
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 14, lastDataRow, 14), True, profileToAdd.CumulativeOperatingDays)
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 15, lastDataRow, 15), True, profileToAdd.LiftGas.GetCumArray(False))
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 16, lastDataRow, 16), True, profileToAdd.InjectionWater.GetCumArray(False))
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 17, lastDataRow, 17), True, profileToAdd.InjectionGas.GetCumArray(False))
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 18, lastDataRow, 18), True, profileToAdd.LiftGas.GetArray_RatePerCalendarDay(False))
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 19, lastDataRow, 19), True, profileToAdd.InjectionWater.GetArray_RatePerCalendarDay(False))
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 20, lastDataRow, 20), True, profileToAdd.InjectionGas.GetArray_RatePerCalendarDay(False))
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 21, lastDataRow, 21), True, profileToAdd.ReservoirOrInPressure)
                Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 22, lastDataRow, 22), True, profileToAdd.OutPressure)

            End If

            ' Well counts do not depend on the unit system, so they are written once after the
            ' branch, into columns 23–27.
            Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 23, lastDataRow, 23), True, profileToAdd.FlowingWells)
            Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 24, lastDataRow, 24), True, profileToAdd.ProducingWells)
            Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 25, lastDataRow, 25), True, profileToAdd.InjectingWells)
            Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 26, lastDataRow, 26), True, profileToAdd.ShutInWells)
            Utilities.FillRangeWithArray_1_DimDouble(.Range(5, 27, lastDataRow, 27), True, profileToAdd.AbandonedWells)

        End With

    End Sub




    ''' <summary>
    ''' Adds one series per ticked stream to the rates chart. The rate columns given here are one
    ''' more than the zero-based columns they were written to (oil rate written to 7, read from 8),
    ''' matching row 6 standing for zero-based row 5.
    ''' </summary>
    Private Sub AddEntityDataToRatesChartSSG(ByVal dataSheetName As String, ByVal lastDataRow As Integer, ByVal chartToAddTo As IChart, ByVal seriesIndex As Integer)
        Dim seriesName As String
        Dim dataColumn As Integer
        Dim seriesColor As System.Drawing.Color
        Dim thickness As Integer

        Dim OilColor As System.Drawing.Color
        Dim GasColor As System.Drawing.Color

        ' UseOilGreen swaps oil and gas between green and red; water and the injected streams keep
        ' fixed colours.
        If m_PlotOptions.UseOilGreen Then
            OilColor = System.Drawing.Color.Green
            GasColor = System.Drawing.Color.Red
        Else
            OilColor = System.Drawing.Color.Red
            GasColor = System.Drawing.Color.Green
        End If

        ' i picks the stream: 0 oil, 1 gas, 2 water, 3 lift gas, 4 gas injection, 5 water
        ' injection. Case 5 is listed before Case 4, but Select matches by value, so series are
        ' added in i order.
        For i As Integer = 0 To 5
            ' Reset on each pass. A stream that is switched off leaves 0, so the name and colour
            ' left over from an earlier pass are never used.
            dataColumn = 0

            Select Case i
                Case 0
                    If m_PlotOptions.Oil Then
                        seriesName = "Oil Rate_" & seriesIndex
                        seriesColor = OilColor
                        dataColumn = 8
                    End If
                Case 1
                    If m_PlotOptions.Gas Then
                        If m_PlotOptions.UseProducedNotTotalGas = True Then
                            seriesName = "Produced Gas Rate_" & seriesIndex
                        Else
                            seriesName = "Total Gas Rate_" & seriesIndex
                        End If
                        dataColumn = 9
                        seriesColor = GasColor
                    End If
                Case 2
                    If m_PlotOptions.Water Then
                        seriesName = "Water Rate_" & seriesIndex
                        seriesColor = System.Drawing.Color.Blue
                        dataColumn = 10
                    End If
                Case 3
                    If m_PlotOptions.LiftGas Then
                        seriesName = "Lift Gas Rate_" & seriesIndex
                        seriesColor = System.Drawing.Color.Yellow
                        dataColumn = 19
                    End If
                Case 5
                    If m_PlotOptions.InjectionWater Then
                        seriesName = "Water Injection Rate_" & seriesIndex
                        seriesColor = System.Drawing.Color.Magenta
                        dataColumn = 20
                    End If
                Case 4
                    If m_PlotOptions.InjectionGas Then
                        seriesName = "Gas Injection Rate_" & seriesIndex
                        seriesColor = System.Drawing.Color.Aqua
                        dataColumn = 21
                    End If
            End Select

            If dataColumn > 0 Then
                ' Line weight cycles 1, 2, 3, 4 by series number, so overlaid profiles differ.
                ' Series 5 gives 5 Mod 4 = 1; series 4 gives 0, which becomes 4.
                thickness = (seriesIndex Mod 4)
                If thickness = 0 Then thickness = 4
                ' Points run from row 6 to lastDataRow, with x values from column 4, where the
                ' dates were written.
                AddNewSeriesToSingleProfileSSG(chartToAddTo, seriesName, dataSheetName, 6, _
                    lastDataRow, 4, dataColumn, seriesColor, thickness)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same scheme as the rates chart, but it reads cumulative columns 5–7 and 16–18, which are the
    ''' zero-based cumulative columns 4–6 and 15–17 plus one.
    ''' </summary>
    Private Sub AddEntityDataToCumsChartSSG(ByVal dataSheetName As String, ByVal lastDataRow As Integer, ByVal chartToAddTo As IChart, ByVal seriesIndex As Integer)
        Dim seriesName As String
        Dim dataColumn As Integer
        Dim seriesColor As System.Drawing.Color
        Dim thickness As Integer

        Dim OilColor As System.Drawing.Color
        Dim GasColor As System.Drawing.Color

        If m_PlotOptions.UseOilGreen Then
            OilColor = System.Drawing.Color.Green
            GasColor = System.Drawing.Color.Red
        Else
            OilColor = System.Drawing.Color.Red
            GasColor = System.Drawing.Color.Green
        End If

        ' Same stream order and colours as the rates chart, so a stream keeps its colour across
        ' both charts.
        For i As Integer = 0 To 5
            dataColumn = 0

            Select Case i
                Case 0
                    If m_PlotOptions.Oil Then
                        seriesName = "Cumulative Oil_" & seriesIndex
                        seriesColor = OilColor
                        dataColumn = 5
                    End If
                Case 1
                    If m_PlotOptions.Gas Then
                        If m_PlotOptions.UseProducedNotTotalGas = True Then
                            seriesName = "Cumulative Produced Gas_" & seriesIndex
                        Else
                            seriesName = "Cumulative Total Gas_" & seriesIndex
                        End If
                        dataColumn = 6
                        seriesColor = GasColor
                    End If
                Case 2
                    If m_PlotOptions.Water Then
                        seriesName = "Cumulative Water_" & seriesIndex
                        seriesColor = System.Drawing.Color.Blue
                        dataColumn = 7
                    End If
                Case 3
                    If m_PlotOptions.LiftGas Then
                        seriesName = "Cumulative Lift Gas_" & seriesIndex
                        seriesColor = System.Drawing.Color.Yellow
                        dataColumn = 16
                    End If
                Case 5
                    If m_PlotOptions.InjectionWater Then
                        seriesName = "Cumulative Water Injection_" & seriesIndex
                        seriesColor = System.Drawing.Color.Magenta
                        dataColumn = 17
                    End If
                Case 4
                    If m_PlotOptions.InjectionGas Then
                        seriesName = "Cumulative Gas Injection_" & seriesIndex
                        seriesColor = System.Drawing.Color.Aqua
                        dataColumn = 18
                    End If
            End Select

            If dataColumn > 0 Then
                ' Same weight rule as the rates chart, keyed on the profile's series number.
                thickness = (seriesIndex Mod 4)
                If thickness = 0 Then thickness = 4

                AddNewSeriesToSingleProfileSSG(chartToAddTo, seriesName, dataSheetName, 6, _
                    lastDataRow, 4, dataColumn, seriesColor, thickness)
            End If
        Next
    End Sub

    ''' <summary>
    ''' When Pressure is ticked, adds an inlet series (column 22) and an outlet series (column 23),
    ''' reading the zero-based pressure columns 21 and 22, in fixed yellow and aqua.
    ''' </summary>
    Private Sub AddEntityDataToPressureChartSSG(ByVal dataSheetName As String, ByVal lastDataRow As Integer, ByVal chartToAddTo As IChart, ByVal seriesIndex As Integer)
        Dim seriesName As String
        Dim dataColumn As Integer
        Dim seriesColor As System.Drawing.Color
        Dim thickness As Integer

        ' Both cases test the same option, so either both pressure series are added or neither is.
        For i As Integer = 1 To 2
            dataColumn = 0

            Select Case i
                Case 1
                    If m_PlotOptions.Pressure Then
                        seriesName = "Inlet Pressure_" & seriesIndex
                        seriesColor = System.Drawing.Color.Yellow
                        dataColumn = 22

                    End If
                Case 2
                    If m_PlotOptions.Pressure Then
                        seriesName = "Outlet Pressure_" & seriesIndex
                        seriesColor = System.Drawing.Color.Aqua
                        dataColumn = 23
                    End If
            End Select

            If dataColumn > 0 Then
                thickness = (seriesIndex Mod 4)
                If thickness = 0 Then thickness = 4

                AddNewSeriesToSingleProfileSSG(chartToAddTo, seriesName, dataSheetName, 6, _
                 lastDataRow, 4, dataColumn, seriesColor, thickness)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Puts GOR from column 11 and water cut from column 12 (zero-based 10 and 11) on one chart.
    ''' Each can be on by itself, matching the GOR-or-BSW test that created the chart.
    ''' </summary>
    Private Sub AddEntityDataToGORChartSSG(ByVal dataSheetName As String, ByVal lastDataRow As Integer, ByVal chartToAddTo As IChart, ByVal seriesIndex As Integer)
        Dim seriesName As String
        Dim dataColumn As Integer
        Dim seriesColor As System.Drawing.Color
        Dim thickness As Integer
        For i As Integer = 1 To 2
            dataColumn = 0

            Select Case i
                Case 1
                    If m_PlotOptions.GOR Then
                        seriesName = "GOR_" & seriesIndex
                        seriesColor = System.Drawing.Color.Aqua
                        dataColumn = 11
                    End If
                Case 2
                    If m_PlotOptions.BSW Then
                        seriesName = "WaterCut" & seriesIndex
                        seriesColor = System.Drawing.Color.Magenta
                        dataColumn = 12
                    End If
            End Select

            If dataColumn > 0 Then
                thickness = (seriesIndex Mod 4)
                If thickness = 0 Then thickness = 4

                AddNewSeriesToSingleProfileSSG(chartToAddTo, seriesName, dataSheetName, 6, _
                 lastDataRow, 4, dataColumn, seriesColor, thickness)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Called with the composition chart whenever GasComposition is ticked. It uses the same loop
    ''' and weight pattern as the other chart helpers.
    ''' </summary>
    Private Sub AddEntityDataToGasCompChartSSG(ByVal dataSheetName As String, ByVal lastDataRow As Integer, ByVal chartToAddTo As IChart, ByVal seriesIndex As Integer)
        Dim seriesName As String
        Dim dataColumn As Integer
        Dim seriesColor As System.Drawing.Color
        Dim thickness As Integer

        For i As Integer = 1 To 2
            dataColumn = 0

            If dataColumn > 0 Then
                thickness = (seriesIndex Mod 4)
                If thickness = 0 Then thickness = 4

                AddNewSeriesToSingleProfileSSG(chartToAddTo, seriesName, dataSheetName, 6, _
                 lastDataRow, 4, dataColumn, seriesColor, thickness)

            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds one line series to a chart. Its x and y values come from two columns of the named sheet
    ''' over the same row span. The colour is converted to SpreadsheetGear's type and the line
    ''' weight set from lineThickness.
    ''' </summary>
    Private Sub AddNewSeriesToSingleProfileSSG(ByVal parentChart As IChart, ByVal seriesName As String, ByVal sourceSheetName As String, ByVal firstRowIndex As Integer, _
        ByVal lastRowIndex As Integer, ByVal x_ColumnIndex As Integer, ByVal y_ColumnIndex As Integer, ByVal colorIndex As System.Drawing.Color, ByVal lineThickness As Integer)

        Dim newSeries As SpreadsheetGear.Charts.ISeries = parentChart.SeriesCollection.Add()
        ' The sheet is found by name through the chart's own workbook, so the data sheet must
        ' already exist there. "FUTUREData" is created before any series is added.
        Dim sourceSheet As IWorksheet = parentChart.Sheet.Workbook.Worksheets(sourceSheetName)
        Dim sourceRange As IRange

        newSeries.Name = seriesName

        ' The x and y ranges share first and last rows, so every point pairs a date with a value.
        sourceRange = ADONETUtilities.GetRangeSSG(sourceSheet, firstRowIndex, x_ColumnIndex, lastRowIndex, x_ColumnIndex)
        newSeries.XValues = sourceRange

        sourceRange = ADONETUtilities.GetRangeSSG(sourceSheet, firstRowIndex, y_ColumnIndex, lastRowIndex, y_ColumnIndex)
        newSeries.Values = sourceRange

        newSeries.Format.Line.Weight = lineThickness
        newSeries.Format.Line.ForeColor.RGB = SpreadsheetGear.Drawing.Color.GetSpreadsheetGearColor(colorIndex)
        ' Markers are turned off, so only the line shows even though the chart type is
        ' LineMarkers.
        newSeries.MarkerStyle = MarkerStyle.None
    End Sub

    ''' <summary>
    ''' Stacked export: for each profile run of the chosen run, writes one data sheet and its area
    ''' charts. Only the runs returned by GetProfileRuns are visited; there is no recursion here.
    ''' </summary>
    Sub CreateStackedProfilesSSG(ByVal DBRun As DatabaseRun, ByVal xWorkbook As IWorkbook)
        For Each profileRun As DatabaseRun In DBRun.GetProfileRuns
            AddStackedProfileToExcelFileSSG(profileRun, xWorkbook)
        Next
    End Sub


    ''' <summary>
    ''' Writes the stacked data sheet for one run. It puts a units legend in A7:A11 and dates in
    ''' column D. Each selected entity gets a 12-column block, with its name in row 5, titles in row
    ''' 6 and values from row 7. Returns the last data row, or 0 when no entity had data.
    ''' </summary>
    Private Function AddStackedDataToExcelFileSSG(ByVal DBRun As DatabaseRun, ByVal xlDataSheet As IWorksheet) As Integer
        ' The array first holds the legend lines and is later resized for the per-entity column
        ' titles.
        Dim XLDataSheetTitle(5) As String
        Dim entityData As DatabaseProductionProfile
        Dim entityName As String
        Dim firstColumnIndex As Integer
        Dim firstGapRow As Integer
        Dim columnIndexLoop2 As Integer
        Dim columnIndexLoop As Integer
        Dim entitiesSelected As System.Collections.Specialized.StringCollection = EvvezoListTable1.GetSelectedEntities
        Dim numberOfEntities As Integer = entitiesSelected.Count
        Dim DataRange As IRange

        Dim unitSystem As String
        Dim liquidUnits As String
        Dim gasUnits As String

        XLDataSheetTitle(0) = "Run"
        XLDataSheetTitle(1) = DBRun.LongName

        If m_PlotOptions.UseMetric Then
            unitSystem = "METRIC"
            liquidUnits = "sm³"
            gasUnits = "ksm³"
        Else
            unitSystem = "FIELD"
            liquidUnits = "stb"
            gasUnits = "kscf"
        End If

        XLDataSheetTitle(0) = "UNITS: " & unitSystem
        XLDataSheetTitle(1) = "Liquid Cumulatives" & " [" & liquidUnits & "]"
        XLDataSheetTitle(2) = "Liquid Rates" & " [" & liquidUnits & "/day]"
        XLDataSheetTitle(3) = "Gas Cumulatives" & " [" & gasUnits & "]"
        XLDataSheetTitle(4) = "Gas Rates" & " [" & gasUnits & "/day]"
        ' Only the five legend lines filled just above are written, into A7:A11.
        xlDataSheet.Cells("A7").Value = XLDataSheetTitle(0)
        xlDataSheet.Cells("A8").Value = XLDataSheetTitle(1)
        xlDataSheet.Cells("A9").Value = XLDataSheetTitle(2)

        xlDataSheet.Cells("A10").Value = XLDataSheetTitle(3)
        xlDataSheet.Cells("A11").Value = XLDataSheetTitle(4)

        ' 0 means no entity with data has been seen yet. The first entity with data sets the row
        ' span and writes the dates.
        firstGapRow = 0

        'We write data to the Excel file.
        For columnIndexLoop = 0 To numberOfEntities - 1
            entityName = entitiesSelected(columnIndexLoop)


            ' Block start: entity 0 uses columns 5–16 and entity 1 uses 17–28, each 12 wide.
            ' AddStackedProfileToExcelFileSSG uses the same formula to find them.
            firstColumnIndex = 5 + (columnIndexLoop * 12)

            With xlDataSheet


                'The first row is the entity names.


                DataRange = ADONETUtilities.GetRangeSSG(xlDataSheet, 5, firstColumnIndex, 5, firstColumnIndex + 11)

                ' Gives 13 slots for the 12 columns. Each slot is first filled with the entity
                ' name, then overwritten with titles 0–11.
                ReDim XLDataSheetTitle(0 To DataRange.ColumnCount)

                For columnIndexLoop2 = 0 To DataRange.ColumnCount - 1

                    ' The entity name goes into every column of row 5. The chart builder reads the
                    ' first one as the series name.
                    DataRange(0, columnIndexLoop2).Value = entityName
                    XLDataSheetTitle(columnIndexLoop2) = entityName
                Next

                ' This title order fixes column offsets 0–11 within each block. It equals
                ' chartIndex in AddStackedProfileToExcelFileSSG and the indices of
                ' GetStackedChartVarNameSSG.
                XLDataSheetTitle(0) = "Cumulative Oil"
                XLDataSheetTitle(1) = "Cumulative Total Gas"
                XLDataSheetTitle(2) = "Cumulative Water"
                XLDataSheetTitle(3) = "Cumulative Lift Gas"
                XLDataSheetTitle(4) = "Cumulative Injection Gas"
                XLDataSheetTitle(5) = "Cumulative Injection Water"
                XLDataSheetTitle(6) = "Oil Rate"
                XLDataSheetTitle(7) = "Gas Rate"
                XLDataSheetTitle(8) = "Water Rate"
                XLDataSheetTitle(9) = "Gas Lift Rate"
                XLDataSheetTitle(10) = "Gas Injection Rate"
                XLDataSheetTitle(11) = "Water Injection Rate"
                If m_PlotOptions.UseProducedNotTotalGas Then
                    XLDataSheetTitle(1) = "Cumulative Produced Gas"
                End If

                DataRange = ADONETUtilities.GetRangeSSG(xlDataSheet, 6, firstColumnIndex, 6, firstColumnIndex + 11)

                For columnIndexLoop2 = 0 To DataRange.ColumnCount - 1
                    DataRange(0, columnIndexLoop2).Value = XLDataSheetTitle(columnIndexLoop2)
                Next
                entityData = FutureApp.GetDatabaseProfile(DBRun, entityName, True)

                ' The row span is fixed by the first entity with data. UpperBound 11 gives
                ' firstGapRow 18, so rows 7–18 hold 12 dates, and every later entity writes the
                ' same 12 rows.
                If firstGapRow = 0 AndAlso Not (entityData.NoDataFound) Then
                    firstGapRow = 7 + entityData.UpperBound

                    xlDataSheet.Range("D6").Value = "Date"
                    ' Dates here use "d-mm-yy" (numeric month), unlike "d-mmm-yy" on the line-plot
                    ' sheet.
                    xlDataSheet.Range("D7:D" & firstGapRow).NumberFormat = "d-mm-yy"
                    DataRange = ADONETUtilities.GetRangeSSG(xlDataSheet, 7, 4, firstGapRow, 4)

                    For columnIndexLoop2 = 0 To DataRange.RowCount - 1
                        DataRange(columnIndexLoop2, 0).Value = entityData.Dates(columnIndexLoop2)
                    Next
                End If

                ' An entity without data keeps its name and title rows but gets empty value
                ' columns.
                If Not (entityData.NoDataFound) Then
                    ' The metric branch reads the _Metric cumulative and calendar-day rate
                    ' properties. The field branch reads Cumulative and the stream's own indexer.
                    If m_PlotOptions.UseMetric Then
                        For columnIndexLoop2 = 0 To 11
                            DataRange = ADONETUtilities.GetRangeSSG(xlDataSheet, 7, firstColumnIndex + columnIndexLoop2, firstGapRow, firstColumnIndex + columnIndexLoop2)

                            ' Filled cell by cell: row i of each column takes element i of the
                            ' chosen array.
                            For RowIndexLoop As Integer = 0 To DataRange.RowCount - 1
                                Dim value As Object
                                Select Case columnIndexLoop2
                                    Case 0
                                        value = entityData.Oil.Cumulative_Metric(RowIndexLoop)
                                    Case 1
                                        If m_PlotOptions.UseProducedNotTotalGas Then
                                            value = entityData.ProdGas.Cumulative_Metric(RowIndexLoop)
                                        Else
                                            value = entityData.TotalGas.Cumulative_Metric(RowIndexLoop)
                                        End If
                                    Case 2
                                        value = entityData.Water.Cumulative_Metric(RowIndexLoop)
                                    Case 3
                                        value = entityData.LiftGas.Cumulative_Metric(RowIndexLoop)
                                    Case 4
                                        value = entityData.InjectionGas.Cumulative_Metric(RowIndexLoop)
                                    Case 5
                                        value = entityData.InjectionWater.Cumulative_Metric(RowIndexLoop)
                                    Case 6
                                        value = entityData.Oil.RatePerCalendarDay_Metric(RowIndexLoop)
                                    Case 7
                                        If m_PlotOptions.UseProducedNotTotalGas Then
                                            value = entityData.ProdGas.RatePerCalendarDay_Metric(RowIndexLoop)
                                        Else
                                            value = entityData.TotalGas.RatePerCalendarDay_Metric(RowIndexLoop)
                                        End If
                                    Case 8
                                        value = entityData.Water.RatePerCalendarDay_Metric(RowIndexLoop)
                                    Case 9
                                        value = entityData.LiftGas.RatePerCalendarDay_Metric(RowIndexLoop)
                                    Case 10
                                        value = entityData.InjectionGas.RatePerCalendarDay_Metric(RowIndexLoop)
                                    Case 11
                                        value = entityData.InjectionWater.RatePerCalendarDay_Metric(RowIndexLoop)
                                End Select
                                DataRange(RowIndexLoop, 0).Value = value
                            Next
                        Next
                    Else
                        For columnIndexLoop2 = 0 To 11
                            DataRange = ADONETUtilities.GetRangeSSG(xlDataSheet, 7, firstColumnIndex + columnIndexLoop2, firstGapRow, firstColumnIndex + columnIndexLoop2)

                            For RowIndexLoop As Integer = 0 To DataRange.RowCount - 1
                                Dim value As Object
                                Select Case columnIndexLoop2
                                    Case 0
                                        value = entityData.Oil.Cumulative(RowIndexLoop)
                                    Case 1
                                        If m_PlotOptions.UseProducedNotTotalGas Then
                                            value = entityData.ProdGas.Cumulative(RowIndexLoop)
                                        Else
                                            value = entityData.TotalGas.Cumulative(RowIndexLoop)
                                        End If
                                    Case 2
                                        value = entityData.Water.Cumulative(RowIndexLoop)
                                    Case 3
                                        value = entityData.LiftGas.Cumulative(RowIndexLoop)
                                    Case 4
                                        value = entityData.InjectionGas.Cumulative(RowIndexLoop)
                                    Case 5
                                        value = entityData.InjectionWater.Cumulative(RowIndexLoop)
                                    Case 6
                                        value = entityData.Oil(RowIndexLoop)
                                    Case 7
                                        If m_PlotOptions.UseProducedNotTotalGas Then
                                            value = entityData.ProdGas(RowIndexLoop)
                                        Else
                                            value = entityData.TotalGas(RowIndexLoop)
                                        End If
                                    Case 8
                                        value = entityData.Water(RowIndexLoop)
                                    Case 9
                                        value = entityData.LiftGas(RowIndexLoop)
                                    Case 10
                                        value = entityData.InjectionGas(RowIndexLoop)
                                    Case 11
                                        value = entityData.InjectionWater(RowIndexLoop)
                                End Select
                                DataRange(RowIndexLoop, 0).Value = value
                            Next
                        Next
                    End If
                End If
            End With

        Next columnIndexLoop

        ' The caller treats 0 as "nothing to chart".
        Return firstGapRow
    End Function

    ''' <summary>
    ''' Creates the stacked data sheet for one profile run and, if any data was written, one area
    ''' chart per ticked variable. Each chart has one series per selected entity, reading that
    ''' entity's column for the variable.
    ''' </summary>
    Private Sub AddStackedProfileToExcelFileSSG(ByVal DBRun As DatabaseRun, ByVal xWorkbook As IWorkbook)
        Dim XLDataSheet As IWorksheet
        Dim numberOfEntities As Integer = EvvezoListTable1.GetSelectedEntities.Count
        Dim dataEndRow As Integer
        Dim sheetName As String
        Dim chartName As String
        Const X_COLUMN_OFFSET As Integer = 1

        ' The sheet is named after the run via ConvertNameToExcelSpecification, so each profile
        ' run gets its own sheet.
        sheetName = FutureApp.ConvertNameToExcelSpecification(DBRun.Name)
        XLDataSheet = ADONETUtilities.FindOrCreateExcelSheetSSG(xWorkbook, sheetName, True)

        dataEndRow = AddStackedDataToExcelFileSSG(DBRun, XLDataSheet)

        ' 0 means no selected entity had data, so no charts are made for this run.
        If dataEndRow > 0 Then
            Dim chartIndex As Integer
            Dim firstDataColumn As Integer
            Dim xlChart As SpreadsheetGear.Charts.IChart
            Dim ChartAxisTitle As String
            Dim DatarangeXLS As SpreadsheetGear.IRange
            ' chartIndex 0–5 are the cumulatives of oil, gas, water, lift gas, injection gas and
            ' injection water; 6–11 are the matching rates. Each chart needs both its chart kind
            ' and its stream ticked.
            For chartIndex = 0 To 11

                With m_PlotOptions
                    Select Case chartIndex
                        Case 0
                            ' Continue For skips straight to the next chartIndex, so unticked
                            ' variables get no chart.
                            If Not (.Cumulatives And .Oil) Then Continue For
                        Case 1
                            If Not (.Cumulatives And .Gas) Then Continue For
                        Case 2
                            If Not (.Cumulatives And .Water) Then Continue For
                        Case 3
                            If Not (.Cumulatives And .LiftGas) Then Continue For
                        Case 4
                            If Not (.Cumulatives And .InjectionGas) Then Continue For
                        Case 5
                            If Not (.Cumulatives And .InjectionWater) Then Continue For
                        Case 6
                            If Not (.Rates And .Oil) Then Continue For
                        Case 7
                            If Not (.Rates And .Gas) Then Continue For
                        Case 8
                            If Not (.Rates And .Water) Then Continue For
                        Case 9
                            If Not (.Rates And .LiftGas) Then Continue For
                        Case 10
                            If Not (.Rates And .InjectionGas) Then Continue For
                        Case 11
                            If Not (.Rates And .InjectionWater) Then Continue For
                    End Select
                    ' Chart name is the variable name plus the run name, passed through
                    ' ConvertNameToExcelSpecification. For example, index 6 gives "Oil_Rate_"
                    ' followed by the run name.
                    chartName = FutureApp.ConvertNameToExcelSpecification(GetStackedChartVarNameSSG(chartIndex, .UseProducedNotTotalGas) & "_" & DBRun.Name)
                    ChartAxisTitle = GetStackedChartAxisTitleSSG(chartIndex, .UseProducedNotTotalGas, .UseMetric)
                    Dim newChart As SpreadsheetGear.Charts.IChart = ADONETUtilities.FindOrCreateExcelChartSSG(xWorkbook, chartName, False)
                    xlChart = newChart
                    With xlChart
                        .ChartType = SpreadsheetGear.Charts.ChartType.Area
                        .ChartArea.Format.Fill.BackColor.RGB = SpreadsheetGear.Drawing.Color.GetSpreadsheetGearColor(System.Drawing.Color.Gray)

                        .HasTitle = True
                        ' The title is the run text typed in the form, the same for every profile
                        ' run's charts.
                        .ChartTitle.Text = RunSelectedTextBox.Text

                        Dim xAxis As SpreadsheetGear.Charts.IAxis = newChart.Axes(SpreadsheetGear.Charts.AxisType.Category)
                        xAxis.HasMajorGridlines = True
                        ' Monthly base unit with a label every 12 units gives one date label per
                        ' year.
                        xAxis.BaseUnit = SpreadsheetGear.Charts.TimeUnit.Months
                        xAxis.TickLabelSpacing = 12
                        xAxis.TickLabels.NumberFormat = "dd-mm-yyyy"
                        xAxis.TickLabels.Orientation = 90

                        Dim yAxis As SpreadsheetGear.Charts.IAxis = newChart.Axes(SpreadsheetGear.Charts.AxisType.Value)
                        yAxis.HasTitle = True
                        yAxis.AxisTitle.Text = ChartAxisTitle

                        ' One series per selected entity, in list order, matching the block order
                        ' on the sheet.
                        For ii As Integer = 0 To numberOfEntities - 1
                            firstDataColumn = 5 + (ii * 12)
                            Dim xlSeries As SpreadsheetGear.Charts.ISeries = .SeriesCollection.Add()
                            ' The series name comes from the first cell of row 5 in the entity's
                            ' block.
                            DatarangeXLS = ADONETUtilities.GetRangeSSG(XLDataSheet, 5, firstDataColumn + 0, 5, firstDataColumn + 11)
                            xlSeries.Name = DatarangeXLS(0, 0).Value.ToString
                            ' X_COLUMN_OFFSET + 6 is 7, the first data row. The x values are the
                            ' dates in column 4, down to dataEndRow.
                            DatarangeXLS = ADONETUtilities.GetRangeSSG(XLDataSheet, X_COLUMN_OFFSET + 6, 4, dataEndRow, 4)
                            xlSeries.XValues = DatarangeXLS
                            ' Entity 1 (firstDataColumn 17) on the oil rate chart (chartIndex 6)
                            ' reads column 23.
                            DatarangeXLS = ADONETUtilities.GetRangeSSG(XLDataSheet, X_COLUMN_OFFSET + 6, firstDataColumn + chartIndex, dataEndRow, firstDataColumn + chartIndex)
                            xlSeries.Values = DatarangeXLS
                        Next
                    End With
                End With
            Next chartIndex
        End If

    End Sub

    ''' <summary>
    ''' Maps 0–11 to short variable names in data-block order; the gas entries follow the
    ''' produced/total choice. Any other index returns an empty string.
    ''' </summary>
    Private Function GetStackedChartVarNameSSG(ByVal varIndex As Integer, ByVal useProducedGas As Boolean) As String
        Select Case varIndex
            Case 0
                Return "Cum_Oil"
            Case 1
                If Not useProducedGas Then
                    Return "Cum_TotalGas"
                Else
                    Return "Cum_ProdGas"
                End If
            Case 2
                Return "Cum_Water"
            Case 3
                Return "Cum_LiftGas"
            Case 4
                Return "Cum_InjGas"
            Case 5
                Return "Cum_InjWater"
            Case 6
                Return "Oil_Rate"
            Case 7
                If Not useProducedGas Then
                    Return "TotalGas_Rate"
                Else
                    Return "ProdGas_Rate"
                End If
            Case 8
                Return "Water_Rate"
            Case 9
                Return "LiftGas_Rate"
            Case 10
                Return "InjGas_Rate"
            Case 11
                Return "InjWater_Rate"
            Case Else
                Return vbNullString
        End Select

    End Function

    ''' <summary>
    ''' Builds the y-axis title for a stacked chart from the variable index and units. Index 7 with
    ''' produced gas in field units gives "Produced Gas Rates (kscf per day)". Metric uses "sm³" for
    ''' both liquids and gas here. Any other index returns an empty string.
    ''' </summary>
    Private Function GetStackedChartAxisTitleSSG(ByVal varIndex As Integer, ByVal useProducedGas As Boolean, ByVal useMetric As Boolean) As String
        Dim productionUnits As String
        Dim GasProductionUnits As String

        If useMetric Then
            productionUnits = "sm³"
            GasProductionUnits = "sm³"
        Else
            productionUnits = "stb"
            GasProductionUnits = "kscf"
        End If

        Select Case varIndex
            Case 0
                Return "Cumulative Oil " & "(" & productionUnits & ")"
            Case 1
                If useProducedGas Then
                    Return "Cumulative Produced Gas " & "(" & GasProductionUnits & ")"
                Else
                    Return "Cumulative Total Gas " & "(" & GasProductionUnits & ")"
                End If
            Case 2
                Return "Cumulative Water " & "(" & productionUnits & ")"
            Case 3
                Return "Cumulative Lift Gas " & "(" & GasProductionUnits & ")"
            Case 4
                Return "Cumulative Injection Gas " & "(" & GasProductionUnits & ")"
            Case 5
                Return "Cumulative Injection Water " & "(" & productionUnits & ")"
            Case 6
                Return "Oil Rates " & "(" & productionUnits & " per day)"
            Case 7
                If useProducedGas Then
                    Return "Produced Gas Rates " & "(" & GasProductionUnits & " per day)"
                Else
                    Return "Total Gas Rates " & "(" & GasProductionUnits & " per day)"
                End If
            Case 8
                Return "Water Rates " & "(" & productionUnits & " per day)"
            Case 9
                Return "Lift Gas Rate " & "(" & GasProductionUnits & " per day)"
            Case 10
                Return "Injection Gas Rate " & "(" & GasProductionUnits & " per day)"
            Case 11
                Return "Injection Water Rate " & "(" & productionUnits & " per day)"
            Case Else
                Return vbNullString
        End Select
    End Function

    ''' <summary>
    ''' Copies the form controls into m_PlotOptions. It is called once from the OK handler after
    ''' validation and before either builder. Every field is set explicitly, true or false, so
    ''' nothing from an earlier press carries over.
    ''' </summary>
    Private Sub ReadPlotOptions()
        With m_PlotOptions
            If CheckBoxRates.Checked = True Then .Rates = True Else .Rates = False
            If CheckBoxCum.Checked = True Then .Cumulatives = True Else .Cumulatives = False
            If CheckBoxOil.Checked = True Then .Oil = True Else .Oil = False
            If CheckBoxWater.Checked = True Then .Water = True Else .Water = False
            If CheckBoxGas.Checked = True Then .Gas = True Else .Gas = False
            If CheckBoxLG.Checked = True Then .LiftGas = True Else .LiftGas = False
            If CheckBoxIG.Checked = True Then .InjectionGas = True Else .InjectionGas = False
            If CheckBoxIW.Checked = True Then .InjectionWater = True Else .InjectionWater = False
            If CheckBoxGOR.Checked = True Then .GOR = True Else .GOR = False
            If CheckBoxBSW.Checked = True Then .BSW = True Else .BSW = False
            If CheckBoxPressure.Checked = True Then .Pressure = True Else .Pressure = False
            If CheckBoxGasComp.Checked = True Then
                .GasComposition = True
            Else
                .GasComposition = False
            End If

            ' Only the metric option is read; not metric means field units everywhere.
            If OptionMetricUnit.Checked = True Then .UseMetric = True Else .UseMetric = False
            If OptionProducedGas.Checked = True Then .UseProducedNotTotalGas = True Else .UseProducedNotTotalGas = False
            If OptionOilGreen.Checked = True Then .UseOilGreen = True Else .UseOilGreen = False
        End With
    End Sub

    ''' <summary>
    ''' Sets the chart title, the date x-axis, the y-axis title and the print header and footer for
    ''' one line chart.
    ''' </summary>
    Private Sub FormatChartSSG(ByVal XLChart As IChart, ByVal chartTitle As String, ByVal yAxisTitle As String)

        With XLChart
            Dim titleObject As SpreadsheetGear.Charts.IChartTitle
            .HasTitle = True
            If .HasTitle Then
                titleObject = .ChartTitle

                ' Titles of 256 or more characters are cut to the first 252 plus "...", which is
                ' 255 characters. A 300-character title ends up at 255.
                If Len(chartTitle) < 256 Then
                    titleObject.Text = chartTitle
                Else
                    titleObject.Text = chartTitle.Substring(0, 252) & "..."
                End If

                ' Title and y-axis title share the font settings from FormatFontSSG.
                FormatFontSSG(titleObject.Font)
            End If

            'xAxis
            Dim xAxis As SpreadsheetGear.Charts.IAxis = XLChart.Axes(SpreadsheetGear.Charts.AxisType.Category)
            xAxis.HasMajorGridlines = True
            xAxis.TickLabels.Font.Bold = True
            ' X labels show day-month-year, rotated 90 degrees. With a monthly base and spacing
            ' 12, there is one label per year.
            xAxis.TickLabels.NumberFormat = "dd-mm-yyyy"
            xAxis.TickLabels.Orientation = 90

            xAxis.BaseUnit = SpreadsheetGear.Charts.TimeUnit.Months
            xAxis.TickLabelSpacing = 12

            ' yAxis
            XLChart.Axes(SpreadsheetGear.Charts.AxisType.Value).TickLabels.Font.Bold = True

            Dim yAxis As SpreadsheetGear.Charts.IAxis = .Axes(SpreadsheetGear.Charts.AxisType.Value)
            yAxis.HasTitle = True
            yAxis.AxisTitle.Text = yAxisTitle
            FormatFontSSG(yAxis.AxisTitle.Font)

            ' Print header and footer codes: "&12" sets 12-point text for the title, "&Z&F" prints
            ' the file path and name, and "&T &D" prints the time and date. The header gets the
            ' untruncated title.
            With .PageSetup
                .LeftHeader = ""
                .CenterHeader = "&12" & chartTitle
                .RightHeader = ""
                .LeftFooter = "&Z&F"
                .CenterFooter = ""
                .RightFooter = "&T &D"
            End With

        End With

    End Sub


    ''' <summary>
    ''' Sets every font attribute explicitly (Arial 12 bold black, all effects off), so titles look
    ''' the same whatever font they started with.
    ''' </summary>
    Private Sub FormatFontSSG(ByVal fontToSet As IFont)
        fontToSet.Name = "Arial"
        fontToSet.Bold = True
        fontToSet.Size = 12
        fontToSet.Strikethrough = False
        fontToSet.Superscript = False
        fontToSet.Subscript = False
        fontToSet.OutlineFont = False
        fontToSet.Shadow = False
        fontToSet.Underline = UnderlineStyle.None
        fontToSet.Color = SpreadsheetGear.Drawing.Color.GetSpreadsheetGearColor(System.Drawing.Color.Black)


    End Sub


End Class
