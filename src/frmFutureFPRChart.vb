' Plots flow-pressure relation curves on five chart tabs: oil, gas, water and lift gas against
' pressure, plus lift-gas rate against oil rate. Curves are drawn for a list of forecast relations
' and for one optional reference relation, which is drawn dotted. The public Add functions create
' the series through AddFPRArraysToCharts, AddCurveToCharts and AddFastLineToChart, and tag each
' legend entry with its source relation. Choosing a date in a combo box or on a track bar sets
' DateIndex or ReferenceDateIndex, and that setter calls UpdatePlots. UpdatePlots finds each
' existing series by its title and source relation and loads the data for the new date. The date
' lists are built lazily and cached, and OnLoad must fill the selection controls before it sets
' the indices.
Option Strict On

Imports Steema.TeeChart.Drawing
Imports Steema.TeeChart.Styles
Imports FUTURE.Charting
Imports FUTURE.FUTUREApplication

Partial Friend Class frmFutureFPRChart
    Inherits frmFutureBaseChart

#Region " Declarations "
    ''' <summary>
    ''' Fixed line width for every curve. AddFPRArraysToCharts assigns it over whatever width the
    ''' caller passes in.
    ''' </summary>
    Private Const refPW As Integer = 2
    Private m_ReadBeforeDatabaseWriteCompleted As Boolean = False
    ''' <summary>
    ''' Forecast relations in the order they were added. UpdatePlots walks this list by position,
    ''' and FindSeriesByTitle compares against these same instances.
    ''' </summary>
    Private databaseFPRs As New List(Of DatabaseFlowPressureRelation)

    ''' <summary>
    ''' The single reference relation. Adding another reference replaces this field, and its series
    ''' titles carry a leading "*".
    ''' </summary>
    Private referenceDBFPR As DatabaseFlowPressureRelation

    ''' <summary>
    ''' Cache of all forecast dates, built on first use. Nothing means it has not been built yet.
    ''' </summary>
    Private m_CompiledDatesList As List(Of Date)
    Private m_referenceDatesList As List(Of Date)
    ''' <summary>
    ''' Index into CompiledDatesList. -1 means no date is chosen, and UpdatePlots does nothing while
    ''' it stays -1.
    ''' </summary>
    Private m_DateIndex As Integer = -1
    Private m_refDateIndex As Integer = -1
    ''' <summary>
    ''' Shared, so the show-time setting carries over to every later instance of this form.
    ''' </summary>
    Private Shared m_DisplayTime As Boolean = False

#Region " Chart Series "
    Private WithEvents OilFPRTChart As EvvezoTeeChart
    Private WithEvents TotalGasFPRTChart As EvvezoTeeChart
    Private WithEvents WaterFPRTChart As EvvezoTeeChart
    Private WithEvents LiftGasFPRTChart As EvvezoTeeChart
    Private WithEvents LiftGasOilRateChart As EvvezoTeeChart
#End Region

#End Region

