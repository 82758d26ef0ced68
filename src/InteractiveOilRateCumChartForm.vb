' Draws an interactive rate-versus-cumulative chart for one model entity and keeps its draggable
' decline or table curves in step with the entity's production model. For production networks it
' plots oil rate and liquid rate, both against cumulative oil; for any other network type it plots
' water or gas injection rate against cumulative injection. SetUpCurvesAndAxes builds the axes,
' the history and well-test point series and one adjustable line per editable scenario entity,
' collecting those lines in two lists. UpdateCurveSetUp_DerivedClassSpecific then walks those
' lists to rebuild each line's adjustable points and x range from its entity's current model, so
' it must run after the set-up has filled them. AddLineFromOtherWellProperties adds a grey,
' non-draggable reference curve taken from another well.
Imports MathNet.Numerics
Imports Steema.TeeChart
Imports Steema.TeeChart.Tools

''' <summary>
''' Form that owns the rate-versus-cumulative chart; the base class supplies Chart1, the model
''' entity, the network type and the unit settings used throughout.
''' </summary>
Friend Class InteractiveOilRateCumChartForm

    ''' <summary>
    ''' Adjustable lines for the main phase: oil lines in production mode, water or gas injection
    ''' lines otherwise. Filled by SetUpCurvesAndAxes and read back by
    ''' UpdateCurveSetUp_DerivedClassSpecific.
    ''' </summary>
    Private MainPhaseAdjustableLines As New List(Of AdjustableLineForInteractiveChart)
    ''' <summary>
    ''' Liquid-rate lines, one per scenario entity; only the production branch adds to this list, so
    ''' it stays empty for injection networks.
    ''' </summary>
    Private LiquidAdjustableLines As New List(Of AdjustableLineForInteractiveChart)

    ''' <summary>
    ''' Builds a read-only curve of another well's oil rate against cumulative oil, spanning that
    ''' well's model cumulative-oil bounds.
    ''' </summary>
    Protected Overrides Function AddLineFromOtherWellProperties(ByVal FromWellProps As WellProperties) As AdjustableTeeChartLine
        With FromWellProps
            Dim xMin, xMax As Double
            xMin = .ProductionModel.ModelCumOilLowerBound
            xMax = .ProductionModel.ModelCumOilUpperBound
            ' The delegate is bound to the other well's own production model instance, so the
            ' curve is computed from that model and not from the entity this form edits.
            Dim X2Y As New AdjustableTeeChartLine.XtoYfunction(AddressOf .ProductionModel.ChartOilRateFromCumulative)
            Dim GasAdjLine As New AdjustableTeeChartLine(Me.Chart1, X2Y, xMin, xMax)
            ' Sets the lower bound constant of the function range just above zero.
            GasAdjLine.FunctionRangeLowerBound.ConstantValue = 0.0001
            If UseMetricUnits Then
                ' In metric mode x and y are scaled by the same factor, so the plot matches the
                ' metric history points.
                GasAdjLine.FunctionXtoPlotMultiplier = 0.158987
                GasAdjLine.FunctionYtoPlotMultiplier = 0.158987
            End If
            GasAdjLine.Title = "Oil_" & FromWellProps.Name
            With GasAdjLine
                .FastLine.Color = Color.Gray
                .FastLine.Legend.Visible = False
                ' Reference curves are grey, hidden from the legend and not draggable, which keeps
                ' them apart from the editable scenario lines.
                .AdjustablePointsEnabled = False
            End With
            ' Called only after bounds, multipliers and styling are set, so the curve is computed
            ' with the final settings.
            GasAdjLine.ApplyFunction()
            AddLineFromOtherWellProperties = GasAdjLine
        End With
    End Function

    ''' <summary>
    ''' Injection counterpart of SetUpCurvesAndAxes, reached for every network type other than
    ''' production; the lines it creates go into MainPhaseAdjustableLines only.
    ''' </summary>
    Private Sub SetUpCurvesAndAxes_Injection()
        Dim xMin, xMax As Double
        Dim Phase As String
        Dim Color As Color
        ' Only water injection is treated as water; every other injection network type is labelled
        ' and coloured as gas.
        If NetworkType = Network.NetworkTypeList.ftWaterInjection Then
            Phase = "Water"
            Color = MyFutureUserSettings.ColorForWaterInjection
        Else
            Phase = "Gas"
            Color = FUTUREApplication.ChartColorForInjectionGas
        End If

        With Me.Chart1.Axes
            ' Only the exact unit name "Field" gives stb captions; any other value gives sm3
            ' captions.
            If MyModelEntity.ParentModel.Units = "Field" Then
                If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                    .Left.Title.Caption = Phase & " Injection Rate (stb per calender day)"
                Else
                    .Left.Title.Caption = Phase & " Injection Rate (stb per operating day)"
                End If
                .Bottom.Title.Caption = "Cumulative " & Phase & " Injection (stb)"
            Else
                If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                    .Left.Title.Caption = Phase & " Injection Rate (sm3 per calender day)"
                Else
                    .Left.Title.Caption = Phase & " Injection Rate (sm3 per operating day)"
                End If
                .Bottom.Title.Caption = "Cumulative " & Phase & " Injection (sm3)"
            End If
        End With

        Me.ChartShortName = "Injection rate vs cum."
        ' History points are added only when the historical profile reports data.
        If Not MyModelEntityWithForecastProfile.HistoricalProductionProfile.NoDataFound Then
            'History points
            Dim HistPtSeries As New Steema.TeeChart.Styles.Points(Me.Chart1.Chart)
            With HistPtSeries
                .Title = Phase & "Injection_History"
                .Color = Color
                With .Pointer
                    .Style = Steema.TeeChart.Styles.PointerStyles.DiagCross
                    ' Integer division halves the default marker size, rounding down; a size of 5
                    ' becomes 2.
                    .HorizSize = .HorizSize \ 2
                    .VertSize = .VertSize \ 2
                    .Pen.Color = Color
                    .Pen.Width = 2
                End With
                Dim ProdProfile As DatabaseProductionProfile.RateAndCumulativeArray
                If NetworkType = Network.NetworkTypeList.ftWaterInjection Then
                    ProdProfile = MyModelEntityWithForecastProfile.HistoricalProductionProfile.InjectionWater
                Else
                    ProdProfile = MyModelEntityWithForecastProfile.HistoricalProductionProfile.InjectionGas
                End If

                ' Field units use the plain cumulative and rate getters, other units the _Metric
                ' getters; the per-calendar-day option picks which rate getter is used.
                With ProdProfile
                    If MyModelEntity.ParentModel.Units = "Field" Then
                        If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                            HistPtSeries.Add(.GetCumArray(False), .GetArray_RatePerCalendarDay(False), False)
                        Else
                            HistPtSeries.Add(.GetCumArray(False), .GetArray_RatePerProductionDay(False), False)
                        End If
                    Else
                        If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                            HistPtSeries.Add(.GetArray_Cumulative_Metric, .GetArray_RatePerCalendarDay_Metric(False), False)
                        Else
                            HistPtSeries.Add(.GetArray_Cumulative_Metric, .GetArray_RatePerProductionDay_Metric(False), False)
                        End If
                    End If
                End With
            End With
        End If

        'Well test points
        If TypeOf MyModelEntity Is Well And MyModelEntity.ParentModel.ShowWellTestsInDeclineCharts Then
            ' Test points are drawn only for Well entities, only when the model turns on well
            ' tests in decline charts, and only when the test profile has data.
            If Not MyModelEntity.AsWellSegment.WellTestProfile.NoDataFound Then
                'Test points
                Dim HistPtSeries As New Steema.TeeChart.Styles.Points(Me.Chart1.Chart)

                With HistPtSeries
                    .Title = Phase & "Injection_Test"
                    .Color = Color
                    With .Pointer
                        .Style = Steema.TeeChart.Styles.PointerStyles.Circle
                        .HorizSize = 2
                        .VertSize = 2
                        .Pen.Color = Color
                    End With
                    Dim ProdProfile As DatabaseProductionProfile.RateAndCumulativeArray
                    If NetworkType = Network.NetworkTypeList.ftWaterInjection Then
                        ProdProfile = MyModelEntity.AsWellSegment.WellTestProfile.InjectionWater
                    Else
                        ProdProfile = MyModelEntity.AsWellSegment.WellTestProfile.InjectionGas
                    End If

                    With ProdProfile
                        If MyModelEntity.ParentModel.Units = "Field" Then
                            If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                                HistPtSeries.Add(.GetCumArray(False), .GetArray_RatePerCalendarDay(False), False)
                            Else
                                HistPtSeries.Add(.GetCumArray(False), .GetArray_RatePerProductionDay(False), False)
                            End If
                        Else
                            If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                                HistPtSeries.Add(.GetArray_Cumulative_Metric, .GetArray_RatePerCalendarDay_Metric(False), False)
                            Else
                                HistPtSeries.Add(.GetArray_Cumulative_Metric, .GetArray_RatePerProductionDay_Metric(False), False)
                            End If
                        End If
                    End With
                End With
            End If
        End If

        ' Runs after the history and test series exist and before any scenario line is created.
        Me.SetUpPredictionStartAndEndPointSeries(False)

        ' Each editable scenario entity gets one injection line; the assignment on the next lines
        ' needs the entity to be convertible to IProductionSource.
        For Each ScenarioEntity As EntityInScenario In MyModelEntity.GetEditableScenarioEntities
            Dim Well As IProductionSource
            Well = ScenarioEntity
            ' Table models with a properly specified table take the x range straight from the
            ' table's cumulative injection bounds for the current phase.
            If Well.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Table Then
                If Not Well.ProductionModel.Table.NotProperlySpecified Then
                    If NetworkType = Network.NetworkTypeList.ftWaterInjection Then
                        xMin = Well.ProductionModel.Table.CumInjWaterLowerBound
                        xMax = Well.ProductionModel.Table.CumInjWaterUpperBound
                    Else
                        xMin = Well.ProductionModel.Table.CumInjGasLowerBound
                        xMax = Well.ProductionModel.Table.CumInjGasUpperBound
                    End If
                End If
            Else
                ' For other model types the range runs from cumulative injection at prediction
                ' start to that value plus the injection if the rate at xMin held for the whole
                ' span from model start to the end of the last time step. Example: xMin 1,000,000,
                ' span 3,650 days, rate 500 gives xMax 2,825,000.
                Dim TotalTime As TimeSpan = Me.MyModelEntity.ParentModel.TimeSteps.Specifications.Last.EndDate - MyModelEntity.ParentModel.StartDate
                If NetworkType = Network.NetworkTypeList.ftWaterInjection Then
                    xMin = Well.CumWaterInjAtPredStart
                    xMax = xMin + TotalTime.TotalDays * Well.ProductionModel.ChartInjectionWaterRateFromCumulative(xMin)
                Else
                    xMin = Well.CumGasInjAtPredStart
                    xMax = xMin + TotalTime.TotalDays * Well.ProductionModel.ChartInjectionGasRateFromCumulative(xMin)
                End If
            End If

            Dim AdjLine As AdjustableLineForInteractiveChart
            If NetworkType = Network.NetworkTypeList.ftWaterInjection Then
                ' The delegate is bound to this scenario entity's production model, so each line
                ' follows its own scenario's injection function.
                Dim X2Y As New AdjustableTeeChartLine.XtoYfunction(AddressOf Well.ProductionModel.ChartInjectionWaterRateFromCumulative)
                AdjLine = New AdjustableLineForInteractiveChart(Me, ScenarioEntity, X2Y, xMin, xMax)
                AdjLine.FunctionRangeLowerBound.ConstantValue = 0.0001
            Else
                Dim X2Y As New AdjustableTeeChartLine.XtoYfunction(AddressOf Well.ProductionModel.ChartInjectionGasRateFromCumulative)
                AdjLine = New AdjustableLineForInteractiveChart(Me, ScenarioEntity, X2Y, xMin, xMax)
                AdjLine.FunctionRangeLowerBound.ConstantValue = 0.0001
            End If
            If Me.UseMetricUnits Then
                If NetworkType = Network.NetworkTypeList.ftWaterInjection Then
                    AdjLine.FunctionXtoPlotMultiplier = 0.158987
                    AdjLine.FunctionYtoPlotMultiplier = 0.158987
                Else
                    ' Gas lines use a different scaling factor from water lines, again applied
                    ' equally to x and y.
                    AdjLine.FunctionXtoPlotMultiplier = 0.02831657936
                    AdjLine.FunctionYtoPlotMultiplier = 0.02831657936
                End If
            End If
            AdjLine.Title = Phase & "Injection_" & ScenarioEntity.ParentScenario.ScenarioName

            AdjLine.FastLine.Color = Color
            AdjLine.AdjustablePointsSeries.Pointer.Brush.Color = Color
            ' Stored so UpdateCurveSetUp_DerivedClassSpecific can add this line's adjustable
            ' points later.
            MainPhaseAdjustableLines.Add(AdjLine)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the whole chart set-up; every non-production network is sent to the injection
    ''' routine.
    ''' </summary>
    Public Overrides Sub SetUpCurvesAndAxes()
        ' Both lists are emptied first, so repeated set-ups don't leave older lines in the lists
        ' that the update method walks.
        MainPhaseAdjustableLines.Clear()
        LiquidAdjustableLines.Clear()

        If NetworkType <> Network.NetworkTypeList.ftProduction Then
            SetUpCurvesAndAxes_Injection()
            Exit Sub
        End If

        With Me.Chart1.Axes
            If MyModelEntity.ParentModel.Units = "Field" Then
                If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                    .Left.Title.Caption = "Oil rate (stb per calender day)"
                Else
                    .Left.Title.Caption = "Oil rate (stb per operating day)"
                End If
                .Bottom.Title.Caption = "Cumulative oil (stb)"
            Else
                If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                    .Left.Title.Caption = "Oil rate (sm3 per calender day)"
                Else
                    .Left.Title.Caption = "Oil rate (sm3 per operating day)"
                End If
                .Bottom.Title.Caption = "Cumulative oil (sm3)"
            End If
        End With

        ' History points and the liquid and well-count series below are built only when the
        ' historical profile has data.
        Me.ChartShortName = "Oil rate vs cum."
        If Not MyModelEntityWithForecastProfile.HistoricalProductionProfile.NoDataFound Then
            'History points
            Dim HistPtSeries As New Steema.TeeChart.Styles.Points(Me.Chart1.Chart)

            With HistPtSeries
                .Title = "Oil_History"
                .Color = FUTUREApplication.ChartColorForOil
                With .Pointer
                    .Style = Styles.PointerStyles.DiagCross
                    .HorizSize = .HorizSize \ 2
                    .VertSize = .VertSize \ 2
                    .Pen.Color = FUTUREApplication.ChartColorForOil
                    .Pen.Width = 2
                End With
                ' The history oil points use the same unit and per-day choices as the injection
                ' points: cumulative oil on x, oil rate on y.
                Dim ProdProfile = MyModelEntityWithForecastProfile.HistoricalProductionProfile.Oil

                With ProdProfile
                    If MyModelEntity.ParentModel.Units = "Field" Then
                        If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                            HistPtSeries.Add(.GetCumArray(False), .GetArray_RatePerCalendarDay(False), False)
                        Else
                            HistPtSeries.Add(.GetCumArray(False), .GetArray_RatePerProductionDay(False), False)
                        End If
                    Else
                        If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                            HistPtSeries.Add(.GetArray_Cumulative_Metric, .GetArray_RatePerCalendarDay_Metric(False), False)
                        Else
                            HistPtSeries.Add(.GetArray_Cumulative_Metric, .GetArray_RatePerProductionDay_Metric(False), False)
                        End If
                    End If
                End With
            End With

            '#Liquid line
            'History points
            HistPtSeries = New Steema.TeeChart.Styles.Points(Me.Chart1.Chart)
            ' Liquid history points take x from the oil cumulative and y from the liquid rate, so
            ' both curves share the cumulative-oil axis.
            With HistPtSeries
                .Title = "Liquid_History"
                .Color = Color.Purple
                With .Pointer
                    .Style = Styles.PointerStyles.DiagCross
                    .HorizSize = .HorizSize \ 2
                    .VertSize = .VertSize \ 2
                    .Pen.Color = Color.Purple
                    .Pen.Width = 2
                End With

                Dim ProdProfile = MyModelEntityWithForecastProfile.HistoricalProductionProfile

                With ProdProfile
                    If MyModelEntity.ParentModel.Units = "Field" Then
                        If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                            HistPtSeries.Add(.Oil.GetCumArray(False), .Liquid.GetArray_RatePerCalendarDay(False), False)
                        Else
                            HistPtSeries.Add(.Oil.GetCumArray(False), .Liquid.GetArray_RatePerProductionDay(False), False)
                        End If
                    Else
                        If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                            HistPtSeries.Add(.Oil.GetArray_Cumulative_Metric, .Liquid.GetArray_RatePerCalendarDay_Metric(False), False)
                        Else
                            HistPtSeries.Add(.Oil.GetArray_Cumulative_Metric, .Liquid.GetArray_RatePerProductionDay_Metric(False), False)
                        End If
                    End If
                End With


                With MyModelEntityWithForecastProfile.HistoricalProductionProfile

                    ' Get Producing Well Counts
                    Me.Chart1.Axes.Right.Grid.Visible = False

                    ' Show wells count
                    Dim ProdingwellMax As Double
                    ' With a maximum producing well count of 0 or 1 no count series is drawn and
                    ' the right-axis title is hidden; a history that peaks at 3 wells gets the
                    ' black series.
                    ProdingwellMax = MaxInArray(.ProducingWells)
                    If ProdingwellMax = 0 Or ProdingwellMax = 1 Then
                        Me.Chart1.Axes.Right.Title.Visible = False
                    Else
                        Dim HistProdwellsSeries As New Styles.FastLine(Chart1.Chart)
                        With HistProdwellsSeries
                            .Title = "ProdWells_History"
                            With .LinePen
                                .Color = Color.Black
                                .Width = 1
                            End With
                            ' The count series is plotted against the right axis, so its scale
                            ' stays separate from the rates on the left axis.
                            .VertAxis = Styles.VerticalAxis.Right
                        End With
                        ' The unit choice is passed as an argument here: True for any unit name
                        ' other than "Field". The point series above instead always pass False and
                        ' switch to the _Metric getters.
                        HistProdwellsSeries.Add(.Oil.GetCumArray(ParentModel.Units <> "Field"), .ProducingWells, False)
                        Me.Chart1.Axes.Right.Title.Visible = True
                        Me.Chart1.Axes.Right.Title.Caption = "Producing well count"
                    End If
                End With

            End With
        End If

        'Well test points
        If TypeOf MyModelEntity Is Well And MyModelEntity.ParentModel.ShowWellTestsInDeclineCharts Then
            ' Well-test points follow the same conditions as in the injection routine, with one
            ' oil series and one liquid series.
            If Not MyModelEntity.AsWellSegment.WellTestProfile.NoDataFound Then

                'Oil line
                'Test points
                Dim HistPtSeries As New Steema.TeeChart.Styles.Points(Me.Chart1.Chart)
                With HistPtSeries
                    .Title = "Oil_Test"
                    .Color = FUTUREApplication.ChartColorForOil
                    With .Pointer
                        .Style = Styles.PointerStyles.Circle
                        .HorizSize = 2
                        .VertSize = 2
                        .Pen.Color = FUTUREApplication.ChartColorForOil
                    End With
                    Dim ProdProfile = MyModelEntity.AsWellSegment.WellTestProfile.Oil

                    With ProdProfile
                        If MyModelEntity.ParentModel.Units = "Field" Then
                            If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                                HistPtSeries.Add(.GetCumArray(False), .GetArray_RatePerCalendarDay(False), False)
                            Else
                                HistPtSeries.Add(.GetCumArray(False), .GetArray_RatePerProductionDay(False), False)
                            End If
                        Else
                            If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                                HistPtSeries.Add(.GetArray_Cumulative_Metric, .GetArray_RatePerCalendarDay_Metric(False), False)
                            Else
                                HistPtSeries.Add(.GetArray_Cumulative_Metric, .GetArray_RatePerProductionDay_Metric(False), False)
                            End If
                        End If
                    End With
                End With

                'Liquid line
                'Test points
                HistPtSeries = New Steema.TeeChart.Styles.Points(Me.Chart1.Chart)
                ' Like the liquid history series, test liquid rates are plotted against test
                ' cumulative oil.
                With HistPtSeries
                    .Title = "Liquid_Test"
                    .Color = Color.Purple
                    With .Pointer
                        .Style = Styles.PointerStyles.Circle
                        .HorizSize = 2
                        .VertSize = 2
                        .Pen.Color = Color.Purple
                    End With

                    Dim ProdProfile = MyModelEntity.AsWellSegment.WellTestProfile

                    With ProdProfile
                        If MyModelEntity.ParentModel.Units = "Field" Then
                            If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                                HistPtSeries.Add(.Oil.GetCumArray(False), .Liquid.GetArray_RatePerCalendarDay(False), False)
                            Else
                                HistPtSeries.Add(.Oil.GetCumArray(False), .Liquid.GetArray_RatePerProductionDay(False), False)
                            End If
                        Else
                            If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                                HistPtSeries.Add(.Oil.GetArray_Cumulative_Metric, .Liquid.GetArray_RatePerCalendarDay_Metric(False), False)
                            Else
                                HistPtSeries.Add(.Oil.GetArray_Cumulative_Metric, .Liquid.GetArray_RatePerProductionDay_Metric(False), False)
                            End If
                        End If
                    End With
                End With
            End If
        End If

        ' Runs after all point series are added and before the scenario lines are created,
        ' matching the order in the injection routine.
        Me.SetUpPredictionStartAndEndPointSeries(False)

        ' Each editable scenario entity gets an oil line and a liquid line over the same
        ' cumulative-oil range from its production model.
        For Each ScenarioEntity As EntityInScenario In MyModelEntity.GetEditableScenarioEntities
            Dim Well As IProductionSource
            Well = ScenarioEntity
            Dim xMin, xMax As Double
            xMin = Well.ProductionModel.ModelCumOilLowerBound
            xMax = Well.ProductionModel.ModelCumOilUpperBound

            'Oil line
            Dim X2Y As New AdjustableTeeChartLine.XtoYfunction(AddressOf Well.ProductionModel.ChartOilRateFromCumulative)

            Dim AdjLine As New AdjustableLineForInteractiveChart(Me, ScenarioEntity, X2Y, xMin, xMax)
            ' Only production lines get prediction start and end delegates; the injection routine
            ' sets neither.
            AdjLine.PredictionStart_X = AddressOf Well.CumOilAtPredStart
            AdjLine.PredictionEnd_X = AddressOf Well.ProductionModel.CumulativeOilAtPredictionEnd

            ' Same small positive lower bound as on the other lines.
            AdjLine.FunctionRangeLowerBound.ConstantValue = 0.0001
            If Me.UseMetricUnits Then
                AdjLine.FunctionXtoPlotMultiplier = 0.158987
                AdjLine.FunctionYtoPlotMultiplier = 0.158987
            End If
            AdjLine.Title = "Oil_" & ScenarioEntity.ParentScenario.ScenarioName
            With AdjLine
                .FastLine.Color = FUTUREApplication.ChartColorForOil
                .AdjustablePointsSeries.Pointer.Brush.Color = FUTUREApplication.ChartColorForOil
            End With

            ' The oil line goes into the main-phase list, where its adjustable points are built by
            ' the update method.
            MainPhaseAdjustableLines.Add(AdjLine)

            '#Liquid line
            X2Y = New AdjustableTeeChartLine.XtoYfunction(AddressOf Well.ProductionModel.ChartLiquidRateFromCumulativeOil)
            ' The delegate variable is reused for the liquid function, which is also keyed on
            ' cumulative oil, so xMin and xMax are shared with the oil line.
            AdjLine = New AdjustableLineForInteractiveChart(Me, ScenarioEntity, X2Y, xMin, xMax)
            AdjLine.PredictionStart_X = AddressOf Well.CumOilAtPredStart
            AdjLine.PredictionEnd_X = AddressOf Well.ProductionModel.CumulativeOilAtPredictionEnd

            AdjLine.FunctionRangeLowerBound.ConstantValue = 0.0001
            If Me.UseMetricUnits Then
                AdjLine.FunctionXtoPlotMultiplier = 0.158987
                AdjLine.FunctionYtoPlotMultiplier = 0.158987
            End If
            AdjLine.Title = "Liquid_" & ScenarioEntity.ParentScenario.ScenarioName
            With AdjLine
                .FastLine.Color = Color.Purple
                .AdjustablePointsSeries.Pointer.Brush.Color = Color.Purple
            End With

            ' Stored in the liquid list, which the update method handles with its own rules.
            LiquidAdjustableLines.Add(AdjLine)
        Next
    End Sub

    Friend Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Applied after InitializeComponent so that the designer-created controls already exist.
        FormTools.ApplyOSFont(Me)

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Rebuilds the adjustable points and x range of every line from its entity's current
    ''' production model, then recomputes each curve. It depends on SetUpCurvesAndAxes having filled
    ''' the two lists.
    ''' </summary>
    Public Overrides Sub UpdateCurveSetUp_DerivedClassSpecific()
        For Each AdjLine In MainPhaseAdjustableLines
            Dim Well As IProductionSource
            ' ParentEntity is the scenario entity given to the line's constructor, converted back
            ' to IProductionSource.
            Well = AdjLine.ParentEntity
            With Well.ProductionModel
                ' Table models: points are rebuilt from scratch and are draggable only when the
                ' model says its table is adjustable.
                If .ProductionModelType = ProductionModel.ProductionModelTypes.Table Then
                    AdjLine.ClearAllAdjustablePoints()
                    AdjLine.AdjustablePointsEnabled = .TableIsAdjustable
                    If Not .Table.NoDataAvailable Then
                        If NetworkType = Network.NetworkTypeList.ftProduction Then
                            If .Table.IndexVariable = TableIndexVariables.ftOil Then
                                AdjLine.Xminimum = .ModelCumOilLowerBound
                            Else
                                AdjLine.Xminimum = .ModelCumOilLowerBound
                            End If
                            AdjLine.Xmaximum = .ModelCumOilUpperBound
                        ElseIf NetworkType = Network.NetworkTypeList.ftWaterInjection Then
                            AdjLine.Xminimum = .Table.CumInjWaterLowerBound
                            AdjLine.Xmaximum = .Table.CumInjWaterUpperBound
                        ElseIf NetworkType = Network.NetworkTypeList.ftGasInjection Then
                            AdjLine.Xminimum = .Table.CumInjGasLowerBound
                            AdjLine.Xmaximum = .Table.CumInjGasUpperBound
                        End If
                    End If
                    If .TableIsAdjustable Then
                        With .AdjTable
                            ' Production lines drag oil points and all other network types drag
                            ' injection points, both through the adjustable table.
                            Dim Sub2use As AdjustablePoint.SubroutineToSetFunctionXandY
                            If NetworkType = Network.NetworkTypeList.ftProduction Then
                                Sub2use = AddressOf .MoveOilPointsOnRateCumChart
                            Else
                                Sub2use = AddressOf .MoveInjectionPointsOnRateCumChart
                            End If
                            Dim i As Integer
                            Dim RateCumPoint As AdjustablePoint
                            ' One point per table x value. The first point created sets Xmin;
                            ' after the loop RateCumPoint holds the last one, which sets Xmax.
                            ' With no table points neither of these is set.
                            For i = 0 To .NumberOfAdjustablePoints - 1
                                Dim X As Double
                                X = .AdjPt_XValues(i)
                                RateCumPoint = New AdjustablePoint(AdjLine, Sub2use, X)
                                If i = 0 Then
                                    AdjLine.AdjPointDeterminingXmin = RateCumPoint
                                End If
                            Next
                            If .NumberOfAdjustablePoints > 0 Then
                                AdjLine.AdjPointDeterminingXmax = RateCumPoint
                            End If
                        End With
                    End If
                ElseIf .ProductionModelType = ProductionModel.ProductionModelTypes.Decline Then

                    ' This order matters. A fit by hand enables dragging first, then the check on
                    ' the liquid calculation type below can still switch it off.
                    If .DeclineFitOption = ProductionModel.DeclineFitOptions.Automatic Then
                        AdjLine.AdjustablePointsEnabled = True
                    Else
                        AdjLine.AdjustablePointsEnabled = False
                    End If

                    Dim PrimaryDecline As DeclineModel
                    ' Any liquid calculation type other than oil-rate-independent-of-cut makes the
                    ' rate model primary. The independent case uses the cut model and turns
                    ' dragging off whatever the fit option.
                    If (Well.ProductionModel.OilWaterDeclineModel.LiquidCalculationType <> DeclineModel_OilWater.LiquidCalculationTypes.OilRateIndependentOfLiquidCut) Then
                        PrimaryDecline = Well.ProductionModel.OilWaterDeclineModel.RateModel
                    Else
                        PrimaryDecline = Well.ProductionModel.OilWaterDeclineModel.CutModel
                        AdjLine.AdjustablePointsEnabled = False
                    End If

                    With .OilWaterDeclineModel
                        Dim P As AdjustablePoint
                        ' Decline points are created only on the first update; later updates move
                        ' the existing points. The later code reads them back by position: 0
                        ' plateau start, 1 plateau end, 2 decline point, 3 secondary point.
                        If AdjLine.AdjustablePoints.Count = 0 Then
                            Dim MoveSub As AdjustablePoint.SubroutineToSetFunctionXandY
                            MoveSub = AddressOf .MovePointsOnRateCumChart
                            P = New AdjustablePoint(AdjLine, MoveSub, PrimaryDecline.CumHydrocarbonAtPlateauStart)
                            AdjLine.AdjPointDeterminingXmin = P
                            P = New AdjustablePoint(AdjLine, MoveSub, PrimaryDecline.CumHydrocarbonAtPlateauEnd)

                            Dim X As Double
                            ' The third point goes 80% of the way from the end of history toward
                            ' the ultimate recovery at cut-off. Example: plateau end 100,000,
                            ' cumulative at prediction start 150,000, UR 400,000 gives 350,000; a
                            ' UR of 100,000 would give 110,000, below 150,000, so it becomes
                            ' 150,001.
                            Dim History_End_X As Double = Max(PrimaryDecline.CumHydrocarbonAtPlateauEnd, DataProductionSource.CumOilAtPredStart)
                            X = 0.2 * History_End_X + 0.8 * PrimaryDecline.URwithCutOff(PrimaryDecline.CutOff)
                            If X < History_End_X Then
                                X = History_End_X + 1
                            End If
                            P = New AdjustablePoint(AdjLine, MoveSub, X)
                            ' The secondary point sits 40% of the way from plateau end to UR at
                            ' cut-off. Example: 100,000 and 400,000 give 220,000; a result below
                            ' plateau end is put 0.5 past it.
                            X = 0.6 * PrimaryDecline.CumHydrocarbonAtPlateauEnd + 0.4 * PrimaryDecline.URwithCutOff(PrimaryDecline.CutOff)
                            If X < PrimaryDecline.CumHydrocarbonAtPlateauEnd Then
                                X = PrimaryDecline.CumHydrocarbonAtPlateauEnd + 0.5
                            End If
                            MoveSub = AddressOf .MovePointsOnRateCumChart
                            P = New AdjustablePoint(AdjLine, MoveSub, X)
                            P.IsSecondary = True
                        Else
                            ' Points 0 and 1 always follow the plateau limits, and the line's
                            ' Xmaximum becomes the UR at cut-off.
                            With PrimaryDecline
                                'Move first points for decline curve
                                AdjLine.AdjustablePoints(0).CurrentFunctionX = .CumHydrocarbonAtPlateauStart
                                AdjLine.AdjustablePoints(1).CurrentFunctionX = .CumHydrocarbonAtPlateauEnd

                                AdjLine.Xmaximum = .URwithCutOff(.CutOff)
                                ' Point 2 moves only if it has fallen behind plateau end. It goes
                                ' midway to the UR at cut-off when the cut-off is below the
                                ' plateau slope, or otherwise midway to the technical UR; for
                                ' example, plateau end 100,000 and target 300,000 give 200,000.
                                If AdjLine.AdjustablePoints(2).CurrentFunctionX < .CumHydrocarbonAtPlateauEnd Then
                                    If .CutOff < .dQ_dX_OnPlateau Then
                                        AdjLine.AdjustablePoints(2).CurrentFunctionX = 0.5 * (.CumHydrocarbonAtPlateauEnd + .URwithCutOff(.CutOff))
                                    Else
                                        AdjLine.AdjustablePoints(2).CurrentFunctionX = 0.5 * (.CumHydrocarbonAtPlateauEnd + .TechnicalUR)
                                    End If
                                End If
                            End With
                        End If

                        With PrimaryDecline
                            ' Point 3 is the secondary point created above. Hiding it only sets
                            ' its series colour to transparent; the point itself stays in
                            ' AdjustablePoints.
                            If .Equation = DeclineModel.DeclineEquation.ftExponential Or .Equation = DeclineModel.DeclineEquation.ftHarmonic Or MyModelEntity.ParentModel.DisableInteractiveDecline_b Then
                                'allow decline end point only for hyperbolic
                                CType(AdjLine.AdjustablePointsSeries(3), Styles.SeriesPoint).Color = Color.Transparent
                            Else
                                CType(AdjLine.AdjustablePointsSeries(3), Styles.SeriesPoint).Color = FUTUREApplication.ChartColorForCondensate
                            End If
                            ' Without a plateau, point 1 is hidden and placed a tenth of the way
                            ' from point 0 to point 2; with points at 0 and 200,000 it lands at
                            ' 20,000.
                            If .UsePlateau = False Then
                                'Remove second point in plot
                                CType(AdjLine.AdjustablePointsSeries(1), Styles.SeriesPoint).Color = Color.Transparent
                                'make second point position
                                AdjLine.AdjustablePoints(1).CurrentFunctionX = 0.9 * AdjLine.AdjustablePoints(0).CurrentFunctionX + 0.1 * AdjLine.AdjustablePoints(2).CurrentFunctionX
                            Else
                                'Put color to second point
                                CType(AdjLine.AdjustablePointsSeries(1), Styles.SeriesPoint).Color = FUTUREApplication.ChartColorForOil
                            End If
                        End With
                    End With
                Else
                    ' Any model type other than Table or Decline gets no draggable points.
                    AdjLine.AdjustablePointsEnabled = False
                End If
                ' Saves the model's settings summary on the line along with the points just
                ' defined.
                AdjLine.ProductionModelSettingsSummaryAtTimeOfDefiningAdjustablePoints = .ProductionModelSettingsSummary
            End With
            ' Each curve is recomputed after its points and range are settled.
            AdjLine.ApplyFunction()
        Next
        ' Liquid lines are always cleared and rebuilt, unlike main-phase decline lines, which keep
        ' and move their existing points.
        For Each AdjLine In LiquidAdjustableLines
            Dim Well As IProductionSource
            Well = AdjLine.ParentEntity
            AdjLine.ClearAllAdjustablePoints()
            With Well.ProductionModel
                Select Case .ProductionModelType
                    Case ProductionModel.ProductionModelTypes.Table
                        AdjLine.AdjustablePointsEnabled = .TableIsAdjustable
                        If .TableIsAdjustable Then
                            With .AdjTable
                                Dim Sub2use As AdjustablePoint.SubroutineToSetFunctionXandY
                                ' Adjustable tables use their own liquid mover, so dragging
                                ' updates the liquid column and not the oil points.
                                Sub2use = AddressOf .MoveLiquidPointsOnRateCumChart
                                Dim i As Integer
                                Dim RateCumPoint As AdjustablePoint
                                ' Xmin and Xmax are taken from the first and last table points, as
                                ' in the main-phase loop.
                                For i = 0 To .NumberOfAdjustablePoints - 1
                                    Dim X As Double
                                    X = .AdjPt_XValues(i)
                                    RateCumPoint = New AdjustablePoint(AdjLine, Sub2use, X)
                                    If i = 0 Then
                                        AdjLine.AdjPointDeterminingXmin = RateCumPoint
                                    End If
                                Next
                                If .NumberOfAdjustablePoints > 0 Then
                                    AdjLine.AdjPointDeterminingXmax = RateCumPoint
                                End If
                            End With
                        ElseIf Not .Table.NoDataAvailable Then
                            AdjLine.Xminimum = .ModelCumOilLowerBound
                            AdjLine.Xmaximum = .ModelCumOilUpperBound
                        End If
                    ' Non-table models always take the model's cumulative-oil bounds; only decline
                    ' models whose liquid type is not independent-cut-and-rate get points.
                    Case Else
                        AdjLine.Xminimum = .ModelCumOilLowerBound
                        AdjLine.Xmaximum = .ModelCumOilUpperBound

                        If .ProductionModelType = ProductionModel.ProductionModelTypes.Decline And .OilWaterDeclineModel.LiquidCalculationType <> DeclineModel_OilWater.LiquidCalculationTypes.IndependentCutAndRateDeclines Then
                            With .OilWaterDeclineModel.PrimaryDeclineModel
                                Dim Sub2use As AdjustablePoint.SubroutineToSetFunctionXandY
                                Sub2use = AddressOf .ParentOilWaterDeclineModel.MoveLiquidPointsOnRateCumChart
                                Dim P As AdjustablePoint
                                ' With a plateau there are three points (plateau start, plateau
                                ' end, last cumulative oil with nonzero liquid rate); without one
                                ' there are two, so AdjustablePoints(0) is plateau start or
                                ' plateau end depending on UsePlateau.
                                If .UsePlateau Then P = New AdjustablePoint(AdjLine, Sub2use, .CumHydrocarbonAtPlateauStart)
                                P = New AdjustablePoint(AdjLine, Sub2use, .CumHydrocarbonAtPlateauEnd)
                                AdjLine.AdjPointDeterminingXmin = AdjLine.AdjustablePoints(0)

                                P = New AdjustablePoint(AdjLine, Sub2use, .ParentOilWaterDeclineModel.MaxCumOilWithNonzeroLiquidRate)
                            End With

                            ' The TeeChart DragPoint X style limits dragging of liquid points to
                            ' the horizontal direction.
                            AdjLine.DragPoint.Style = DragPointStyles.X

                            ' Liquid points are draggable only when the decline fit option is
                            ' Automatic.
                            If .DeclineFitOption = ProductionModel.DeclineFitOptions.Automatic Then
                                AdjLine.AdjustablePointsEnabled = True
                            Else
                                AdjLine.AdjustablePointsEnabled = False
                            End If
                        End If
                End Select
            End With
            AdjLine.ApplyFunction()
        Next
    End Sub

    Protected Overrides Function GetSubHeaderText() As String
        ' Returns the oil parameter summary string of the form's data source for the chart's
        ' sub-header.
        Return DataProductionSource.ProductionModel.OilParameterSummaryDisplayString
    End Function

    Private Sub InteractivePZChartForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
    End Sub


End Class
