Option Strict On
Option Compare Binary
Option Explicit On
Imports Steema.TeeChart
Imports Steema.TeeChart.Styles
Imports System.Drawing

Namespace Charting
    Public Class TeeChartLegend : Inherits Legend2D

        Private m_Chart As EvvezoTeeChart

        Private Const extraMargin = 16

        Public Event SeriesVisibilityChanged(ByVal seriesChanged As Series)

        Private _CenterLegend As Boolean

        Public Sub New()
            CenterLegend = True
        End Sub

        Public Property CenterLegend As Boolean
            Get
                Return _CenterLegend
            End Get
            Set(ByVal Value As Boolean)
                _CenterLegend = Value
            End Set
        End Property

        Protected Overrides Sub Dispose(disposing As Boolean)
            MyBase.Dispose(disposing)
            If disposing Then
                ' The chart reference is dropped only after the base class has finished disposing.
                If m_Chart IsNot Nothing Then
                    RemoveHandler m_Chart.Resize, AddressOf ResizeHandler
                End If
                m_Chart = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Attach a (custom) legend to a specified <see cref="TeeChart"/>, and populates the legend using the specified data.
        ''' </summary>
        ''' <param name="chart">A TeeChart to which a custom legend will be attached</param>
        ''' <param name="columnLabels">The outer array is to be populated by the LegendSeries instances (that define the legend). 
        ''' Each inner array contains the legend's column titles.</param>
        ''' <param name="rowLabels">The outer array is to be populated by the LegendSeries instances (that define the legend).
        ''' Each inner array contains that legend's row titles.</param>
        ''' <param name="columnImages">The outer array is to be populated by the LegendSeries instances (that define the legend).
        ''' Each inner array of Bitmaps contains representative images according to the legend column/row.</param>
        ''' <param name="rowColors">The outer array is to be populated by the LegendSeries instances (that define the legend).
        ''' Each inner array of Bitmaps contains representative colors according to the legend column/row.</param>
        Public Overloads Sub Initialize(chart As EvvezoTeeChart, rowLabels As IList(Of String), columnLabels As IList(Of String), rowColors As IList(Of Color), columnImages As IList(Of Image))

            ' Only the first call attaches the legend to a chart. Later calls just repopulate it,
            ' so the chart argument is then ignored and the existing handler and margins are kept.
            If m_Chart Is Nothing Then
                m_Chart = chart

                Dim totalWidth = PreferredViewWidth

                With chart
                    .Legend.Visible = False
                    .Panel.MarginUnits = PanelMarginUnits.Pixels
                    ' This reserves room for the legend on the right so the plot does not draw
                    ' underneath it. For example, a 200 px legend gives 200 + 16 + 16 = 232 px of
                    ' right margin.
                    .Panel.MarginRight = totalWidth + extraMargin + 16

                    Initialize(rowLabels, columnLabels, rowColors, columnImages)

                    ' Anchoring to the top right keeps the legend at the chart's right edge when
                    ' the chart resizes.
                    Anchor = AnchorStyles.Top Or AnchorStyles.Right

                    AddHandler .Resize, AddressOf ResizeHandler
                    .Controls.Add(Me)

                    Width = totalWidth
                    Height = PreferredViewHeight
                    Left = .Width - (totalWidth + extraMargin)
                End With

            Else

                Initialize(rowLabels, columnLabels, rowColors, columnImages)

            End If

            PositionLegendTop()

            Refresh()

        End Sub

        Public Overloads Property Visible As Boolean
            Get
                Return MyBase.Visible
            End Get
            Set(value As Boolean)
                MyBase.Visible = value
                If m_Chart IsNot Nothing Then
                    If value Then
                        m_Chart.Panel.MarginRight = Me.Width + extraMargin + 16
                    Else
                        ' When the legend is hidden, the right margin is set to match the left
                        ' margin, which releases the reserved space.
                        m_Chart.Panel.MarginRight = m_Chart.Panel.MarginLeft
                    End If
                End If
            End Set
        End Property

        Public Overloads Sub Refresh()
            MyBase.Refresh()
            ' UpdateChart touches chart series, so it is skipped until the legend has been
            ' initialized.
            If m_IsInitialized Then
                UpdateChart()
            End If
        End Sub

        ''' <summary>
        ''' Synchronizes the state of a <see cref="TeeChart"/> series visibility to the widget 
        ''' with the state of the corresponding row/column checkbox in the legend 
        ''' (e.g. a change in the state of the checkbox for a <see cref="TeeChart"/> series in 
        ''' <see cref="BuySellSignalForm"/> should result in a matching change to the 
        ''' visible status of the corresponding Chart series).
        ''' </summary>
        ''' <remarks>
        ''' <para>
        ''' A change in the visible state of a TeeChart series results in a change to the checked
        ''' state of the corresponding checkbox in the widget.  This change triggers the 
        ''' <see cref="UpdateChart"/> method, which checks the visible property of each TeeChart 
        ''' in the chart and synchronizes it with the checked state of the corresponding checkbox 
        ''' for the TeeChart series.
        ''' Note that legend series can get out of step when the user clicks the "Set All On", 
        ''' "Set All Off", and "Toggle All" buttons.
        ''' </para>
        ''' <para>
        ''' This method synchronizes the visible state of all Chart series to match the checked 
        ''' state of all the corresponding checkboxes in the widget.  It is deigned to be called when 
        ''' the user clicks "Set All On", "Set All Off" or "Toggle All" buttons at a time when the
        ''' state of the legend series and the corresponding TeeChart series 
        ''' get out of step.
        ''' </para>
        ''' </remarks>
        Public Sub SyncVisibility()
            Dim seriesChangedCount = 0
            Dim legendSeriesFilteredCount = 0
            For Each teeSeries As Series In m_Chart.Series
                Dim legSeries = m_Chart.GetLegendSeriesFromTeeChartSeries(teeSeries)
                If legSeries IsNot Nothing Then
                    If Not legSeries.IsFiltered Then
                        ' Here the checkbox follows the chart series, which is the opposite
                        ' direction from UpdateChart.
                        If teeSeries.Visible <> Me(legSeries.RowIndex, legSeries.ColumnIndex).Visible Then
                            Me(legSeries.RowIndex, legSeries.ColumnIndex).Visible = teeSeries.Visible
                            seriesChangedCount += 1
                        End If
                    Else
                        ' Filtered curves are forced hidden whatever their checkbox says. The user
                        ' is warned once, after the loop, if any had been shown.
                        If teeSeries.Visible Then
                            teeSeries.Visible = False
                            legendSeriesFilteredCount += 1
                        End If
                    End If
                End If
            Next

            ' The view is redrawn and the settings are saved only when at least one checkbox
            ' changed.
            If seriesChangedCount > 0 Then
                RefreshViewPanel()
                m_LegendSettings.UpdateSettings()
            End If

            If legendSeriesFilteredCount > 0 Then
                EvvezoTaskDialog.EvvezoMsgBox("Curves that have been filtered out (by the buttons on the right-hand base of the chart) will not be shown until the filter criteria is changed.", MsgBoxStyle.Exclamation, "Evvezo FUTURES")
            End If
        End Sub

        Protected Overrides Sub UpdateChart()
            Dim rowHighlighted = Me.HighlightedRow
            Dim columnHighlighted = Me.HighlightedColumn

            Dim lineWidth As Integer = 1
            Dim transval As Integer

            For Each legSeries As LegendSeries In m_Chart.ListOfLegendSeries

                Dim teeSeries = legSeries.ChartSeries

                If Not legSeries.IsFiltered Then

                    If TypeOf teeSeries Is FastLine Then
                        lineWidth = DirectCast(teeSeries, FastLine).LinePen.Width
                    End If
                    ' This is integer division, so thicker lines get fainter when faded: width 1
                    ' gives 30 and width 3 gives 10. A series that is not a FastLine reuses the
                    ' last FastLine width seen in this loop.
                    transval = 30 \ lineWidth


                    Dim isVisible = Me(legSeries.RowIndex, legSeries.ColumnIndex).Visible

                    ' The event fires only when the visibility actually changes, not on every
                    ' refresh.
                    If teeSeries.Visible <> isVisible Then
                        teeSeries.Visible = isVisible
                        RaiseEvent SeriesVisibilityChanged(teeSeries)
                    End If

                    ' A highlighted row takes precedence over a highlighted column. A value of
                    ' zero or less means nothing is highlighted, so every curve is drawn opaque.
                    If rowHighlighted > 0 Then
                        If legSeries.RowIndex = rowHighlighted Then
                            Extensions.ApplyTransparency(teeSeries, 255)
                        Else
                            Extensions.ApplyTransparency(teeSeries, transval)
                        End If
                    Else
                        If columnHighlighted > 0 Then
                            If legSeries.ColumnIndex = columnHighlighted Then
                                Extensions.ApplyTransparency(teeSeries, 255)
                            Else
                                Extensions.ApplyTransparency(teeSeries, transval)
                            End If
                        Else
                            Extensions.ApplyTransparency(teeSeries, 255)
                        End If
                    End If

                End If

            Next

        End Sub

        Protected Overrides Sub ResizeForEditing(ByVal fullSize As Boolean)
            Height = PreferredEditHeight
            EditPanel.Height = Height - 3 'don't draw over the border

            ' At full size the legend takes 60% of the chart width, so a 1000 px chart gives 600.
            Dim newWidth = CInt(IIf(fullSize, m_Chart.Width * 0.6, PreferredEditWidth))
            Dim oldWidth = Width
            Dim oldLeft = Left

            Width = newWidth
            ' The right edge stays fixed while the legend grows leftwards. For example, width 200
            ' at left 500 resized to 300 moves left to 400.
            Left = oldLeft - (Width - oldWidth) ' expand to the left

            PositionLegendTop()

        End Sub

        Protected Overrides Sub ResizeForViewing()
            Height = PreferredViewHeight + 3
            ViewPanel.Height = Height - 3 'don't draw over the border

            Dim oldWidth = Width
            Dim oldLeft = Left

            Width = PreferredViewWidth + 3
            Left = oldLeft - (Width - oldWidth) ' expand to the left

            PositionLegendTop()

        End Sub

        Private Sub PositionLegendTop()

            If CenterLegend Then

                ' This centers the legend vertically, using integer division. For example, a chart
                ' 500 px high with a 120 px legend puts the top at 190.
                Me.Top = (m_Chart.Height - PreferredViewHeight) \ 2

            Else

                Dim topAxisTop = m_Chart.Axes.Left.AxisRect().Top
                ' An axis rectangle top of 0 falls back to a fixed 29 px.
                Me.Top = CInt(IIf(topAxisTop = 0, 29, topAxisTop))

                ' The subheader is moved 6 px below the legend so the two do not overlap.
                m_Chart.SubHeader.Top = Me.Bottom + 6

            End If

        End Sub

        Private Sub ResizeHandler(sender As Object, e As EventArgs)
            ' Exceptions from resizing are reported here instead of escaping the chart's Resize
            ' event.
            Try
                Resize()
            Catch ex As Exception
                Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            End Try
        End Sub

    End Class

End Namespace