#Region "Constructor"
    Public Sub New()
        MyBase.New
        InitializeComponent()

        ' Setting Checked can raise CheckedChanged. That handler returns at once while
        ' m_Initialising is set.
        DisplayTimeCheckBox.Checked = m_DisplayTime

        ' The charts must exist before SetChartHeadersAndAxisTitles runs, because it reads every
        ' one of them. Tabs are added in this order, so Oil is tab 0.
        OilFPRTChart = AddNewChartTab("Oil")
        TotalGasFPRTChart = AddNewChartTab("Gas")
        WaterFPRTChart = AddNewChartTab("Water")
        LiftGasFPRTChart = AddNewChartTab("Lift Gas")
        LiftGasOilRateChart = AddNewChartTab("Lift Gas vs Oil Rate")

        Me.SSTab1.SelectedIndex = 0

        SetChartHeadersAndAxisTitles()

        TitlePrefix = "Flow-Pressure Relations: "
    End Sub

    ''' <summary>
    ''' Picks metric or field unit labels from IsMetricUnits and builds every header and axis title
    ''' from them.
    ''' </summary>
    Protected Overrides Sub SetChartHeadersAndAxisTitles()
        Dim usedPhaseVolUnits As String
        Dim usedGasVolUnits As String
        Dim usedPressureUnits As String

        If IsMetricUnits Then
            usedPhaseVolUnits = "sm³"
            usedGasVolUnits = "ksm³"
            usedPressureUnits = "bar"
        Else
            usedPhaseVolUnits = "stb"
            usedGasVolUnits = "kscf"
            usedPressureUnits = "psi"
        End If

        Me.OilFPRTChart.Header.Text = "Oil"
        Me.TotalGasFPRTChart.Header.Text = "Production/Injection Gas"
        Me.WaterFPRTChart.Header.Text = "Water"
        Me.LiftGasFPRTChart.Header.Text = "Lift Gas"
        Me.LiftGasOilRateChart.Header.Text = "Lift Gas vs Oil Rate"

        Me.OilFPRTChart.Axes.Bottom.Title.Text = "Rate [" + usedPhaseVolUnits + "/day]"
        Me.WaterFPRTChart.Axes.Bottom.Title.Text = "Rate [" + usedPhaseVolUnits + "/day]"
        Me.TotalGasFPRTChart.Axes.Bottom.Title.Text = "Rate [" + usedGasVolUnits + "/day]"
        Me.LiftGasOilRateChart.Axes.Bottom.Title.Text = "Lift-Gas Rate [" + usedGasVolUnits + "/day]"
        Me.LiftGasFPRTChart.Axes.Bottom.Title.Text = "Rate [" + usedGasVolUnits + "/day]"

        ' only the LHS charts have a pressure axis
        For Each nextChart In ChartsInForm
            ' Every chart, the lift-gas/oil chart included, first gets a pressure title on its
            ' left axis. The line below then overwrites that one chart with an oil-rate title, so
            ' the loop must run first.
            nextChart.Axes.Left.Title.Text = "Pressure [" + usedPressureUnits + "]"
        Next

        'LHS charts
        Me.LiftGasOilRateChart.Axes.Left.Title.Text = "Oil Rate [" + usedPhaseVolUnits + "/day]"

    End Sub
#End Region


