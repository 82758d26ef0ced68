''' <summary>
''' Plots the correlation estimates found at each level (wells, reservoirs, fields) as points, with
''' the weighted mean of each level; a NaN mean is left out.
''' </summary>
Public Class CorrelationChart

    ''' <summary>
    ''' Draws one point series per level at x = 1, 2, 3 (wells, reservoirs, fields), each in its own
    ''' colour and holding all of that level's estimates. One black line with markers joins the
    ''' level means. A NaN mean adds no point, so the line skips that level.
    ''' </summary>
    Public Sub New(ByVal WellValues As IEnumerable(Of Double), ByVal ReservoirValues As IEnumerable(Of Double), ByVal FieldValues As IEnumerable(Of Double),
                   ByVal WellsMean As Double, ByVal ReservoirsMean As Double, ByVal FieldsMean As Double)
        InitializeComponent()
        Dim Means As New Steema.TeeChart.Styles.Line(CorrelationTChart.Chart) With {.Title = "Weighted mean", .Color = Color.Black}
        Means.Pointer.Visible = True
        Dim Levels = {Tuple.Create("Wells", WellValues, WellsMean, Color.Green), Tuple.Create("Reservoirs", ReservoirValues, ReservoirsMean, Color.Blue), Tuple.Create("Fields", FieldValues, FieldsMean, Color.Red)}
        For i As Integer = 0 To Levels.Length - 1
            Dim Estimates As New Steema.TeeChart.Styles.Points(CorrelationTChart.Chart) With {.Title = Levels(i).Item1, .Color = Levels(i).Item4}
            For Each Value As Double In Levels(i).Item2
                ' The x value i + 1 puts each level at the position the bottom axis title names.
                Estimates.Add(i + 1, Value)
            Next
            If Not Double.IsNaN(Levels(i).Item3) Then Means.Add(i + 1, Levels(i).Item3)
        Next
        CorrelationTChart.Header.Text = "Correlation estimates by level"
        CorrelationTChart.Axes.Bottom.Title.Text = "Level (1 = wells, 2 = reservoirs, 3 = fields)"
        CorrelationTChart.Axes.Left.Title.Text = "Correlation"
    End Sub

End Class
