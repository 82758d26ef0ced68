' A dockable base form that shows one or more EvvezoTeeChart controls, each on its own tab of
' SSTab1, and gives them shared legend filtering, hover marks and titles. Derived forms add tabs
' with AddNewChartTab and fill them through the AddFastLineToChart overloads, which pair each
' FastLine with a LegendSeries holding entity, model and case names. When the form loads with a
' main form present, OnLoad registers every chart with LegendFilter1, hooks the hover text, builds
' the caption and model label from the legend series, and then drops tabs whose chart has no
' legend series. ChartsInForm is a cached list that is reset to Nothing whenever tabs are added or
' removed, so the next read rescans the controls.
Imports FUTURE.Charting
Imports FUTURE.DatabaseProductionProfile
Imports Steema.TeeChart
Imports Steema.TeeChart.Drawing
Imports Steema.TeeChart.Styles

Friend Class frmFutureBaseChart
    Inherits FUTURE.FutureGUIDockableControl
    ''' <summary>
    ''' True from the constructor until OnLoad clears it, so it marks the time before the form has
    ''' first loaded.
    ''' </summary>
    Protected m_Initialising As Boolean
    Protected Const MAX_THICKNESS As Integer = 3
    Private m_TitlePrefix As String
    Private m_IsMetricUnits As Boolean = False
    ''' <summary>
    ''' Cache behind ChartsInForm; Nothing means the list must be rebuilt from the form's controls.
    ''' </summary>
    Private m_ChartsInForm As List(Of EvvezoTeeChart)

    Public ReadOnly Property ChartsInForm() As List(Of EvvezoTeeChart)
        Get
            ' The list is rebuilt when Nothing or empty, so a form with no charts rescans its
            ' controls on every read.
            If m_ChartsInForm Is Nothing OrElse m_ChartsInForm.Count = 0 Then
                m_ChartsInForm = GetControls(Me, GetType(EvvezoTeeChart)).Cast(Of EvvezoTeeChart).ToList
            End If
            Return m_ChartsInForm
        End Get
    End Property

    ''' <summary>
    ''' The chart is docked to fill its new tab. Selecting that tab raises SelectedIndexChanged,
    ''' which runs the legend check in TabSelect_Click for the new chart.
    ''' </summary>
    Public Function AddNewChartTab(ByVal tabText As String) As EvvezoTeeChart

        Dim tpNew As TabPage = New TabPage(tabText)
        Dim chartNew As EvvezoTeeChart = New EvvezoTeeChart
        tpNew.Controls.Add(chartNew)
        chartNew.Dock = DockStyle.Fill
        SSTab1.TabPages.Add(tpNew)
        ' The cache is cleared only after the page is in SSTab1, so the next rescan finds the new
        ' chart.
        m_ChartsInForm = Nothing
        SSTab1.SelectedTab = tpNew
        Return chartNew

    End Function

    ''' <summary>
    ''' Setting the value calls SetChartHeadersAndAxisTitles, so derived forms can redraw their
    ''' titles in the new units.
    ''' </summary>
    Public Property IsMetricUnits() As Boolean
        Get
            Return m_IsMetricUnits
        End Get
        Set(ByVal isMetric As Boolean)
            m_IsMetricUnits = isMetric
            SetChartHeadersAndAxisTitles()
        End Set
    End Property

    ''' <summary>
    ''' Hook for derived forms; the base form has no headers or axis titles to set.
    ''' </summary>
    Protected Overridable Sub SetChartHeadersAndAxisTitles()

    End Sub

    Public Sub New()

        ' This is required by Windows Form Designer
        m_Initialising = True
        InitializeComponent()
        FormTools.ApplyOSFontFiltered(Me, NextEntityButton, PreviousEntityButton)

        ' Add any initialization after the InitializeComponent() call.
        Dim activeModel As Model = fMainForm?.GetActiveModel(True)
        ' The null-conditional call yields Nothing when fMainForm is absent, and the form then
        ' defaults to non-metric units.
        If activeModel IsNot Nothing Then
            m_IsMetricUnits = activeModel.IsMetricUnits
        Else
            m_IsMetricUnits = False
        End If

    End Sub

    Private Sub CommandExitWindow_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles CommandExitWindow.Click
        Try
            Me.Close()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The base OnLoad runs first. Without a main form every chart setup step is skipped.
    ''' RemoveUnusedCharts comes last because the earlier steps walk all charts, including the empty
    ''' ones it removes.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        m_Initialising = False

        If fMainForm Is Nothing Then
            Return
        End If

        InitializeLegendFilter()
        InitializeSeriesMarkText()
        InitializeLabelsAndToolTips()
        RemoveUnusedCharts()

    End Sub

    ''' <summary>
    ''' Read only once, when OnLoad builds the caption, so setting it after load leaves the caption
    ''' unchanged.
    ''' </summary>
    Public Property TitlePrefix() As String
        Get
            Return m_TitlePrefix
        End Get
        Set(ByVal value As String)
            m_TitlePrefix = value
        End Set
    End Property

    ''' <summary>
    ''' Collects distinct entity names in first-seen order, and for each model its distinct
    ''' non-blank case names, across all charts. For series (A,M1,C1), (B,M1,C2) and (A,M2,blank),
    ''' the caption becomes TitlePrefix &amp; "A, B", the label reads "Models: M1; M2", and the
    ''' tooltip lists M1 with C1 and C2 indented, then M2.
    ''' </summary>
    Private Sub InitializeLabelsAndToolTips()

        Dim entityNames As List(Of String) = New List(Of String)
        Dim modelAndCasesDictionary As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))

        For Each xChart As EvvezoTeeChart In ChartsInForm

            For Each xLegendSeries As LegendSeries In xChart.ListOfLegendSeries

                If Not entityNames.Contains(xLegendSeries.EntityName) Then
                    entityNames.Add(xLegendSeries.EntityName)
                End If

                ' A model is recorded even when its case is blank, so it still appears in the
                ' label.
                If Not modelAndCasesDictionary.ContainsKey(xLegendSeries.ModelName) Then
                    modelAndCasesDictionary.Add(xLegendSeries.ModelName, New List(Of String))
                End If

                If Not String.IsNullOrWhiteSpace(xLegendSeries.CaseName) Then
                    Dim listOfCases As List(Of String) = modelAndCasesDictionary(xLegendSeries.ModelName)
                    If Not listOfCases.Contains(xLegendSeries.CaseName) Then
                        listOfCases.Add(xLegendSeries.CaseName)
                    End If
                End If

            Next

        Next

        ' VB's & treats a Nothing TitlePrefix as an empty string.
        MyBase.Text = TitlePrefix & String.Join(", ", entityNames)

        ' Singular wording only for exactly one model; with no legend series the label reads
        ' "Models: " followed by nothing.
        If modelAndCasesDictionary.Count = 1 Then
            ModelNamesLabel.Text = "Model: " & modelAndCasesDictionary.Keys.First()
        Else
            ModelNamesLabel.Text = "Models: " & String.Join("; ", modelAndCasesDictionary.Keys)
        End If

        Dim modelsAndCasesToolTip As String = String.Empty
        For Each modelAndCasesList As KeyValuePair(Of String, List(Of String)) In modelAndCasesDictionary
            modelsAndCasesToolTip = modelsAndCasesToolTip & modelAndCasesList.Key & Environment.NewLine
            For Each caseName As String In modelAndCasesList.Value
                modelsAndCasesToolTip = modelsAndCasesToolTip & "    " & caseName & Environment.NewLine
            Next
        Next

        ToolTip1.SetToolTip(ModelNamesLabel, modelsAndCasesToolTip)

    End Sub

    ''' <summary>
    ''' Each chart gets a MarksTip that appears after 100 ms and hides after 10 s. Only series
    ''' already on a chart at load time get XY marks and the GetSeriesMark handler.
    ''' </summary>
    Private Sub InitializeSeriesMarkText()
        For Each xChart As EvvezoTeeChart In ChartsInForm
            Dim markTip As Tools.MarksTip
            markTip = New Tools.MarksTip(xChart.Chart)
            markTip.Style = MarksStyles.XY
            markTip.MouseDelay = 100
            markTip.HideDelay = 10000

            For Each xSeries As Steema.TeeChart.Styles.Series In xChart.Series
                xSeries.Marks.Style = MarksStyles.XY
                AddHandler xSeries.GetSeriesMark, New Series.GetSeriesMarkEventHandler(AddressOf Me.GetSeriesMarkText)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Text that already holds a newline has had its details added, so it is returned unchanged to
    ''' avoid appending them twice. Any exception is swallowed, leaving the default mark text in
    ''' place.
    ''' </summary>
    Private Sub GetSeriesMarkText(ByVal sender As Steema.TeeChart.Styles.Series, ByVal e As GetSeriesMarkEventArgs)
        Try
            If sender Is Nothing OrElse e.MarkText.Contains(Environment.NewLine) Then
                Return
            End If

            e.MarkText = GetHoverTextForSeries(sender, e.MarkText, e.ValueIndex)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The default text is the library's XY mark. The base version adds the series' legend details
    ''' on a new line, which is the newline GetSeriesMarkText checks for.
    ''' </summary>
    Protected Overridable Function GetHoverTextForSeries(xSeries As Series, defaultText As String, closestIndex As Integer) As String
        Return defaultText & Environment.NewLine & xSeries.GetDetailsFromLegend(True)
    End Function

    ''' <summary>
    ''' Legend checkboxes are turned on and each chart is registered before Initialize is called
    ''' once for the whole set.
    ''' </summary>
    Private Sub InitializeLegendFilter()
        For Each xChart As EvvezoTeeChart In ChartsInForm
            xChart.Legend.CheckBoxes = True
            LegendFilter1.Register(xChart)
        Next
        LegendFilter1.Initialize()
    End Sub

    ''' <summary>
    ''' xChart.Parent is the TabPage that holds the chart. Removing pages while looping is allowed
    ''' because ChartsInForm is a separate list, not the controls collection, and the cache is
    ''' cleared afterwards so later reads see only the remaining charts.
    ''' </summary>
    Private Sub RemoveUnusedCharts()
        For Each xChart As EvvezoTeeChart In ChartsInForm
            If xChart.ListOfLegendSeries.Count < 1 Then
                SSTab1.TabPages.Remove(xChart.Parent)
            End If
        Next
        m_ChartsInForm = Nothing
    End Sub

    ''' <summary>
    ''' Returns the first visible chart inside the selected tab. Control.Contains matches
    ''' descendants at any depth, and the result is Nothing when no tab is selected or no chart
    ''' matches.
    ''' </summary>
    Protected Function ActiveChart() As EvvezoTeeChart
        If SSTab1.SelectedTab Is Nothing Then Return Nothing

        For Each xChart As EvvezoTeeChart In ChartsInForm
            If xChart.Visible AndAlso SSTab1.SelectedTab.Contains(xChart) Then
                Return xChart
            End If
        Next

        Return Nothing
    End Function

    Private Sub TeeEditorCommand1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles TeeEditorCommand1.Click
        Try
            Dim chartToEdit As EvvezoTeeChart = ActiveChart()
            If chartToEdit Is Nothing Then
                Return
            End If

            chartToEdit.ShowChartEditorModal()

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Date-based overload. The legend series takes its names from the profile, and its
    ''' PropertyName is the curve title without its last underscore suffix.
    ''' </summary>
    Protected Function AddFastLineToChart(chartToAddTo As EvvezoTeeChart, XVarTitle As String, datesArray() As Date, yValuesArray() As Double, curveTitle As String, lineColor As Color, lineWidth As Integer, lineStyle As Drawing.DashStyle, useStairs As Boolean, profile As DatabaseProductionProfile) As Steema.TeeChart.Styles.FastLine

        Dim queryChartSeries As Steema.TeeChart.Styles.FastLine = CreateFastLine(datesArray, yValuesArray, XVarTitle, curveTitle, curveTitle, lineColor, lineWidth, lineStyle, useStairs)
        Dim liquidsProductionLegendSeries As LegendSeries = New LegendSeries(chartToAddTo) With {.ChartSeries = queryChartSeries, .UseStairs = useStairs, .PropertyName = GetPropertyName(curveTitle)}

        liquidsProductionLegendSeries.SetNames(profile)
        Return queryChartSeries

    End Function

    ''' <summary>
    ''' Same as the date overload but with numeric X values, so the X axis is not treated as dates.
    ''' </summary>
    Protected Function AddFastLineToChart(chartToAddTo As EvvezoTeeChart, XVarTitle As String, xValuesArray() As Double, yValuesArray() As Double, curveTitle As String, lineColor As Color, lineWidth As Integer, lineStyle As Drawing.DashStyle, useStairs As Boolean, profile As DatabaseProductionProfile) As Steema.TeeChart.Styles.FastLine

        Dim queryChartSeries As Steema.TeeChart.Styles.FastLine = CreateFastLine(xValuesArray, yValuesArray, XVarTitle, curveTitle, curveTitle, lineColor, lineWidth, lineStyle, useStairs)
        Dim liquidsProductionLegendSeries As LegendSeries = New LegendSeries(chartToAddTo) With {.ChartSeries = queryChartSeries, .UseStairs = useStairs, .PropertyName = GetPropertyName(curveTitle)}

        liquidsProductionLegendSeries.SetNames(profile)
        Return queryChartSeries

    End Function

    ''' <summary>
    ''' Takes entity, model and case names directly, for curves that have no production profile.
    ''' </summary>
    Protected Function AddFastLineToChart(chartToAddTo As EvvezoTeeChart, XVarTitle As String, xValuesArray() As Double, yValuesArray() As Double, curveTitle As String, lineColor As Color, lineWidth As Integer, lineStyle As Drawing.DashStyle, useStairs As Boolean, seriesEntityName As String, seriesModelName As String, seriesCaseName As String) As Steema.TeeChart.Styles.FastLine

        Dim queryChartSeries As Steema.TeeChart.Styles.FastLine = CreateFastLine(xValuesArray, yValuesArray, XVarTitle, curveTitle, curveTitle, lineColor, lineWidth, lineStyle, useStairs)
        Dim liquidsProductionLegendSeries As LegendSeries = New LegendSeries(chartToAddTo) With {.ChartSeries = queryChartSeries, .UseStairs = useStairs, .PropertyName = GetPropertyName(curveTitle)}

        liquidsProductionLegendSeries.SetNames(seriesEntityName, seriesModelName, seriesCaseName)
        Return queryChartSeries

    End Function

    ''' <summary>
    ''' Drops everything from the last underscore onward: "OIL_RATE_2" gives "OIL_RATE". "_X"
    ''' (underscore at index 0) and "OIL" (no underscore) come back unchanged.
    ''' </summary>
    Private Function GetPropertyName(inputString As String) As String

        Dim lastIndex As Integer = inputString.LastIndexOf("_", StringComparison.Ordinal)

        If lastIndex > 0 Then
            GetPropertyName = inputString.Substring(0, lastIndex)
        Else
            GetPropertyName = inputString
        End If

    End Function

    ''' <summary>
    ''' The curve title is used for both the line title and the Y value name. DateTime is False so
    ''' the X values are shown as plain numbers.
    ''' </summary>
    Private Function CreateFastLine(xValuesArray() As Double, yValuesArray() As Double, xVarTitle As String, yVarTitle As String, lineTitle As String, lineColor As Color, lineWidth As Integer, lineStyle As Drawing.DashStyle, useStairs As Boolean) As Steema.TeeChart.Styles.FastLine

        Dim Line As Steema.TeeChart.Styles.FastLine = New Steema.TeeChart.Styles.FastLine With {.Stairs = useStairs, .Title = lineTitle, .Color = lineColor}
        Line.LinePen.Width = lineWidth
        Line.LinePen.Style = lineStyle

        Line.Add(xValuesArray, yValuesArray, False)
        Line.XValues.Name = xVarTitle
        Line.YValues.Name = yVarTitle
        Line.XValues.DateTime = False

        Return Line

    End Function

    ''' <summary>
    ''' X values are dates, so DateTime is set and both the series and SetDateAxis use
    ''' FutureApp.StoredDateFormat.
    ''' </summary>
    Private Function CreateFastLine(xDatesArray() As Date, yValuesArray() As Double, xVarTitle As String, yVarTitle As String, lineTitle As String, lineColor As Color, lineWidth As Integer, lineStyle As Drawing.DashStyle, useStairs As Boolean) As Steema.TeeChart.Styles.FastLine

        Dim Line As Steema.TeeChart.Styles.FastLine = New Steema.TeeChart.Styles.FastLine With {.Stairs = useStairs, .Title = lineTitle, .Color = lineColor}
        Line.LinePen.Width = lineWidth
        Line.LinePen.Style = lineStyle

        Line.Add(xDatesArray, yValuesArray)
        Line.XValues.Name = xVarTitle
        Line.YValues.Name = yVarTitle
        Line.XValues.DateTime = True
        Line.DateTimeFormat = FutureApp.StoredDateFormat

        Return Line

    End Function

    ''' <summary>
    ''' SelectedIndex is -1 when no tab is selected, and then there is no chart to update.
    ''' </summary>
    Private Sub TabSelect_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles SSTab1.SelectedIndexChanged
        Try
            If SSTab1.SelectedIndex > -1 Then
                ' We must enable legends only on the visible chart, otherwise incorrecty-positioned clutter will appear behind the new chart before it is sent to the front
                EnsureLegendIsVisibleOnActiveChart()
            End If

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Does nothing when no visible chart sits on the selected tab.
    ''' </summary>
    Private Sub EnsureLegendIsVisibleOnActiveChart()
        Dim visibleChart As EvvezoTeeChart = ActiveChart()
        If visibleChart Is Nothing Then
            Return
        End If
        visibleChart.EnsureLegendVisible()
    End Sub

    ''' <summary>
    ''' Also runs when the form is shown, because tab selection alone does not fire then.
    ''' </summary>
    Private Sub frmFutureTeeChart_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        Try
            EnsureLegendIsVisibleOnActiveChart()

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub NextEntityButton_Click(sender As Object, e As EventArgs) Handles NextEntityButton.Click
        Try
            IncrementLegendFilter(1)

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub PreviousEntityButton_Click(sender As Object, e As EventArgs) Handles PreviousEntityButton.Click
        Try
            IncrementLegendFilter(-1)

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Clamps the new index to the range 0 to Count-1. With Count 5, index 4 plus 1 gives 5,
    ''' clamped to 4; index 0 minus 1 gives -1, raised to 0. With Count 0 the upper clamp sets -1.
    ''' </summary>
    Private Sub IncrementLegendFilter(increment As Integer)

        Dim nextShownSeriesIndex As Integer = LegendFilter1.SelectedIndex + increment
        Dim maxIndex As Integer = LegendFilter1.Count
        If nextShownSeriesIndex >= maxIndex Then
            nextShownSeriesIndex = maxIndex - 1
        ElseIf (nextShownSeriesIndex < 0) AndAlso (LegendFilter1.Count > 0) Then
            nextShownSeriesIndex = 0
        End If

        LegendFilter1.SelectedIndex = nextShownSeriesIndex

    End Sub

    ''' <summary>
    ''' The step buttons are shown and hidden together with the filter.
    ''' </summary>
    Private Sub LegendFilter1_VisibleChanged(sender As Object, e As EventArgs) Handles LegendFilter1.VisibleChanged
        Try
            PreviousEntityButton.Visible = LegendFilter1.Visible
            NextEntityButton.Visible = LegendFilter1.Visible

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' With Count 5 and index 4, Next is disabled and Previous is enabled. With Count 0, both are
    ''' disabled.
    ''' </summary>
    Private Sub LegendFilter1_Changed(sender As Object, e As EventArgs) Handles LegendFilter1.Changed
        Try
            Dim selectedIndex As Integer = LegendFilter1.SelectedIndex
            Dim maxIndex As Integer = LegendFilter1.Count
            NextEntityButton.Enabled = selectedIndex < maxIndex - 1
            PreviousEntityButton.Enabled = selectedIndex > 0

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Centres the exit button. The filter then fills the gap from 20 px right of it to 3 px left
    ''' of PreviousEntityButton.
    ''' </summary>
    Private Sub frmFutureTeeChart_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        Try
            CommandExitWindow.Left = (Me.Width - CommandExitWindow.Width) \ 2
            LegendFilter1.Left = CommandExitWindow.Right + 20
            LegendFilter1.Width = PreviousEntityButton.Left - 3 - LegendFilter1.Left
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Switches the chart to 2D and shows bottom-axis date labels rotated 90 degrees. A zero or
    ''' negative increment keeps the axis's current increment.
    ''' </summary>
    Protected Sub SetDateAxis(xChart As EvvezoTeeChart, dateIncrement As Double)

        xChart.Aspect.View3D = False

        With xChart.Axes.Bottom
            .Labels.Angle = 90
            .Labels.Separation = 100
            .Labels.DateTimeFormat = FutureApp.StoredDateFormat

            If dateIncrement > 0 Then
                .Increment = dateIncrement
            End If

        End With

    End Sub

    Private m_ReadBeforeDatabaseWriteCompleted As Boolean = False

End Class