#Region " Property setters for index information "
    ''' <summary>
    ''' Position in CompiledDatesList of the date plotted for the forecast relations.
    ''' </summary>
    Friend Property DateIndex() As Integer
        Get
            Return m_DateIndex
        End Get

        Set(ByVal value As Integer)
            ' Values outside the list are ignored without error. This covers -1 from an empty
            ' combo selection and any value while the list is empty.
            If value > -1 AndAlso value < CompiledDatesList.Count Then

                ' Setting SelectedIndex or Value from code does not raise SelectionChangeCommitted
                ' or Scroll. The two controls stay in step without the setter being re-entered.
                DateSelectionBox.SelectedIndex = value
                DateSelectionTrackBar.Value = value
                m_DateIndex = value

                ' m_DateIndex is already stored at this point, so UpdatePlots reads the new index.
                ' The redraw happens on every accepted assignment, even when the value is
                ' unchanged.
                UpdatePlots()
            End If
        End Set
    End Property

    Friend Property ReferenceDateIndex() As Integer
        Get
            Return m_refDateIndex
        End Get

        Set(ByVal value As Integer)
            ' With no reference relation the list is empty, so every assignment is ignored.
            If value > -1 AndAlso value < ReferenceDatesList.Count Then

                ReferenceDateSelectionBox.SelectedIndex = value
                referenceDateTrackBar.Value = value
                m_refDateIndex = value

                UpdatePlots()
            End If
        End Set
    End Property
#End Region

#Region "List of possible dates"
    ''' <summary>
    ''' Get the list of possible reference dates.
    ''' </summary>
    ''' <remarks>lazy</remarks>
    Private ReadOnly Property ReferenceDatesList() As List(Of Date)
        Get
            If m_referenceDatesList Is Nothing Then

                If referenceDBFPR Is Nothing Then
                    m_referenceDatesList = New List(Of Date)
                Else
                    ' Copies the relation's dates so that sorting does not reorder the relation's
                    ' own collection.
                    m_referenceDatesList = New List(Of Date)(referenceDBFPR.FPRDatePoints)
                    m_referenceDatesList.Sort()
                End If

            End If
            Return m_referenceDatesList
        End Get
    End Property
    ''' <summary>
    ''' Get the list of possible dates for the forecast DBFPRs.
    ''' </summary>
    ''' <returns>CompiledDatesList</returns>
    ''' <remarks>lazy</remarks>
    Private ReadOnly Property CompiledDatesList() As List(Of Date)
        Get
            ' Merges the dates of every forecast relation. For example, relations with dates {d1,
            ' d3} and {d3, d2} give {d1, d2, d3}.
            If m_CompiledDatesList Is Nothing Then
                m_CompiledDatesList = New List(Of Date)
                For Each fpr In databaseFPRs
                    m_CompiledDatesList.AddRange(fpr.FPRDatePoints)
                Next

                ' Duplicates are removed before sorting so that each index maps to exactly one
                ' date. The same index drives the combo box, the track bar and UpdatePlots.
                m_CompiledDatesList = m_CompiledDatesList.Distinct.ToList
                m_CompiledDatesList.Sort()
            End If
            Return m_CompiledDatesList
        End Get
    End Property

    ''' <summary>
    ''' Fill the DateSelectionBox with a list of Date.
    ''' </summary>
    Private Sub FillDateSelectionBox()

        ' Clearing DataSource first forces the combo box to rebind to the new list of strings.
        DateSelectionBox.DataSource = Nothing
        If m_DisplayTime Then
            ' The strings are built in list order, so a combo index equals a CompiledDatesList
            ' index. Only the text format depends on m_DisplayTime.
            DateSelectionBox.DataSource = CompiledDatesList.ConvertAll(Of String)(Function(x) ToFUTUREStoredDateAndTimeFormat(x))
        Else
            DateSelectionBox.DataSource = CompiledDatesList.ConvertAll(Of String)(Function(x) ToFUTUREStoredDateFormat(x))
        End If

        With DateSelectionTrackBar
            .Minimum = 0
            ' Maximum is the last valid index. An empty list gives -1.
            .Maximum = CompiledDatesList.Count - 1
            .SmallChange = 1
            ' Integer division: 25 dates give Maximum 24 and LargeChange 2, while 10 or fewer
            ' dates give 0.
            .LargeChange = .Maximum \ 10
            .TickFrequency = .LargeChange
        End With

        ' Restores the current selection after rebinding. Before OnLoad sets the indices, this is
        ' -1, meaning no selection.
        DateSelectionBox.SelectedIndex = DateIndex
    End Sub

    ''' <summary>
    ''' Fill the ReferenceDateSelectionBox with a list of Date.
    ''' </summary>
    Private Sub FillReferenceDateSelectionBox()

        ReferenceDateSelectionBox.DataSource = Nothing
        ' Only binds when a reference exists. Otherwise the box is left empty and the track bar is
        ' left as it was.
        If referenceDBFPR Is Nothing = False Then
            If m_DisplayTime Then
                ReferenceDateSelectionBox.DataSource = ReferenceDatesList.ConvertAll(Of String)(Function(x) ToFUTUREStoredDateAndTimeFormat(x))
            Else
                ReferenceDateSelectionBox.DataSource = ReferenceDatesList.ConvertAll(Of String)(Function(x) ToFUTUREStoredDateFormat(x))
            End If

            With referenceDateTrackBar
                .Minimum = 0
                .Maximum = ReferenceDatesList.Count - 1
                .SmallChange = 1
                .LargeChange = .Maximum \ 10
                .TickFrequency = .LargeChange
            End With

            ReferenceDateSelectionBox.SelectedIndex = ReferenceDateIndex
        End If
    End Sub
#End Region

