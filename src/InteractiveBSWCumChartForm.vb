' Builds an interactive chart that plots oil-cut or water-cut on the left axis, and water-oil
' ratio and produced gas-oil ratio on the right axis, all against cumulative oil.
' SetUpCurvesAndAxes sets the axes, adds point series for historical production and, for wells,
' well tests, then creates three adjustable lines per editable scenario entity whose Y values come
' from production-model delegates. UpdateCurveSetUp_DerivedClassSpecific later finds those lines
' again by the prefix of their series titles (OC/WC, WOR, GOR), using the three list properties,
' and rebuilds or repositions their adjustable points from the table or decline model before
' reapplying each function. Titles are therefore the shared key between creation and update, so a
' prefix change must be mirrored in the filtering properties. The oil-cut/water-cut user setting
' is read at creation and again at update, and the cut lines are found only when both reads agree.
Imports Steema.TeeChart.Styles

Friend Class InteractiveBSWCumChartForm
    Inherits InteractiveChartForm
    Dim AxisForWOR As Steema.TeeChart.Axis
    ''' <summary>
    ''' Builds a gray comparison line for another well's cut curve over that well's model
    ''' cumulative-oil range. It has no adjustable points, so it is display-only. It is evaluated
    ''' once through ApplyFunction before being returned to the caller.
    ''' </summary>
    Protected Overrides Function AddLineFromOtherWellProperties(ByVal FromWellProps As WellProperties) As AdjustableTeeChartLine
        ' CType throws an InvalidCastException if the passed properties object does not implement
        ' IProductionSource.
        Dim myWellProperties As IProductionSource = CType(FromWellProps, IProductionSource)
        Dim MinX = myWellProperties.ProductionModel.ModelCumOilLowerBound
        Dim MaxX = myWellProperties.ProductionModel.ModelCumOilUpperBound
        Dim X2Y_function As AdjustableTeeChartLine.XtoYfunction
        ' The same user setting chooses the delegate here and the OC_/WC_ title prefix below, so
        ' the curve and its title always match.
        If MyFutureUserSettings.UseOilCutInsteadOfWaterCutInDeclineChart Then
            X2Y_function = AddressOf myWellProperties.ProductionModel.OilCutFromCumulative
        Else
            X2Y_function = AddressOf myWellProperties.ProductionModel.WaterCutFromCumulative
        End If
        Dim tmpadjTeeLine As New AdjustableTeeChartLine(Chart1, X2Y_function, MinX, MaxX,
                            1, 1)
        If UseMetricUnits Then
            ' In metric mode only the X (cumulative oil) values are scaled for plotting. The cut
            ' is a fraction and needs no Y multiplier.
            tmpadjTeeLine.FunctionXtoPlotMultiplier = 0.158987
        End If
        With tmpadjTeeLine
            If MyFutureUserSettings.UseOilCutInsteadOfWaterCutInDeclineChart Then
                ' The two-letter prefix is what CutAdjustableLines compares against, so the other
                ' well's name follows the underscore.
                .Title = "OC_" & FromWellProps.Name
            Else
                .Title = "WC_" & FromWellProps.Name
            End If
            .FastLine.Color = Color.Gray
            .FastLine.Legend.Visible = False
        End With
        tmpadjTeeLine.AdjustablePointsEnabled = False
        tmpadjTeeLine.ApplyFunction()
        Return tmpadjTeeLine
    End Function

    ''' <summary>
    ''' Runs only when decline charts auto-scale on a change of well. A base-10 logarithmic right
    ''' axis with 8 minor ticks places the minor ticks at 2 to 9 between decades. SetUpCurvesAndAxes
    ''' may switch the axis back to linear when there are many points.
    ''' </summary>
    Private Sub SetUpWorAxis()
        If FutureApp.AutoScaleDeclineChartsOnChangeOfWell Then
            With Chart1.Axes
                .Right.Logarithmic = True
                .Right.LogarithmicBase = 10
                .Right.MinorTickCount = 8
            End With
        End If
    End Sub
    ''' <summary>
    ''' Rebuilt on every read from AdjustableLines. It keeps lines whose series title starts with
    ''' "OC" when oil-cut is selected, or "WC" otherwise. Lines made under the other setting are
    ''' skipped, and a title shorter than two characters makes Substring throw
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public ReadOnly Property CutAdjustableLines As List(Of AdjustableLineForInteractiveChart)
        Get
            Dim myCutAdjustableLines As New List(Of AdjustableLineForInteractiveChart)
            For Each adjline As AdjustableLineForInteractiveChart In AdjustableLines
                If MyFutureUserSettings.UseOilCutInsteadOfWaterCutInDeclineChart Then
                    If CType(adjline.FastLine, Series).Title.Substring(0, 2) = "OC" Then
                        myCutAdjustableLines.Add(adjline)
                    End If
                Else
                    If CType(adjline.FastLine, Series).Title.Substring(0, 2) = "WC" Then
                        myCutAdjustableLines.Add(adjline)
                    End If
                End If
            Next
            Return myCutAdjustableLines
        End Get
    End Property


    ''' <summary>
    ''' Same title-prefix filter as CutAdjustableLines, but on the three-character prefix "GOR" and
    ''' independent of the cut setting. Titles shorter than three characters make Substring throw.
    ''' </summary>
    Public ReadOnly Property GORAdjustableLines As List(Of AdjustableLineForInteractiveChart)
        Get
            Dim myCutAdjustableLines As New List(Of AdjustableLineForInteractiveChart)
            For Each adjline As AdjustableLineForInteractiveChart In AdjustableLines
                If CType(adjline.FastLine, Series).Title.Substring(0, 3) = "GOR" Then
                    myCutAdjustableLines.Add(adjline)
                End If
            Next
            Return myCutAdjustableLines
        End Get
    End Property

    ''' <summary>
    ''' Selects lines whose series title begins with "WOR", the prefix given to the water-oil-ratio
    ''' forecast lines in SetUpCurvesAndAxes.
    ''' </summary>
    Public ReadOnly Property WORAdjustableLines As List(Of AdjustableLineForInteractiveChart)
        Get
            Dim myCutAdjustableLines As New List(Of AdjustableLineForInteractiveChart)
            For Each adjline As AdjustableLineForInteractiveChart In AdjustableLines
                If CType(adjline.FastLine, Series).Title.Substring(0, 3) = "WOR" Then
                    myCutAdjustableLines.Add(adjline)
                End If
            Next
            Return myCutAdjustableLines
        End Get
    End Property

    ''' <summary>
    ''' Sets axis titles and ranges, then, for non-aggregator networks only, adds history and
    ''' well-test point series and one cut, WOR and GOR adjustable line per editable scenario
    ''' entity.
    ''' </summary>
    Public Overrides Sub SetUpCurvesAndAxes()
        Dim MinX As Double
        Dim MaxX As Double
        Dim UseMetric As Boolean
        ' The comparison is an exact string match. UseMetric only controls how history and test
        ' arrays are converted; the adjustable lines below use UseMetricUnits for their plot
        ' multipliers.
        If MyModelEntity.ParentModel.Units = "Metric" Then
            UseMetric = True
        Else
            UseMetric = False
        End If

        Dim OilWaterCutName As String
        Dim OilWaterCutSeriesPrefix As String
        Dim OilWaterCutColor As Color
        ' Name, series prefix and color are chosen once so that axis title, history, test and
        ' forecast cut series all agree.
        If MyFutureUserSettings.UseOilCutInsteadOfWaterCutInDeclineChart Then
            OilWaterCutName = "Oil"
            OilWaterCutSeriesPrefix = "OC"
            OilWaterCutColor = FUTUREApplication.ChartColorForOil
        Else
            OilWaterCutName = "Water"
            OilWaterCutSeriesPrefix = "WC"
            OilWaterCutColor = Drawing.Color.Blue
        End If

        With Chart1.Axes
            .Left.Title.Caption = OilWaterCutName & "-cut (fraction)"
            .Left.Labels.ValueFormat = "0.00"
            ' Automatic scaling is turned off so the cut axis always spans the full fraction range
            ' from 0 to 1.
            .Left.Automatic = False
            .Left.Minimum = 0
            .Left.Maximum = 1
            If UseMetric Then
                .Right.Title.Caption = "WOR (fraction); Produced GOR (ksm³/sm³)"
                .Bottom.Title.Caption = "Cumulative oil (sm³)"
            Else
                .Right.Title.Caption = "WOR (fraction); Produced GOR (kscf/stb)"
                .Bottom.Title.Caption = "Cumulative oil (stb)"
            End If
        End With
        ChartShortName = OilWaterCutName & "-cut, WOR, GOR vs cum. oil"
        Dim historySeriesCount As Integer
        ' For aggregated networks (non-zero NetworkType) only the axis titles and ChartShortName
        ' set above take effect.
        If NetworkType = 0 Then  'Doesn't apply to aggregator
            'Production History Data
            If Not MyModelEntityWithForecastProfile.HistoricalProductionProfile.NoDataFound Then
                Dim tmpSeries As Points
                tmpSeries = New Points(Chart1.Chart)
                With tmpSeries
                    .Title = OilWaterCutSeriesPrefix & "_History"
                    .Color = OilWaterCutColor
                    With .Pointer
                        .Style = PointerStyles.Circle
                        ' Integer division halves the default pointer size, rounding down: a size
                        ' of 5 becomes 2.
                        .HorizSize = .HorizSize \ 2
                        .VertSize = .VertSize \ 2
                        .Pen.Color = OilWaterCutColor
                        .Pen.Width = 2
                    End With
                    With MyModelEntityWithForecastProfile.HistoricalProductionProfile
                        If MyFutureUserSettings.UseOilCutInsteadOfWaterCutInDeclineChart Then
                            ' Cumulative oil and the cut are taken from the same profile, so each
                            ' X pairs with the Y at the same index.
                            tmpSeries.Add(.Oil.GetCumArray(UseMetric), .OilCut.GetArray(UseMetric), False)
                        Else
                            tmpSeries.Add(.Oil.GetCumArray(UseMetric), .BSW.GetArray(UseMetric), False)
                        End If
                    End With
                End With
                tmpSeries = New Points(Chart1.Chart)
                With tmpSeries
                    .VertAxis = VerticalAxis.Right
                    .Title = "WOR_History"
                    .Color = System.Drawing.Color.Purple
                    With .Pointer
                        .Style = PointerStyles.Circle
                        .HorizSize = .HorizSize \ 2
                        .VertSize = .VertSize \ 2
                        .Pen.Color = System.Drawing.Color.Purple
                        .Pen.Width = 2
                    End With
                    With MyModelEntityWithForecastProfile.HistoricalProductionProfile

                        ' Only the right-axis series (WOR and GOR) go through this helper. That
                        ' axis may be logarithmic.
                        AddArraysToTChartSeriesOnlyWhenPositiveYval(tmpSeries, .Oil.GetCumArray(UseMetric), .WOR.GetArray(UseMetric))
                    End With
                End With
                ' Only the WOR and GOR point counts are summed, because they share the right axis
                ' whose scale is chosen below. The cut series is not counted.
                historySeriesCount += tmpSeries.Count

                tmpSeries = New Points(Chart1.Chart)
                With tmpSeries
                    .VertAxis = VerticalAxis.Right
                    .Title = "GOR_History"
                    .Color = FUTUREApplication.ChartColorForProductionGas
                    With .Pointer
                        .Style = PointerStyles.Circle
                        .HorizSize = .HorizSize \ 2
                        .VertSize = .VertSize \ 2
                        .Pen.Color = FUTUREApplication.ChartColorForProductionGas
                        .Pen.Width = 2
                    End With
                    With MyModelEntityWithForecastProfile.HistoricalProductionProfile
                        Dim PGOR_Array = .PGOR.GetArray(UseMetric)
                        AddArraysToTChartSeriesOnlyWhenPositiveYval(tmpSeries, .Oil.GetCumArray(UseMetric), PGOR_Array)
                    End With
                End With
                historySeriesCount += tmpSeries.Count
            End If
            ' Well tests are shown only for Well entities when the model enables them. And does
            ' not short-circuit, so both conditions are always evaluated.
            If TypeOf (MyModelEntity) Is Well And MyModelEntity.ParentModel.ShowWellTestsInDeclineCharts Then
                If Not MyModelEntity.AsWellSegment.WellTestProfile.NoDataFound Then
                    Dim tmpSeries As Points
                    tmpSeries = New Points(Chart1.Chart)
                    With tmpSeries
                        .Title = OilWaterCutSeriesPrefix & "_Test"
                        .Color = OilWaterCutColor
                        With .Pointer
                            .Style = PointerStyles.Rectangle
                            ' Test cut points use a fixed 2-pixel rectangle, while WOR_Test halves
                            ' its default size like the history series.
                            .HorizSize = 2
                            .VertSize = 2
                            .Pen.Color = OilWaterCutColor
                        End With
                        With MyModelEntity.AsWellSegment.WellTestProfile
                            If MyFutureUserSettings.UseOilCutInsteadOfWaterCutInDeclineChart Then
                                tmpSeries.Add(.Oil.GetCumArray(UseMetric), .OilCut.GetArray(UseMetric), False)
                            Else
                                tmpSeries.Add(.Oil.GetCumArray(UseMetric), .BSW.GetArray(UseMetric), False)
                            End If
                        End With
                    End With
                    tmpSeries = New Points(Chart1.Chart)
                    With tmpSeries
                        .VertAxis = VerticalAxis.Right
                        .Title = "WOR_Test"
                        .Color = System.Drawing.Color.Purple
                        With .Pointer
                            .Style = PointerStyles.Rectangle
                            .HorizSize = .HorizSize \ 2
                            .VertSize = .VertSize \ 2
                            .Pen.Color = System.Drawing.Color.Purple
                        End With
                        With MyModelEntity.AsWellSegment.WellTestProfile
                            AddArraysToTChartSeriesOnlyWhenPositiveYval(tmpSeries, .Oil.GetCumArray(UseMetric), .WOR.GetArray(UseMetric))
                        End With
                    End With
                    ' Well-test WOR points add to the same right-axis count as the history points.
                    historySeriesCount += tmpSeries.Count

                    tmpSeries = New Points(Chart1.Chart)
                    With tmpSeries
                        .VertAxis = VerticalAxis.Right
                        .Title = "GOR_Test"
                        .Color = FUTUREApplication.ChartColorForProductionGas
                        With .Pointer
                            .Style = PointerStyles.Rectangle
                            .HorizSize = 2
                            .VertSize = 2
                            .Pen.Color = FUTUREApplication.ChartColorForProductionGas
                        End With
                        With MyModelEntity.AsWellSegment.WellTestProfile
                            Dim PGOR_Array = .PGOR.GetArray(UseMetric)
                            AddArraysToTChartSeriesOnlyWhenPositiveYval(tmpSeries, .Oil.GetCumArray(UseMetric), PGOR_Array)
                        End With
                    End With
                    historySeriesCount += tmpSeries.Count
                End If
            End If
            ' With auto-scaling on, the right axis is logarithmic only below 2000 right-axis
            ' points. For example, 1500 history points plus 600 test points gives 2100, so the
            ' axis is set to linear.
            If FutureApp.AutoScaleDeclineChartsOnChangeOfWell Then
                If historySeriesCount < 2000 Then
                    Chart1.Axes.Right.Logarithmic = True
                Else
                    Chart1.Axes.Right.Logarithmic = False
                End If
            End If
            SetUpPredictionStartAndEndPointSeries(True)

            ' Each editable scenario entity gets three adjustable lines sharing the model's
            ' cumulative-oil range and the same prediction start and end delegates.
            For Each ScenarioEntity As EntityInScenario In MyModelEntity.GetEditableScenarioEntities
                Dim myWellProperties As IProductionSource = CType(ScenarioEntity, IProductionSource)
                MinX = myWellProperties.ProductionModel.ModelCumOilLowerBound
                MaxX = myWellProperties.ProductionModel.ModelCumOilUpperBound
                '****** ADD OIL CUT LINE TO CHART
                Dim X2Y_function As AdjustableTeeChartLine.XtoYfunction
                If MyFutureUserSettings.UseOilCutInsteadOfWaterCutInDeclineChart Then
                    X2Y_function = AddressOf myWellProperties.ProductionModel.OilCutFromCumulative
                Else
                    X2Y_function = AddressOf myWellProperties.ProductionModel.WaterCutFromCumulative
                End If
                ' The local variable is reused for the WOR and GOR lines below. Later code reaches
                ' these lines only through AdjustableLines and their title prefixes.
                Dim tmpadjTeeLine As New AdjustableLineForInteractiveChart(Me, ScenarioEntity, X2Y_function, MinX, MaxX, 1, 1)
                ' Prediction start and end are delegates, so they are evaluated when the line
                ' needs them and not fixed at setup.
                tmpadjTeeLine.PredictionStart_X = AddressOf myWellProperties.CumOilAtPredStart
                tmpadjTeeLine.PredictionEnd_X = AddressOf myWellProperties.ProductionModel.CumulativeOilAtPredictionEnd

                If UseMetricUnits Then
                    ' Same X plot scaling as in AddLineFromOtherWellProperties. The cut's Y values
                    ' stay unscaled.
                    tmpadjTeeLine.FunctionXtoPlotMultiplier = 0.158987
                End If
                ' The cut title always carries the scenario name. WOR and GOR use "_Forecast"
                ' unless several scenarios are being edited. In every case the prefix before the
                ' underscore is what the update pass filters on.
                tmpadjTeeLine.Title = OilWaterCutSeriesPrefix & "_" & ScenarioEntity.ParentScenario.ScenarioName
                tmpadjTeeLine.FastLine.Color = OilWaterCutColor
                ' The points series is cast to CustomPoint to reach its pointer brush, so the
                ' draggable handles share the line's color.
                CType(tmpadjTeeLine.AdjustablePointsSeries, CustomPoint).Pointer.Brush.Color = OilWaterCutColor

                '********ADD WOR LINE TO CHART ******************
                X2Y_function = AddressOf myWellProperties.ProductionModel.WaterOilRatioFromCumulative
                tmpadjTeeLine = New AdjustableLineForInteractiveChart(Me, ScenarioEntity, X2Y_function, MinX, MaxX,
                            1, 1)
                tmpadjTeeLine.PredictionStart_X = AddressOf myWellProperties.CumOilAtPredStart
                tmpadjTeeLine.PredictionEnd_X = AddressOf myWellProperties.ProductionModel.CumulativeOilAtPredictionEnd

                If UseMetricUnits Then
                    tmpadjTeeLine.FunctionXtoPlotMultiplier = 0.158987
                End If
                With tmpadjTeeLine
                    ' Both the line and its adjustable-points series must be moved to the right
                    ' axis, or the handles would be drawn against the 0 to 1 cut scale.
                    .FastLine.VertAxis = VerticalAxis.Right
                    If EditingMultiScenarioRun Then
                        .Title = "WOR_" & ScenarioEntity.ParentScenario.ScenarioName
                    Else
                        .Title = "WOR_Forecast"
                    End If
                    .FastLine.Color = System.Drawing.Color.Purple
                End With
                ' Mirrors the right-axis assignment above for the handle series.
                CType(tmpadjTeeLine.AdjustablePointsSeries, Series).VertAxis = VerticalAxis.Right
                CType(tmpadjTeeLine.AdjustablePointsSeries, CustomPoint).Pointer.Brush.Color = System.Drawing.Color.Purple


                '********ADD GOR LINE TO CHART ******************
                X2Y_function = AddressOf myWellProperties.ProductionModel.PGORFromCumulativeOil
                tmpadjTeeLine = New AdjustableLineForInteractiveChart(Me, ScenarioEntity, X2Y_function, MinX, MaxX,
                            1, 1)
                tmpadjTeeLine.PredictionStart_X = AddressOf myWellProperties.CumOilAtPredStart
                tmpadjTeeLine.PredictionEnd_X = AddressOf myWellProperties.ProductionModel.CumulativeOilAtPredictionEnd

                ' Only the GOR line gets a Y multiplier in metric mode, because its values carry
                ' units. The cut and WOR are ratios and are left unscaled.
                If UseMetricUnits Then
                    tmpadjTeeLine.FunctionXtoPlotMultiplier = 0.158987
                    tmpadjTeeLine.FunctionYtoPlotMultiplier = 0.1781062562
                End If
                With tmpadjTeeLine
                    ' The GOR line also sits on the right axis, shared with WOR history and
                    ' forecast.
                    .FastLine.VertAxis = VerticalAxis.Right
                    If EditingMultiScenarioRun Then
                        .Title = "GOR_" & ScenarioEntity.ParentScenario.ScenarioName
                    Else
                        .Title = "GOR_Forecast"
                    End If
                    .FastLine.Color = FUTUREApplication.ChartColorForProductionGas
                End With
                ' The handle series goes to the right axis to match the GOR line.
                CType(tmpadjTeeLine.AdjustablePointsSeries, Series).VertAxis = VerticalAxis.Right
                CType(tmpadjTeeLine.AdjustablePointsSeries, CustomPoint).Pointer.Brush.Color = FUTUREApplication.ChartColorForProductionGas

            Next
        End If
    End Sub

    ''' <summary>
    ''' SetUpWorAxis must run after InitializeComponent, because it uses Chart1, which is created
    ''' there.
    ''' </summary>
    Friend Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        FormTools.ApplyOSFont(Me)
        SetUpWorAxis()
    End Sub
    Friend Overrides Sub SetFutureDefaultPropertiesToSeries(MySeries As Series)
        ' For example, 12345.6789 is shown as "12,345.679" and 0.5 as "0.5".
        MySeries.ValueFormat = "#,##0.###"
    End Sub

    ''' <summary>Updates Cums and decline parameters</summary>
    Public Overrides Sub UpdateCurveSetUp_DerivedClassSpecific()
        ' Non-aggregator only. Three passes, over the cut, WOR and GOR lines, rebuild each line's
        ' X range and adjustable points from its entity's current production model, then reapply
        ' the function. The adjustable-point indices used below (0 plateau start, 1 plateau end, 2
        ' far point, 3 secondary midpoint) come from the creation order in the decline branches.
        If NetworkType = 0 Then 'Not for aggregator
            Dim adjPointColor As Color

            ' Handle color for the cut line follows the same oil-cut/water-cut choice used when
            ' the lines were created.
            If MyFutureUserSettings.UseOilCutInsteadOfWaterCutInDeclineChart Then
                adjPointColor = FUTUREApplication.ChartColorForOil
            Else
                adjPointColor = Color.Blue
            End If

            For Each myAdjustableLineSeries As AdjustableLineForInteractiveChart In CutAdjustableLines
                Dim ScenarioEntity As EntityInScenario = myAdjustableLineSeries.ParentEntity
                Dim myWellProperties As IProductionSource = CType(ScenarioEntity, IProductionSource)
                With myWellProperties
                    Dim myProductionModel = .ProductionModel
                    ' Table models: existing points are always discarded and rebuilt from
                    ' AdjTable. The line is draggable only if the table is adjustable, and the X
                    ' range follows the model bounds only when the table has data.
                    If myProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Table Then
                        myAdjustableLineSeries.ClearAllAdjustablePoints()
                        myAdjustableLineSeries.AdjustablePointsEnabled = myProductionModel.TableIsAdjustable
                        With myProductionModel.Table
                            If Not .NoDataAvailable Then
                                myAdjustableLineSeries.Xminimum = .Parent.ModelCumOilLowerBound
                                myAdjustableLineSeries.Xmaximum = .Parent.ModelCumOilUpperBound
                            End If
                        End With
                        If myProductionModel.TableIsAdjustable Then
                            With myProductionModel.AdjTable
                                Dim X As Double
                                Dim PointForAdjustable As AdjustablePoint
                                Dim AdjPointFunctionXandYDelegate As AdjustablePoint.SubroutineToSetFunctionXandY
                                If MyFutureUserSettings.UseOilCutInsteadOfWaterCutInDeclineChart Then
                                    AdjPointFunctionXandYDelegate = AddressOf .MovePointsOnOilCutCumChart
                                Else
                                    AdjPointFunctionXandYDelegate = AddressOf .MovePointsOnBSWCumChart
                                End If
                                ' One handle per AdjTable X value. The first handle bounds Xmin,
                                ' and the one left in PointForAdjustable after the loop (the last)
                                ' bounds Xmax. With three values, point 0 sets Xmin and point 2
                                ' sets Xmax.
                                For I As Integer = 0 To .NumberOfAdjustablePoints - 1
                                    X = .AdjPt_XValues(I)
                                    PointForAdjustable = New AdjustablePoint(myAdjustableLineSeries, AdjPointFunctionXandYDelegate, X)
                                    If I = 0 Then
                                        myAdjustableLineSeries.AdjPointDeterminingXmin = PointForAdjustable
                                    End If
                                Next
                                ' With zero table points PointForAdjustable was never assigned, so
                                ' Xmax is tied only when at least one point exists.
                                If .NumberOfAdjustablePoints > 0 Then
                                    myAdjustableLineSeries.AdjPointDeterminingXmax = PointForAdjustable
                                End If
                            End With
                        End If
                    ElseIf .ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Decline Then
                        Dim X As Double
                        Dim PointForAdjustable As AdjustablePoint
                        ' With a rate decline on a liquid trend, the cut line has no handles, only
                        ' the model's cumulative range.
                        If .ProductionModel.OilWaterDeclineModel.LiquidCalculationType = DeclineModel_OilWater.LiquidCalculationTypes.RateDeclineWithLiquidTrend Then
                            myAdjustableLineSeries.ClearAllAdjustablePoints()
                            myAdjustableLineSeries.Xminimum = .ProductionModel.ModelCumOilLowerBound
                            myAdjustableLineSeries.Xmaximum = .ProductionModel.ModelCumOilUpperBound
                        Else
                            With myProductionModel.OilWaterDeclineModel.CutModel
                                ' First pass creates four handles in order: plateau start (bounds
                                ' Xmin), plateau end, the setup maximum cumulative (which also
                                ' becomes Xmaximum), and a secondary handle midway between the
                                ' last two. Later passes only move existing handles.
                                If myAdjustableLineSeries.AdjustablePoints.Count = 0 Then
                                    Dim AdjPointFunctionXandYDelegate As AdjustablePoint.SubroutineToSetFunctionXandY
                                    If MyFutureUserSettings.UseOilCutInsteadOfWaterCutInDeclineChart Then
                                        AdjPointFunctionXandYDelegate = AddressOf .MovePointsOnOilCutCumChart
                                    Else
                                        AdjPointFunctionXandYDelegate = AddressOf .MovePointsOnBSWCumChart
                                    End If
                                    PointForAdjustable = New AdjustablePoint(myAdjustableLineSeries, AdjPointFunctionXandYDelegate, .CumHydrocarbonAtPlateauStart)
                                    myAdjustableLineSeries.AdjPointDeterminingXmin = PointForAdjustable
                                    PointForAdjustable = New AdjustablePoint(myAdjustableLineSeries, AdjPointFunctionXandYDelegate, .CumHydrocarbonAtPlateauEnd)
                                    X = .ParentOilWaterDeclineModel.MaxCumOilForAdjPointSetup
                                    PointForAdjustable = New AdjustablePoint(myAdjustableLineSeries, AdjPointFunctionXandYDelegate, X)
                                    myAdjustableLineSeries.Xmaximum = X
                                    ' For example, plateau end at 100 and setup maximum at 300 put
                                    ' the secondary handle at 200.
                                    X = 0.5 * (myAdjustableLineSeries.AdjustablePoints(1).CurrentFunctionX + myAdjustableLineSeries.AdjustablePoints(2).CurrentFunctionX)
                                    PointForAdjustable = New AdjustablePoint(myAdjustableLineSeries, AdjPointFunctionXandYDelegate, X)
                                    PointForAdjustable.IsSecondary = True
                                Else


                                    ' Later passes re-anchor handles 0 and 1 to the current
                                    ' plateau and refresh Xmaximum, but keep handle 2 where the
                                    ' user left it unless it now lies left of the plateau end.
                                    myAdjustableLineSeries.AdjustablePoints(0).CurrentFunctionX = .CumHydrocarbonAtPlateauStart
                                    myAdjustableLineSeries.AdjustablePoints(1).CurrentFunctionX = .CumHydrocarbonAtPlateauEnd
                                    myAdjustableLineSeries.Xmaximum = .ParentOilWaterDeclineModel.MaxCumOilForAdjPointSetup
                                    ' Handle 2 is reset halfway between plateau end and an
                                    ' ultimate recovery: URwithCutOff when the cutoff is below the
                                    ' plateau slope, otherwise TechnicalUR. Plateau end 100 with a
                                    ' recovery of 500 gives 300.
                                    If myAdjustableLineSeries.AdjustablePoints(2).CurrentFunctionX < .CumHydrocarbonAtPlateauEnd Then
                                        'initial value of the 3rd adjustable point:
                                        If .CutOff < .dQ_dX_OnPlateau Then
                                            myAdjustableLineSeries.AdjustablePoints(2).CurrentFunctionX = 0.5 * (.CumHydrocarbonAtPlateauEnd + .URwithCutOff(.CutOff))
                                        Else
                                            myAdjustableLineSeries.AdjustablePoints(2).CurrentFunctionX = 0.5 * (.CumHydrocarbonAtPlateauEnd + .TechnicalUR)
                                        End If
                                    End If
                                End If
                                ' The secondary handle (index 3) is hidden for exponential or
                                ' harmonic equations, or when interactive decline is disabled,
                                ' since dragging it then has no effect to show. Or evaluates all
                                ' three conditions.
                                If .Equation = DeclineModel.DeclineEquation.ftExponential Or
                            .Equation = DeclineModel.DeclineEquation.ftHarmonic Or
                            ScenarioEntity.ParentModel.DisableInteractiveDecline_b Then
                                    CType(myAdjustableLineSeries.AdjustablePointsSeries, Series)(3).Color = Color.Transparent
                                Else
                                    CType(myAdjustableLineSeries.AdjustablePointsSeries, Series)(3).Color = FUTUREApplication.ShadeColor(adjPointColor, 0.75)
                                End If
                                ' Without a plateau, handle 1 is placed a tenth of the way from
                                ' handle 0 to handle 2: at 0 and 200 it goes to 20.
                                If Not .UsePlateau Then
                                    'hide second point, when we don't want to use plateau
                                    CType(myAdjustableLineSeries.AdjustablePointsSeries, Series)(1).Color = Drawing.Color.Transparent
                                    'make sure we are using the correct 2nd point of power-law decline if we have switched from plateau to no plateau.
                                    myAdjustableLineSeries.AdjustablePoints(1).CurrentFunctionX = 0.9 * (myAdjustableLineSeries.AdjustablePoints(0).CurrentFunctionX) +
                                                                    0.1 * (myAdjustableLineSeries.AdjustablePoints(2).CurrentFunctionX)
                                Else
                                    CType(myAdjustableLineSeries.AdjustablePointsSeries, Series)(1).Color = adjPointColor
                                End If
                            End With
                                ' Handles are enabled only under the automatic decline-fit option.
                                ' Otherwise the curve is shown but cannot be dragged.
                                If myProductionModel.DeclineFitOption = ProductionModel.DeclineFitOptions.Automatic Then
                                    myAdjustableLineSeries.AdjustablePointsEnabled = True
                                Else
                                    myAdjustableLineSeries.AdjustablePointsEnabled = False
                                End If
                        End If
                    Else
                        ' Any other model type leaves the cut line without handles.
                        myAdjustableLineSeries.ClearAllAdjustablePoints()
                    End If
                    ' Every model type records the model's settings summary on the line at the
                    ' moment its handles were defined.
                    myAdjustableLineSeries.ProductionModelSettingsSummaryAtTimeOfDefiningAdjustablePoints = myProductionModel.ProductionModelSettingsSummary
                    ' Runs last, after range and handles are set, so the curve is recomputed
                    ' against them.
                    myAdjustableLineSeries.ApplyFunction()
                End With
            Next
            ' Same structure as the cut pass, with these differences: the table X maximum sits
            ' 0.001 below the model bound, inactive scenarios are rebuilt each time, Xmax is tied
            ' to handle 2, and handle 2 is clamped against URwithCutOff.
            For Each WORAdjustableLine As AdjustableLineForInteractiveChart In WORAdjustableLines
                Dim ScenarioEntity As EntityInScenario = WORAdjustableLine.ParentEntity
                Dim myWellProperties As IProductionSource = CType(ScenarioEntity, IProductionSource)
                With myWellProperties
                    Dim myProductionModel = .ProductionModel
                    If myProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Table Then
                        WORAdjustableLine.ClearAllAdjustablePoints()
                        WORAdjustableLine.AdjustablePointsEnabled = myProductionModel.TableIsAdjustable
                        With myProductionModel.Table
                            If Not .NoDataAvailable Then
                                WORAdjustableLine.Xminimum = .Parent.ModelCumOilLowerBound
                                ' Kept 0.001 below the model's upper bound, unlike the cut and GOR
                                ' lines.
                                WORAdjustableLine.Xmaximum = .Parent.ModelCumOilUpperBound - 0.001
                            End If
                        End With
                        If myProductionModel.TableIsAdjustable Then
                            With myProductionModel.AdjTable
                                Dim X As Double
                                Dim PointForAdjustable As AdjustablePoint
                            ' Handles on this line are moved through the WOR-specific table
                            ' routine, not the cut ones.
                            Dim AdjPointFunctionXandYDelegate As AdjustablePoint.SubroutineToSetFunctionXandY = AddressOf .MovePointsOnWorCumChart
                                For I As Integer = 0 To .NumberOfAdjustablePoints - 1
                                X = .AdjPt_XValues(I)
                                    PointForAdjustable = New AdjustablePoint(WORAdjustableLine, AdjPointFunctionXandYDelegate, X)
                                    If I = 0 Then
                                        WORAdjustableLine.AdjPointDeterminingXmin = PointForAdjustable
                                    End If
                                Next
                                ' PointForAdjustable holds the last created handle here.
                                If .NumberOfAdjustablePoints > 0 Then 'Ensure that xmax gets defined, and that the adjustable line arrays are correctly dimensioned.
                                    WORAdjustableLine.AdjPointDeterminingXmax = PointForAdjustable
                                End If
                            End With
                        End If
                    ElseIf .ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Decline Then
                        Dim X As Double
                        Dim PointForAdjustable As AdjustablePoint
                        If .ProductionModel.OilWaterDeclineModel.LiquidCalculationType = DeclineModel_OilWater.LiquidCalculationTypes.RateDeclineWithLiquidTrend Then
                            WORAdjustableLine.ClearAllAdjustablePoints()
                            WORAdjustableLine.Xminimum = .ProductionModel.ModelCumOilLowerBound
                            WORAdjustableLine.Xmaximum = .ProductionModel.ModelCumOilUpperBound
                        Else
                            With myProductionModel.OilWaterDeclineModel.CutModel
                                ' For non-active scenarios the handles are cleared, so the
                                ' creation branch below rebuilds them from the model. Only the
                                ' active scenario keeps user-placed handles between updates.
                                If Not ScenarioEntity.ParentScenario.IsActiveScenario Then
                                    WORAdjustableLine.ClearAllAdjustablePoints()
                                End If
                                If WORAdjustableLine.AdjustablePoints.Count = 0 Then
                                    Dim AdjPointFunctionXandYDelegate As AdjustablePoint.SubroutineToSetFunctionXandY = AddressOf .MovePointsOnWorCumChart
                                    PointForAdjustable = New AdjustablePoint(WORAdjustableLine, AdjPointFunctionXandYDelegate, .CumHydrocarbonAtPlateauStart)
                                    WORAdjustableLine.AdjPointDeterminingXmin = PointForAdjustable
                                    PointForAdjustable = New AdjustablePoint(WORAdjustableLine, AdjPointFunctionXandYDelegate, .CumHydrocarbonAtPlateauEnd)
                                    X = .ParentOilWaterDeclineModel.MaxCumOilForAdjPointSetup
                                    PointForAdjustable = New AdjustablePoint(WORAdjustableLine, AdjPointFunctionXandYDelegate, X)
                                    ' Unlike the cut line, Xmax here is bound to handle 2 and not
                                    ' set as a fixed value.
                                    WORAdjustableLine.AdjPointDeterminingXmax = PointForAdjustable
                                    X = 0.5 * (WORAdjustableLine.AdjustablePoints(1).CurrentFunctionX + WORAdjustableLine.AdjustablePoints(2).CurrentFunctionX)
                                    PointForAdjustable = New AdjustablePoint(WORAdjustableLine, AdjPointFunctionXandYDelegate, X)
                                    PointForAdjustable.IsSecondary = True
                                Else
                                    WORAdjustableLine.AdjustablePoints(0).CurrentFunctionX = .CumHydrocarbonAtPlateauStart
                                    WORAdjustableLine.AdjustablePoints(1).CurrentFunctionX = .CumHydrocarbonAtPlateauEnd
                                    If WORAdjustableLine.AdjustablePoints(2).CurrentFunctionX < .CumHydrocarbonAtPlateauEnd Then
                                        'initial value of the 3rd adjustable point:
                                        If .CutOff < .dQ_dX_OnPlateau Then
                                            WORAdjustableLine.AdjustablePoints(2).CurrentFunctionX = 0.5 * (.CumHydrocarbonAtPlateauEnd + .URwithCutOff(.CutOff))
                                        Else
                                            WORAdjustableLine.AdjustablePoints(2).CurrentFunctionX = 0.5 * (.CumHydrocarbonAtPlateauEnd + .TechnicalUR)
                                        End If
                                    End If
                                    ' Handle 2 beyond the cutoff recovery goes back to the setup
                                    ' maximum. For example, with handle 2 at 600 and URwithCutOff
                                    ' at 500 it is reset.
                                    If WORAdjustableLine.AdjustablePoints(2).CurrentFunctionX > .URwithCutOff(.CutOff) Then
                                        WORAdjustableLine.AdjustablePoints(2).CurrentFunctionX = .ParentOilWaterDeclineModel.MaxCumOilForAdjPointSetup
                                    End If
                                End If
                                If .Equation = DeclineModel.DeclineEquation.ftExponential Or
                            .Equation = DeclineModel.DeclineEquation.ftHarmonic Or
                            ScenarioEntity.ParentModel.DisableInteractiveDecline_b Then
                                    ' Secondary handle hidden under the same conditions as on the
                                    ' cut line. Otherwise it is drawn in light pink.
                                    CType(WORAdjustableLine.AdjustablePointsSeries, Series)(3).Color = Color.Transparent
                                Else
                                    CType(WORAdjustableLine.AdjustablePointsSeries, Series)(3).Color = Color.LightPink
                                End If
                                If Not .UsePlateau Then
                                    'hide second point, when we don't want to use plateau
                                    CType(WORAdjustableLine.AdjustablePointsSeries, Series)(1).Color = Drawing.Color.Transparent
                                    'make sure we are using the correct 2nd point of power-law decline if we have switched from plateau to no plateau.
                                    WORAdjustableLine.AdjustablePoints(1).CurrentFunctionX = 0.9 * (WORAdjustableLine.AdjustablePoints(0).CurrentFunctionX) +
                                                                    0.1 * (WORAdjustableLine.AdjustablePoints(2).CurrentFunctionX)
                                Else
                                    ' With a plateau, handle 1 is shown in the WOR line's purple.
                                    CType(WORAdjustableLine.AdjustablePointsSeries, Series)(1).Color = Color.Purple
                                End If
                                ' Same rule as the cut line: draggable only under the automatic
                                ' decline fit.
                                If myProductionModel.DeclineFitOption = ProductionModel.DeclineFitOptions.Automatic Then
                                    WORAdjustableLine.AdjustablePointsEnabled = True
                                Else
                                    WORAdjustableLine.AdjustablePointsEnabled = False
                                End If
                            End With
                        End If
                    Else
                        WORAdjustableLine.ClearAllAdjustablePoints()
                    End If
                    WORAdjustableLine.ProductionModelSettingsSummaryAtTimeOfDefiningAdjustablePoints = myProductionModel.ProductionModelSettingsSummary
                    WORAdjustableLine.ApplyFunction()
                End With
            Next
            ' GOR handles are cleared first for every model type, so each pass recreates them. A
            ' model type other than Decline or Table leaves the line with no handles and its
            ' previous range.
            For Each GORAdjustableLine As AdjustableLineForInteractiveChart In GORAdjustableLines
                Dim ScenarioEntity As EntityInScenario = GORAdjustableLine.ParentEntity
                Dim myWellProperties As IProductionSource = CType(ScenarioEntity, IProductionSource)
                GORAdjustableLine.ClearAllAdjustablePoints()
                With myWellProperties.ProductionModel
                    Select Case .ProductionModelType
                        Case ProductionModel.ProductionModelTypes.Decline
                            ' With a GOR trend, two handles sit at plateau end and the setup
                            ' maximum cumulative, and the range spans plateau start to that
                            ' maximum. Both are moved through the decline model's GOR-trend
                            ' routine.
                            If .GasOptionWithDecline = ProductionModel.GasOptionsWithDecline.GorTrend Then
                                GORAdjustableLine.ClearAllAdjustablePoints()
                                Dim myOilWaterDeclineModel As DeclineModel_OilWater = myWellProperties.ProductionModel.OilWaterDeclineModel
                                With myOilWaterDeclineModel
                                    GORAdjustableLine.Xminimum = .PrimaryDeclineModel.CumHydrocarbonAtPlateauStart
                                    GORAdjustableLine.Xmaximum = .MaxCumOilForAdjPointSetup
                                    Dim MoveFunctionAndXYvalues As New AdjustablePoint.SubroutineToSetFunctionXandY(AddressOf .MoveGorTrendPointsOnGorCumChart)
                                    Dim MyAdjustablePoint As New AdjustablePoint(GORAdjustableLine, MoveFunctionAndXYvalues, .PrimaryDeclineModel.CumHydrocarbonAtPlateauEnd)
                                    MyAdjustablePoint.EnsureVisible()
                                    MyAdjustablePoint = New AdjustablePoint(GORAdjustableLine, MoveFunctionAndXYvalues, .MaxCumOilForAdjPointSetup)
                                    MyAdjustablePoint.EnsureVisible()
                                End With
                                ' GOR-trend handles are draggable only under the automatic decline
                                ' fit.
                                If myWellProperties.ProductionModel.DeclineFitOption = ProductionModel.DeclineFitOptions.Automatic Then
                                    GORAdjustableLine.AdjustablePointsEnabled = True
                                Else
                                    GORAdjustableLine.AdjustablePointsEnabled = False
                                End If
                            Else
                                ' Other gas options show the GOR curve without handles over the
                                ' model's cumulative bounds.
                                GORAdjustableLine.AdjustablePointsEnabled = False
                                GORAdjustableLine.Xminimum = .ModelCumOilLowerBound
                                GORAdjustableLine.Xmaximum = .ModelCumOilUpperBound

                            End If
                        Case ProductionModel.ProductionModelTypes.Table
                            ' Table models: same per-value handle pattern as the cut and WOR
                            ' passes, using the GOR move routine.
                            GORAdjustableLine.AdjustablePointsEnabled = .TableIsAdjustable
                            If .TableIsAdjustable Then
                                With .AdjTable
                                    Dim X As Double
                                    Dim PointForAdjustable As AdjustablePoint
                                Dim AdjPointFunctionXandYDelegate As AdjustablePoint.SubroutineToSetFunctionXandY = AddressOf .MovePointsOnGORCumOilChart
                                    For I As Integer = 0 To .NumberOfAdjustablePoints - 1
                                    X = .AdjPt_XValues(I)
                                        PointForAdjustable = New AdjustablePoint(GORAdjustableLine, AdjPointFunctionXandYDelegate, X)
                                        If I = 0 Then
                                            GORAdjustableLine.AdjPointDeterminingXmin = PointForAdjustable
                                        End If
                                    Next
                                    ' PointForAdjustable is the last handle created in the loop.
                                    If .NumberOfAdjustablePoints > 0 Then 'Ensure that xmax gets defined, and that the adjustable line arrays are correctly dimensioned.
                                        GORAdjustableLine.AdjPointDeterminingXmax = PointForAdjustable
                                    End If
                                End With
                            Else
                                ' A non-adjustable table with no data leaves the X range
                                ' unchanged.
                                If Not .Table.NoDataAvailable Then
                                    GORAdjustableLine.Xminimum = .ModelCumOilLowerBound
                                    GORAdjustableLine.Xmaximum = .ModelCumOilUpperBound
                                End If

                            End If
                    End Select
                End With
                ' Applied for every GOR line after its range and handles are settled.
                GORAdjustableLine.ApplyFunction()
            Next
        Else
            'aggregated model
        End If
    End Sub
    Protected Overrides Function GetSubHeaderText() As String
        ' The chart's subheader is the oil-parameter summary of DataProductionSource's production
        ' model.
        Return DataProductionSource.ProductionModel.OilParameterSummaryDisplayString

    End Function

End Class
