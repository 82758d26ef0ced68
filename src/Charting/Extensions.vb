Imports System.Runtime.CompilerServices
Imports Steema.TeeChart.Styles

Namespace Charting

    ''' <summary>Helpers for the chart legend and the legend images.</summary>
    Friend Module Extensions

        ''' <summary>
        ''' Sets the opacity of a series' line or markers: 255 is opaque, 0 invisible.
        ''' </summary>
        Friend Sub ApplyTransparency(teeSeries As Series, alpha As Integer)
            alpha = Math.Max(0, Math.Min(255, alpha))
            teeSeries.Color = Color.FromArgb(alpha, teeSeries.Color)
            Dim pointSeries = TryCast(teeSeries, CustomPoint)
            If pointSeries IsNot Nothing Then
                pointSeries.Pointer.Pen.Color = Color.FromArgb(alpha, pointSeries.Pointer.Pen.Color)
            End If
        End Sub

        <Extension()>
        Friend Function MidX(rect As Rectangle) As Integer
            Return rect.Left + rect.Width \ 2
        End Function

        <Extension()>
        Friend Function MidY(rect As Rectangle) As Integer
            Return rect.Top + rect.Height \ 2
        End Function

    End Module

End Namespace

''' <summary>Text about a chart series taken from its legend entry, for hover tips.</summary>
Friend Module ChartSeriesExtensions

    ''' <summary>
    ''' The series title followed by its entity and model, and its case when includeCaseName is
    ''' True and the case is known. A series without a legend entry gives just its title.
    ''' </summary>
    <Extension()>
    Friend Function GetDetailsFromLegend(teeSeries As Series, includeCaseName As Boolean) As String
        Dim chart = TryCast(teeSeries.Chart?.Parent, Charting.EvvezoTeeChart)
        Dim legSeries = chart?.GetLegendSeriesFromTeeChartSeries(teeSeries)
        If legSeries Is Nothing Then Return teeSeries.Title
        Dim text As String = teeSeries.Title & " (" & legSeries.EntityName & ", model: " & legSeries.ModelName
        If includeCaseName AndAlso Not String.IsNullOrWhiteSpace(legSeries.CaseName) Then
            text &= ", case: " & legSeries.CaseName
        End If
        Return text & ")"
    End Function

End Module