#Region "LoadData"
    ''' <summary>
    ''' Load the Form.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' The reference check box is usable only if a reference relation was added before the form
        ' loaded.
        If referenceDBFPR Is Nothing Then
            Me.ReferenceDateCheckBox.Enabled = False
        Else
            Me.ReferenceDateCheckBox.Enabled = True
        End If

        ' Brings the reference combo box and track bar into line with the check box's current
        ' state.
        SetReferenceDateControlsEnabling(Me.ReferenceDateCheckBox.Checked)

        ' The boxes must be filled first, because both index setters check the cached list counts.
        InitializeDateSelectionBoxes()

        ' Set the initial date indices for the charts
        ReferenceDateIndex = 0
        ' Set after the reference index. The reference setter's UpdatePlots returns early while
        ' DateIndex is still -1, so this assignment draws with both dates in place.
        DateIndex = 0

        ' The base OnLoad raises the Load event, so handlers of that event see the data already in
        ' place.
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>
    ''' Initializes the date selection boxes. This must be called whenever the list of dates is invalidated.
    ''' </summary>
    Private Sub InitializeDateSelectionBoxes()
        FillDateSelectionBox()
        FillReferenceDateSelectionBox()
    End Sub
#End Region

#Region "Public API"
    ''' <summary>
    ''' Add the Flow Pressure Curves, for a particular Entity and defined at the earliest Date of the
    ''' forecast, to the DBChart.  If DBrun is a forecast, then simply add the curves.  If it is a model,
    ''' then search for all forecasts in the model with the same entity and add the curves.
    ''' </summary>
    ''' <returns>True if any data was added</returns>
    Public Function AddFlowPressureCurvesForOneEntityAtFirstDate(ByVal DBrun As DatabaseRun, ByVal entityName As String,
                                                                 Optional ByVal plotAsReference As Boolean = False) As Boolean
        ' The result stays False unless at least one call below adds curves.
        AddFlowPressureCurvesForOneEntityAtFirstDate = False
        If DBrun.RunType = DatabaseRun.RunTypes.Forecast Then
            Dim DBFPR = New DatabaseFlowPressureRelation(DBrun, entityName)
            If DBFPR IsNot Nothing AndAlso DBFPR.FPRDatePoints.Count > 0 Then
                ' Uses the element at position 0 of FPRDatePoints as the date to plot.
                AddFlowPressureCurvesForOneEntityAtFirstDate = AddFlowPressureCurvesForOneEntity(DBFPR, DBFPR.FPRDatePoints(0), plotAsReference)
            End If
        ElseIf DBrun.RunType = DatabaseRun.RunTypes.Model Then
            ' For a model, recurses into each direct sub-run of type Forecast. Or does not
            ' short-circuit, so every forecast is added and the result is True if any of them
            ' added data.
            For Each subDBrun In DBrun.GetSubRuns
                If subDBrun.RunType = DatabaseRun.RunTypes.Forecast Then AddFlowPressureCurvesForOneEntityAtFirstDate = AddFlowPressureCurvesForOneEntityAtFirstDate Or AddFlowPressureCurvesForOneEntityAtFirstDate(subDBrun, entityName, plotAsReference)
            Next
        End If
    End Function

    ''' <summary>
    ''' Adds the flow pressure series for one Entity to the charts.
    ''' </summary>
    Public Function AddFlowPressureCurvesForOneEntity(ByVal FPRData As DatabaseFlowPressureRelation, ByVal datePoint As DateTime,
                                                      ByVal plotAsReference As Boolean) As Boolean
        AddFlowPressureCurvesForOneEntity = False
        ' A relation with no data adds nothing, shows a message naming the entity and returns
        ' False.
        If Not FPRData.NoDataFound Then
            AddFlowPressureCurvesForOneEntity = True
            If plotAsReference Then
                referenceDBFPR = FPRData
            Else
                databaseFPRs.Add(FPRData)
            End If
            ' Cycles 1, 2, 3 with the number of forecast relations. The fourth relation gives 1 +
            ' (3 Mod 3) = 1. AddFPRArraysToCharts then replaces this value with refPW.
            Dim lineWidth = 1 + (databaseFPRs.Count - 1) Mod 3
            AddFPRArraysToCharts(FPRData, lineWidth, datePoint, plotAsReference)
        Else
            AddFlowPressureCurvesForOneEntity = False
            EvvezoTaskDialog.EvvezoMessageBox.Show("There is not sufficient data in the database to create a plot for  " + FPRData.EntityName)
        End If
    End Function
#End Region

#Region " Populate the plots "

    ''' <summary>
    ''' Add the FlowPressureRelation curves to each of the charts.
    ''' </summary>
    Private Sub AddFPRArraysToCharts(ByVal xDatabaseFPR As DatabaseFlowPressureRelation,
                                     ByVal lineWidth As Integer,
                                     ByVal selectedDate As DateTime, ByVal plotAsReference As Boolean)
        Dim FPRCurveColor As Color
        ' One data array per curve at the chosen date. Each curve's colour comes from its position
        ' in this list.
        Dim xFPRDataArrays = xDatabaseFPR.GetFPRDataArrays(selectedDate)

        lineWidth = refPW

        ' Positions 0 to 6 get distinct colours, and position 7 and beyond all share Indigo.
        For i = 0 To xFPRDataArrays.Count - 1
            Select Case i
                Case 0
                    FPRCurveColor = Color.Purple
                Case 1
                    FPRCurveColor = Color.Red
                Case 2
                    FPRCurveColor = Color.Blue
                Case 3
                    FPRCurveColor = Color.Green
                Case 4
                    FPRCurveColor = Color.Orange
                Case 5
                    FPRCurveColor = Color.Brown
                Case 6
                    FPRCurveColor = Color.Turquoise
                Case Else
                    FPRCurveColor = Color.Indigo
            End Select
            AddCurveToCharts(xFPRDataArrays(i), False, FPRCurveColor, lineWidth, plotAsReference)
            ' The boundary curve reuses the curve's colour, shaded, so that the pair reads
            ' together.
            If xFPRDataArrays(i).ShowBoundaryPressure Then
                AddCurveToCharts(xFPRDataArrays(i), True,
                                 ShadeColor(FPRCurveColor, -0.2F), lineWidth, plotAsReference)
            End If
        Next
    End Sub

    Private Sub AddCurveToCharts(ByVal xFPRDataArray As FPRDataArray,
                                 ByVal plotBoundaryPressure As Boolean,
                                 ByVal curveColor As Color,
                                 ByVal lineWidth As Integer,
                                 ByVal plotAsReference As Boolean)
        Dim seriesTitle As String
        With xFPRDataArray
            Dim parentEntityName As String
            ' The "*" prefix marks reference curves. UpdatePlots adds the same prefix, so its
            ' title lookups match these series.
            If plotAsReference Then
                parentEntityName = "*" + .ParentDatabaseFPR.EntityName
            Else
                parentEntityName = .ParentDatabaseFPR.EntityName
            End If
            ' UpdatePlots rebuilds these titles in the same way, and FindSeriesByTitle matches on
            ' them. A change to this format must be made in both places.
            If plotBoundaryPressure Then
                seriesTitle = .ChartSubString + .BoundarySubString + parentEntityName
            Else
                seriesTitle = .ChartSubString + "_" + parentEntityName
            End If

            ' The profile carries the displayed entity name, including "*" for reference curves.
            Dim profile = New DatabaseProductionProfile(.ParentDatabaseFPR.ParentDBRun, False, False)
            profile.EntityName = parentEntityName

            Dim Yvalues_Array As Double()
            If plotBoundaryPressure Then
                Yvalues_Array = .BoundaryPressures(IsMetricUnits)
            Else
                Yvalues_Array = .JunctionPressures(IsMetricUnits)
            End If

            Dim curveDashStyle As DashStyle
            If plotAsReference Then
                ' Reference curves are dotted, so they stand apart from forecast curves of the
                ' same colour.
                curveDashStyle = DashStyle.Dot
            Else
                curveDashStyle = DashStyle.Solid
            End If

            ' Routes a curve by flow type. LiftGasBhp goes only to the lift-gas chart.
            ' LiftGasOilRate goes to the lift-gas/oil chart without pressures. Pipe, Reservoir and
            ' Manifold go to the three phase charts. Any other flow type adds no series.
            Select Case .FlowType
                Case FprFlowType.LiftGasBhp

                    AddFastLineToChart(LiftGasFPRTChart,
                                       .LiftGasPerOpDays(IsMetricUnits),
                                       Yvalues_Array,
                                       seriesTitle, curveColor, lineWidth, curveDashStyle, profile, xFPRDataArray.ParentDatabaseFPR, False)
                Case FprFlowType.LiftGasOilRate
                    ' only want one series added for each entity
                    If plotBoundaryPressure = False Then
                        ' This chart plots oil rate, not pressure, on Y, so the title is built
                        ' from the flow type and calculation type.
                        Dim LGOilSeriesTitle = .FlowType.ToString + "-" + .CalcType + "_" + parentEntityName
                        AddFastLineToChart(LiftGasOilRateChart,
                                              .LiftGasPerOpDays(IsMetricUnits),
                                              .OilPerOpDays(IsMetricUnits),
                                              LGOilSeriesTitle, curveColor, lineWidth, curveDashStyle, profile, xFPRDataArray.ParentDatabaseFPR, False)
                    End If

                Case FprFlowType.Pipe, FprFlowType.Reservoir, FprFlowType.Manifold

                    ' The final argument is plotBoundaryPressure, so boundary-pressure curves use
                    ' the stairs option on the phase charts.
                    AddFastLineToChart(OilFPRTChart,
                                          .OilPerOpDays(IsMetricUnits),
                                          Yvalues_Array,
                                          seriesTitle, curveColor, lineWidth, curveDashStyle, profile, xFPRDataArray.ParentDatabaseFPR, plotBoundaryPressure)

                    AddFastLineToChart(TotalGasFPRTChart,
                                       .TotalGasLessLiftGasPerOpDays(IsMetricUnits),
                                       Yvalues_Array,
                                       seriesTitle, curveColor, lineWidth, curveDashStyle, profile, xFPRDataArray.ParentDatabaseFPR, plotBoundaryPressure)

                    AddFastLineToChart(WaterFPRTChart,
                                       .WaterPerOpDays(IsMetricUnits),
                                       Yvalues_Array,
                                       seriesTitle, curveColor, lineWidth, curveDashStyle, profile, xFPRDataArray.ParentDatabaseFPR, plotBoundaryPressure)

            End Select
        End With
    End Sub

    Private Overloads Function AddFastLineToChart(ByVal chartToAddTo As EvvezoTeeChart,
                                        ByVal xValuesArray As Double(),
                                        ByVal Yvalues_Array As Double(),
                                        ByVal curveTitle As String,
                                        ByVal curveColor As Color,
                                        ByVal lineWidth As Integer,
                                        ByVal lineStyle As DashStyle,
                                        ByVal profile As DatabaseProductionProfile,
                                        ByVal ParentDbFPR As DatabaseFlowPressureRelation,
                                        ByVal UseStairs As Boolean) As FastLine
        ' If either array is missing, no series is created and Nothing is returned.
        If xValuesArray Is Nothing Or Yvalues_Array Is Nothing Then
            AddFastLineToChart = Nothing
            Exit Function
        End If

        Dim addedLine = AddFastLineToChart(chartToAddTo, "Flow Rate", xValuesArray, Yvalues_Array, curveTitle,
                                          curveColor, lineWidth, lineStyle, UseStairs, profile)
        ' Tags the legend entry with its source relation. FindSeriesByTitle needs this to tell
        ' apart two relations that give the same title, such as one entity from two forecasts in a
        ' model.
        chartToAddTo.GetLegendSeriesFromTeeChartSeries(addedLine).SourceFlowPressureRelation = ParentDbFPR
        AddFastLineToChart = addedLine
    End Function
