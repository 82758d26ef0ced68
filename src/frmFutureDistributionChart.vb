' Builds a six-tab chart form that plots, for each added entity, cumulative-probability and
' probability-density curves for its rates, reserves and durations distributions, each with a
' vertical mean marker. AddDistributionsForOneEntity asks the entity for each distribution and
' passes every one it gets to AddRVToPlots, which picks the matching pair of charts from the enum
' value and adds four fast lines. The shared exceedance flag and the checkbox decide whether
' cumulative curves show P(X > x) or P(X ≤ x). InvertProbability switches between these by
' flipping Y values in place, judged by the sign of each series' slope.
Imports FUTURE.Charting
Imports Steema.TeeChart
Imports Steema.TeeChart.Drawing
Imports Steema.TeeChart.Styles

Friend Class frmFutureDistributionChart
    Inherits frmFutureBaseChart

    ''' <summary>
    ''' Shared, so the exceedance choice carries over to every later instance of this form and is
    ''' pushed back into the checkbox by the constructor.
    ''' </summary>
    Private Shared m_plotAsExceedance As Boolean = False

    ''' <summary>
    ''' Only its count is read here, to vary line thickness for each new entity.
    ''' </summary>
    Private entitiesPlotted As New List(Of IEntityWithProbabilityDistribution)

    Private WithEvents RatesCumProbTChart As EvvezoTeeChart
    Private WithEvents ReservesCumProbTChart As EvvezoTeeChart
    Private WithEvents DurationsCumProbTChart As EvvezoTeeChart

    Private WithEvents RatesProbDensityTChart As EvvezoTeeChart
    Private WithEvents ReservesProbDensityTChart As EvvezoTeeChart
    Private WithEvents DurationsProbDensityTChart As EvvezoTeeChart

    Public Sub New()
        InitializeComponent()
        ' Tab order follows the order of these calls, so SelectedIndex 0 opens on the reserves
        ' cumulative chart.
        ReservesCumProbTChart = Me.AddNewChartTab("Reserves - Cumulative Probability")
        RatesCumProbTChart = Me.AddNewChartTab("Rates - Cumulative Probability")
        DurationsCumProbTChart = Me.AddNewChartTab("Durations - Cumulative Probability")
        ReservesProbDensityTChart = Me.AddNewChartTab("Reserves - Probability Density")
        RatesProbDensityTChart = Me.AddNewChartTab("Rates - Probability Density")
        DurationsProbDensityTChart = Me.AddNewChartTab("Durations - Probability Density")
        Me.SSTab1.SelectedIndex = 0
        Me.TitlePrefix = "Probability Distributions: "
        ' Runs after all six fields are assigned, because SetYAxisFormatAndRange calls
        ' IsCumProbChart, which compares against those fields.
        For Each chart In Me.ChartsInForm
            Me.SetYAxisFormatAndRange(chart)
        Next

        ' Setting Checked to a value different from the designer default may raise CheckedChanged,
        ' which applies the stored exceedance mode to charts that are still empty.
        Me.plotAsExceedanceCheckBox.Checked = m_plotAsExceedance
    End Sub

    ''' <summary>
    ''' Tests reference identity against the three cumulative chart fields; every other chart is
    ''' treated as a density chart.
    ''' </summary>
    Private Function IsCumProbChart(xChart As IChart) As Boolean
        If xChart Is Me.ReservesCumProbTChart OrElse
            xChart Is RatesCumProbTChart OrElse
            xChart Is DurationsCumProbTChart Then
            IsCumProbChart = True
        Else
            IsCumProbChart = False
        End If
    End Function

    ''' <summary>
    ''' Returns early when no chart tabs exist yet, since the chart fields would then be Nothing.
    ''' </summary>
    Protected Overrides Sub SetChartHeadersAndAxisTitles()
        If Me.ChartsInForm.Count = 0 Then Return
        Dim UnitsSystem As String = If(Me.IsMetricUnits, "(m/m3)", "(ft/bbl)") 'not used right now

        ReservesCumProbTChart.Header.Text = "Reserves Cumulative Probability"
        RatesCumProbTChart.Header.Text = "Rates Cumulative Probability"
        DurationsCumProbTChart.Header.Text = "Durations Cumulative Probability"

        ReservesProbDensityTChart.Header.Text = "Reserves Probability Density"
        RatesProbDensityTChart.Header.Text = "Rates Probability Density"
        DurationsProbDensityTChart.Header.Text = "Durations Probability Density"

        ReservesCumProbTChart.Axes.Bottom.Title.Text = "Reserves"
        RatesCumProbTChart.Axes.Bottom.Title.Text = "Rates"
        DurationsCumProbTChart.Axes.Bottom.Title.Text = "Durations"

        ReservesProbDensityTChart.Axes.Bottom.Title.Text = "Reserves"
        RatesProbDensityTChart.Axes.Bottom.Title.Text = "Rates"
        DurationsProbDensityTChart.Axes.Bottom.Title.Text = "Durations"

        ' Must stay in step with the titles set by SetTypeOfCumulativeProbability(cumChart, ...)
        ' for the same checkbox state.
        Dim CumAxisText As String = If(Me.plotAsExceedanceCheckBox.Checked, "Exceedance Probability", "Non-exceedance Probability")
        ReservesCumProbTChart.Axes.Left.Title.Text = CumAxisText
        RatesCumProbTChart.Axes.Left.Title.Text = CumAxisText
        DurationsCumProbTChart.Axes.Left.Title.Text = CumAxisText

        CumAxisText = "Probability Density"
        ReservesProbDensityTChart.Axes.Left.Title.Text = CumAxisText
        RatesProbDensityTChart.Axes.Left.Title.Text = CumAxisText
        DurationsProbDensityTChart.Axes.Left.Title.Text = CumAxisText
    End Sub

    ''' <summary>
    ''' Cumulative axes are fixed to 0–1. Density axes get a minimum of 0 only, so their top scales
    ''' with the data.
    ''' </summary>
    Private Sub SetYAxisFormatAndRange(xChart As EvvezoTeeChart)
        With xChart
            If IsCumProbChart(xChart) Then
                .Axes.Left.Labels.ValueFormat = "0.00"
                .Axes.Left.Minimum = 0 : .Axes.Left.Maximum = 1
            Else
                ' Uses exponent labels because density values can be very small.
                .Axes.Left.Labels.Exponent = True : .Axes.Left.Labels.ValueFormat = "0.00 ""x10"" E+0"
                .Axes.Left.Minimum = 0
            End If
        End With
    End Sub

    ''' <summary>
    ''' Returns True if at least one of the three distributions was plotted. The entity is recorded
    ''' only in that case; otherwise a message box is shown and False is returned.
    ''' </summary>
    Public Function AddDistributionsForOneEntity(xEntity As IEntityWithProbabilityDistribution) As Boolean
        Dim BooleanResult As Boolean
        ' Cycles thickness 1, 2, 3, 1… as entities are added. With 4 entities already plotted, 4
        ' Mod 3 = 1, so the thickness is 2.
        Dim LineThickness As Integer = 1 + (Me.entitiesPlotted.Count Mod 3)
        Dim RVToPlot As RandomVariable
        Dim EntityToPlot As FUTURE.EntityInModel = xEntity
        Dim EntityName As String = EntityToPlot.Name
        Dim ModelName As String = EntityToPlot.ParentModel.Name

        ' AndAlso skips AddRVToPlots when the entity has no rates distribution. One distribution
        ' failing does not stop the others from being tried.
        If xEntity.TryGetRatesDistribution(RVToPlot, True) AndAlso
            AddRVToPlots(RVToPlot, RVType.Rates, LineThickness, EntityName, ModelName) Then BooleanResult = True

        If xEntity.TryGetReservesDistribution(RVToPlot, True) AndAlso
            AddRVToPlots(RVToPlot, RVType.Reserves, LineThickness, EntityName, ModelName) Then BooleanResult = True

        If xEntity.TryGetDurationsDistribution(RVToPlot, True) AndAlso
            AddRVToPlots(RVToPlot, RVType.Durations, LineThickness, EntityName, ModelName) Then BooleanResult = True

        If BooleanResult Then
            Me.entitiesPlotted.Add(xEntity)
        Else
            Dim msg As String = "Problems encountered generating probability distributions for  " & EntityToPlot.Name
            EvvezoTaskDialog.EvvezoMessageBox.Show(msg)
        End If
        AddDistributionsForOneEntity = BooleanResult
    End Function

    Private Enum RVType
        Rates
        Reserves
        Durations
    End Enum

    ''' <summary>
    ''' Adds four series: the cumulative curve, the density curve, and a mean line on each chart.
    ''' Returns False before adding anything if any plot value is NaN.
    ''' </summary>
    Private Function AddRVToPlots(RVToPlot As RandomVariable, randomVarType As RVType, lineThickness As Integer,
                          entityName As String, modelName As String) As Boolean
        Dim tagNameValue As String
        Dim cumChartToPlot, pdfChartToPlot As EvvezoTeeChart
        Dim CumColorUsed As System.Drawing.Color = Color.Blue
        Dim CumDashUsed As DashStyle = DashStyle.Solid
        Dim MeanValueColorUsed As System.Drawing.Color = Color.Red
        Dim MeanValueDashUsed As DashStyle = DashStyle.Dot
        Dim RVSeriesUsed As Series

        Select Case randomVarType
            Case RVType.Reserves
                cumChartToPlot = Me.ReservesCumProbTChart
                pdfChartToPlot = Me.ReservesProbDensityTChart
                tagNameValue = "Reserves"
            Case RVType.Rates
                cumChartToPlot = Me.RatesCumProbTChart
                pdfChartToPlot = Me.RatesProbDensityTChart
                tagNameValue = "Rates"
            Case RVType.Durations
                cumChartToPlot = Me.DurationsCumProbTChart
                pdfChartToPlot = Me.DurationsProbDensityTChart
                tagNameValue = "Durations"
        End Select
        ' Judged by the code below, row 0 holds the X values, row 1 the cumulative probabilities
        ' and row 2 the densities.
        Dim ValuesToPlot As Double()() = RVToPlot.GetValuesForPlot(11)
        ' Checks every value before any series is added, so a NaN never leaves a partial set of
        ' curves on the charts.
        For i = 0 To ValuesToPlot.GetUpperBound(0)
            For j = 0 To ValuesToPlot(i).GetUpperBound(0)
                If Double.IsNaN(ValuesToPlot(i)(j)) Then Return False
            Next
        Next
        ' Each mean line is vertical: X is the mean twice, and Y runs from the minimum to the
        ' maximum of its curve.
        Dim meanValues(2)() As Double
        meanValues(0) = {RVToPlot.Mean, RVToPlot.Mean}
        meanValues(1) = {ValuesToPlot(1).Min, ValuesToPlot(1).Max}
        meanValues(2) = {ValuesToPlot(2).Min, ValuesToPlot(2).Max}

        ' Only the cumulative series is kept, so that it alone is inverted just below.
        RVSeriesUsed = AddFastLineToChart(cumChartToPlot, tagNameValue, ValuesToPlot(0), ValuesToPlot(1), "Cumulative Probability",
                                          CumColorUsed, lineThickness, CumDashUsed,
                                          False, entityName, modelName, modelName)
        AddFastLineToChart(pdfChartToPlot, tagNameValue, ValuesToPlot(0), ValuesToPlot(2), "Probability Density",
                                          CumColorUsed, lineThickness, CumDashUsed,
                                          False, entityName, modelName, modelName)
        AddFastLineToChart(cumChartToPlot, tagNameValue, meanValues(0), meanValues(1), "Mean",
                           MeanValueColorUsed, lineThickness, MeanValueDashUsed, False, entityName, modelName, modelName)
        AddFastLineToChart(pdfChartToPlot, tagNameValue, meanValues(0), meanValues(2), "Mean",
                           MeanValueColorUsed, lineThickness, MeanValueDashUsed, False, entityName, modelName, modelName)


        ' Added data always comes in non-exceedance form. With a curve rising from 0.02 to 0.98,
        ' the slope is positive, so in exceedance mode it is flipped to run from 0.98 down to
        ' 0.02.
        InvertProbability(RVSeriesUsed, Me.plotAsExceedanceCheckBox.Checked)

        Return True
    End Function

    ''' <summary>
    ''' Shows the probability with fixed decimals on cumulative charts and in scientific notation on
    ''' density charts, followed by the X value rounded to a whole number and the legend details.
    ''' </summary>
    Protected Overrides Function GetHoverTextForSeries(xSeries As Series, defaultText As String, valueIndex As Integer) As String
        ' The hover series' chart parent is the EvvezoTeeChart compared in IsCumProbChart.
        Dim c As IChart = xSeries.Chart.Parent
        Dim Text As String

        If IsCumProbChart(c) Then
            Text = "Probability = " & xSeries.YValues(valueIndex).ToString("0.00")
        Else
            Text = "Probability = " & xSeries.YValues(valueIndex).ToString("0.00 E+0")
        End If
        Text &= " Value = " & xSeries.XValues(valueIndex).ToString("0")
        Text &= Environment.NewLine & xSeries.GetDetailsFromLegend(False)
        Return Text
    End Function

    Private Sub PlotAsExceedanceCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles plotAsExceedanceCheckBox.CheckedChanged
        Try
            If m_plotAsExceedance <> plotAsExceedanceCheckBox.Checked Then
                m_plotAsExceedance = plotAsExceedanceCheckBox.Checked
            End If
            ' Runs even when the flag did not change, because InvertProbability flips only series
            ' whose slope disagrees with the mode, so a repeat call leaves correct series as they
            ' are.
            SetTypeOfCumulativeProbability(m_plotAsExceedance)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub SetTypeOfCumulativeProbability(plotAsExceedance As Boolean)
        For Each Ch In Me.ChartsInForm
            If IsCumProbChart(Ch) Then SetTypeOfCumulativeProbability(Ch, plotAsExceedance)
        Next
    End Sub

    ''' <summary>
    ''' Relabels the left axis and applies the mode to every series on this chart, mean lines
    ''' included.
    ''' </summary>
    Private Sub SetTypeOfCumulativeProbability(cumChart As EvvezoTeeChart, plotAsExceedance As Boolean)
        If plotAsExceedance Then
            cumChart.Axes.Left.Title.Text = "Exceedance Probability"
        Else
            cumChart.Axes.Left.Title.Text = "Non-exceedance Probability"
        End If
        For Each ser In cumChart.Series
            InvertProbability(ser, plotAsExceedance)
        Next
    End Sub

    ''' <summary>
    ''' Decides direction from the overall slope between the first and last points rather than from
    ''' a stored state. With Y going 0.1→0.9 over X 10→50, m = 0.02, so exceedance mode flips it to
    ''' 0.9→0.1.
    ''' </summary>
    Private Sub InvertProbability(xSeries As Series, plotAsExceedance As Boolean)
        Dim m As Double = (xSeries.YValues.Last - xSeries.YValues.First) / (xSeries.XValues.Last - xSeries.XValues.First)
        ' Flips only when the slope contradicts the requested mode: rising in exceedance mode, or
        ' falling in non-exceedance mode. A slope of zero is never flipped.
        If (plotAsExceedance AndAlso m > 0) OrElse (Not plotAsExceedance AndAlso m < 0) Then
            For i = 0 To xSeries.YValues.Count - 1 Step 1
                xSeries.YValues(i) = 1 - xSeries.YValues(i)
            Next
        End If
    End Sub

End Class
