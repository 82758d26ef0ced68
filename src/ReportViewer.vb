' Builds and shows forecast reports for one database run as tables: reserves by well, by reservoir
' or by field; reserves for chosen entities; the difference in reserves against a base run;
' activity impacts; and payments. The constructor lists the run's sub-runs in SubRunComboBox and
' sets the bounds of both date pickers, while m_initializing holds back their change events. After
' that, every change of sub-run, date, fluid or layout goes through UpdateDisplayedReport. That
' method copies the picker dates into m_StartDate and m_EndDate, then calls the Setup routine
' chosen by ReportType, which builds a new DataTable and binds it to ReportDataGridView.
' SaveReportToExcel uses the same path: it steps the combo box through each sub-run and stacks
' each rebuilt table on one worksheet.
Imports FUTUREThemeWinForms

Imports FUTURE.Utilities
Imports Syncfusion.XlsIO
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.XlsIO.Implementation

''' <summary>
''' ReportType and DisplayFluid are plain public fields, so assigning them directly changes nothing
''' on screen until UpdateDisplayedReport next runs. The context-menu handler, by contrast, assigns
''' a value and rebuilds the report in one step.
''' </summary>
Public Class ReportViewer

    Inherits FutureGUIDockableControl

    ''' <summary>
    ''' Each value picks one Setup routine in UpdateDisplayedReport and one worksheet name in
    ''' SaveReportToExcel. Only ByWell, ByReservoir and ByField can be switched between from the
    ''' context menu; the constructor hides those menu items for the other four types.
    ''' </summary>
    Enum ReportTypes As Integer
        ByWell
        ByReservoir
        ByField
        ''' <summary>
        ''' Payments rows come straight from the PaymentsMade table, with no fluid choice and no
        ''' unit conversion.
        ''' </summary>
        Payments
        ''' <summary>
        ''' ActivityImpacts also changes which sub-runs are listed: AddSubRunsToComboBox then asks
        ''' for GetProfileRunsWithImpactsReported instead of GetProfileRuns.
        ''' </summary>
        ActivityImpacts
        ''' <summary>
        ''' ReservesForSelection produces one row per key of EntityAndTypeNames, rather than rows
        ''' found by an SQL query.
        ''' </summary>
        ReservesForSelection
        ''' <summary>
        ''' ReservesDifference subtracts, value by value, the matching base sub-run found by
        ''' GetBaseSubRun from the viewed sub-run.
        ''' </summary>
        ReservesDifference
    End Enum

    ''' <summary>
    ''' Oil and Gas each choose one fluid's columns in every reserves report. Both is acted on only
    ''' by SetupReservesOrDifferenceForSelection, which then shows the five oil columns followed by
    ''' the five gas columns. The well, reservoir and field reports test only for Oil, so Both falls
    ''' into their gas branch.
    ''' </summary>
    Enum DisplayFluids As Integer
        Oil
        Gas
        Both
    End Enum

    ''' <summary>
    ''' This is only the starting value; the constructor overwrites it with the caller's choice
    ''' before anything is displayed.
    ''' </summary>
    Public DisplayFluid As DisplayFluids = DisplayFluids.Oil
    Public ReportType As ReportTypes = ReportTypes.ByWell

    ''' <summary>
    ''' Keyed by entity name, with the entity type as the value.
    ''' SetupReservesOrDifferenceForSelection turns each pair into one row. A SortedList keeps its
    ''' keys unique and ordered, so the rows come out sorted by name and never clash with the unique
    ''' Entity Name column.
    ''' </summary>
    Friend EntityAndTypeNames As New SortedList(Of String, String)
    Friend SubtrahendRun As DatabaseRun
    Dim m_DatabaseAddress As String
    Dim m_CalculationDate As DateTime
    Dim m_dbRun As DatabaseRun
    Dim m_currentSubRun As DatabaseRun
    Dim m_BaseRun As DatabaseRun
    Dim m_BaseSubRun As DatabaseRun
    ''' <summary>
    ''' Supplies the unit strings used in column headers and the IsMetric flag that each Setup
    ''' routine tests before converting from field units. The IsMetric property below reads and
    ''' writes this object directly.
    ''' </summary>
    Dim m_unitsLabel As New UnitsLabel(False)
    ''' <summary>
    ''' True from the start of the constructor until the pickers are set up; while it is set,
    ''' combo-box and date-picker ValueChanged events do nothing. It is never cleared when no
    ''' sub-runs were found, so in that case those events stay ignored for the life of the window.
    ''' </summary>
    Dim m_initializing As Boolean

    ''' <summary>
    ''' Refreshes the context menu each time it opens, so its check marks match ReportType and
    ''' DisplayFluid even when code rather than the menu changed them.
    ''' </summary>
    Private Sub ReservesViewerContextMenuStrip_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ReservesViewerContextMenuStrip.Opening
        Try
            'enable/disable cut/copy/paste menu items
            If ReportDataGridView.SelectedVisibleCells.Count = 0 Then
                CopyToolStripMenuItem.Enabled = False
            Else
                CopyToolStripMenuItem.Enabled = True
            End If
            ' All three layout items are unchecked first and then at most one is checked, so any
            ' report type outside these three layouts leaves none of them checked.
            ByFieldToolStripMenuItem.Checked = False
            ByReservoirToolStripMenuItem.Checked = False
            ByWellToolStripMenuItem.Checked = False
            Select Case ReportType
                Case ReportTypes.ByField
                    ByFieldToolStripMenuItem.Checked = True
                Case ReportTypes.ByReservoir
                    ByReservoirToolStripMenuItem.Checked = True
                Case ReportTypes.ByWell
                    ByWellToolStripMenuItem.Checked = True
                ' For Payments the layout and fluid items are hidden as the menu opens; nothing in
                ' this handler makes them visible again.
                Case ReportTypes.Payments
                    ByFieldToolStripMenuItem.Visible = False
                    ByReservoirToolStripMenuItem.Visible = False
                    ByWellToolStripMenuItem.Visible = False
                    OilReservesToolStripMenuItem.Visible = False
                    GasReservesToolStripMenuItem.Visible = False
            End Select

            ' Both matches neither case below, so when DisplayFluid is Both no fluid item is
            ' checked.
            OilReservesToolStripMenuItem.Checked = False
            GasReservesToolStripMenuItem.Checked = False
            Select Case DisplayFluid
                Case DisplayFluids.Oil
                    OilReservesToolStripMenuItem.Checked = True
                Case DisplayFluids.Gas
                    GasReservesToolStripMenuItem.Checked = True
            End Select

        Catch Ex As Exception
            ' Any failure while preparing the menu is handed to ErrorsFromGUI instead of escaping
            ' the event.
            ErrorsFromGUI(True, Ex)
        End Try
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        Try
            ' Copies the grid's current cell selection through the DataGridView's own clipboard
            ' support; the menu item is enabled only when a selection exists.
            ReportDataGridView.CopySelectedCellsToClipboard()
        Catch Ex As Exception
            ErrorsFromGUI(True, Ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the window for DataRunToView but does not build a report: no Setup routine is
    ''' called, and DatabaseRunBeingViewed is left as Nothing. The grid stays empty until
    ''' UpdateDisplayedReport runs, either called directly or through a later combo, date or menu
    ''' change. Callers can set IsMetric, BaseRun or EntityAndTypeNames before that first call. If
    ''' the run has no sub-runs, a warning is shown and the controls stay inert. Exceptions raised
    ''' here are passed to ErrorsFromGUI.
    ''' </summary>
    Public Sub New(ByVal DataRunToView As DatabaseRun, ByVal FluidToDisplay As DisplayFluids, ByVal TypeOfReport As ReportTypes)
        Dim LastCursor As Cursor

        Try
            'NOTE - when Combobox is populated, this triggers UpdateDisplayedReport, which depends on flags that need to be set here
            m_initializing = True
            ' The wait cursor covers the whole setup, including the database calls that list
            ' sub-runs; the Finally block restores the default cursor even if setup fails.
            LastCursor = Cursors.WaitCursor
            SetMicePointers(LastCursor)

            InitializeComponent()
            FormTools.ApplyOSFont(Me)
            SplitContainer1.Panel2MinSize = 190

            'save reference to this databasehistorycase object so we can refer to it while filling combobox
            m_dbRun = DataRunToView

            'initialize display of fluid to one that user has selected from parent form
            DisplayFluid = FluidToDisplay
            ' ReportType must be set before AddSubRunsToComboBox runs below, because that method
            ' uses it to choose which list of sub-runs to fetch.
            ReportType = TypeOfReport

            'Disable display of fluids
            If ReportType = ReportTypes.ActivityImpacts Or ReportType = ReportTypes.Payments Or
                ReportType = ReportTypes.ReservesForSelection Or ReportType = ReportTypes.ReservesDifference Then

                ' For these four report types the fluid and layout choices do not apply, so their
                ' menu items are hidden; the Opening handler never makes them visible again.
                OilReservesToolStripMenuItem.Visible = False
                GasReservesToolStripMenuItem.Visible = False
                ByWellToolStripMenuItem.Visible = False
                ByReservoirToolStripMenuItem.Visible = False
                ByFieldToolStripMenuItem.Visible = False
            End If

            'initialize combobox
            SubRunComboBox.Items.Clear()

            'recursively build list of subruns
            AddSubRunsToComboBox(m_dbRun)

            'set index of combobox to first case
            'need to do this ahead of time so comboboxSelectedIndexChanged event gets fired if User changes selection
            If SubRunComboBox.Items.Count > 0 Then
                'sets selected item to first item in combobox
                SubRunComboBox.SelectedIndex = 0
                ' Setting SelectedIndex fires SelectedIndexChanged, which returns at once because
                ' m_initializing is still True.
                DatabaseRunBeingViewed = CType(SubRunComboBox.SelectedItem, DatabaseRun)
            End If

            'enable/disable Combobox of Cases
            If SubRunComboBox.Items.Count > 1 Then
                ' With only one sub-run there is nothing to choose, so the box is shown but
                ' disabled.
                SubRunComboBox.Enabled = True
            Else
                SubRunComboBox.Enabled = False
            End If


            'initialize datetime pickers
            If SubRunComboBox.Items.Count > 0 Then
                ' This value is used only to set the picker bounds. DatabaseRunBeingViewed is
                ' reset to Nothing just after, so the first UpdateDisplayedReport call sees the
                ' selected sub-run as new and copies its metric setting.
                DatabaseRunBeingViewed = CType(SubRunComboBox.SelectedItem, DatabaseRun)

                'reset start date in display
                With StartDateTimePicker
                    ' MinDate and MaxDate come from the first sub-run's own start and end dates,
                    ' so the user cannot pick a report window outside that span. The bounds are
                    ' not reset when another sub-run is chosen, so they apply to every later
                    ' selection as well.
                    .Format = DateTimePickerFormat.Custom
                    .CustomFormat = FutureApp.StoredDateFormat
                    .MinDate = DatabaseRunBeingViewed.StartDate
                    .MaxDate = DatabaseRunBeingViewed.EndDate
                    ' The start picker opens at the earliest allowed date and the end picker at
                    ' the latest, so the first report covers the whole span of the first sub-run.
                    .Value = .MinDate
                End With
                'reset end date in display
                With EndDateTimePicker
                    .Format = DateTimePickerFormat.Custom
                    .CustomFormat = FutureApp.StoredDateFormat
                    .MinDate = DatabaseRunBeingViewed.StartDate
                    .MaxDate = DatabaseRunBeingViewed.EndDate
                    .Value = .MaxDate
                End With

                'initialize current datarun selection
                m_currentSubRun = Nothing

                'allow updates of the report from now on
                m_initializing = False
            Else
                ' Reached when the run has no sub-runs of the needed kind; the message names the
                ' run and differs for impacts, for payments and for the other reports.
                ' m_initializing stays True on this path.
                Dim MsgToshow As String
                If ReportType = ReportTypes.ActivityImpacts Then
                    MsgToshow = "'" & m_dbRun.Name & "' - Activity Impacts have not been found. Check that the option '" &
                        "Report initial impact of activities' has been selected for all relevant forecasts " &
                        "(Main Menu > Forecasts > Add/Edit Forecasts)"
                ElseIf ReportType = ReportTypes.Payments Then
                    MsgToshow = "'" & m_dbRun.Name & "' - No payment data found."
                Else
                    MsgToshow = "'" & m_dbRun.Name & "' - forecasts have not been calculated or are still being written to the database."
                End If
                ' Shown from inside the constructor, so the warning appears before the window
                ' itself is displayed; IsDataPresent returns False afterwards.
                EvvezoTaskDialog.EvvezoMessageBox.Show(MsgToshow, "Data Not Found", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        Finally
            ' Always runs, so the default cursor comes back even when InitializeComponent or the
            ' database calls failed.
            LastCursor = Cursors.Default
            SetMicePointers(LastCursor)
        End Try
    End Sub

    ''' <summary>
    ''' True once the constructor has found at least one sub-run; the same count test guards the
    ''' Shown handler and the picker setup.
    ''' </summary>
    Public ReadOnly Property IsDataPresent As Boolean
        Get
            Return SubRunComboBox.Items.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Column widths depend on cell contents, so resizing once the window is shown fits them to
    ''' whatever report is bound at that moment.
    ''' </summary>
    Private Sub ReservesViewer_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            'After Window is shown, need to resize columns to fit data
            If SubRunComboBox.Items.Count > 0 Then ReportDataGridView.AutoResizeColumns()
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the profile runs of dbRunToAdd as DatabaseRun items, in the order they are returned, to
    ''' the end of the list. An empty list leaves the combo box empty, which the constructor treats
    ''' as no data.
    ''' </summary>
    Private Sub AddSubRunsToComboBox(ByVal dbRunToAdd As DatabaseRun)
        Dim ListOfCases As List(Of DatabaseRun)

        ' Impacts reports list only profile runs that have impacts reported, so a run without any
        ' yields an empty list and the impacts warning.
        If ReportType = ReportTypes.ActivityImpacts Then
            ListOfCases = dbRunToAdd.GetProfileRunsWithImpactsReported
        Else
            ListOfCases = dbRunToAdd.GetProfileRuns
        End If

        ' if we have subcase, add the DatabaseHistoryCase object to the combobox
        For Each CurrentProfileRun In ListOfCases
            SubRunComboBox.Items.Add(CurrentProfileRun)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the report for the newly selected sub-run. SaveReportToExcel depends on this
    ''' handler: it sets SelectedIndex and then reads the grid's DataSource, expecting the table to
    ''' have been rebuilt synchronously here.
    ''' </summary>
    Private Sub SubRunComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubRunComboBox.SelectedIndexChanged
        ' Skips the work during construction, and permanently when no sub-runs were found, because
        ' m_initializing is then never cleared.
        If Not m_initializing Then
            Dim LastCursor As Cursor

            Try
                'set cursors
                LastCursor = Cursors.WaitCursor
                ' Shows the wait cursor while the report is rebuilt; the Finally block restores
                ' the default cursor even if the rebuild throws.
                SetMicePointers(LastCursor)

                'need to regenerate summary if user selects different subrun
                UpdateDisplayedReport()


            Catch Ex As Exception
                ErrorsFromGUI(True, Ex)
            Finally
                'restore cursors
                LastCursor = Cursors.Default
                SetMicePointers(LastCursor)

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reads and writes m_unitsLabel.IsMetric. UpdateDisplayedReport overwrites it from the viewed
    ''' sub-run for every report type except ReservesForSelection and ReservesDifference, so only
    ''' for those two does a value set by a caller persist. A change here shows only after the next
    ''' rebuild.
    ''' </summary>
    Friend Property IsMetric As Boolean
        Get
            Return m_unitsLabel.IsMetric
        End Get
        Set(value As Boolean)
            m_unitsLabel.IsMetric = value
        End Set
    End Property

    ''' <summary>
    ''' The central refresh. It adopts the combo-box selection as DatabaseRunBeingViewed, writes the
    ''' description text, copies both picker values into m_StartDate and m_EndDate, calls the Setup
    ''' routine for ReportType and resizes the grid columns. The Setup routines read m_StartDate and
    ''' m_EndDate rather than the pickers, so the copy must happen before the dispatch.
    ''' </summary>
    Friend Sub UpdateDisplayedReport()
        Dim NewSubRunBeingViewed As DatabaseRun

        ' SelectedItem is Nothing when the combo box is empty; the cast then yields Nothing and no
        ' report is built below.
        NewSubRunBeingViewed = CType(SubRunComboBox.SelectedItem, DatabaseRun)
        ' A reference comparison: the metric setting is copied only when the selection actually
        ' changes, so a menu or date change keeps whatever IsMetric currently holds.
        If NewSubRunBeingViewed IsNot DatabaseRunBeingViewed Then
            DatabaseRunBeingViewed = NewSubRunBeingViewed
            'force update to metric or input seld historical case
            If Not (Me.ReportType = ReportTypes.ReservesDifference Or (Me.ReportType = ReportTypes.ReservesForSelection)) Then
                ' For the ordinary reports the units follow the sub-run's own unit labels. The
                ' selection and difference reports skip this step, so the IsMetric value set by
                ' their caller stands.
                IsMetric = DatabaseRunBeingViewed.UnitLabels.IsMetric
            End If
        End If

        ' Nothing here means the combo box is empty or has no selection; the grid then keeps
        ' whatever it showed before.
        If DatabaseRunBeingViewed IsNot Nothing Then

            'Add notes to form
            Dim BaseRunBeingViewed As DatabaseRun = GetBaseSubRun()
            ' The difference wording is used only when a base sub-run was actually found;
            ' otherwise the plain forecast text is shown, even for a difference report.
            If Me.ReportType = ReportTypes.ReservesDifference And BaseRunBeingViewed IsNot Nothing Then
                DescriptionTextBox.Text =
                    "Δ = (Head) - (Base)" & vbCrLf & vbCrLf &
                    "Head Forecast = " & DatabaseRunBeingViewed.LongName & vbCrLf & vbCrLf &
                    "Base Forecast = " & BaseRunBeingViewed.LongName
            Else
                ' LongName comes from the viewed sub-run, whereas the description appended next
                ' comes from the top-level run m_dbRun.
                Dim Msg As String = "Forecast = " & DatabaseRunBeingViewed.LongName
                If Not String.IsNullOrWhiteSpace(m_dbRun.Description) Then Msg &= vbCrLf & vbCrLf & m_dbRun.Description
                DescriptionTextBox.Text = Msg
            End If
            ' These two fields record the window the current grid was built for; the date-picker
            ' handlers compare against them to decide whether a rebuild is needed.
            m_StartDate = StartDateTimePicker.Value
            m_EndDate = EndDateTimePicker.Value


            If ReportType = ReportTypes.Payments Then
                'generate payments status report
                SetupPayments()
            ElseIf ReportType = ReportTypes.ByWell Then
                SetupByWell()
            ElseIf ReportType = ReportTypes.ByReservoir Then
                SetupByReservoir()
            ElseIf ReportType = ReportTypes.ByField Then
                SetupByField()
            ElseIf ReportType = ReportTypes.ActivityImpacts Then
                'generate impacts report
                SetupImpacts()
            ElseIf Me.ReportType = ReportTypes.ReservesDifference Or Me.ReportType = ReportTypes.ReservesForSelection Then
                SetupReservesOrDifferenceForSelection()
            Else
                ' Reached only for a ReportType value outside the seven defined in ReportTypes,
                ' for example an integer cast into the enum.
                Throw New NotImplementedException("Unexpected error. Please contact Evvezo - tel +44 0000 000000 or email support@vendor.example. ")
            End If
            ' Sizes the columns to the newly bound table; each Setup routine has already set its
            ' column formats, so the widths fit the formatted text.
            ReportDataGridView.AutoResizeColumns()
        End If
    End Sub

    ''' <summary>
    ''' A single Click handler shared by the five fluid and layout menu items. It tells them apart
    ''' by comparing sender by reference, and rebuilds only when the clicked choice differs from the
    ''' current one, so clicking the item that is already checked does nothing.
    ''' </summary>
    Private Sub UpdateFluidOrReport(ByVal sender As Object, ByVal e As System.EventArgs) Handles OilReservesToolStripMenuItem.Click, GasReservesToolStripMenuItem.Click, ByWellToolStripMenuItem.Click, ByReservoirToolStripMenuItem.Click, ByFieldToolStripMenuItem.Click
        Dim LastCursor As Cursor
        Dim ReportNeedsUpdate As Boolean

        Try
            'update oil reserves.
            ReportNeedsUpdate = False

            ' Each branch updates state and flags a rebuild only on a real change. For example,
            ' clicking Gas while DisplayFluid is Oil sets Gas and triggers one
            ' UpdateDisplayedReport; clicking Gas again does nothing.
            If sender Is OilReservesToolStripMenuItem Then
                If DisplayFluid <> DisplayFluids.Oil Then
                    DisplayFluid = DisplayFluids.Oil
                    ReportNeedsUpdate = True
                End If
            ElseIf sender Is GasReservesToolStripMenuItem Then
                'update gas reserves
                If DisplayFluid <> DisplayFluids.Gas Then
                    DisplayFluid = DisplayFluids.Gas
                    ReportNeedsUpdate = True
                End If

            ElseIf sender Is ByFieldToolStripMenuItem Then
                ' Switching layout keeps the current fluid; because the field, reservoir and well
                ' reports test only for Oil, a DisplayFluid of Both shows gas in them.
                If ReportType <> ReportTypes.ByField Then
                    ReportType = ReportTypes.ByField
                    ReportNeedsUpdate = True
                End If
            ElseIf sender Is ByReservoirToolStripMenuItem Then
                If ReportType <> ReportTypes.ByReservoir Then
                    ReportType = ReportTypes.ByReservoir
                    ReportNeedsUpdate = True
                End If

            ElseIf sender Is ByWellToolStripMenuItem Then
                If ReportType <> ReportTypes.ByWell Then
                    ReportType = ReportTypes.ByWell
                    ReportNeedsUpdate = True
                End If
            End If

            ' The wait cursor is shown only when a rebuild actually happens, while the Finally
            ' block resets to the default cursor in every case.
            If ReportNeedsUpdate Then
                'set cursors
                LastCursor = Cursors.WaitCursor
                SetMicePointers(LastCursor)

                'update selected case and view
                UpdateDisplayedReport()
            End If

        Catch Ex As Exception
            ErrorsFromGUI(True, Ex)
        Finally
            'restore cursors
            LastCursor = Cursors.Default
            ' LastCursor is assigned just above, so this call works whether or not the rebuild
            ' branch ran.
            SetMicePointers(LastCursor)
        End Try
    End Sub

    ''' <summary>
    ''' The start and end of the window used by the last report, set in UpdateDisplayedReport.
    ''' Before the first report they hold the default DateTime, so any picker value counts as a
    ''' change.
    ''' </summary>
    Dim m_StartDate As DateTime
    Dim m_EndDate As DateTime
    ''' <summary>
    ''' True between a picker's DropDown and CloseUp events, while its calendar is open;
    ''' ValueChanged ignores changes during that time, and CloseUp does the single rebuild.
    ''' </summary>
    Dim IsShowingDateDropDownCalendar As Boolean = False

    ''' <summary>
    ''' Handles both pickers. A date typed into the text part of a picker arrives without a
    ''' DropDown, so each typed change that alters either date rebuilds the report at once; dates
    ''' picked from the calendar are deferred to CloseUp.
    ''' </summary>
    Private Sub DateTimePickers_ValueChanged(sender As Object, e As EventArgs) Handles StartDateTimePicker.ValueChanged, EndDateTimePicker.ValueChanged
        'this is a little tricky.
        'we want to prevent user from exiting one control until selection of new date is complete
        'however, we do not want to force an update until user actually selects a new date.
        'the goal is to avoid excessive updates of the display while User is picking a new date
        'hence, we watch for the DropDown event (in which case new date selection is probably about to begin)
        'the DropDown events sets a boolean.
        'when the boolean is set, we do nothing, regardless of ValueChange events
        'when no longer set (define by a subsequent CloseUp event), we can react to valuechanged events again.

        Try

            'Abort when dates are being initialized, or currently being changed
            If m_initializing Or IsShowingDateDropDownCalendar Then Exit Sub

            'Abort when no new date changes
            If m_StartDate = StartDateTimePicker.Value And
                m_EndDate = EndDateTimePicker.Value Then Exit Sub

            ' set cursors
            Dim LastCursor = Cursors.WaitCursor
            SetMicePointers(LastCursor)

            ' need to regenerate summary if user selects different dates
            UpdateDisplayedReport()

            ' restore cursors
            LastCursor = Cursors.Default
            SetMicePointers(LastCursor)

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marks that a calendar is open, so the ValueChanged events raised while the user browses it
    ''' are ignored.
    ''' </summary>
    Private Sub DateTimePickers_DropDown(sender As Object, e As EventArgs) Handles StartDateTimePicker.DropDown, EndDateTimePicker.DropDown
        Try
            IsShowingDateDropDownCalendar = True
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Performs the rebuild that was deferred while the calendar was open. If the user picks a
    ''' different day, ValueChanged skipped it; here the new picker value differs from m_EndDate or
    ''' m_StartDate, so the report is rebuilt once. Closing the calendar without choosing a new day
    ''' leaves the values equal and does nothing.
    ''' </summary>
    Private Sub DateTimePickers_CloseUp(sender As Object, e As EventArgs) Handles StartDateTimePicker.CloseUp, EndDateTimePicker.CloseUp
        Try
            ' Cleared before the comparison so that later keyboard edits are handled by
            ' ValueChanged again. This handler does not test m_initializing; with no sub-runs,
            ' UpdateDisplayedReport finds no selection and does nothing.
            IsShowingDateDropDownCalendar = False

            'No change in date
            If m_StartDate = StartDateTimePicker.Value And
                m_EndDate = EndDateTimePicker.Value Then Exit Sub

            ' set cursors
            Dim LastCursor = Cursors.WaitCursor
            SetMicePointers(LastCursor)

            ' need to regenerate summary if user selects different dates
            UpdateDisplayedReport()

            ' restore cursors
            LastCursor = Cursors.Default
            SetMicePointers(LastCursor)

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The sub-run the grid was last built for. The Setup routines read it for their queries and
    ''' window titles, and UpdateDisplayedReport replaces it from the combo box.
    ''' </summary>
    Public Property DatabaseRunBeingViewed As DatabaseRun
        Get
            Return m_currentSubRun
        End Get
        Set
            ' The reference check makes assigning the same run a no-op; any other value, including
            ' Nothing, is stored.
            If Value IsNot m_currentSubRun Then
                m_currentSubRun = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The base run for the difference report. It may be a model, whose sub-runs are matched by
    ''' case name, or a single run used as it is (see GetBaseSubRun). SaveReportToExcel also puts
    ''' its LongName in the sheet heading.
    ''' </summary>
    Public Property BaseRun As DatabaseRun
        Get
            Return m_BaseRun
        End Get
        Set
            m_BaseRun = Value
        End Set
    End Property


    ''' <summary>
    ''' Resolves BaseRun to the run to subtract for the sub-run now being viewed. A model base with
    ''' several profile runs is searched by case name; a model base with exactly one profile run
    ''' returns that run whatever its name; any other run type is returned unchanged. It returns
    ''' Nothing when there is no base, no profile run or no name match. Example: viewing case P90
    ''' against a model base with cases P50 and P90 returns the base's P90 run.
    ''' </summary>
    Friend Function GetBaseSubRun() As DatabaseRun

        Dim RunToReturn As DatabaseRun = Nothing
        Dim BaseRun As DatabaseRun = Me.BaseRun

        If BaseRun Is Nothing Then
            RunToReturn = Nothing

        ElseIf BaseRun.RunType = DatabaseRun.RunTypes.Model Then
            'Find subscase with same name to compare with current
            Dim MatchingScenarioList As List(Of DatabaseRun) = BaseRun.GetProfileRuns

            If MatchingScenarioList.Count > 1 Then
                For Each Scenario In MatchingScenarioList
                    ' Requires DatabaseRunBeingViewed to be set; the first case whose CaseName
                    ' equals the viewed one is returned.
                    If Scenario.CaseName = DatabaseRunBeingViewed.CaseName Then
                        RunToReturn = Scenario
                        Exit For
                    End If
                Next
            ElseIf MatchingScenarioList.Count = 1 Then
                ' With a single profile run no name check is made, so that run is used even when
                ' its case name differs from the viewed one.
                RunToReturn = MatchingScenarioList.Item(0)
            Else
                RunToReturn = Nothing
            End If
        Else
            ' Any run type other than Model is treated as already being the run to compare
            ' against.
            RunToReturn = BaseRun
        End If

        Return RunToReturn
    End Function

    '''<summary>This procedure performs setup of display for reserves for forecast selection</summary>
    Private Sub SetupReservesOrDifferenceForSelection()
        ' For ReservesForSelection both stay Nothing, so the subtraction steps below are skipped
        ' and plain values are reported.
        Dim BaseRunBeingViewed As DatabaseRun = Nothing
        Dim BaseProfile As DatabaseProductionProfile = Nothing

        If Me.ReportType = ReportTypes.ReservesDifference Then
            BaseRunBeingViewed = GetBaseSubRun()
            ' Without a base sub-run the difference report still runs. Every row then shows the
            ' viewed run's own values under the Δ headings, because BaseProfile stays Nothing and
            ' nothing is subtracted.
            If BaseRunBeingViewed Is Nothing Then
                ' The message box is suppressed during export, where this routine runs once per
                ' sub-run and would otherwise prompt each time.
                If Not m_IsSavingToExcel Then
                    EvvezoTaskDialog.EvvezoMsgBox("Unable to find forecast '" & DatabaseRunBeingViewed.CaseName &
                           "' for Base Model.",
                           MsgBoxStyle.Information, "Evvezo FUTURES")
                End If

            End If
        End If


        ' A new table is built on every call and bound to the grid at the end, replacing the
        ' previous report's table.
        Dim TableOfSummaryData As DataTable
        TableOfSummaryData = New DataTable("Reserves")

        Dim iColumn As Integer = 0

        'Define strings describing
        Dim OilUR_FieldName As String,
            OilCumProd_FieldName As String,
            OilReserves_FieldName As String,
            OilPeakRate_FieldName As String,
            OilMinRate_FieldName As String

        Dim gasUR_FieldName As String,
            GasCumProd_FieldName As String,
            GasReserves_FieldName As String,
            GasPeakRate_FieldName As String,
            GasMinRate_FieldName As String

        ' The header texts embed the date window and unit strings: the UR column names the end
        ' date, while the cumulative, reserves and rate columns name the start date.
        If Me.ReportType = ReportTypes.ReservesForSelection Then
            ' UR is the cumulative at the end date, so the reserves computed below are the volume
            ' produced between the start and end dates.
            OilUR_FieldName = "Oil UR to " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.LiqVolume & "]"             'ultimate oil recovery to end date
            OilCumProd_FieldName = "Oil Cum Prod at " & m_StartDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.LiqVolume & "]"   'cumulative production to start date
            OilReserves_FieldName = "Oil Reserves at " & m_StartDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.LiqVolume & "]" 'oil reserves
            OilPeakRate_FieldName = "Max. forecast oil rate between " & m_StartDate.ToFUTUREStoredDateFormat &
                                        " and " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.LiqRate & " (calendar)]"
            OilMinRate_FieldName = "Min. forecast oil rate between " & m_StartDate.ToFUTUREStoredDateFormat &
                                        " and " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.LiqRate & " (calendar)]"

            ' Gas headers use GasVolume for volumes and GasRate_k for rates; these names are used
            ' only when DisplayFluid is not Oil.
            gasUR_FieldName = "Gas UR To " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.GasVolume & "]"            'ultimate gas recovery to end date
            GasCumProd_FieldName = "Cum Produced Gas at " & m_StartDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.GasVolume & "]"   'cumulative production to start date
            GasReserves_FieldName = "Gas Reserves at " & m_StartDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.GasVolume & "]" 'gas reserves

            GasPeakRate_FieldName = "Max. forecast produced gas rate between " & m_StartDate.ToFUTUREStoredDateFormat &
                                        " and " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.GasRate_k & " (calendar)]"
            GasMinRate_FieldName = "Min. forecast produced gas rate between " & m_StartDate.ToFUTUREStoredDateFormat &
                                        " and " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.GasRate_k & " (calendar)]"

            ' The window title names the viewed sub-run, not the top-level run.
            Select Case DisplayFluid
                Case DisplayFluids.Oil
                    Me.Text = "Oil reserves summary For: " & DatabaseRunBeingViewed.Name
                Case DisplayFluids.Gas
                    Me.Text = "Gas reserves summary for: " & DatabaseRunBeingViewed.Name
                Case DisplayFluids.Both
                    Me.Text = "Reserves summary for: " & DatabaseRunBeingViewed.Name
            End Select

        ElseIf Me.ReportType = ReportTypes.ReservesDifference Then
            ' These are the same five headers per fluid with a Δ prefix, so the column layout and
            ' the formatting loop at the end are identical for both report types.
            OilUR_FieldName = "Δ Oil UR to " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.LiqVolume & "]"             'ultimate oil recovery to end date
            OilCumProd_FieldName = "Δ Oil Cum Prod at " & m_StartDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.LiqVolume & "]"   'cumulative production to start date
            OilReserves_FieldName = "Δ Oil Reserves at " & m_StartDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.LiqVolume & "]" 'oil reserves
            OilPeakRate_FieldName = "Max. Δ oil rate between " & m_StartDate.ToFUTUREStoredDateFormat &
                                        " and " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.LiqRate & " (calendar)]"
            OilMinRate_FieldName = "Min. Δ oil rate between " & m_StartDate.ToFUTUREStoredDateFormat &
                                        " and " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.LiqRate & " (calendar)]"

            gasUR_FieldName = "Δ Gas UR to " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.GasVolume & "]"            'ultimate gas recovery to end date
            GasCumProd_FieldName = "Δ Cum Produced Gas at " & m_StartDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.GasVolume & "]"   'cumulative production to start date
            GasReserves_FieldName = "Δ Gas Reserves at " & m_StartDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.GasVolume & "]" 'gas reserves
            GasPeakRate_FieldName = "Max. Δ produced gas rate between " & m_StartDate.ToFUTUREStoredDateFormat &
                                        " and " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.GasRate_k & " (calendar)]"
            GasMinRate_FieldName = "Min. Δ produced gas rate between " & m_StartDate.ToFUTUREStoredDateFormat &
                                        " and " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.GasRate_k & " (calendar)]"

            ' The base name falls back to an empty string when no base sub-run was found.
            Me.Text = "Difference in Reserves: Δ = (Head - Base) where " &
                        "Head = " & DatabaseRunBeingViewed.Name & ", " &
                        "Base = " & If(BaseRunBeingViewed IsNot Nothing, BaseRunBeingViewed.Name, "")
        End If

        Dim Newcolumn As DataColumn = New DataColumn()
        'Define Column for Field names
        Dim colEntity As DataColumn

        Newcolumn.DataType = System.Type.GetType("System.String")
        Newcolumn.ColumnName = "Entity Name"
        Newcolumn.AutoIncrement = False
        Newcolumn.Caption = "Entity Name"
        Newcolumn.ReadOnly = False
        ' Entity Name is the only unique column; keys of EntityAndTypeNames cannot repeat, so rows
        ' built from them do not clash.
        Newcolumn.Unique = True

        TableOfSummaryData.Columns.Add(Newcolumn)
        colEntity = Newcolumn

        ' Type holds the value stored against each entity in EntityAndTypeNames and may repeat.
        Dim colEntityType As DataColumn = New DataColumn()
        colEntityType.DataType = System.Type.GetType("System.String")
        colEntityType.ColumnName = "Type"
        colEntityType.AutoIncrement = False
        colEntityType.Caption = "Type"
        colEntityType.ReadOnly = False
        colEntityType.Unique = False

        TableOfSummaryData.Columns.Add(colEntityType)

        Dim colOilUR As DataColumn
        Dim colOilCumProd As DataColumn
        Dim colOilReserves2 As DataColumn
        Dim colOilPeakRate As DataColumn
        Dim colOilMinRate As DataColumn
        ' Oil columns are added for Oil and for Both. For either, they are grid columns 2 to 6:
        ' UR, cumulative, reserves, maximum rate and minimum rate.
        If Me.DisplayFluid <> DisplayFluids.Gas Then
            colOilUR = New DataColumn
            colOilUR.DataType = System.Type.GetType("System.Double")
            colOilUR.ColumnName = OilUR_FieldName
            colOilUR.AutoIncrement = False
            colOilUR.Caption = OilUR_FieldName
            colOilUR.ReadOnly = False
            colOilUR.Unique = False

            TableOfSummaryData.Columns.Add(colOilUR)

            colOilCumProd = New DataColumn
            colOilCumProd.DataType = System.Type.GetType("System.Double")
            colOilCumProd.ColumnName = OilCumProd_FieldName
            colOilCumProd.AutoIncrement = False
            colOilCumProd.Caption = OilCumProd_FieldName
            colOilCumProd.ReadOnly = False
            colOilCumProd.Unique = False

            TableOfSummaryData.Columns.Add(colOilCumProd)

            colOilReserves2 = New DataColumn
            colOilReserves2.DataType = System.Type.GetType("System.Double")
            colOilReserves2.ColumnName = OilReserves_FieldName
            colOilReserves2.AutoIncrement = False
            colOilReserves2.Caption = OilReserves_FieldName
            colOilReserves2.ReadOnly = False
            colOilReserves2.Unique = False

            TableOfSummaryData.Columns.Add(colOilReserves2)

            colOilPeakRate = New DataColumn
            colOilPeakRate.DataType = System.Type.GetType("System.Double")
            colOilPeakRate.ColumnName = OilPeakRate_FieldName
            colOilPeakRate.AutoIncrement = False
            colOilPeakRate.Caption = OilPeakRate_FieldName
            colOilPeakRate.ReadOnly = False
            colOilPeakRate.Unique = False

            TableOfSummaryData.Columns.Add(colOilPeakRate)

            colOilMinRate = New DataColumn
            colOilMinRate.DataType = System.Type.GetType("System.Double")
            colOilMinRate.ColumnName = OilMinRate_FieldName
            colOilMinRate.AutoIncrement = False
            colOilMinRate.Caption = OilMinRate_FieldName
            colOilMinRate.ReadOnly = False
            colOilMinRate.Unique = False

            TableOfSummaryData.Columns.Add(colOilMinRate)
        End If

        Dim colGasUR As DataColumn
        Dim colGasCumProd As DataColumn
        Dim colGasReserves As DataColumn
        Dim colGasPeakRate As DataColumn
        Dim colGasMinRate As DataColumn
        ' Gas columns are added for Gas and for Both: they become columns 2 to 6 when the oil
        ' columns were skipped, or columns 7 to 11 after them for Both.
        If Me.DisplayFluid <> DisplayFluids.Oil Then
            colGasUR = New DataColumn
            colGasUR.DataType = System.Type.GetType("System.Double")
            colGasUR.ColumnName = gasUR_FieldName
            colGasUR.AutoIncrement = False
            colGasUR.Caption = gasUR_FieldName
            colGasUR.ReadOnly = False
            colGasUR.Unique = False

            TableOfSummaryData.Columns.Add(colGasUR)

            colGasCumProd = New DataColumn
            colGasCumProd.DataType = System.Type.GetType("System.Double")
            colGasCumProd.ColumnName = GasCumProd_FieldName
            colGasCumProd.AutoIncrement = False
            colGasCumProd.Caption = GasCumProd_FieldName
            colGasCumProd.ReadOnly = False
            colGasCumProd.Unique = False

            TableOfSummaryData.Columns.Add(colGasCumProd)

            colGasReserves = New DataColumn
            colGasReserves.DataType = System.Type.GetType("System.Double")
            colGasReserves.ColumnName = GasReserves_FieldName
            colGasReserves.AutoIncrement = False
            colGasReserves.Caption = GasReserves_FieldName
            colGasReserves.ReadOnly = False
            colGasReserves.Unique = False

            TableOfSummaryData.Columns.Add(colGasReserves)

            colGasPeakRate = New DataColumn
            colGasPeakRate.DataType = System.Type.GetType("System.Double")
            colGasPeakRate.ColumnName = GasPeakRate_FieldName
            colGasPeakRate.AutoIncrement = False
            colGasPeakRate.Caption = GasPeakRate_FieldName
            colGasPeakRate.ReadOnly = False
            colGasPeakRate.Unique = False

            TableOfSummaryData.Columns.Add(colGasPeakRate)

            colGasMinRate = New DataColumn
            colGasMinRate.DataType = System.Type.GetType("System.Double")
            colGasMinRate.ColumnName = GasMinRate_FieldName
            colGasMinRate.AutoIncrement = False
            colGasMinRate.Caption = GasMinRate_FieldName
            colGasMinRate.ReadOnly = False
            colGasMinRate.Unique = False

            TableOfSummaryData.Columns.Add(colGasMinRate)
        End If

        Dim newRow As DataRow
        ' One row per entity, in key order. Every row is added, even when no profile is found; its
        ' numeric cells then stay empty.
        For Each Entity In EntityAndTypeNames
            newRow = TableOfSummaryData.NewRow()
            newRow.Item(colEntity) = Entity.Key
            newRow.Item(colEntityType) = Entity.Value

            Dim ProfileFromDB As DatabaseProductionProfile = Nothing
            ' The profile is fetched by entity name for the viewed sub-run. A Nothing result or
            ' NoDataFound leaves that row's numbers blank.
            ProfileFromDB = FutureApp.GetDatabaseProfile(DatabaseRunBeingViewed, Entity.Key, True)

            ' BaseProfile is reassigned for every entity in the difference report, so a previous
            ' entity's base profile is never reused.
            If Me.ReportType = ReportTypes.ReservesDifference And BaseRunBeingViewed IsNot Nothing Then
                BaseProfile = FutureApp.GetDatabaseProfile(BaseRunBeingViewed, Entity.Key, True)
            End If

            If ProfileFromDB IsNot Nothing Then
                If Not ProfileFromDB.NoDataFound Then
                    Dim oilvalue_at_start As Double,
                        oilvalue_at_End As Double,
                        MaxOilRateValue As Double,
                        MinOilRateValue As Double

                    Dim gasvalue_at_start As Double,
                        gasvalue_at_End As Double,
                        MaxgasRateValue As Double,
                        MinGasRateValue As Double

                    If Me.DisplayFluid <> DisplayFluids.Gas Then
                        ' Cumulatives are evaluated as functions of the OLE Automation date
                        ' number, giving the cumulative at the start and at the end of the window.
                        oilvalue_at_start = ProfileFromDB.CumulativesAsXYfnsOfTime.Oil.f(m_StartDate.ToOADate)
                        oilvalue_at_End = ProfileFromDB.CumulativesAsXYfnsOfTime.Oil.f(m_EndDate.ToOADate)

                        ' In difference mode the base cumulative at the same date is subtracted
                        ' from each cumulative. The rate extremes come from the viewed oil profile
                        ' compared against the base oil rate function over the window.
                        If BaseProfile IsNot Nothing AndAlso Not BaseProfile.NoDataFound Then
                            oilvalue_at_start = oilvalue_at_start - BaseProfile.CumulativesAsXYfnsOfTime.Oil.f(m_StartDate.ToOADate)
                            oilvalue_at_End = oilvalue_at_End - BaseProfile.CumulativesAsXYfnsOfTime.Oil.f(m_EndDate.ToOADate)
                            Dim BaseRatesAsXYFn As XYFunction = BaseProfile.RatesAsXYfnsOfTime.Oil

                            MaxOilRateValue = ProfileFromDB.Oil.MaxDifferenceInCalDayRateInDateRange(
                                                BaseRatesAsXYFn, m_StartDate, m_EndDate)
                            MinOilRateValue = ProfileFromDB.Oil.MinDifferenceInCalDayRateInDateRange(
                                                BaseRatesAsXYFn, m_StartDate, m_EndDate)
                        Else
                            ' Without a base profile, the maximum and minimum calendar-day rates
                            ' of the viewed profile within the window are used.
                            MaxOilRateValue = ProfileFromDB.Oil.MaxCalDayRateInDateRange(m_StartDate, m_EndDate)
                            MinOilRateValue = ProfileFromDB.Oil.MinCalDayRateInDateRange(m_StartDate, m_EndDate)
                        End If

                        ' Volumes are converted from field units to m_unitsLabel.Units and then
                        ' scaled by 1e-6; for example, a converted cumulative of 12,500,000
                        ' appears as 12.5.
                        newRow.Item(colOilCumProd) = 1.0E-6 * ConvertUnit(
                                                        oilvalue_at_start,
                                                        PhysicalQuantityList.ftLiquidCumulative,
                                                        UnitsSystem.ftField,
                                                        m_unitsLabel.Units)
                        newRow.Item(colOilUR) = 1.0E-6 * ConvertUnit(
                                                        oilvalue_at_End,
                                                        PhysicalQuantityList.ftLiquidCumulative,
                                                        UnitsSystem.ftField,
                                                        m_unitsLabel.Units)

                        ' Reserves are taken from the two already-scaled cells; for example, UR
                        ' 12.5 minus cumulative 8.0 gives 4.5. In difference mode this is the
                        ' difference in reserves.
                        newRow.Item(colOilReserves2) = CDbl(newRow.Item(colOilUR)) - CDbl(newRow.Item(colOilCumProd))

                        ' Rates are converted but not scaled by 1e-6; the rate columns are later
                        ' shown with two decimals.
                        newRow.Item(colOilPeakRate) = ConvertUnit(
                                                        MaxOilRateValue,
                                                        PhysicalQuantityList.ftLiquidRate,
                                                        UnitsSystem.ftField,
                                                        m_unitsLabel.Units)
                        newRow.Item(colOilMinRate) = ConvertUnit(
                                                        MinOilRateValue,
                                                        PhysicalQuantityList.ftLiquidRate,
                                                        UnitsSystem.ftField,
                                                        m_unitsLabel.Units)

                    End If

                    If Me.DisplayFluid <> DisplayFluids.Oil Then
                        ' Gas uses the ProducedGas cumulative and rate curves throughout.
                        gasvalue_at_start = ProfileFromDB.CumulativesAsXYfnsOfTime.ProducedGas.f(m_StartDate.ToOADate)
                        gasvalue_at_End = ProfileFromDB.CumulativesAsXYfnsOfTime.ProducedGas.f(m_EndDate.ToOADate)

                        If BaseProfile IsNot Nothing AndAlso Not BaseProfile.NoDataFound Then
                            gasvalue_at_start = gasvalue_at_start - BaseProfile.CumulativesAsXYfnsOfTime.ProducedGas.f(m_StartDate.ToOADate)
                            gasvalue_at_End = gasvalue_at_End - BaseProfile.CumulativesAsXYfnsOfTime.ProducedGas.f(m_EndDate.ToOADate)
                            Dim BaseRatesAsXYFn As XYFunction = BaseProfile.RatesAsXYfnsOfTime.ProducedGas
                            MaxgasRateValue = ProfileFromDB.ProdGas.MaxDifferenceInCalDayRateInDateRange(
                                                BaseRatesAsXYFn, m_StartDate, m_EndDate)
                            MinGasRateValue = ProfileFromDB.ProdGas.MinDifferenceInCalDayRateInDateRange(
                                                BaseRatesAsXYFn, m_StartDate, m_EndDate)
                        Else
                            MaxgasRateValue = ProfileFromDB.ProdGas.MaxCalDayRateInDateRange(m_StartDate, m_EndDate)
                            MinGasRateValue = ProfileFromDB.ProdGas.MinCalDayRateInDateRange(m_StartDate, m_EndDate)
                        End If

                        ' In metric mode, gas values get a further factor of 1/1000 on top of
                        ' ConvertUnit; in field mode the factor is 1.
                        Dim ConstantFactor As Double
                        If Me.m_unitsLabel.IsMetric Then
                            ConstantFactor = 1.0 / 1000.0
                        Else
                            ConstantFactor = 1.0
                        End If

                        ' Gas volumes therefore carry 1e-6 × ConstantFactor: a ConvertUnit result
                        ' of 3,000,000,000 shows as 3000 in field mode and as 3 in metric mode.
                        newRow.Item(colGasCumProd) = 1.0E-6 * ConstantFactor *
                                                ConvertUnit(
                                                    gasvalue_at_start,
                                                    PhysicalQuantityList.ftGasCumulative,
                                                    UnitsSystem.ftField,
                                                    m_unitsLabel.Units)
                        newRow.Item(colGasUR) = 1.0E-6 * ConstantFactor *
                                                ConvertUnit(
                                                    gasvalue_at_End,
                                                    PhysicalQuantityList.ftGasCumulative,
                                                    UnitsSystem.ftField,
                                                    m_unitsLabel.Units)

                        newRow.Item(colGasReserves) = CDbl(newRow.Item(colGasUR)) - CDbl(newRow.Item(colGasCumProd))
                        ' Gas rates get only ConstantFactor, not the 1e-6 scaling used for
                        ' volumes.
                        newRow.Item(colGasPeakRate) = ConstantFactor *
                                                        ConvertUnit(
                                                        MaxgasRateValue,
                                                        PhysicalQuantityList.ftGasRate,
                                                        UnitsSystem.ftField,
                                                        m_unitsLabel.Units)
                        newRow.Item(colGasMinRate) = ConstantFactor *
                                                        ConvertUnit(
                                                        MinGasRateValue,
                                                        PhysicalQuantityList.ftGasRate,
                                                        UnitsSystem.ftField,
                                                        m_unitsLabel.Units)
                    End If

                End If
            End If

            ' The row is added whether or not any values were filled.
            TableOfSummaryData.Rows.Add(newRow)
        Next

        ' Binding the new table replaces the grid's columns, so the formatting loop below must run
        ' after binding, since it reaches grid columns by index.
        ReportDataGridView.DataSource = TableOfSummaryData

        ' Columns 2 to 4 are volumes, shown with six decimals; columns 5 and 6 are the maximum and
        ' minimum rates, shown with two. When both fluids are shown, each format is copied five
        ' columns to the right onto the matching gas column, for example from 2 to 7 and from 5 to
        ' 10.
        For iColumn = 2 To 6

            Select Case iColumn
                Case 2, 3, 4
                    Me.ReportDataGridView.Columns(iColumn).DefaultCellStyle.Format = "N6"
                Case 5, 6
                    Me.ReportDataGridView.Columns(iColumn).DefaultCellStyle.Format = "N2"

            End Select

            Me.ReportDataGridView.Columns(iColumn).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            If Me.DisplayFluid = DisplayFluids.Both Then
                Me.ReportDataGridView.Columns(iColumn + 5).DefaultCellStyle.Format = Me.ReportDataGridView.Columns(iColumn).DefaultCellStyle.Format
                Me.ReportDataGridView.Columns(iColumn + 5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            End If
        Next

    End Sub


    'generates text summary of impacts
    Private Sub SetupImpacts()

        ' Lists activity impacts for the viewed sub-run within the report window. The data comes
        ' from the forecast held in memory when there is one, and otherwise from the
        ' ActivityImpacts table; every rate is converted to the report units.
        Dim ImpactsTable = New DataTable("Impacts")
        Me.Text = "Initial impacts of activities in " & DatabaseRunBeingViewed.Name

        'Define Columns
        Dim colImpactedEntity As DataColumn
        Dim colActivity As DataColumn
        Dim colEntityActedOn As DataColumn
        Dim colType As DataColumn
        Dim colStartDate As DataColumn
        Dim colEndDate As DataColumn
        Dim colIncludedInForecast As DataColumn
        Dim colOilPerCalendarDay As DataColumn
        Dim colGasPerCalendarDay As DataColumn
        Dim colWaterPerCalendarDay As DataColumn
        Dim colProducedGasPerCalendarDay As DataColumn
        Dim colLiftGasPerCalendarDay As DataColumn
        Dim colCondensatePerCalendarDay As DataColumn
        Dim colSolutionGasPerCalendarDay As DataColumn
        Dim colInjectionGasPerCalendarDay As DataColumn
        Dim colInjectionWaterPerCalendarDay As DataColumn

        'Common columns to all outputs
        colImpactedEntity = New DataColumn
        ' Column order matters: the formatting loop at the end assumes columns 0 to 6 are the
        ' text, date and flag columns, and columns 7 to 15 are the nine rate columns.
        colImpactedEntity.DataType = GetType(String)
        colImpactedEntity.ColumnName = "Node where impact measured"
        colImpactedEntity.Caption = colImpactedEntity.ColumnName
        ImpactsTable.Columns.Add(colImpactedEntity)

        colActivity = New DataColumn
        colActivity.DataType = GetType(String)
        colActivity.ColumnName = "Activity"
        colActivity.Caption = colActivity.ColumnName
        ImpactsTable.Columns.Add(colActivity)

        colType = New DataColumn
        colType.DataType = GetType(String)
        colType.ColumnName = "Type"
        colType.Caption = colType.ColumnName
        ImpactsTable.Columns.Add(colType)

        colEntityActedOn = New DataColumn
        colEntityActedOn.DataType = GetType(String)
        colEntityActedOn.ColumnName = "Node/Well acted on"
        colEntityActedOn.Caption = colEntityActedOn.ColumnName
        ImpactsTable.Columns.Add(colEntityActedOn)

        'Columns common to ActivityImpacts and ActivityImpactHistory
        colStartDate = New DataColumn
        ' Start Date is the column the grid is sorted on at the end.
        colStartDate.DataType = GetType(System.DateTime)
        colStartDate.ColumnName = "Start Date"
        colStartDate.Caption = colStartDate.ColumnName
        ImpactsTable.Columns.Add(colStartDate)

        colEndDate = New DataColumn
        colEndDate.DataType = GetType(System.DateTime)
        colEndDate.ColumnName = "End Date"
        colEndDate.Caption = colEndDate.ColumnName
        ImpactsTable.Columns.Add(colEndDate)

        ' A Boolean column, filled from IsIncludedInForecast in memory or from the stored
        ' IncludedInForecast value.
        colIncludedInForecast = New DataColumn
        colIncludedInForecast.DataType = GetType(System.Boolean)
        colIncludedInForecast.ColumnName = "Included in Forecast"
        colIncludedInForecast.Caption = colIncludedInForecast.ColumnName
        ImpactsTable.Columns.Add(colIncludedInForecast)

        'Columns resulting from SQL ActivityImpacts table
        colOilPerCalendarDay = New DataColumn
        ' Liquid rate headers take LiqRate and gas rate headers take GasRate_k from m_unitsLabel.
        colOilPerCalendarDay.DataType = GetType(Double)
        colOilPerCalendarDay.ColumnName = "Oil Calendar Day Rate (" & m_unitsLabel.LiqRate & ")"
        colOilPerCalendarDay.Caption = colOilPerCalendarDay.ColumnName
        ImpactsTable.Columns.Add(colOilPerCalendarDay)

        colGasPerCalendarDay = New DataColumn
        colGasPerCalendarDay.DataType = GetType(Double)
        colGasPerCalendarDay.ColumnName = "Total Gas Calendar Day Rate (" & m_unitsLabel.GasRate_k & ")"
        colGasPerCalendarDay.Caption = colGasPerCalendarDay.ColumnName
        ImpactsTable.Columns.Add(colGasPerCalendarDay)

        colWaterPerCalendarDay = New DataColumn
        colWaterPerCalendarDay.DataType = GetType(Double)
        colWaterPerCalendarDay.ColumnName = "Water Calendar Day Rate (" & m_unitsLabel.LiqRate & ")"
        colWaterPerCalendarDay.Caption = colWaterPerCalendarDay.ColumnName
        ImpactsTable.Columns.Add(colWaterPerCalendarDay)

        colProducedGasPerCalendarDay = New DataColumn
        colProducedGasPerCalendarDay.DataType = GetType(Double)
        colProducedGasPerCalendarDay.ColumnName = "Produced Gas Calendar Day Rate (" & m_unitsLabel.GasRate_k & ")"
        colProducedGasPerCalendarDay.Caption = colProducedGasPerCalendarDay.ColumnName
        ImpactsTable.Columns.Add(colProducedGasPerCalendarDay)

        colLiftGasPerCalendarDay = New DataColumn
        colLiftGasPerCalendarDay.DataType = GetType(Double)
        colLiftGasPerCalendarDay.ColumnName = "Lift Gas Calendar Day Rate (" & m_unitsLabel.GasRate_k & ")"
        colLiftGasPerCalendarDay.Caption = colLiftGasPerCalendarDay.ColumnName
        ImpactsTable.Columns.Add(colLiftGasPerCalendarDay)

        colCondensatePerCalendarDay = New DataColumn
        colCondensatePerCalendarDay.DataType = GetType(Double)
        colCondensatePerCalendarDay.ColumnName = "Condensate Calendar Day Rate (" & m_unitsLabel.LiqRate & ")"
        colCondensatePerCalendarDay.Caption = colCondensatePerCalendarDay.ColumnName
        ImpactsTable.Columns.Add(colCondensatePerCalendarDay)

        colSolutionGasPerCalendarDay = New DataColumn
        colSolutionGasPerCalendarDay.DataType = GetType(Double)
        colSolutionGasPerCalendarDay.ColumnName = "Solution Gas Calendar Day Rate (" & m_unitsLabel.GasRate_k & ")"
        colSolutionGasPerCalendarDay.Caption = colSolutionGasPerCalendarDay.ColumnName
        ImpactsTable.Columns.Add(colSolutionGasPerCalendarDay)

        colInjectionGasPerCalendarDay = New DataColumn
        colInjectionGasPerCalendarDay.DataType = GetType(Double)
        colInjectionGasPerCalendarDay.ColumnName = "Injection Gas Calendar Day Rate (" & m_unitsLabel.GasRate_k & ")"
        colInjectionGasPerCalendarDay.Caption = colInjectionGasPerCalendarDay.ColumnName
        ImpactsTable.Columns.Add(colInjectionGasPerCalendarDay)

        colInjectionWaterPerCalendarDay = New DataColumn
        colInjectionWaterPerCalendarDay.DataType = GetType(Double)
        colInjectionWaterPerCalendarDay.ColumnName = "Injection Water Calendar Day Rate (" & m_unitsLabel.LiqRate & ")"
        colInjectionWaterPerCalendarDay.Caption = colInjectionWaterPerCalendarDay.ColumnName
        ImpactsTable.Columns.Add(colInjectionWaterPerCalendarDay)

        'Get Units and conversion factors
        Dim ReportUnits As UnitsSystem
        Dim CommonGasConversion As Double
        ' Unlike SetupReservesOrDifferenceForSelection, which converts to m_unitsLabel.Units, this
        ' routine chooses ftMetric or ftField from IsMetric; gas rates get an extra 1/1000 in
        ' metric mode.
        If m_unitsLabel.IsMetric Then
            ReportUnits = UnitsSystem.ftMetric
            CommonGasConversion = 1 / 1000
        Else
            ReportUnits = UnitsSystem.ftField
            CommonGasConversion = 1
        End If
        ' -- Get impacts for each forecast name  --------

        Dim ForecastRunToView As ForecastRun = FutureApp.GetForecastRunFromMemory(DatabaseRunBeingViewed.ID)
        ' A non-Nothing result, looked up by the sub-run's ID, means the activities are read from
        ' memory; otherwise the stored table is queried.
        If ForecastRunToView IsNot Nothing Then
            'Forecast is in memory (has been calculated in current application sesssion) - get list of activities 
            For Each CurrentActivity In ForecastRunToView.GetActivities()
                ' One row per impact of each activity. The window test depends only on the
                ' activity's termination date, so all or none of an activity's impacts are listed,
                ' inclusive at both ends.
                For Each RateSplit In CurrentActivity.Impacts
                    'Check if activity terminates within the report period
                    If CurrentActivity.ForecastProperties.TerminationDate >= m_StartDate And
                       CurrentActivity.ForecastProperties.TerminationDate <= m_EndDate Then
                        ' Each impact's Tag is cast to Node to name the point where the impact is
                        ' measured; a Tag of another type would make CType throw.
                        Dim ImpactPointEntity As Node = CType(RateSplit.Tag, Node)
                        Dim NewRow = ImpactsTable.NewRow

                        NewRow.Item(colImpactedEntity) = ImpactPointEntity.Name
                        NewRow.Item(colActivity) = CurrentActivity.Name
                        ' The Type column holds the .NET class name of the activity object.
                        NewRow.Item(colType) = CurrentActivity.GetType.Name
                        NewRow.Item(colEntityActedOn) = CurrentActivity.EntityActedOn.Name

                        NewRow.Item(colStartDate) = CurrentActivity.ForecastProperties.ImpactStartDate
                        ' Only Curb activities get an End Date here; for any other activity the
                        ' cell stays empty.
                        If TypeOf CurrentActivity Is Curb Then NewRow.Item(colEndDate) = CType(CurrentActivity.ForecastProperties, CurbProperties).TerminationDate
                        NewRow.Item(colIncludedInForecast) = CurrentActivity.IsIncludedInForecast

                        ' Liquid rates are converted with no extra scaling; the gas rates below
                        ' are also multiplied by CommonGasConversion.
                        NewRow.Item(colOilPerCalendarDay) = ConvertUnit(
                                RateSplit.Oil,
                                PhysicalQuantityList.ftLiquidRate,
                                UnitsSystem.ftField,
                                ReportUnits)
                        NewRow.Item(colGasPerCalendarDay) = CommonGasConversion * ConvertUnit(
                                RateSplit.TotalGas,
                                PhysicalQuantityList.ftGasRate,
                                UnitsSystem.ftField,
                                ReportUnits)

                        NewRow.Item(colWaterPerCalendarDay) = ConvertUnit(
                                RateSplit.Water,
                                PhysicalQuantityList.ftLiquidRate,
                                UnitsSystem.ftField,
                                ReportUnits)
                        NewRow.Item(colProducedGasPerCalendarDay) = CommonGasConversion * ConvertUnit(
                                RateSplit.ProducedGas,
                                PhysicalQuantityList.ftGasRate,
                                UnitsSystem.ftField,
                                ReportUnits)
                        NewRow.Item(colLiftGasPerCalendarDay) = CommonGasConversion * ConvertUnit(
                                RateSplit.LiftGas,
                                PhysicalQuantityList.ftGasRate,
                                UnitsSystem.ftField,
                                ReportUnits)
                        NewRow.Item(colCondensatePerCalendarDay) = ConvertUnit(
                                RateSplit.Condensate,
                                PhysicalQuantityList.ftLiquidRate,
                                UnitsSystem.ftField,
                                ReportUnits)
                        NewRow.Item(colSolutionGasPerCalendarDay) = CommonGasConversion * ConvertUnit(
                                RateSplit.SolutionGas,
                                PhysicalQuantityList.ftGasRate,
                                UnitsSystem.ftField,
                                ReportUnits)
                        NewRow.Item(colInjectionGasPerCalendarDay) = CommonGasConversion * ConvertUnit(
                                RateSplit.InjectionGas,
                                PhysicalQuantityList.ftGasRate,
                                UnitsSystem.ftField,
                                ReportUnits)
                        NewRow.Item(colInjectionWaterPerCalendarDay) = ConvertUnit(
                                RateSplit.InjectionWater,
                                PhysicalQuantityList.ftLiquidRate,
                                UnitsSystem.ftField,
                                ReportUnits)

                        ImpactsTable.Rows.Add(NewRow)
                    End If

                Next
            Next

        Else
            'Forecast not in memory - get impacts from database
            Dim sqlString As String
            ' The stored path selects impacts whose StartDate lies within the window, inclusive at
            ' both ends, ordered by date and then by measuring node. The run ID has its single
            ' quotes doubled before it is placed in the literal.
            sqlString = "SELECT Name AS Activity, ActivityType AS Type, NodeOrWellActedOn, NodeWhereImpactMeasured , StartDate, EndDate, IncludedInForecast, " &
                 "OilPerCalendarDay, TotalGasPerCalendarDay,WaterPerCalendarDay, " &
                 "ProducedGasPerCalendarDay, LiftGasPerCalendarDay ,CondensatePerCalendarDay, " &
                 "SolutionGasPerCalendarDay, InjectionGasPerCalendarDay, InjectionWaterPerCalendarDay  " &
                 "FROM ActivityImpacts  " &
                 "WHERE (Run='" & Replace(DatabaseRunBeingViewed.ID, "'", "''") & "' AND StartDate >= " & reservesStartDateForSQL &
                 " AND StartDate <= " & reservesEndDateForSQL &
                 " ) " &
                 "ORDER BY StartDate, NodeWhereImpactMeasured"

            ' Each row's values are copied by column name, so the aliases in the SELECT (Activity,
            ' Type) must match the names read below.
            Dim tableFromSql As DataTable = DatabaseRunBeingViewed.Database.OpenDataTable(sqlString, Nothing)
            For Each dRow As DataRow In tableFromSql.Rows
                Dim NewRow = ImpactsTable.NewRow

                ' The CDbl calls below need non-null numeric rate values; a DBNull in a rate
                ' column would make CDbl throw.
                NewRow.Item(colImpactedEntity) = dRow.Item("NodeWhereImpactMeasured")
                NewRow.Item(colActivity) = dRow.Item("Activity")
                NewRow.Item(colType) = dRow.Item("Type")
                NewRow.Item(colEntityActedOn) = dRow.Item("NodeOrWellActedOn")

                NewRow.Item(colStartDate) = dRow.Item("StartDate")
                NewRow.Item(colEndDate) = dRow.Item("EndDate")
                NewRow.Item(colIncludedInForecast) = dRow.Item("IncludedInForecast")

                NewRow.Item(colOilPerCalendarDay) = ConvertUnit(
                        CDbl(dRow.Item("OilPerCalendarDay")),
                        PhysicalQuantityList.ftLiquidRate,
                        UnitsSystem.ftField,
                        ReportUnits)
                NewRow.Item(colGasPerCalendarDay) = CommonGasConversion *
                        ConvertUnit(
                        CDbl(dRow.Item("TotalGasPerCalendarDay")),
                        PhysicalQuantityList.ftGasRate,
                        UnitsSystem.ftField,
                        ReportUnits)

                NewRow.Item(colWaterPerCalendarDay) = ConvertUnit(
                        CDbl(dRow.Item("WaterPerCalendarDay")),
                        PhysicalQuantityList.ftLiquidRate,
                        UnitsSystem.ftField,
                        ReportUnits)

                NewRow.Item(colProducedGasPerCalendarDay) = CommonGasConversion *
                        ConvertUnit(
                        CDbl(dRow.Item("ProducedGasPerCalendarDay")),
                        PhysicalQuantityList.ftGasRate,
                        UnitsSystem.ftField,
                        ReportUnits)
                NewRow.Item(colLiftGasPerCalendarDay) = CommonGasConversion *
                        ConvertUnit(
                        CDbl(dRow.Item("LiftGasPerCalendarDay")),
                        PhysicalQuantityList.ftGasRate,
                        UnitsSystem.ftField,
                        ReportUnits)
                NewRow.Item(colCondensatePerCalendarDay) = ConvertUnit(
                        CDbl(dRow.Item("CondensatePerCalendarDay")),
                        PhysicalQuantityList.ftLiquidRate,
                        UnitsSystem.ftField,
                        ReportUnits)

                NewRow.Item(colSolutionGasPerCalendarDay) = CommonGasConversion *
                        ConvertUnit(
                        CDbl(dRow.Item("SolutionGasPerCalendarDay")),
                        PhysicalQuantityList.ftGasRate,
                        UnitsSystem.ftField,
                        ReportUnits)
                NewRow.Item(colInjectionGasPerCalendarDay) = CommonGasConversion * ConvertUnit(
                        CDbl(dRow.Item("InjectionGasPerCalendarDay")),
                        PhysicalQuantityList.ftGasRate,
                        UnitsSystem.ftField,
                        ReportUnits)
                NewRow.Item(colInjectionWaterPerCalendarDay) = ConvertUnit(
                        CDbl(dRow.Item("InjectionWaterPerCalendarDay")),
                        PhysicalQuantityList.ftLiquidRate,
                        UnitsSystem.ftField,
                        ReportUnits)

                ImpactsTable.Rows.Add(NewRow)
            Next
        End If

        'Read data grid
        ReportDataGridView.DataSource = ImpactsTable

        ' -- Set up data grid --------
        'Freeze First 2 columns
        ReportDataGridView.Columns(0).Frozen = True
        ' The measuring node and activity columns stay visible while scrolling across the rate
        ' columns.
        ReportDataGridView.Columns(1).Frozen = True

        ' The nine rate columns get two decimals and right alignment. The grid is then sorted by
        ' Start Date ascending, which reorders rows that the in-memory path added in activity
        ' order.
        For iColumn = 7 To 15
            ReportDataGridView.Columns(iColumn).DefaultCellStyle.Format = "N2"
            ReportDataGridView.Columns(iColumn).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        'Sort on look to give ascending Start Date
        ReportDataGridView.Sort(ReportDataGridView.Columns("Start Date"), System.ComponentModel.ListSortDirection.Ascending)

    End Sub

    'generates text summary of payments
    Private Sub SetupPayments()

        'Define column data types and captions
        Dim Newcolumn As DataColumn = New DataColumn

        Dim SqlFields(6, 1) As Object
        ' Payment rows are shown exactly as stored, with no unit conversion; only the run and the
        ' window select them.
        Me.Text = "Payments made in " & DatabaseRunBeingViewed.Name

        ' Dates are formatted by the run's database object, so the literals suit that database's
        ' SQL.
        Dim StartDateString As String = DatabaseRunBeingViewed.Database.FormatDateForSQL(m_StartDate)
        Dim EndDateString As String = DatabaseRunBeingViewed.Database.FormatDateForSQL(m_EndDate)

        ' DatePoint is filtered inclusively at both ends. Columns come back in SELECT order, so
        ' Amount is grid column 4.
        Dim sqlString As String = "SELECT DatePoint, EntityName AS Entity, CashFlow, PaymentName AS Payment, " &
            "CashAmount AS Amount, CurrencyUnit " &
            " FROM PaymentsMade WHERE (Run='" & Replace(DatabaseRunBeingViewed.ID, "'", "''") &
                                        "' AND DatePoint>=" & StartDateString &
                                        " AND DatePoint<=" & EndDateString &
                                        ") ORDER BY DatePoint, EntityName, CashFlow, PaymentName"

        Dim TableFromSql As DataTable = DatabaseRunBeingViewed.Database.OpenDataTable(sqlString, Nothing)

        ' The query result is bound directly, so the grid headers are the database column names
        ' and aliases.
        ReportDataGridView.DataSource = TableFromSql
        ReportDataGridView.Columns(0).Frozen = True

        'Apply formatting foi cash flow amounts
        With ReportDataGridView.Columns(4).DefaultCellStyle
            ' The cash amounts are shown with two decimals, right-aligned.
            .Format = "N2"
            .Alignment = DataGridViewContentAlignment.MiddleRight
        End With

    End Sub

    'generates text summary of reserves by Field
    Private Sub SetupByField()
        ' Builds the reserves-by-field table for one fluid. In-place volume per field comes from
        ' GUIReservoirs, and cumulatives and peak rate come from each field's stored profile. A
        ' field with no profile uses its historical cumulative at the sub-run's start date as both
        ' cumulative and UR. The recovery factor is UR over in-place volume, and reserves are UR
        ' minus cumulative after any metric conversion.
        Dim SQLString As String
        Dim TableOfSummaryData = New DataTable("Reserves")
        Dim Newcolumn As DataColumn = New DataColumn
        Dim iColumn As Integer = 0

        Dim ColDisplayedName(6) As String
        Dim ColType(6) As System.Type

        Dim FluidsInPlace_FieldName As String,
            OilUR_FieldName As String,
            OilCumProd_FieldName As String,
            OilReserves_FieldName As String,
            OilPeakRate_FieldName As String,
            RecFactor_FieldName As String

        ' Oil and gas share the same variables, whose names start with Oil; any value other than
        ' Oil, including Both, builds the gas version.
        If Me.DisplayFluid = DisplayFluids.Oil Then
            FluidsInPlace_FieldName = "STOIIP [" & m_unitsLabel.LiqVolume & "]"
            OilUR_FieldName = "Oil UR to " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.LiqVolume & "]"             'ultimate oil recovery to end date
            OilCumProd_FieldName = "Oil Cum Prod at " & m_StartDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.LiqVolume & "]"   'cumulative production to start date
            OilReserves_FieldName = "Oil Reserves at " & m_StartDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.LiqVolume & "]" 'oil reserves
            OilPeakRate_FieldName = "Peak forecast oil rate between " & m_StartDate.ToFUTUREStoredDateFormat &
                                        " and " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.LiqRate & "]"             'peak rate between start and end date
            RecFactor_FieldName = "Oil Recovery Factor [fraction]"                                                               'recovery factor, ratio of UR to STOOIP

            Me.Text = "Oil reserves summary for: " & DatabaseRunBeingViewed.Name

        Else
            FluidsInPlace_FieldName = "GIIP [" & m_unitsLabel.GasVolume & "]"
            OilUR_FieldName = "Gas UR to " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.GasVolume & "]"            'ultimate recovery to end date
            OilCumProd_FieldName = "Cum Produced Gas at " & m_StartDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.GasVolume & "]"   'cumulative production to start date
            OilReserves_FieldName = "Gas Reserves at " & m_StartDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.GasVolume & "]" 'reserves
            OilPeakRate_FieldName = "Peak forecast produced gas rate between " & m_StartDate.ToFUTUREStoredDateFormat &
                                    " and " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.GasRate_k & "]"      'peak rate between start and end date
            RecFactor_FieldName = "Gas Recovery Factor [fraction]"                                                          'recovery factor, ratio of UR to IGIP
            Me.Text = "Gas reserves summary for: " & DatabaseRunBeingViewed.Name
        End If

        ' The column names double as keys: rows below are written using these header strings, so
        ' the names and the row writes must stay in step.
        ColDisplayedName(0) = "Field"
        ColDisplayedName(1) = FluidsInPlace_FieldName
        ColDisplayedName(2) = OilUR_FieldName
        ColDisplayedName(3) = OilCumProd_FieldName
        ColDisplayedName(4) = OilReserves_FieldName
        ColDisplayedName(5) = OilPeakRate_FieldName
        ColDisplayedName(6) = RecFactor_FieldName

        '**********************************

        ColType(0) = System.Type.GetType("System.String")
        ColType(1) = System.Type.GetType("System.Double")
        ColType(2) = System.Type.GetType("System.Double")
        ColType(3) = System.Type.GetType("System.Double")
        ColType(4) = System.Type.GetType("System.Double")
        ColType(5) = System.Type.GetType("System.Double")
        ColType(6) = System.Type.GetType("System.Double")

        ' Field is the only unique column, so two rows with the same field name would make
        ' Rows.Add throw.
        For iColumn = 0 To 6
            'Purpose:  This routine makes a datatable for a grid using specified input in array of column name and type

            Newcolumn = New DataColumn()
            Newcolumn.DataType = ColType(iColumn)
            Newcolumn.ColumnName = ColDisplayedName(iColumn)
            Newcolumn.AutoIncrement = False
            Newcolumn.Caption = ColDisplayedName(iColumn)
            Newcolumn.ReadOnly = False

            If iColumn = 0 Then
                Newcolumn.Unique = True
            Else
                Newcolumn.Unique = False
            End If

            TableOfSummaryData.Columns.Add(Newcolumn)
        Next

        'Load summary data
        Dim RecordSet As FutureRecordSet

        ' With a data run, in-place volumes are summed per field. Scenario rows (Run = DataRunID)
        ' supply CurrentOil or CurrentGas and are joined by reservoir name to model rows (Run =
        ' TopRunID), which supply the field. Without a data run, only the field list is read and
        ' in-place is 0.
        If Me.DatabaseRunBeingViewed.DataRunID <> "" Then
            If Me.DisplayFluid = DisplayFluids.Oil Then
                SQLString = "SELECT ModelRes.HCField, Sum(ScenRes.CurrentOil) AS FluidsInPlace " &
                              "FROM GUIReservoirs as ScenRes " &
                              "INNER JOIN GUIReservoirs as ModelRes ON ModelRes.Reservoir = ScenRes.Reservoir " &
                              "WHERE " &
                              "ScenRes.Run='" & Replace(DatabaseRunBeingViewed.DataRunID, "'", "''") & "'  " &
                              "AND ModelRes.Run =  '" & Replace(DatabaseRunBeingViewed.TopRunID, "'", "''") & "' " &
                              "GROUP BY ModelRes.HCField " &
                              "ORDER BY ModelRes.HCField"
            Else
                SQLString = "SELECT ModelRes.HCField, Sum(ScenRes.CurrentGas) AS FluidsInPlace " &
                              "FROM GUIReservoirs as ScenRes " &
                              "INNER JOIN GUIReservoirs as ModelRes ON ModelRes.Reservoir = ScenRes.Reservoir " &
                              "WHERE " &
                              "ScenRes.Run='" & Replace(DatabaseRunBeingViewed.DataRunID, "'", "''") & "'  " &
                              "AND ModelRes.Run =  '" & Replace(DatabaseRunBeingViewed.TopRunID, "'", "''") & "' " &
                              "GROUP BY ModelRes.HCField " &
                              "ORDER BY ModelRes.HCField"
            End If
        Else
            ' FluidsInPlace is 0 on this path, so the recovery factor below comes out as 0 for
            ' every field.
            SQLString = "SELECT DISTINCT HCField, 0 AS FluidsInPlace FROM GUIReservoirs " &
                          "WHERE Run =  '" & Replace(DatabaseRunBeingViewed.TopRunID, "'", "''") & "' " &
                          "ORDER BY HCField"
        End If

        Dim forecastProfile As DatabaseProductionProfile

        ' A read-only record set, walked forward with MoveNext until EOF and closed after the
        ' loop.
        RecordSet = DatabaseRunBeingViewed.Database.OpenReadOnlyRecordSet(SQLString)

        iColumn = 0

        ' Moves to the first record only when positioned before it and at least one record exists.
        If Not RecordSet.EOF And RecordSet.BOF Then RecordSet.MoveFirst()
        Dim oilFIP, oilVolume As Double
        Dim NewRow As DataRow
        Dim HistoricalSpectre As DatabaseRun = Me.DatabaseRunBeingViewed.HistoricalSpectre

        While Not RecordSet.EOF
            NewRow = TableOfSummaryData.NewRow()

            'Read columns which are always displayed
            'FieldName
            Dim Fieldname As String = RemoveDBNullsFromString(RecordSet.Fields("HCField").Value)
            NewRow("Field") = Fieldname
            'FluidsInPlace
            oilFIP = RemoveDBNulls(RecordSet.Fields("FluidsInPlace").Value)
            ' The in-place volume is stored before any conversion; it is converted in place later
            ' when metric is selected.
            NewRow(FluidsInPlace_FieldName) = oilFIP

            'UR to start
            forecastProfile = FutureApp.GetDatabaseProfile(DatabaseRunBeingViewed, Fieldname, True)
            Dim CumulativesAsXYFns As SetOfCumulativesOrRatesAsXYFns
            Dim StartOfPrediction As Date
            Dim BaseYear As Double
            ' A profile for the field name from the viewed sub-run gives UR at the end date and
            ' cumulative at the start date, each scaled by 1e-6, plus the peak calendar-day rate
            ' within the window.
            If forecastProfile IsNot Nothing AndAlso Not forecastProfile.NoDataFound Then
                CumulativesAsXYFns = forecastProfile.CumulativesAsXYfnsOfTime
                If Me.DisplayFluid = DisplayFluids.Oil Then
                    NewRow(OilUR_FieldName) = CumulativesAsXYFns.Oil.f(m_EndDate.ToOADate) * 0.000001
                    NewRow(OilCumProd_FieldName) = CumulativesAsXYFns.Oil.f(m_StartDate.ToOADate) * 0.000001
                    NewRow(OilPeakRate_FieldName) = forecastProfile.Oil.MaxCalDayRateInDateRange(m_StartDate, m_EndDate)
                Else
                    NewRow(OilUR_FieldName) = CumulativesAsXYFns.ProducedGas.f(m_EndDate.ToOADate) * 0.000001
                    NewRow(OilCumProd_FieldName) = CumulativesAsXYFns.ProducedGas.f(m_StartDate.ToOADate) * 0.000001
                    NewRow(OilPeakRate_FieldName) = forecastProfile.ProdGas.MaxCalDayRateInDateRange(m_StartDate, m_EndDate)
                End If
            Else
                'No forecast - 
                'enter zeroes for start and end of prediction
                'UR at start of prediction = production at start of history
                Dim ProductionProfileInHistoricalSpectre As New DatabaseProductionProfile(HistoricalSpectre,
                                                    Me.DatabaseRunBeingViewed.WellMembership(RemoveDBNullsFromString(RecordSet.Fields("HCField").Value)))

                ' Without a forecast, the historical profile of the field's member wells is used;
                ' if that has no data, the cumulative is 0.
                If ProductionProfileInHistoricalSpectre.NoDataFound Then
                    NewRow(OilCumProd_FieldName) = 0.0
                Else
                    ' The cumulative is read at the sub-run's own start date, not at the report
                    ' start date.
                    StartOfPrediction = Me.DatabaseRunBeingViewed.StartDate
                    BaseYear = StartOfPrediction.ToOADate
                    CumulativesAsXYFns = ProductionProfileInHistoricalSpectre.CumulativesAsXYfnsOfTime
                    If Me.DisplayFluid = DisplayFluids.Oil Then
                        NewRow(OilCumProd_FieldName) = CumulativesAsXYFns.Oil.f(BaseYear, True) / 1000000
                    Else
                        NewRow(OilCumProd_FieldName) = CumulativesAsXYFns.ProducedGas.f(BaseYear) / 1000000

                    End If
                End If

                ' With no forecast, UR equals the cumulative and the peak rate is 0, so reserves
                ' come out as 0.
                NewRow(OilUR_FieldName) = NewRow(OilCumProd_FieldName)
                NewRow(OilPeakRate_FieldName) = 0.0
            End If

            'Recovery Factor
            If oilFIP > 0 Then
                ' The ratio of UR to in-place volume, taken before metric conversion. For example,
                ' UR 30 against in-place 120 gives 0.25, which the P2 format shows as 25.00 with a
                ' percent sign. When in-place is zero or negative the factor is set to 0 instead
                ' of dividing.
                NewRow(RecFactor_FieldName) = CDbl(NewRow(OilUR_FieldName)) / oilFIP
            Else
                NewRow(RecFactor_FieldName) = 0.0
            End If

            'Apply metric unit conversion if required
            If m_unitsLabel.IsMetric Then
                ' Metric conversion rewrites each numeric cell from field to metric units, with an
                ' extra 1e-3 for gas. The recovery factor was computed earlier, so it is not
                ' rescaled.
                If Me.DisplayFluid = DisplayFluids.Oil Then
                    NewRow(FluidsInPlace_FieldName) = ConvertUnit(
                            CDbl(NewRow(FluidsInPlace_FieldName)),
                            PhysicalQuantityList.ftLiquidCumulative,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)
                    NewRow(OilUR_FieldName) = ConvertUnit(
                            CDbl(NewRow(OilUR_FieldName)),
                            PhysicalQuantityList.ftLiquidCumulative,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)
                    NewRow(OilCumProd_FieldName) = ConvertUnit(
                            CDbl(NewRow(OilCumProd_FieldName)),
                            PhysicalQuantityList.ftLiquidCumulative,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)
                    NewRow(OilPeakRate_FieldName) = ConvertUnit(
                            CDbl(NewRow(OilPeakRate_FieldName)),
                            PhysicalQuantityList.ftLiquidRate,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)
                Else
                    'convert units
                    NewRow(FluidsInPlace_FieldName) = 1.0E-3 * ConvertUnit(
                            CDbl(NewRow(FluidsInPlace_FieldName)),
                            PhysicalQuantityList.ftGasCumulative,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)
                    NewRow(OilUR_FieldName) = 1.0E-3 * ConvertUnit(
                            CDbl(NewRow(OilUR_FieldName)),
                            PhysicalQuantityList.ftGasCumulative,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)
                    NewRow(OilCumProd_FieldName) = 1.0E-3 * ConvertUnit(
                            CDbl(NewRow(OilCumProd_FieldName)),
                            PhysicalQuantityList.ftGasCumulative,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)
                    NewRow(OilPeakRate_FieldName) = 1.0E-3 * ConvertUnit(
                            CDbl(NewRow(OilPeakRate_FieldName)),
                            PhysicalQuantityList.ftGasRate,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)

                End If
            End If

            'Reserves
            oilVolume = CDbl(NewRow(OilUR_FieldName)) - CDbl(NewRow(OilCumProd_FieldName))
            ' Reserves are computed after conversion, from the values as displayed; for example,
            ' 12.5 minus 8.0 gives 4.5.
            NewRow(OilReserves_FieldName) = oilVolume

            ' Rows whose field name is empty are dropped.
            If Len(CStr(NewRow.Item("Field"))) > 0 Then
                TableOfSummaryData.Rows.Add(NewRow)
            End If
            ' Advances the record set; the loop ends at EOF.
            RecordSet.MoveNext()
        End While
        'reset resultset
        RecordSet.Close()
        RecordSet = Nothing

        'Read data grid
        ReportDataGridView.DataSource = TableOfSummaryData
        ' -- Set up data grid --------
        'Freeze First Column
        ReportDataGridView.Columns(0).Frozen = True

        ' Columns 1 to 4 (in-place, UR, cumulative, reserves) get six decimals, column 5 (peak
        ' rate) gets none, and column 6 (recovery factor) is shown as a percentage with two
        ' decimals.
        For iColumn = 1 To 6
            Select Case iColumn
                Case 1, 2, 3, 4
                    Me.ReportDataGridView.Columns(iColumn).DefaultCellStyle.Format = "N6"
                Case 5
                    Me.ReportDataGridView.Columns(iColumn).DefaultCellStyle.Format = "N0"
                Case 6
                    Me.ReportDataGridView.Columns(iColumn).DefaultCellStyle.Format = "P2"
            End Select
            Me.ReportDataGridView.Columns(iColumn).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

    End Sub

    ''' <summary>
    ''' The window bounds, formatted for SQL by the viewed sub-run's database; the stored-impacts
    ''' query uses them.
    ''' </summary>
    Private ReadOnly Property reservesStartDateForSQL As String
        Get
            Return DatabaseRunBeingViewed.Database.FormatDateForSQL(m_StartDate)
        End Get
    End Property

    Private ReadOnly Property reservesEndDateForSQL As String
        Get
            Return DatabaseRunBeingViewed.Database.FormatDateForSQL(m_EndDate)
        End Get

    End Property

    'generates text summary of reserves
    Private Sub SetupByReservoir()
        Dim SQLString As String
        Dim TableOfSummaryData = New DataTable("Reserves")
        Dim Newcolumn As DataColumn = New DataColumn
        Dim iColumn As Integer = 0

        ' Reserves by reservoir work like the field report, but with one row per reservoir from
        ' GUIReservoirs and an eighth column: the share of in-window production that is condensate
        ' for oil, or solution gas for gas.
        Dim ColDisplayedName(7) As String
        Dim ColType(7) As System.Type

        Dim FluidsInPlace_FieldName As String,
            OilUR_FieldName As String, OilCumProd_FieldName As String, OilReserves_FieldName As String,
            OilPeakRate_FieldName As String, RecFactor_FieldName As String, CondFraction_FieldName As String

        ' Any value other than Oil, including Both, builds the gas version, which reuses the
        ' Oil-named variables.
        If Me.DisplayFluid = DisplayFluids.Oil Then
            FluidsInPlace_FieldName = "STOIIP [" & m_unitsLabel.LiqVolume & "]"                                                          'oil originally in place
            OilUR_FieldName = "Oil UR to " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.LiqVolume & "]"            'ultimate recovery to end date
            OilCumProd_FieldName = "Oil Cum Prod at " & m_StartDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.LiqVolume & "]"   'cumulative production to start date
            OilReserves_FieldName = "Oil Reserves at " & m_StartDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.LiqVolume & "]"
            OilPeakRate_FieldName = "Peak forecast oil rate between " & m_StartDate.ToFUTUREStoredDateFormat &
                                        " and " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.LiqRate & "]"             'peak rate between start and end date
            RecFactor_FieldName = "Oil Recovery Factor"
            CondFraction_FieldName = "Reserves Condensate Fraction"                                                                 'fraction of total reserves which is condensate

            Me.Text = "Oil reserves summary for: " & DatabaseRunBeingViewed.Name
        Else
            FluidsInPlace_FieldName = "GIIP [" & m_unitsLabel.GasVolume & "]"                                                           'gas originally in place
            OilUR_FieldName = "Gas UR to " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.GasVolume & "]"            'ultimate recovery to end date
            OilCumProd_FieldName = "Cum Produced Gas at " & m_StartDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.GasVolume & "]"   'cumulative production to start date
            OilReserves_FieldName = "Gas Reserves at " & m_StartDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.GasVolume & "]"
            OilPeakRate_FieldName = "Peak forecast produced gas rate between " & m_StartDate.ToFUTUREStoredDateFormat &
                                        " and " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.GasRate_k & "]"             'peak rate between start and end date
            RecFactor_FieldName = "Gas Recovery Factor"                                                                             'ultimate recovery/original in place
            CondFraction_FieldName = "Reserves Solution Gas Fraction"                                                                'fraction of total reserves which is solution gas

            Me.Text = "Gas reserves summary for: " & DatabaseRunBeingViewed.Name
        End If

        '***********************************

        ColDisplayedName(0) = "Reservoir"
        ColDisplayedName(1) = FluidsInPlace_FieldName
        ColDisplayedName(2) = OilUR_FieldName
        ColDisplayedName(3) = OilCumProd_FieldName
        ColDisplayedName(4) = OilReserves_FieldName
        ColDisplayedName(5) = OilPeakRate_FieldName
        ColDisplayedName(6) = RecFactor_FieldName
        ColDisplayedName(7) = CondFraction_FieldName
        '***********************************

        ColType(0) = System.Type.GetType("System.String")
        ColType(1) = System.Type.GetType("System.Double")
        ColType(2) = System.Type.GetType("System.Double")
        ColType(3) = System.Type.GetType("System.Double")
        ColType(4) = System.Type.GetType("System.Double")
        ColType(5) = System.Type.GetType("System.Double")
        ColType(6) = System.Type.GetType("System.Double")
        ColType(7) = System.Type.GetType("System.Double")

        ' Reservoir is the only unique column; a repeated reservoir name from the query would make
        ' Rows.Add throw.
        For iColumn = 0 To 7
            'Purpose:  This routine makes a datatable for a grid using specified input in array of column name and type
            Newcolumn = New DataColumn()
            Newcolumn.DataType = ColType(iColumn)
            Newcolumn.ColumnName = ColDisplayedName(iColumn)
            Newcolumn.AutoIncrement = False
            Newcolumn.Caption = ColDisplayedName(iColumn)
            Newcolumn.ReadOnly = False

            If iColumn = 0 Then
                Newcolumn.Unique = True
            Else
                Newcolumn.Unique = False
            End If

            TableOfSummaryData.Columns.Add(Newcolumn)
        Next

        'build query to load summary data
        If Me.DatabaseRunBeingViewed.DataRunID <> "" Then
            If Me.DisplayFluid = DisplayFluids.Oil Then
                ' With a data run, there is one row per reservoir of that run, using its
                ' CurrentOil or CurrentGas as in-place; without one, the top run's reservoirs are
                ' listed with in-place 0.
                SQLString = "SELECT GUIReservoirs.Reservoir As Reservoir,GUIReservoirs.CurrentOil As FluidsInPlace" &
                        " FROM GUIReservoirs " &
                          "WHERE GUIReservoirs.Run = '" & Replace(DatabaseRunBeingViewed.DataRunID, "'", "''") & "' ORDER BY Reservoir"
            Else
                SQLString = "SELECT GUIReservoirs.Reservoir As Reservoir,GUIReservoirs.CurrentGas As FluidsInPlace" &
                        " FROM GUIReservoirs " &
                          "WHERE GUIReservoirs.Run = '" & Replace(DatabaseRunBeingViewed.DataRunID, "'", "''") & "' ORDER BY Reservoir"
            End If
        Else
            SQLString = "SELECT GUIReservoirs.Reservoir As Reservoir,0 As FluidsInPlace" &
                        " FROM GUIReservoirs " &
                      "WHERE GUIReservoirs.Run = '" & Replace(DatabaseRunBeingViewed.TopRunID, "'", "''") & "' ORDER BY Reservoir"
        End If

        'perform query to load summary data
        Dim TableFromSQL As DataTable = DatabaseRunBeingViewed.Database.OpenDataTable(SQLString, Nothing)

        iColumn = 0

        Dim OilFIP As Double, cumcondensate As Double
        Dim NewRow As DataRow
        Dim VariancePerMonth As Double
        Dim BaseYear As Double
        Dim HistoricalSpectre As DatabaseRun = DatabaseRunBeingViewed.HistoricalSpectre
        For Each dRow As DataRow In TableFromSQL.Rows
            NewRow = TableOfSummaryData.NewRow()

            'Read columns which are always displayed
            'FieldName
            Dim Fieldname As String = CStr(dRow.Item("Reservoir"))
            NewRow("Reservoir") = Fieldname
            'FluidsInPlace
            OilFIP = RemoveDBNulls(dRow.Item("FluidsInPlace"))
            ' The in-place value, with nulls removed, is also the Double used for the
            ' recovery-factor test below.
            NewRow(FluidsInPlace_FieldName) = OilFIP

            'UR to start
            Dim ProductionProfileFromDB As DatabaseProductionProfile
            ProductionProfileFromDB = FutureApp.GetDatabaseProfile(DatabaseRunBeingViewed, Fieldname, True)

            Dim StartOfPrediction As Date

            ' The profile is looked up by reservoir name for the viewed sub-run.
            If ProductionProfileFromDB IsNot Nothing AndAlso Not ProductionProfileFromDB.NoDataFound Then
                Dim CumulativesAsXYFns As SetOfCumulativesOrRatesAsXYFns = ProductionProfileFromDB.CumulativesAsXYfnsOfTime
                If Me.DisplayFluid = DisplayFluids.Oil Then
                    NewRow(OilUR_FieldName) = CumulativesAsXYFns.Oil.f(m_EndDate.ToOADate) * 0.000001
                    NewRow(OilCumProd_FieldName) = CumulativesAsXYFns.Oil.f(m_StartDate.ToOADate) * 0.000001
                    NewRow(OilPeakRate_FieldName) = ProductionProfileFromDB.Oil.MaxCalDayRateInDateRange(m_StartDate, m_EndDate)
                    ' cumcondensate is the condensate produced within the window (end cumulative
                    ' minus start cumulative, times 1e-6) and feeds the condensate fraction.
                    cumcondensate = (CumulativesAsXYFns.Condensate.f(m_EndDate.ToOADate) - CumulativesAsXYFns.Condensate.f(m_StartDate.ToOADate)) * 0.000001
                Else
                    NewRow(OilUR_FieldName) = CumulativesAsXYFns.ProducedGas.f(m_EndDate.ToOADate) * 0.000001
                    NewRow(OilCumProd_FieldName) = CumulativesAsXYFns.ProducedGas.f(m_StartDate.ToOADate) * 0.000001
                    NewRow(OilPeakRate_FieldName) = ProductionProfileFromDB.ProdGas.MaxCalDayRateInDateRange(m_StartDate, m_EndDate)
                    ' For gas, the same variable holds the solution gas produced within the
                    ' window.
                    cumcondensate = (CumulativesAsXYFns.SolutionGas.f(m_EndDate.ToOADate) - CumulativesAsXYFns.SolutionGas.f(m_StartDate.ToOADate)) * 0.000001
                End If
            Else
                'No forecast - 
                'enter zeroes for start and end of prediction
                'UR at start of prediction = production at start of history
                Dim ProductionProfileInHistoricalSpectre As New DatabaseProductionProfile(HistoricalSpectre, DatabaseRunBeingViewed.WellMembership(CStr(dRow.Item("Reservoir"))))

                ' With no forecast, the cumulative at the sub-run's start date comes from the
                ' historical profile of the reservoir's wells, or is 0 when that profile has no
                ' data.
                If ProductionProfileInHistoricalSpectre.NoDataFound Then
                    NewRow(OilCumProd_FieldName) = 0.0
                Else
                    StartOfPrediction = DatabaseRunBeingViewed.StartDate
                    BaseYear = StartOfPrediction.ToOADate
                    Dim CumulativesAsXYFns As SetOfCumulativesOrRatesAsXYFns = ProductionProfileInHistoricalSpectre.CumulativesAsXYfnsOfTime
                    If Me.DisplayFluid = DisplayFluids.Oil Then
                        NewRow(OilCumProd_FieldName) = CumulativesAsXYFns.Oil.f(BaseYear) * 0.000001
                    Else
                        NewRow(OilCumProd_FieldName) = CumulativesAsXYFns.ProducedGas.f(BaseYear) * 0.000001
                    End If
                End If

                ' UR equals cumulative and in-window condensate is 0 here, so reserves and the
                ' fraction both come out as 0.
                NewRow(OilUR_FieldName) = NewRow(OilCumProd_FieldName)
                NewRow(OilPeakRate_FieldName) = 0.0
                cumcondensate = 0.0
            End If

            ' Guards against an empty cumulative cell before the CDbl calls below.
            If IsDBNull(NewRow.Item(OilCumProd_FieldName)) Then
                NewRow(OilCumProd_FieldName) = 0
            End If

            ' A UR of exactly 0 is replaced by the cumulative, so reserves become 0 rather than
            ' negative.
            If CDbl(NewRow(OilUR_FieldName)) = 0.0 Then
                NewRow(OilUR_FieldName) = NewRow(OilCumProd_FieldName)
            End If
            'nature of production
            VariancePerMonth = CDbl(NewRow(OilUR_FieldName)) - CDbl(NewRow(OilCumProd_FieldName))

            'conndensate production
            If VariancePerMonth > 0.0 Then
                ' The fraction uses values before metric conversion. For example, UR 10,
                ' cumulative 6 and 1 of condensate give reserves of 4 and a fraction of 0.25,
                ' shown as 25.00 with a percent sign. When reserves are zero or negative, the
                ' fraction is 0.
                NewRow(CondFraction_FieldName) = cumcondensate / VariancePerMonth
            Else
                NewRow(CondFraction_FieldName) = 0.0
            End If

            'Recovery Factor
            If OilFIP > 0 Then
                ' The same ratio as in the field report: UR over in-place volume in field units,
                ' or 0 when in-place is not positive.
                NewRow(RecFactor_FieldName) = CDbl(NewRow(OilUR_FieldName)) / OilFIP
            Else
                NewRow(RecFactor_FieldName) = 0.0
            End If

            'Apply metric unit conversion if required
            If m_unitsLabel.IsMetric Then
                If Me.DisplayFluid = DisplayFluids.Oil Then
                    NewRow(FluidsInPlace_FieldName) = ConvertUnit(
                            CDbl(NewRow(FluidsInPlace_FieldName)),
                            PhysicalQuantityList.ftLiquidCumulative,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)
                    NewRow(OilUR_FieldName) = ConvertUnit(
                            CDbl(NewRow(OilUR_FieldName)),
                            PhysicalQuantityList.ftLiquidCumulative,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)
                    NewRow(OilCumProd_FieldName) = ConvertUnit(
                            CDbl(NewRow(OilCumProd_FieldName)),
                            PhysicalQuantityList.ftLiquidCumulative,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)
                    NewRow(OilPeakRate_FieldName) = ConvertUnit(
                            CDbl(NewRow(OilPeakRate_FieldName)),
                            PhysicalQuantityList.ftLiquidRate,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)
                    ' VariancePerMonth holds the reserves and goes through the same
                    ' liquid-cumulative conversion as the UR and cumulative cells.
                    VariancePerMonth = ConvertUnit(
                            VariancePerMonth,
                            PhysicalQuantityList.ftLiquidCumulative,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)
                Else
                    'convert units
                    NewRow(FluidsInPlace_FieldName) = 1.0E-3 * ConvertUnit(
                            CDbl(NewRow(FluidsInPlace_FieldName)),
                            PhysicalQuantityList.ftGasCumulative,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)
                    NewRow(OilUR_FieldName) = 1.0E-3 * ConvertUnit(
                            CDbl(NewRow(OilUR_FieldName)),
                            PhysicalQuantityList.ftGasCumulative,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)
                    NewRow(OilCumProd_FieldName) = 1.0E-3 * ConvertUnit(
                            CDbl(NewRow(OilCumProd_FieldName)),
                            PhysicalQuantityList.ftGasCumulative,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)
                    NewRow(OilPeakRate_FieldName) = 1.0E-3 * ConvertUnit(
                            CDbl(NewRow(OilPeakRate_FieldName)),
                            PhysicalQuantityList.ftGasRate,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)
                    ' Gas reserves get the same extra 1e-3 as the other metric gas values.
                    VariancePerMonth = 1.0E-3 * ConvertUnit(
                            VariancePerMonth,
                            PhysicalQuantityList.ftGasCumulative,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)
                End If
            End If

            'Reserves
            NewRow(OilReserves_FieldName) = VariancePerMonth


            ' Every reservoir row is added here, including rows with an empty name.
            TableOfSummaryData.Rows.Add(NewRow)
        Next

        'read data grid
        ReportDataGridView.DataSource = TableOfSummaryData

        ' -- Set up data grid --------
        'Freeze First Column
        ReportDataGridView.Columns(0).Frozen = True

        ' Columns 1 to 4 get six decimals, column 5 (peak rate) gets none, and columns 6 and 7
        ' (recovery factor and condensate fraction) are shown as percentages.
        For iColumn = 1 To 7
            Select Case iColumn
                Case 1, 2, 3, 4
                    Me.ReportDataGridView.Columns(iColumn).DefaultCellStyle.Format = "N6"
                Case 5
                    Me.ReportDataGridView.Columns(iColumn).DefaultCellStyle.Format = "N0"
                Case 6, 7
                    Me.ReportDataGridView.Columns(iColumn).DefaultCellStyle.Format = "P2"
            End Select
            Me.ReportDataGridView.Columns(iColumn).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

    End Sub

    'generates text summary of reserves
    Private Sub SetupByWell()
        Dim SQLString As String
        Dim TableOfSummaryData = New DataTable("Reserves")
        Dim Newcolumn As DataColumn = New DataColumn
        Dim iColumn As Integer = 0

        'Define strings describing
        Dim ColDisplayedName(5) As String                 'array to hold column displayed text
        ' Reserves by well: one row per well of the top run, from GUIWells. Cumulative and UR come
        ' from the well's profile when it has one; otherwise both come from the stored cumulative
        ' at prediction start.
        Dim ColType(5) As System.Type                     'array to hold column data type

        Dim OilUR_FieldName As String,
            cumproduced_FieldName As String,
            reserves_FieldName As String,
            PeakRate_FieldName As String

        ' Any value other than Oil, including Both, builds the gas columns.
        If Me.DisplayFluid = DisplayFluids.Oil Then
            OilUR_FieldName = "Oil UR to " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.LiqVolume & "]"         'ultimate recovery to end date
            cumproduced_FieldName = "Oil Cum Prod at " & m_StartDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.LiqVolume & "]" 'cumulative production to start date
            reserves_FieldName = "Oil Reserves at " & m_StartDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.LiqVolume & "]" 'reserves
            PeakRate_FieldName = "Peak forecast oil rate between " & m_StartDate.ToFUTUREStoredDateFormat & " and " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.LiqRate & " (calendar)]"             'peak rate between start and end date

            Me.Text = "Oil reserves summary for: " & DatabaseRunBeingViewed.Name
        Else
            OilUR_FieldName = "Gas UR to " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.GasVolume & "]"         'ultimate recovery to end date
            cumproduced_FieldName = "Cum Produced Gas at " & m_StartDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.GasVolume & "]" 'cumulative production to start date
            reserves_FieldName = "Gas Reserves at " & m_StartDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.GasVolume & "]" 'reserves
            PeakRate_FieldName = "Peak forecast produced gas rate between " & m_StartDate.ToFUTUREStoredDateFormat & " and " & m_EndDate.ToFUTUREStoredDateFormat & " [" & m_unitsLabel.GasRate_k & " (calendar)]"             'peak rate between start and end date

            Me.Text = "Gas reserves summary for: " & DatabaseRunBeingViewed.Name
        End If

        ' Well and Reservoir are text columns, and only Well is unique.
        ColDisplayedName(0) = "Well"
        ColDisplayedName(1) = "Reservoir"
        ColDisplayedName(2) = OilUR_FieldName
        ColDisplayedName(3) = cumproduced_FieldName
        ColDisplayedName(4) = reserves_FieldName
        ColDisplayedName(5) = PeakRate_FieldName

        '***********************************

        ColType(0) = System.Type.GetType("System.String")
        ColType(1) = System.Type.GetType("System.String")
        ColType(2) = System.Type.GetType("System.Double")
        ColType(3) = System.Type.GetType("System.Double")
        ColType(4) = System.Type.GetType("System.Double")
        ColType(5) = System.Type.GetType("System.Double")

        For iColumn = 0 To 5
            'Purpose:  This routine makes a datatable for a grid using specified input in array of column name and type
            Newcolumn = New DataColumn()
            Newcolumn.DataType = ColType(iColumn)
            Newcolumn.ColumnName = ColDisplayedName(iColumn)
            Newcolumn.AutoIncrement = False
            Newcolumn.Caption = ColDisplayedName(iColumn)
            Newcolumn.ReadOnly = False

            If iColumn = 0 Then
                Newcolumn.Unique = True
            Else
                Newcolumn.Unique = False
            End If

            TableOfSummaryData.Columns.Add(Newcolumn)
        Next

        Dim Row As DataRow

        If Me.DisplayFluid = DisplayFluids.Oil Then
            ' CumProdAtStart is divided by 1,000,000 in the SQL, putting it on the same 1e-6 scale
            ' as the profile cumulatives below.
            SQLString = "SELECT GUIWells.Well, GUIWells.Reservoir , GUIWells.CumOilAtPredictionStart/1000000 AS  CumProdAtStart  " &
                  " FROM GUIWells " &
                  " WHERE GUIWells.Run = '" & Replace(DatabaseRunBeingViewed.TopRunID, "'", "''") & "' " &
                  " ORDER BY Well"
        Else
            'NB for display to user, Cum Produced Gas = Cum gas production - cum production for gas lift. 
            SQLString = "SELECT Well, Reservoir , (CumGasAtPredictionStart-CumLiftGasAtPredictionStart)/1000000 AS  CumProdAtStart  " &
                  " FROM GUIWells " &
                  " WHERE GUIWells.Run = '" & Replace(DatabaseRunBeingViewed.TopRunID, "'", "''") & "' " &
                  " ORDER BY Well"
        End If

        'build and execute query for wells
        Dim TableFromSQL As DataTable = DatabaseRunBeingViewed.Database.OpenDataTable(SQLString, Nothing)

        Dim CumProduced As Double, RowIndex As Integer

        'in first loop get unique list of wells and compute reserves and cum prod
        iColumn = 0
        ' A single pass over the query rows, each becoming one report row.
        For RowIndex = 0 To TableFromSQL.Rows.Count - 1
            Row = TableFromSQL.Rows(RowIndex)
            Dim NewRow As DataRow = TableOfSummaryData.NewRow()
            Dim WellName As String = CStr(Row.Item("Well"))
            NewRow.Item("Well") = WellName
            NewRow.Item("Reservoir") = Row("Reservoir")

            Dim forecastProfileByWell As DatabaseProductionProfile
            forecastProfileByWell = FutureApp.GetDatabaseProfile(DatabaseRunBeingViewed, WellName, True)

            ' With no profile or no data, the cumulative is the stored value at prediction start,
            ' UR equals it and the peak rate is 0, so reserves are 0.
            If forecastProfileByWell Is Nothing OrElse forecastProfileByWell.NoDataFound Then
                'No forecast - enter cum production and reserves at start
                NewRow.Item(cumproduced_FieldName) = RemoveDBNulls(Row.Item("CumProdAtStart"))
                NewRow.Item(OilUR_FieldName) = NewRow.Item(cumproduced_FieldName)
                NewRow.Item(PeakRate_FieldName) = 0.0
            Else
                If Me.DisplayFluid = DisplayFluids.Oil Then
                    ' With a profile, the cumulative at the start date and UR at the end date are
                    ' scaled by 1e-6, and the peak calendar-day rate is taken within the window.
                    NewRow.Item(cumproduced_FieldName) = 0.000001 * forecastProfileByWell.CumulativesAsXYfnsOfTime.Oil.f(m_StartDate.ToOADate)
                    NewRow.Item(OilUR_FieldName) = 0.000001 * forecastProfileByWell.CumulativesAsXYfnsOfTime.Oil.f(m_EndDate.ToOADate)
                    NewRow.Item(PeakRate_FieldName) = forecastProfileByWell.Oil.MaxCalDayRateInDateRange(m_StartDate, m_EndDate)
                Else
                    NewRow.Item(cumproduced_FieldName) = 0.000001 * forecastProfileByWell.CumulativesAsXYfnsOfTime.ProducedGas.f(m_StartDate.ToOADate)
                    NewRow.Item(OilUR_FieldName) = 0.000001 * forecastProfileByWell.CumulativesAsXYfnsOfTime.ProducedGas.f(m_EndDate.ToOADate)
                    NewRow.Item(PeakRate_FieldName) = forecastProfileByWell.ProdGas.MaxCalDayRateInDateRange(m_StartDate, m_EndDate)
                End If
            End If

            'Apply metric unit conversion if required
            If m_unitsLabel.IsMetric Then
                ' Field-to-metric conversion of each numeric cell, with an extra 0.001 for gas.
                If Me.DisplayFluid = DisplayFluids.Oil Then
                    NewRow.Item(OilUR_FieldName) = ConvertUnit(
                            CDbl(NewRow.Item(OilUR_FieldName)),
                            PhysicalQuantityList.ftLiquidCumulative,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)
                    NewRow.Item(cumproduced_FieldName) = ConvertUnit(
                            CDbl(NewRow.Item(cumproduced_FieldName)),
                            PhysicalQuantityList.ftLiquidCumulative,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)
                    NewRow.Item(PeakRate_FieldName) = ConvertUnit(
                            CDbl(NewRow.Item(PeakRate_FieldName)),
                            PhysicalQuantityList.ftLiquidRate,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)
                Else
                    'convert units
                    NewRow.Item(OilUR_FieldName) = 0.001 * ConvertUnit(
                            CDbl(NewRow.Item(OilUR_FieldName)),
                            PhysicalQuantityList.ftGasCumulative,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)
                    NewRow.Item(cumproduced_FieldName) = 0.001 * ConvertUnit(
                            CDbl(NewRow.Item(cumproduced_FieldName)),
                            PhysicalQuantityList.ftGasCumulative,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)
                    NewRow.Item(PeakRate_FieldName) = 0.001 * ConvertUnit(
                            CDbl(NewRow.Item(PeakRate_FieldName)),
                            PhysicalQuantityList.ftGasRate,
                            UnitsSystem.ftField,
                            UnitsSystem.ftMetric)

                End If
            End If

            'reserves
            CumProduced = CDbl(NewRow.Item(OilUR_FieldName)) - CDbl(NewRow.Item(cumproduced_FieldName))
            ' Reserves are UR minus cumulative after conversion; the variable named CumProduced
            ' holds that difference.
            NewRow.Item(reserves_FieldName) = CumProduced

            TableOfSummaryData.Rows.Add(NewRow)
        Next
        ' The query table is disposed once all its values have been copied into the report table.
        TableFromSQL.Dispose()

        'read data grid
        ReportDataGridView.DataSource = TableOfSummaryData

        ' -- Set up data grid --------
        'Freeze First Column
        ReportDataGridView.Columns(0).Frozen = True
        ' The Well and Reservoir columns stay visible while scrolling.
        ReportDataGridView.Columns(1).Frozen = True

        ' Columns 2 to 4 are volumes with six decimals; column 5 is the peak rate with no
        ' decimals.
        For iColumn = 2 To 5
            Select Case iColumn
                Case 2, 3, 4
                    Me.ReportDataGridView.Columns(iColumn).DefaultCellStyle.Format = "N6"
                Case 5
                    Me.ReportDataGridView.Columns(iColumn).DefaultCellStyle.Format = "N0"
            End Select
            Me.ReportDataGridView.Columns(iColumn).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

    End Sub

    ''' <summary>
    ''' Asks for a target file and writes the current report for every sub-run into it through
    ''' SaveReportToExcel; errors from the export are passed to ErrorsFromGUI.
    ''' </summary>
    Private Sub ExportButton_Click(sender As Object, e As EventArgs) Handles ExportButton.Click
        Try
            Dim ExcelPath As String
            Dim ExcelFile As New SaveFileDialog()
            ExcelFile.Title = "Save As"
            ExcelFile.Filter = "Excel Workbook (*.xlsx)|*.xlsx|" &
                "Excel Macro-Enabled Workbook (*.xlsm)|*.xlsm|" &
                "Excel 97-2003 Workbook (*.xls)|*.xls|" &
                "CSV (Comma delimited) (*.csv)|*.csv|" &
                "Unicode Text (*.txt)|*.txt"
            ExcelFile.AddExtension = True
            ' OverwritePrompt is off, so picking an existing file raises no question in the
            ' dialog.
            ExcelFile.OverwritePrompt = False

            'When Filedialog OK, set mouse cursor and run synthesis
            If ExcelFile.ShowDialog() = DialogResult.OK Then
                ' Set custom path for projects to same as Excel file chosen for this scenario.
                ExcelPath = ExcelFile.FileName
                ' The chosen file's folder is stored in FutureApp.ExportDirectory.
                FutureApp.ExportDirectory = Directory(ExcelPath)

                Dim oldCursor As Cursor = Cursors.WaitCursor
                SetMicePointers(oldCursor)
                ' Runs under the wait cursor; the default cursor is set again after the save
                ' returns.
                SaveReportToExcel(ExcelPath)
                oldCursor = Cursors.Default
                SetMicePointers(oldCursor)
            End If

            ExcelFile = Nothing

        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a heading block, then the report table of every sub-run in the combo box, to one
    ''' worksheet, with each block labelled by its case name in column 0. It changes the combo-box
    ''' selection so that UpdateDisplayedReport rebuilds the grid for each sub-run, then restores
    ''' the original selection. Exceptions are rethrown to the caller.
    ''' </summary>
    Friend Sub SaveReportToExcel(excelFileName As String)

        Try
            ' Set first, so SetupReservesOrDifferenceForSelection skips its message box during the
            ' per-sub-run rebuilds.
            m_IsSavingToExcel = True

            Dim oWorkbook As SpreadsheetGear.IWorkbook
            Dim oSheet As SpreadsheetGear.IWorksheet

            Dim SheetName As String
            ' There is one sheet name per report type; the name is also written into cell A1.
            If Me.ReportType = ReportTypes.Payments Then
                SheetName = "FUTURE_Payments_Report"
            ElseIf Me.ReportType = ReportTypes.ByWell Then
                SheetName = "FUTURE_Well_Reserves"
            ElseIf Me.ReportType = ReportTypes.ByReservoir Then
                SheetName = "FUTURE_Reservoir_Reserves"
            ElseIf Me.ReportType = ReportTypes.ByField Then
                SheetName = "FUTURE_Field_Reserves"
            ElseIf Me.ReportType = ReportTypes.ActivityImpacts Then
                SheetName = "FUTURE_Activity_Impacts"
            ElseIf Me.ReportType = ReportTypes.ReservesForSelection Then
                SheetName = "FUTURE_Reserves"
            ElseIf Me.ReportType = ReportTypes.ReservesDifference Then
                SheetName = "FUTURE_Reserves_Difference"
            Else
                ' Reached only for a ReportType value outside the enum's seven.
                Throw New NotImplementedException("Functionality not available for Report Type " & Me.ReportType.ToString & ". Please contact Evvezo - tel +44 0000 000000 or email support@vendor.example. ")
            End If

            oWorkbook = GetOrCreateSpreadsheetGearWorkbookForWriting(excelFileName)
            oSheet = FindOrCreateExcelSheetSSG(oWorkbook, SheetName, True)

            ' Remembered so the user's selection can be restored after the loop.
            Dim dbRunToRevertTo As DatabaseRun = CType(SubRunComboBox.SelectedItem, DatabaseRun)
            'Output Title
            oSheet.Range("A1:A1").Value = "Evvezo_" & SheetName
            ' Heading rows A1 to A8 give the database, the top-level run (or the difference
            ' between it and BaseRun), its ID, its calculation time, the export time and the
            ' report window.
            oSheet.Range("A2:A2").Value = "Database = '" & m_dbRun.Database.Address & "'"
            ' The difference heading names the top-level run and BaseRun, not the sub-run pair.
            If Me.ReportType = ReportTypes.ReservesDifference And Me.BaseRun IsNot Nothing Then
                oSheet.Range("A3:A3").Value = "Difference = '" & m_dbRun.LongName & "' - '" & BaseRun.LongName & "'"
            Else
                oSheet.Range("A3:A3").Value = "Model = '" & m_dbRun.LongName & "'"
            End If
            oSheet.Range("A4:A4").Value = "Model ID = " & m_dbRun.ID
            oSheet.Range("A5:A5").Value = "Date/Time calculated"
            oSheet.Range("B5:B5").Value = m_dbRun.DateLastModified
            oSheet.Range("A6:A6").Value = "Date/Time exported to Excel"
            oSheet.Range("B6:B6").Value = Now()
            ' The two timestamps get a date-and-time format; the report window below gets a
            ' date-only format.
            oSheet.Range("B5:B6").NumberFormat = "yyyy-mm-dd hh:mm"

            oSheet.Range("A7:A7").Value = "REPORT START DATE"
            oSheet.Range("B7:B7").Value = m_StartDate
            oSheet.Range("A8:A8").Value = "REPORT END DATE"
            oSheet.Range("B8:B8").Value = m_EndDate

            oSheet.Range("B7:B8").NumberFormat = "yyyy-mm-dd"

            Dim ArrayHead(,) As Object = Nothing
            Dim ArrayBody(,) As Object = Nothing

            ' Selecting index 0 rebuilds the grid for the first sub-run through
            ' SelectedIndexChanged. If index 0 was already selected no event fires, and the grid
            ' already shows that sub-run.
            SubRunComboBox.SelectedIndex = 0 'reset combobox to first element
            Dim CurrentRun As DatabaseRun = CType(SubRunComboBox.SelectedItem, DatabaseRun)
            ' The headings come from the first sub-run's table. The later tables have the same
            ' columns in the same order, because ReportType and DisplayFluid do not change during
            ' the loop.
            Dim currentDatabaseTable As DataTable = CType(ReportDataGridView.DataSource, DataTable)
            'write column headings

            ArrayHead = DataTableExtensions.To2DArray(currentDatabaseTable, True)
            ' The column count is taken from the heading array's second dimension.
            Dim nColumnCount As Integer = ArrayHead.GetUpperBound(1) + 1

            ' Headings go in row index 10, in columns 1 to nColumnCount; column 0 is kept for the
            ' forecast label.
            Dim ResultArea As SpreadsheetGear.IRange = oSheet.Range(10, 1, 10, nColumnCount)

            FillRangeWithArray(ResultArea, False, ArrayHead)

            oSheet.Range(10, 0, 10, 0).Value = "Forecast"
            ' Data rows start just under the headings, and each sub-run's block follows the
            ' previous one: a first block of 12 rows fills rows 11 to 22, and the next starts at
            ' 23.
            Dim iOffset As Integer = 11
            For iSubRun As Integer = 0 To SubRunComboBox.Items.Count - 1

                If iSubRun > 0 Then
                    ' Setting the index rebuilds the grid synchronously, so the DataSource read
                    ' just after is the new sub-run's table.
                    SubRunComboBox.SelectedIndex = iSubRun
                    CurrentRun = CType(SubRunComboBox.SelectedItem, DatabaseRun)
                    currentDatabaseTable = CType(ReportDataGridView.DataSource, DataTable)
                End If

                ArrayBody = DataTableExtensions.To2DArray(currentDatabaseTable, False)
                Dim nRowCount As Integer = ArrayBody.GetUpperBound(0) + 1
                ' An empty table writes nothing, and the offset stays where it is.
                If nRowCount > 0 Then

                    ResultArea = oSheet.Range(iOffset, 1, iOffset + nRowCount - 1, nColumnCount)
                    FillRangeWithArray(ResultArea, False, ArrayBody)

                    ' Every row of the block gets the sub-run's CaseName in column 0.
                    oSheet.Range(iOffset, 0, iOffset + nRowCount - 1, 0).Value = CurrentRun.CaseName
                End If

                iOffset = iOffset + nRowCount
            Next

            ' Restoring the selection rebuilds the grid for the original sub-run when it differs
            ' from the last one exported.
            SubRunComboBox.SelectedItem = dbRunToRevertTo

            ' Saving is handed to BackgroundSaveExcelWorkbookSGG once the sheet is complete.
            BackgroundSaveExcelWorkbookSGG(oWorkbook)

            oSheet = Nothing
            oWorkbook = Nothing

            'finished saving to Excel
            m_IsSavingToExcel = False

        Catch ex As Exception
            ' The flag is cleared before rethrowing, so later rebuilds show their messages again;
            ' the exception then reaches the handler in ExportButton_Click.
            m_IsSavingToExcel = False
            'report errors to user 
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' True only while SaveReportToExcel is running.
    ''' </summary>
    Dim m_IsSavingToExcel As Boolean

End Class