#End Region

    ''' <summary>
    ''' Gets the hover text for the given series at the closest point.
    ''' </summary>
    Protected Overrides Function GetHoverTextForSeries(xSeries As Series, defaultText As String, closestIndex As Integer) As String

        ' Values use the custom format "#.0", so 1234.56 shows as "1234.6" and 0.4 shows as ".4".
        ' The legend details follow on a new line.
        Return xSeries.GetHorizAxis.Title.Text + "=" + xSeries.XValues(closestIndex).ToString("#.0") + "  " +
               xSeries.GetVertAxis.Title.Text + "=" + xSeries.YValues(closestIndex).ToString("#.0") +
               Environment.NewLine + xSeries.GetDetailsFromLegend(True)
    End Function

#Region " Combobox selection changes (updating dates) "

    ''' <summary>
    ''' Selecting a new date in the dateSelection Begins.
    ''' </summary>
    Private Sub DateSelectionBox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateSelectionBox.SelectionChangeCommitted
        Try
            ' A SelectedIndex of -1 is ignored by the setter. Exceptions go to ErrorsFromGUI
            ' instead of leaving the event handler.
            DateIndex = DateSelectionBox.SelectedIndex
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub ReferenceDateSelectionBox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReferenceDateSelectionBox.SelectionChangeCommitted
        Try
            ReferenceDateIndex = ReferenceDateSelectionBox.SelectedIndex
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub DateSelectionTrackBar_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateSelectionTrackBar.Scroll
        Try
            DateIndex = Me.DateSelectionTrackBar.Value
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub referenceDateTrackBar_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles referenceDateTrackBar.Scroll
        Try
            ReferenceDateIndex = Me.referenceDateTrackBar.Value
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
#End Region

