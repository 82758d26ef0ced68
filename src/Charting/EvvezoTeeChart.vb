Imports Steema.TeeChart
Imports Steema.TeeChart.Styles

Namespace Charting

    ''' <summary>
    ''' The chart used by the FUTURE chart forms. Besides the plain chart it keeps the LegendSeries
    ''' that tie its series to entities, cases and models, shows them in a two-dimensional
    ''' TeeChartLegend (rows are properties, columns are entity-case pairs), and offers a second
    ''' right-hand axis and a simple editor dialog.
    ''' </summary>
    Public Class EvvezoTeeChart
        Inherits TChart

        Private m_SecondRightAxis As Axis
        Private m_Legend As TeeChartLegend
        Private m_LegendInitialized As Boolean

        ''' <summary>Every LegendSeries made for this chart, filtered or not.</summary>
        Friend ReadOnly Property ListOfLegendSeries As New List(Of LegendSeries)

        Public Sub New()
            Aspect.View3D = False
        End Sub

        ''' <summary>A vertical axis drawn to the right of the right axis, created on first use.</summary>
        Public ReadOnly Property SecondRightAxis As Axis
            Get
                If m_SecondRightAxis Is Nothing Then
                    m_SecondRightAxis = New Axis(False, True, Chart)
                    Axes.Custom.Add(m_SecondRightAxis)
                End If
                Return m_SecondRightAxis
            End Get
        End Property

        Friend Function GetLegendSeriesFromTeeChartSeries(teeSeries As Series) As LegendSeries
            For Each legSeries As LegendSeries In ListOfLegendSeries
                If legSeries.ChartSeries Is teeSeries Then Return legSeries
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Builds the legend from the series that are not filtered out. Without forceRebuild an
        ''' existing legend is kept as it is.
        ''' </summary>
        Public Sub InitializeLegend(Optional forceRebuild As Boolean = False)
            If m_LegendInitialized AndAlso Not forceRebuild Then Return

            Dim rowLabels As New List(Of String)
            Dim columnLabels As New List(Of String)
            Dim rowColors As New List(Of Color)
            Dim columnImages As New List(Of Image)

            For Each legSeries As LegendSeries In ListOfLegendSeries
                If legSeries.IsFiltered Then
                    legSeries.RowIndex = -1
                    legSeries.ColumnIndex = -1
                    Continue For
                End If
                Dim rowLabel As String = If(legSeries.PropertyName, legSeries.ChartSeries.Title)
                Dim columnLabel As String = GetColumnLabel(legSeries)
                If Not rowLabels.Contains(rowLabel) Then
                    rowLabels.Add(rowLabel)
                    rowColors.Add(Color.FromArgb(255, legSeries.ChartSeries.Color))
                End If
                If Not columnLabels.Contains(columnLabel) Then
                    columnLabels.Add(columnLabel)
                    columnImages.Add(legSeries.GrayImage)
                End If
                ' Row and column 0 hold the labels, so series cells start at 1.
                legSeries.RowIndex = rowLabels.IndexOf(rowLabel) + 1
                legSeries.ColumnIndex = columnLabels.IndexOf(columnLabel) + 1
            Next

            If rowLabels.Count = 0 Then
                If m_Legend IsNot Nothing Then m_Legend.Visible = False
                Return
            End If

            If m_Legend Is Nothing Then m_Legend = New TeeChartLegend()
            m_Legend.Initialize(Me, rowLabels, columnLabels, rowColors, columnImages)
            m_Legend.Visible = True
            m_LegendInitialized = True
        End Sub

        Private Shared Function GetColumnLabel(legSeries As LegendSeries) As String
            If String.IsNullOrWhiteSpace(legSeries.CaseName) OrElse legSeries.CaseName = legSeries.ModelName Then
                Return legSeries.EntityName
            End If
            Return legSeries.EntityName & " - " & legSeries.CaseName
        End Function

        Public Sub EnsureLegendVisible()
            If Not m_LegendInitialized Then
                InitializeLegend()
            ElseIf m_Legend IsNot Nothing Then
                m_Legend.Visible = True
                m_Legend.BringToFront()
                m_Legend.Refresh()
            End If
        End Sub

        ''' <summary>Places the sub-header under the custom legend, or back under the header.</summary>
        Public Sub SetSubHeaderLocation()
            If m_Legend IsNot Nothing AndAlso m_Legend.Visible Then
                SubHeader.Left = m_Legend.Left
                SubHeader.Top = m_Legend.Bottom + 6
            Else
                SubHeader.Top = -1
            End If
        End Sub

        ''' <summary>
        ''' A dialog listing the chart, its axes and its series; the selected one's settings are
        ''' edited in a property grid and the chart is redrawn when the dialog closes.
        ''' </summary>
        Public Sub ShowChartEditorModal()
            Dim items As New List(Of KeyValuePair(Of String, Object)) From {
                New KeyValuePair(Of String, Object)("Chart", Chart),
                New KeyValuePair(Of String, Object)("Left axis", Axes.Left),
                New KeyValuePair(Of String, Object)("Right axis", Axes.Right),
                New KeyValuePair(Of String, Object)("Bottom axis", Axes.Bottom)}
            For Each s As Series In Series
                items.Add(New KeyValuePair(Of String, Object)("Series: " & s.Title, s))
            Next

            Using editor As New Form With {.Text = "Edit Chart", .Size = New Size(640, 480), .StartPosition = FormStartPosition.CenterParent, .ShowInTaskbar = False}
                Dim list As New ListBox With {.Dock = DockStyle.Left, .Width = 200, .DisplayMember = "Key", .DataSource = items}
                Dim grid As New PropertyGrid With {.Dock = DockStyle.Fill}
                Dim closeButton As New Button With {.Text = "Close", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
                AddHandler list.SelectedIndexChanged, Sub() grid.SelectedObject = DirectCast(list.SelectedItem, KeyValuePair(Of String, Object)).Value
                AddHandler grid.PropertyValueChanged, Sub() Invalidate()
                editor.Controls.Add(grid)
                editor.Controls.Add(list)
                editor.Controls.Add(closeButton)
                editor.AcceptButton = closeButton
                grid.SelectedObject = Chart
                editor.ShowDialog(FindForm())
            End Using
            Invalidate()
        End Sub

    End Class

End Namespace