#Region " Update Plots and Curves "
    Private Sub UpdatePlots()

        ' Guards the indexing below until a forecast date has been chosen.
        If DateIndex < 0 Then Exit Sub

        Dim selectedDateTime = CompiledDatesList(DateIndex)
        ' The reference date is used only when the check box is enabled and checked and a valid
        ' reference index exists. Otherwise reference curves follow the main date.
        Dim refDateTime = If(ReferenceDateCheckBox.Enabled AndAlso ReferenceDateCheckBox.Checked AndAlso ReferenceDateIndex > -1,
                             ReferenceDatesList(ReferenceDateIndex),
                             selectedDateTime)

        ' Index -1 stands for the reference relation, so a single loop updates both reference and
        ' forecast series.
        For fprIndex = -1 To databaseFPRs.Count - 1
            Dim fprDataArrayCollection As List(Of FPRDataArray)
            Dim parentEntityName As String

            If fprIndex = -1 Then
                If referenceDBFPR Is Nothing Then Continue For

                fprDataArrayCollection = referenceDBFPR.GetFPRDataArrays(refDateTime)
                parentEntityName = "*" + referenceDBFPR.EntityName
            Else
                fprDataArrayCollection = databaseFPRs(fprIndex).GetFPRDataArrays(selectedDateTime)
                parentEntityName = databaseFPRs(fprIndex).EntityName

                If fprDataArrayCollection.Count = 0 Then Continue For
            End If

            For i = 0 To fprDataArrayCollection.Count - 1
                Dim fprDataArray = fprDataArrayCollection(i)

                Dim seriesTitle = fprDataArray.ChartSubString + "_" + parentEntityName
                Dim junctionPressures = fprDataArray.JunctionPressures(IsMetricUnits)
                ' Every array is pushed to all four pressure charts whatever its flow type. Charts
                ' that hold no matching series are skipped inside UpdateFPRCurve.
                UpdateFPRCurve(OilFPRTChart, seriesTitle, fprDataArray.OilPerOpDays(IsMetricUnits), junctionPressures, fprDataArray.ParentDatabaseFPR)
                UpdateFPRCurve(TotalGasFPRTChart, seriesTitle, fprDataArray.TotalGasLessLiftGasPerOpDays(IsMetricUnits), junctionPressures, fprDataArray.ParentDatabaseFPR)
                UpdateFPRCurve(WaterFPRTChart, seriesTitle, fprDataArray.WaterPerOpDays(IsMetricUnits), junctionPressures, fprDataArray.ParentDatabaseFPR)
                UpdateFPRCurve(LiftGasFPRTChart, seriesTitle, fprDataArray.LiftGasPerOpDays(IsMetricUnits), junctionPressures, fprDataArray.ParentDatabaseFPR)

                If fprDataArray.ShowBoundaryPressure Then
                    seriesTitle = fprDataArray.ChartSubString + fprDataArray.BoundarySubString + parentEntityName
                    Dim boundaryPressures = fprDataArray.BoundaryPressures(IsMetricUnits)
                    UpdateFPRCurve(OilFPRTChart, seriesTitle, fprDataArray.OilPerOpDays(IsMetricUnits), boundaryPressures, fprDataArray.ParentDatabaseFPR)
                    UpdateFPRCurve(TotalGasFPRTChart, seriesTitle, fprDataArray.TotalGasLessLiftGasPerOpDays(IsMetricUnits), boundaryPressures, fprDataArray.ParentDatabaseFPR)
                    UpdateFPRCurve(WaterFPRTChart, seriesTitle, fprDataArray.WaterPerOpDays(IsMetricUnits), boundaryPressures, fprDataArray.ParentDatabaseFPR)
                    UpdateFPRCurve(LiftGasFPRTChart, seriesTitle, fprDataArray.LiftGasPerOpDays(IsMetricUnits), boundaryPressures, fprDataArray.ParentDatabaseFPR)
                End If
                seriesTitle = fprDataArray.ChartSubString + "_" + parentEntityName
                ' The lift-gas/oil chart gets lift-gas rate on X and oil rate on Y, with the title
                ' rebuilt without the boundary part.
                UpdateFPRCurve(LiftGasOilRateChart, seriesTitle, fprDataArray.LiftGasPerOpDays(IsMetricUnits), fprDataArray.OilPerOpDays(IsMetricUnits), fprDataArray.ParentDatabaseFPR)
            Next
        Next

        ' Only the chart on the visible tab is refreshed explicitly here.
        ActiveChart.Refresh()
    End Sub

    ''' <summary>
    ''' Update a FastLineSeries on its chart, from a FlowPressureRelation line string.
    ''' </summary>
    Private Sub UpdateFPRCurve(ByVal chartToUpdate As EvvezoTeeChart, ByVal seriesTitle As String, ByVal xValuesArray As Double(),
                               ByVal yValuesArray() As Double, ByVal SourceDatabaseFPR As DatabaseFlowPressureRelation)
        ' If no series matches, the call does nothing. This is how charts that never received this
        ' curve are passed over.
        Dim chartSeries = FindSeriesByTitle(chartToUpdate, seriesTitle, SourceDatabaseFPR)

        If chartSeries Is Nothing Then
            Exit Sub
        End If

        ' Loads the new arrays into the existing series, with False as the last argument. The
        ' colour, dash style and legend tag set when the series was created are kept.
        chartSeries.Add(xValuesArray, yValuesArray, False)
    End Sub

    Private Function FindSeriesByTitle(ByVal chartToSearch As EvvezoTeeChart, ByVal seriesTitle As String, ByVal SourceDatabaseFPR As DatabaseFlowPressureRelation) As Series
        For Each item In chartToSearch.ListOfLegendSeries
            Dim chartSeries = item.ChartSeries
            ' Both parts must match: the title and the exact same relation instance, by reference.
            If chartSeries.Title = seriesTitle And item.SourceFlowPressureRelation Is SourceDatabaseFPR Then Return chartSeries
        Next

        Return Nothing
    End Function
#End Region

#Region "GUI Interaction"
    Private Sub ReferenceDateCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReferenceDateCheckBox.CheckedChanged
        Try
            ' UpdatePlots chooses the reference date from Checked, so a toggle must also redraw.
            SetReferenceDateControlsEnabling(ReferenceDateCheckBox.Checked)
            UpdatePlots()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub SetReferenceDateControlsEnabling(ByVal isEnabled As Boolean)
        ReferenceDateSelectionBox.Enabled = isEnabled
        referenceDateTrackBar.Enabled = isEnabled
    End Sub

    Private Sub DisplayTimeCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisplayTimeCheckBox.CheckedChanged
        Try
            If m_Initialising Then Exit Sub
            ' Storing the choice in the shared field makes later forms open with the same setting.
            m_DisplayTime = DisplayTimeCheckBox.Checked
            ' Rebinds both lists in the new text format and restores their selections from the
            ' current indices. The dates are unchanged, so no redraw is needed.
            InitializeDateSelectionBoxes()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
#End Region

End Class
