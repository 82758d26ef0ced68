' Draws a rate-versus-time chart on a base-10 logarithmic left axis and builds interactive
' forecast lines whose draggable points edit the entity's production model. SetUpCurvesAndAxes
' adds historical and well-test point series, then creates forecast lines for each editable
' scenario entity and sorts them into the four lists of adjustable lines. On a production network
' each scenario gets oil, gas, water and liquid lines; on any other network
' SetUpCurvesAndAxes_Injection adds one injection line per scenario.
' UpdateCurveSetUp_DerivedClassSpecific then walks those lists, rebuilds each line's points from
' the decline, gas-only or table model, sets X limits and enablement, and redraws through
' ApplyFunction. Only the setup methods fill the lists, so setup must run before any update.
Imports Steema.TeeChart
Imports Steema.TeeChart.Styles
Imports Steema.TeeChart.Drawing

''' <summary>
''' Has two overridden entry points, both switching to an injection variant when NetworkType is not
''' ftProduction. SetUpCurvesAndAxes creates the chart series and AdjustableLineForInteractiveChart
''' objects. UpdateCurveSetUp_DerivedClassSpecific only repositions, rebuilds or enables the points
''' on lines that already exist.
''' </summary>
Friend Class InteractiveRateTimeChartForm
    Inherits InteractiveChartForm


    ''' <summary>
    ''' Builds the form and sets up the axes that every later series relies on. The left axis is
    ''' logarithmic and the bottom axis shows dates, so rate series must supply date X values and
    ''' positive Y values.
    ''' </summary>
    Friend Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Runs after InitializeComponent, so the designer-created controls already exist when the
        ' font is applied to them.
        FormTools.ApplyOSFont(Me)

        ' Add any initialization after the InitializeComponent() call.
        'Set y axis logrithmic'
        With Chart1.Axes.Left
            ' On a base-10 log scale each decade (1, 10, 100 and so on) gets the same height, so
            ' rates that span several orders of magnitude stay readable. A rate of zero or below
            ' has no position on this axis.
            .Logarithmic = True
            .LogarithmicBase = 10
            ' Minor ticks between the decade labels carry the solid minor grid lines, which mark
            ' the values inside each decade.
            .MinorTickCount = 8
            .MinorGrid.Style = Steema.TeeChart.Drawing.DashStyle.Solid
            ' A transparency of 90 keeps the minor grid faint enough that the plotted points stay
            ' easy to see.
            .MinorGrid.Transparency = 90
            .MinorGrid.Visible = True
        End With

        ' Date labels on the bottom axis use the format stored in the application settings, so the
        ' chart matches dates shown elsewhere.
        Chart1.Axes.Bottom.Labels.DateTimeFormat = FutureApp.StoredDateFormat

    End Sub


    ''' <summary>
    ''' Sets the value format and date-based X values on a series passed in. The "#,##0" format
    ''' groups thousands and drops decimals, so 12345.6 displays as 12,346.
    ''' </summary>
    Friend Overrides Sub SetFutureDefaultPropertiesToSeries(MySeries As Series)
        MySeries.ValueFormat = "#,##0"
        MySeries.XValues.DateTime = True

    End Sub
    ''' <summary>
    ''' Holds the oil forecast lines on a production chart, or the single injection line per
    ''' scenario on an injection chart. Every update pass rebuilds the points of each line held
    ''' here.
    ''' </summary>
    Private MainPhaseAdjustableLines As New List(Of AdjustableLineForInteractiveChart)
    ''' <summary>
    ''' Holds one gas forecast line per editable scenario entity. These lines are filled only on
    ''' production charts.
    ''' </summary>
    Private GasAdjustableLines As New List(Of AdjustableLineForInteractiveChart)
    ''' <summary>
    ''' Holds both the water and the liquid forecast lines, which the last loop of the production
    ''' update handles together.
    ''' </summary>
    Private OtherAdjustableLines As New List(Of AdjustableLineForInteractiveChart)
    ''' <summary>
    ''' Holds only the water lines, which also sit in OtherAdjustableLines. The update uses
    ''' membership in this list to tell a water line from a liquid line.
    ''' </summary>
    Private WaterAdjustableLines As New List(Of AdjustableLineForInteractiveChart)


    ''' <summary>
    ''' Returns Nothing, so this chart supplies no line built from another well's properties.
    ''' </summary>
    Protected Overrides Function AddLineFromOtherWellProperties(FromWellProps As WellProperties) As AdjustableTeeChartLine
        'Not used'
        Return Nothing
    End Function


    ''' <summary>
    ''' Rebuilds the whole chart content in four stages: axis captions, historical series, well-test
    ''' series, and then the prediction start and end series. Last come four adjustable forecast
    ''' lines per editable scenario entity. Non-production networks go to
    ''' SetUpCurvesAndAxes_Injection once the lists are cleared.
    ''' </summary>
    Public Overrides Sub SetUpCurvesAndAxes()

        'We should not have any adjustable line controls present'
        MainPhaseAdjustableLines.Clear()
        ' All four lists are refilled by this call. Without clearing them, the next update would
        ' also walk lines left over from an earlier setup.
        GasAdjustableLines.Clear()
        OtherAdjustableLines.Clear()
        WaterAdjustableLines.Clear()
        ' Lines hidden by an earlier setup are forgotten here, so a later update cannot re-show a
        ' line that no longer belongs to this chart.
        HiddenAdjustableLinesSetToNotVisible.Clear()

        ' Any network type other than ftProduction is drawn by the injection variant. That variant
        ' clears nothing further and fills only MainPhaseAdjustableLines.
        If Me.NetworkType <> Network.NetworkTypeList.ftProduction Then
            SetUpCurvesAndAxes_Injection()
            Exit Sub
        End If

        With Me.Chart1.Axes
            ' The left caption follows two model settings. Units equal to "Field" give oilfield
            ' units and any other value gives metric units. UseProdPerCalDayInDeclineChart chooses
            ' between calendar-day and operating-day rates. The same two settings choose the data
            ' getters used below, so caption and values stay consistent.
            If MyModelEntity.ParentModel.Units = "Field" Then
                If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                    .Left.Title.Caption = "Rate (stb or kscf per calender day)"
                Else
                    .Left.Title.Caption = "Rate (stb or kscf per operating day)"
                End If
                .Bottom.Title.Caption = "Date"
            Else
                If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                    .Left.Title.Caption = "Rate (sm³ or ksm³ per calender day)"
                Else
                    .Left.Title.Caption = "Rate (sm³ or ksm³ operating day)"
                End If
                .Bottom.Title.Caption = "Date"
            End If
        End With
        ' The same short name is used on the injection path.
        Me.ChartShortName = "Rate vs Time"

        ' Reused for every phase and for the well tests. Each branch below assigns it again before
        ' it is plotted.
        Dim ValuesArray() As Double

        ' Historical series are created only when the entity's historical profile holds data.
        ' Otherwise none of the history or well-count series exist on the chart.
        If Not MyModelEntityWithForecastProfile.HistoricalProductionProfile.NoDataFound Then

            'Plot historical oil data        
            Dim HistoricalOilRateAndTime As New Steema.TeeChart.Styles.Points(Chart1.Chart)
            With HistoricalOilRateAndTime
                ' Whether X values are treated as dates depends on the inherited
                ' m_DateTimeCanBeUsed flag, while the forecast points further down always use
                ' dates.
                .XValues.DateTime = m_DateTimeCanBeUsed
                .Title = "Oil_History"
                .Color = FUTUREApplication.ChartColorForOil
                ' The cast to CustomPoint exposes the Pointer, which sets the marker shape, size
                ' and outline for each point.
                With CType(HistoricalOilRateAndTime, Steema.TeeChart.Styles.CustomPoint).Pointer
                    .Style = PointerStyles.DiagCross
                    ' Oil history keeps a fixed marker size of 2. The other historical phases
                    ' halve their default size instead.
                    .HorizSize = 2
                    .VertSize = 2
                    .Pen.Color = FUTUREApplication.ChartColorForOil
                    .Pen.Width = 2
                End With
            End With

            ' Each phase picks one of four rate getters from units and day basis. For example,
            ' metric units with calendar-day rates call GetArray_RatePerCalendarDay_Metric. The
            ' dates always come from the profile's shared DatesArray.
            With MyModelEntityWithForecastProfile.HistoricalProductionProfile
                If MyModelEntity.ParentModel.Units = "Field" Then
                    If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                        ValuesArray = .Oil.GetArray_RatePerCalendarDay(True)
                    Else
                        ValuesArray = .Oil.GetArray_RatePerProductionDay(True)
                    End If
                Else
                    If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                        ValuesArray = .Oil.GetArray_RatePerCalendarDay_Metric(True)
                    Else
                        ValuesArray = .Oil.GetArray_RatePerProductionDay_Metric(True)
                    End If
                End If
                ' Historical rates go through this inherited helper rather than a direct Add. The
                ' left axis is logarithmic and cannot place zero or negative rates.
                AddArraysToTChartSeriesOnlyWhenPositiveYval_WithDatesInX(HistoricalOilRateAndTime, .DatesArray, ValuesArray)

            End With


            'Plot historical water data'
            Dim HistoricalWaterRateAndTime As New Steema.TeeChart.Styles.Points(Chart1.Chart)
            With HistoricalWaterRateAndTime
                .XValues.DateTime = m_DateTimeCanBeUsed
                .Title = "Water_History"
                .Color = Color.Blue
                With CType(HistoricalWaterRateAndTime, Steema.TeeChart.Styles.CustomPoint).Pointer
                    .Style = PointerStyles.DiagCross
                    ' Integer division halves the pointer's current size. For example, a size of 5
                    ' becomes 2.
                    .HorizSize = .HorizSize \ 2
                    .VertSize = .VertSize \ 2
                    .Pen.Color = Color.Blue
                    .Pen.Width = 2
                End With
            End With
            With MyModelEntityWithForecastProfile.HistoricalProductionProfile
                Dim WaterProfile As DatabaseProductionProfile.RateAndCumulativeArray
                ' Water history comes from InjectionWater when the entity is a well on a
                ' water-injection network, and from produced Water otherwise. The well-test water
                ' series makes the same choice.
                If TypeOf MyModelEntity Is Well AndAlso MyModelEntity.AsWellSegment.ParentNetwork.NetworkType = Network.NetworkTypeList.ftWaterInjection Then
                    WaterProfile = .InjectionWater
                Else
                    WaterProfile = .Water
                End If
                If MyModelEntity.ParentModel.Units = "Field" Then
                    If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                        ValuesArray = WaterProfile.GetArray_RatePerCalendarDay(True)
                    Else
                        ValuesArray = WaterProfile.GetArray_RatePerProductionDay(True)
                    End If
                Else
                    If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                        ValuesArray = WaterProfile.GetArray_RatePerCalendarDay_Metric(True)
                    Else
                        ValuesArray = WaterProfile.GetArray_RatePerProductionDay_Metric(True)
                    End If
                End If
                ' Water rates share the profile's DatesArray with the oil series, so every phase
                ' is plotted against the same dates.
                AddArraysToTChartSeriesOnlyWhenPositiveYval_WithDatesInX(HistoricalWaterRateAndTime, .DatesArray, ValuesArray)

            End With

            'Plot historical gas data    
            Dim HistoricalGasRateAndTime As New Steema.TeeChart.Styles.Points(Chart1.Chart)
            With HistoricalGasRateAndTime
                .XValues.DateTime = m_DateTimeCanBeUsed
                .Title = "Gas_History"
                .Color = FUTUREApplication.ChartColorForProductionGas
                With CType(HistoricalGasRateAndTime, Steema.TeeChart.Styles.CustomPoint).Pointer
                    .Style = PointerStyles.DiagCross
                    .HorizSize = .HorizSize \ 2
                    .VertSize = .VertSize \ 2
                    .Pen.Color = FUTUREApplication.ChartColorForProductionGas
                    .Pen.Width = 2
                End With
            End With

            With MyModelEntityWithForecastProfile.HistoricalProductionProfile
                If MyModelEntity.ParentModel.Units = "Field" Then
                    If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                        ValuesArray = .ProdGas.GetArray_RatePerCalendarDay(True)
                    Else
                        ValuesArray = .ProdGas.GetArray_RatePerProductionDay(True)
                    End If
                Else
                    If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                        ValuesArray = .ProdGas.GetArray_RatePerCalendarDay_Metric(True)
                    Else
                        ValuesArray = .ProdGas.GetArray_RatePerProductionDay_Metric(True)
                    End If
                End If
                ' Gas rates use the production-gas profile and the same unit and day-basis choice
                ' as oil and water.
                AddArraysToTChartSeriesOnlyWhenPositiveYval_WithDatesInX(HistoricalGasRateAndTime, .DatesArray, ValuesArray)
            End With

            'Plot historical liquid data    
            Dim HistoricalLiquidRateAndTime As New Steema.TeeChart.Styles.Points(Chart1.Chart)
            With HistoricalLiquidRateAndTime
                .XValues.DateTime = m_DateTimeCanBeUsed
                .Title = "Liquid_History"
                .Color = Color.Purple
                With CType(HistoricalLiquidRateAndTime, Steema.TeeChart.Styles.CustomPoint).Pointer
                    .Style = PointerStyles.DiagCross
                    .HorizSize = .HorizSize \ 2
                    .VertSize = .VertSize \ 2
                    .Pen.Color = Color.Purple
                    .Pen.Width = 2
                End With
            End With

            With MyModelEntityWithForecastProfile.HistoricalProductionProfile
                If MyModelEntity.ParentModel.Units = "Field" Then
                    If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                        ValuesArray = .Liquid.GetArray_RatePerCalendarDay(True)
                    Else
                        ValuesArray = .Liquid.GetArray_RatePerProductionDay(True)
                    End If
                Else
                    If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                        ValuesArray = .Liquid.GetArray_RatePerCalendarDay_Metric(True)
                    Else
                        ValuesArray = .Liquid.GetArray_RatePerProductionDay_Metric(True)
                    End If
                End If
                ' Liquid is the last rate phase added to the historical series.
                AddArraysToTChartSeriesOnlyWhenPositiveYval_WithDatesInX(HistoricalLiquidRateAndTime, .DatesArray, ValuesArray)
            End With

            'Relevant only to simulation models ...past production period number of producing wells
            With MyModelEntityWithForecastProfile.HistoricalProductionProfile
                ' The right axis carries only the well count, so its grid is hidden to keep it
                ' from overlaying the rate grid.
                Chart1.Axes.Right.Grid.Visible = False

                ' The largest producing-well count in the history decides whether the count line
                ' is drawn.
                Dim NumWellsDrilled As Double = Utilities.MaxInArray(.ProducingWells)
                ' The count line appears only when the maximum is neither 0 nor 1. A history that
                ' never exceeds one producing well therefore gets no count series, and the
                ' right-axis title is hidden.
                If NumWellsDrilled <> 0 And NumWellsDrilled <> 1 Then
                    Dim ProdWells As New Steema.TeeChart.Styles.FastLine(Chart1.Chart)
                    ProdWells.XValues.DateTime = m_DateTimeCanBeUsed
                    ProdWells.Title = "ProdWells_History"
                    ProdWells.VertAxis = VerticalAxis.Right
                    With ProdWells.LinePen
                        .Color = Color.Black
                        .Width = 1
                    End With
                    ' Counts are added directly against the historical dates on the linear right
                    ' axis, with no filtering, because a count of zero can be shown there.
                    ProdWells.Add(.DatesArray, .ProducingWells)
                    Chart1.Axes.Right.Title.Visible = True
                    Chart1.Axes.Right.Title.Caption = "Producing well count"

                Else
                    Chart1.Axes.Right.Title.Visible = False

                End If

            End With

        End If

        'Plot well test rates
        If TypeOf (MyModelEntity) Is Well And MyModelEntity.ParentModel.ShowWellTestsInDeclineCharts Then
            ' Well-test series are drawn only for a Well whose model turns on
            ' ShowWellTestsInDeclineCharts, and only when the well-test profile has data. They use
            ' the same unit and day-basis choices as the history.
            If Not MyModelEntity.AsWellSegment.WellTestProfile.NoDataFound Then
                'Plot historical oil data        
                Dim WellTestOilRateAndTime As New Steema.TeeChart.Styles.Points(Chart1.Chart)
                With WellTestOilRateAndTime
                    .XValues.DateTime = m_DateTimeCanBeUsed
                    .Title = "Oil_Test"
                    .Color = FUTUREApplication.ChartColorForOil
                    With CType(WellTestOilRateAndTime, Steema.TeeChart.Styles.CustomPoint).Pointer
                        ' Test points use circle markers, while history uses diagonal crosses in
                        ' the same phase colour. This keeps the two sources apart on the chart.
                        .Style = PointerStyles.Circle
                        .HorizSize = 2
                        .VertSize = 2
                        .Pen.Color = FUTUREApplication.ChartColorForOil
                    End With
                End With

                With MyModelEntity.AsWellSegment.WellTestProfile
                    If MyModelEntity.ParentModel.Units = "Field" Then
                        If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                            ValuesArray = .Oil.GetArray_RatePerCalendarDay(True)
                        Else
                            ValuesArray = .Oil.GetArray_RatePerProductionDay(True)
                        End If
                    Else
                        If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                            ValuesArray = .Oil.GetArray_RatePerCalendarDay_Metric(True)
                        Else
                            ValuesArray = .Oil.GetArray_RatePerProductionDay_Metric(True)
                        End If
                    End If
                    AddArraysToTChartSeriesOnlyWhenPositiveYval_WithDatesInX(WellTestOilRateAndTime, .DatesArray, ValuesArray)

                End With


                'Plot historical water data'
                Dim WellTestWaterRateAndTime As New Steema.TeeChart.Styles.Points(Chart1.Chart)
                With WellTestWaterRateAndTime
                    .XValues.DateTime = m_DateTimeCanBeUsed
                    .Title = "Water_Test"
                    .Color = Color.Blue
                    With CType(WellTestWaterRateAndTime, Steema.TeeChart.Styles.CustomPoint).Pointer
                        .Style = PointerStyles.Circle
                        .HorizSize = 2
                        .VertSize = 2
                        .Pen.Color = Color.Blue
                    End With
                End With
                With MyModelEntity.AsWellSegment.WellTestProfile
                    Dim WaterProfile As DatabaseProductionProfile.RateAndCumulativeArray
                    ' The test water source follows the same rule as the history: injection water
                    ' for a well on a water-injection network, and produced water otherwise.
                    If TypeOf MyModelEntity Is Well AndAlso MyModelEntity.AsWellSegment.ParentNetwork.NetworkType = Network.NetworkTypeList.ftWaterInjection Then
                        WaterProfile = .InjectionWater
                    Else
                        WaterProfile = .Water
                    End If
                    If MyModelEntity.ParentModel.Units = "Field" Then
                        If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                            ValuesArray = WaterProfile.GetArray_RatePerCalendarDay(True)
                        Else
                            ValuesArray = WaterProfile.GetArray_RatePerProductionDay(True)
                        End If
                    Else
                        If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                            ValuesArray = WaterProfile.GetArray_RatePerCalendarDay_Metric(True)
                        Else
                            ValuesArray = WaterProfile.GetArray_RatePerProductionDay_Metric(True)
                        End If
                    End If
                    AddArraysToTChartSeriesOnlyWhenPositiveYval_WithDatesInX(WellTestWaterRateAndTime, .DatesArray, ValuesArray)

                End With

                'Plot historical gas data    
                Dim WellTestGasRateAndTime As New Steema.TeeChart.Styles.Points(Chart1.Chart)
                With WellTestGasRateAndTime
                    .XValues.DateTime = m_DateTimeCanBeUsed
                    .Title = "Gas_Test"
                    .Color = FUTUREApplication.ChartColorForProductionGas
                    With CType(WellTestGasRateAndTime, Steema.TeeChart.Styles.CustomPoint).Pointer
                        .Style = PointerStyles.Circle
                        .HorizSize = 2
                        .VertSize = 2
                        .Pen.Color = FUTUREApplication.ChartColorForProductionGas
                    End With
                End With
                With MyModelEntity.AsWellSegment.WellTestProfile
                    If MyModelEntity.ParentModel.Units = "Field" Then
                        If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                            ValuesArray = .ProdGas.GetArray_RatePerCalendarDay(True)
                        Else
                            ValuesArray = .ProdGas.GetArray_RatePerProductionDay(True)
                        End If
                    Else
                        If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                            ValuesArray = .ProdGas.GetArray_RatePerCalendarDay_Metric(True)
                        Else
                            ValuesArray = .ProdGas.GetArray_RatePerProductionDay_Metric(True)
                        End If
                    End If
                    AddArraysToTChartSeriesOnlyWhenPositiveYval_WithDatesInX(WellTestGasRateAndTime, .DatesArray, ValuesArray)
                End With

                'Plot historical liquid data    
                Dim WellTestLiquidRateAndTime As New Steema.TeeChart.Styles.Points(Chart1.Chart)
                With WellTestLiquidRateAndTime
                    .XValues.DateTime = m_DateTimeCanBeUsed
                    .Title = "Liquid_Test"
                    .Color = Color.Purple
                    With CType(WellTestLiquidRateAndTime, Steema.TeeChart.Styles.CustomPoint).Pointer
                        .Style = PointerStyles.Circle
                        .HorizSize = 2
                        .VertSize = 2
                        .Pen.Color = Color.Purple
                    End With
                End With

                With MyModelEntity.AsWellSegment.WellTestProfile
                    If MyModelEntity.ParentModel.Units = "Field" Then
                        If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                            ValuesArray = .Liquid.GetArray_RatePerCalendarDay(True)
                        Else
                            ValuesArray = .Liquid.GetArray_RatePerProductionDay(True)
                        End If
                    Else
                        If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                            ValuesArray = .Liquid.GetArray_RatePerCalendarDay_Metric(True)
                        Else
                            ValuesArray = .Liquid.GetArray_RatePerProductionDay_Metric(True)
                        End If
                    End If
                    AddArraysToTChartSeriesOnlyWhenPositiveYval_WithDatesInX(WellTestLiquidRateAndTime, .DatesArray, ValuesArray)
                End With
            End If

        End If


        ' Runs after the history and test series are added and before the forecast lines are
        ' created. The injection path calls it at the same point.
        Call SetUpPredictionStartAndEndPointSeries(False)


        ' Each editable scenario entity gets four forecast lines: oil in MainPhaseAdjustableLines,
        ' gas in GasAdjustableLines, water in both OtherAdjustableLines and WaterAdjustableLines,
        ' and liquid in OtherAdjustableLines only.
        For Each EditableScenario In MyModelEntity.GetEditableScenarioEntities
            ' The loop variable is converted to IProductionSource, so every editable scenario
            ' entity is expected to implement it in order to reach its ProductionModel.
            Dim MyProductionModelEntity As IProductionSource = EditableScenario

            Dim DateOfEarliestDeclineStart As Date = MyProductionModelEntity.ProductionModel.EarliestDateForDeclineStart
            ' Earliest decline start dates before 1 January 1900 are raised to that date. Its
            ' OADate is 2, which gives the X range a fixed lower floor.
            If DateOfEarliestDeclineStart < New Date(1900, 1, 1) Then DateOfEarliestDeclineStart = New Date(1900, 1, 1)

            ' The X range of each line runs from this value to the end of the model's last
            ' time-step specification. The model therefore needs at least one specification.
            Dim EarliestDateForDeclineStartAsOADate As Double = DateOfEarliestDeclineStart.ToOADate

            'Default design date is equal to the relevant end production date        
            Dim DateOfEndOfProductionPeriodAsOADate As Double = EditableScenario.ParentScenario.ParentModel.TimeSteps.Specifications.Last.EndDate.ToOADate

            'Drop point has enabled false to start with so only enable if fitoption = ftFitManually        
            Dim MyCurrentFunction As AdjustableTeeChartLine.XtoYfunction
            Dim MyNewAdjustableLine As AdjustableLineForInteractiveChart

            'ADD OIL LINE WITH ADJUSTABLE POINTS        
            MyCurrentFunction = AddressOf MyProductionModelEntity.ProductionModel.ChartOilRateFromOADate
            ' Each line evaluates the model's rate function at OADate X values between the
            ' earliest decline start and the end of the last time step.
            MyNewAdjustableLine = New AdjustableLineForInteractiveChart(Me, EditableScenario, MyCurrentFunction, EarliestDateForDeclineStartAsOADate, DateOfEndOfProductionPeriodAsOADate, 1, 1)
            With MyNewAdjustableLine
                ' A domain lower bound at the earliest decline start keeps the oil function from
                ' being evaluated or dragged to dates before it. The gas, water and liquid lines
                ' get the same bound, but the injection line does not.
                .FunctionDomainLowerBound = New AdjustableTeeChartLine.Bound(MyNewAdjustableLine, EarliestDateForDeclineStartAsOADate, AdjustableTeeChartLine.Bound.BoundTypes.DomainLower)
                ' The line receives delegates rather than fixed numbers for the prediction start
                ' and end X. It reads the start from the production model and the end from the
                ' scenario's parent model.
                .PredictionStart_X = AddressOf MyProductionModelEntity.ProductionModel.PredictionStartDate.ToOADate
                .PredictionEnd_X = AddressOf EditableScenario.ParentScenario.ParentModel.EndDate.ToOADate
                With .AdjustablePointsSeries
                    ' The points series needs date-based X values, because adjustable points are
                    ' placed at OADate values on the date axis.
                    .XValues.DateTime = True
                End With
                ' Adding the line here is what lets the update pass rebuild its points from the
                ' oil model.
                MainPhaseAdjustableLines.Add(MyNewAdjustableLine)
                If UseMetricUnits Then
                    ' Field-unit oil rates are scaled for metric charts. For example, a function
                    ' value of 1000 stb per day plots as 158.987 sm³ per day.
                    .FunctionYtoPlotMultiplier = 0.158987 'stb in m3
                End If
                ' With several scenarios edited at once, each line title carries its scenario name
                ' so the lines can be told apart. A single-scenario chart uses the fixed Forecast
                ' titles.
                If Me.EditingMultiScenarioRun Then
                    .Title = "Oil_" & EditableScenario.ParentScenario.ScenarioName
                Else
                    .Title = "Oil_Forecast"
                End If
                ' Only the oil line's colour is set here. The oil pointer brush colour is set on
                ' each update pass instead, unlike gas, water and liquid, whose brush colours are
                ' set below.
                .FastLine.Color = FUTUREApplication.ChartColorForOil
            End With

            'ADD GAS LINE - WHICH IS NOT ADJUTSABLE        
            MyCurrentFunction = AddressOf MyProductionModelEntity.ProductionModel.ChartGasRateFromOADate
            MyNewAdjustableLine = New AdjustableLineForInteractiveChart(Me, EditableScenario, MyCurrentFunction, EarliestDateForDeclineStartAsOADate, DateOfEndOfProductionPeriodAsOADate, 1, 1)
            With MyNewAdjustableLine
                .FunctionDomainLowerBound = New AdjustableTeeChartLine.Bound(MyNewAdjustableLine, EarliestDateForDeclineStartAsOADate, AdjustableTeeChartLine.Bound.BoundTypes.DomainLower)
                .PredictionStart_X = AddressOf MyProductionModelEntity.ProductionModel.PredictionStartDate.ToOADate
                .PredictionEnd_X = AddressOf EditableScenario.ParentScenario.ParentModel.EndDate.ToOADate
                With .AdjustablePointsSeries
                    .XValues.DateTime = True
                End With
                ' The gas line goes only into GasAdjustableLines. The gas loop of the update
                ' decides, from the model type and the active scenario, whether the line is shown
                ' and editable.
                GasAdjustableLines.Add(MyNewAdjustableLine)
                If UseMetricUnits Then
                    ' Gas is scaled from cubic feet to cubic metres. For example, 1000 kscf per
                    ' day plots as about 28.32 ksm³ per day.
                    .FunctionYtoPlotMultiplier = 0.02831657936 'scf in m3
                End If
                If Me.EditingMultiScenarioRun Then
                    .Title = "Gas_" & EditableScenario.ParentScenario.ScenarioName
                Else
                    .Title = "Gas_Forecast"
                End If
                .FastLine.Color = FUTUREApplication.ChartColorForProductionGas
                ' The pointer brush colour matches the gas line, so any adjustable points built
                ' later show in the phase colour.
                CType(.AdjustablePointsSeries, Steema.TeeChart.Styles.CustomPoint).Pointer.Brush.Color = FUTUREApplication.ChartColorForProductionGas
            End With

            'ADD WATER LINE - WHICH IS NOT ADJUTSABLE        
            MyCurrentFunction = AddressOf MyProductionModelEntity.ProductionModel.ChartWaterRateFromOADate
            MyNewAdjustableLine = New AdjustableLineForInteractiveChart(Me, EditableScenario, MyCurrentFunction, EarliestDateForDeclineStartAsOADate, DateOfEndOfProductionPeriodAsOADate, 1, 1)
            With MyNewAdjustableLine
                .FunctionDomainLowerBound = New AdjustableTeeChartLine.Bound(MyNewAdjustableLine, EarliestDateForDeclineStartAsOADate, AdjustableTeeChartLine.Bound.BoundTypes.DomainLower)
                .PredictionStart_X = AddressOf MyProductionModelEntity.ProductionModel.PredictionStartDate.ToOADate
                .PredictionEnd_X = AddressOf EditableScenario.ParentScenario.ParentModel.EndDate.ToOADate
                With .AdjustablePointsSeries
                    .XValues.DateTime = True
                End With
                ' Water is added to both lists, so the update handles it in the shared
                ' water-and-liquid loop and picks water-specific point functions by its membership
                ' in WaterAdjustableLines.
                OtherAdjustableLines.Add(MyNewAdjustableLine)
                WaterAdjustableLines.Add(MyNewAdjustableLine)
                If UseMetricUnits Then
                    .FunctionYtoPlotMultiplier = 0.158987
                End If
                If Me.EditingMultiScenarioRun Then
                    .Title = "Water_" & EditableScenario.ParentScenario.ScenarioName
                Else
                    .Title = "Water_Forecast"
                End If
                .FastLine.Color = Color.Blue
                CType(.AdjustablePointsSeries, Steema.TeeChart.Styles.CustomPoint).Pointer.Brush.Color = Color.Blue
            End With

            'ADD LIQUID LINE - WHICH IS NOT ADJUTSABLE        
            MyCurrentFunction = AddressOf MyProductionModelEntity.ProductionModel.ChartLiquidRateFromOADate
            MyNewAdjustableLine = New AdjustableLineForInteractiveChart(Me, EditableScenario, MyCurrentFunction, EarliestDateForDeclineStartAsOADate, DateOfEndOfProductionPeriodAsOADate, 1, 1)
            With MyNewAdjustableLine
                .FunctionDomainLowerBound = New AdjustableTeeChartLine.Bound(MyNewAdjustableLine, EarliestDateForDeclineStartAsOADate, AdjustableTeeChartLine.Bound.BoundTypes.DomainLower)
                ' The liquid line is added only to OtherAdjustableLines. Not being in
                ' WaterAdjustableLines is what gives it the liquid point functions during updates.
                OtherAdjustableLines.Add(MyNewAdjustableLine)
                .PredictionStart_X = AddressOf MyProductionModelEntity.ProductionModel.PredictionStartDate.ToOADate
                .PredictionEnd_X = AddressOf EditableScenario.ParentScenario.ParentModel.EndDate.ToOADate
                With .AdjustablePointsSeries
                    .XValues.DateTime = True
                End With
                If UseMetricUnits Then
                    .FunctionYtoPlotMultiplier = 0.158987
                End If
                If Me.EditingMultiScenarioRun Then
                    .Title = "Liquid_" & EditableScenario.ParentScenario.ScenarioName
                Else
                    .Title = "Liquid_Forecast"
                End If
                .FastLine.Color = Color.Purple
                CType(.AdjustablePointsSeries, Steema.TeeChart.Styles.CustomPoint).Pointer.Brush.Color = Color.Purple
            End With


        Next EditableScenario
    End Sub

    ''' <summary>
    ''' Injection version of the setup. It plots injection history and tests in one colour and adds
    ''' one forecast line per editable scenario entity into MainPhaseAdjustableLines.
    ''' Water-injection networks use water naming and colour, and every other non-production network
    ''' is treated as gas injection.
    ''' </summary>
    Friend Sub SetUpCurvesAndAxes_Injection()
        Dim EarliestDateForDeclineStartAsOADate As Double
        Dim DateOfEndOfProductionPeriodAsOADate As Double
        Dim Prefix As String
        Dim ProfileColor As Color
        ' Prefix and ProfileColor are chosen once and then used for the titles and colours of the
        ' history, test and forecast series alike. For example, the history title becomes
        ' "WaterInjection_History" or "GasInjection_History".
        If Me.NetworkType = Network.NetworkTypeList.ftWaterInjection Then
            Prefix = "Water"
            ProfileColor = MyFutureUserSettings.ColorForWaterInjection
        Else
            Prefix = "Gas"
            ProfileColor = FUTUREApplication.ChartColorForInjectionGas
        End If

        With Me.Chart1.Axes
            ' The metric captions here give sm3 only. Field captions are the same as on the
            ' production path.
            If MyModelEntity.ParentModel.Units = "Field" Then
                If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                    .Left.Title.Caption = "Rate (stb or kscf per calender day)"
                Else
                    .Left.Title.Caption = "Rate (stb or kscf per operating day)"
                End If
                .Bottom.Title.Caption = "Date"
            Else
                If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                    .Left.Title.Caption = "Rate (sm3 per calender day)"
                Else
                    .Left.Title.Caption = "Rate (sm3 per operating day)"
                End If
                .Bottom.Title.Caption = "Date"
            End If
        End With
        Me.ChartShortName = "Rate vs Time"

        ' Injection history is plotted only when the historical profile has data.
        If Not MyModelEntityWithForecastProfile.HistoricalProductionProfile.NoDataFound Then

            'Plot historical water data'
            Dim HistoricalWaterRateAndTime As New Steema.TeeChart.Styles.Points(Chart1.Chart)
            With HistoricalWaterRateAndTime
                .XValues.DateTime = m_DateTimeCanBeUsed
                .Title = Prefix & "Injection_History"
                .Color = ProfileColor
                With CType(HistoricalWaterRateAndTime, Steema.TeeChart.Styles.CustomPoint).Pointer
                    .Style = PointerStyles.DiagCross
                    .HorizSize = 2
                    .VertSize = 2
                    .Pen.Color = ProfileColor
                    .Pen.Width = 2
                End With
            End With
            ' TimesArray and ValuesArray are local to this block. The test block below declares
            ' its own pair.
            Dim TimesArray() As Date, ValuesArray() As Double
            Dim WaterProfile As DatabaseProductionProfile.RateAndCumulativeArray
            With MyModelEntityWithForecastProfile.HistoricalProductionProfile
                ' The injection profile follows the form's network type. Water injection reads
                ' InjectionWater and anything else reads InjectionGas.
                If Me.NetworkType = FUTURE.Network.NetworkTypeList.ftWaterInjection Then
                    WaterProfile = .InjectionWater

                Else
                    WaterProfile = .InjectionGas
                End If
                TimesArray = .DatesArray
                With WaterProfile
                    If MyModelEntity.ParentModel.Units = "Field" Then
                        If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                            ValuesArray = .GetArray_RatePerCalendarDay(True)
                        Else
                            ValuesArray = .GetArray_RatePerProductionDay(True)
                        End If
                    Else
                        If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                            ValuesArray = .GetArray_RatePerCalendarDay_Metric(True)
                        Else
                            ValuesArray = .GetArray_RatePerProductionDay_Metric(True)
                        End If
                    End If
                End With
                ' Injection history is added straight to the series, unlike the production
                ' history, which goes through the positive-value helper.
                HistoricalWaterRateAndTime.Add(TimesArray, ValuesArray)
            End With

        End If

        'Plot well tests
        If TypeOf (MyModelEntity) Is Well And MyModelEntity.ParentModel.ShowWellTestsInDeclineCharts Then
            ' Injection test series are shown under the same conditions as production well tests:
            ' the entity is a Well, the model setting is on, and the test profile has data.
            If Not MyModelEntity.AsWellSegment.WellTestProfile.NoDataFound Then

                'Plot historical water data'
                Dim WellTestWaterRateAndTime As New Steema.TeeChart.Styles.Points(Chart1.Chart)
                With WellTestWaterRateAndTime
                    .XValues.DateTime = m_DateTimeCanBeUsed
                    .Title = Prefix & "Injection_Test"
                    .Color = ProfileColor
                    With CType(WellTestWaterRateAndTime, Steema.TeeChart.Styles.CustomPoint).Pointer
                        .Style = PointerStyles.Circle
                        .HorizSize = 2
                        .VertSize = 2
                        .Pen.Color = ProfileColor
                    End With
                End With
                Dim TimesArray() As Date, ValuesArray() As Double
                Dim WellTestInjectionProfile As DatabaseProductionProfile.RateAndCumulativeArray
                With MyModelEntity.AsWellSegment.WellTestProfile
                    ' The test profile follows the network type in the same way as the history
                    ' profile.
                    If Me.NetworkType = FUTURE.Network.NetworkTypeList.ftWaterInjection Then
                        WellTestInjectionProfile = .InjectionWater
                    Else
                        WellTestInjectionProfile = .InjectionGas
                    End If
                    TimesArray = .DatesArray
                    If MyModelEntity.ParentModel.Units = "Field" Then
                        If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                            ValuesArray = WellTestInjectionProfile.GetArray_RatePerCalendarDay(True)
                        Else
                            ValuesArray = WellTestInjectionProfile.GetArray_RatePerProductionDay(True)
                        End If
                    Else
                        If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                            ValuesArray = WellTestInjectionProfile.GetArray_RatePerCalendarDay_Metric(True)
                        Else
                            ValuesArray = WellTestInjectionProfile.GetArray_RatePerProductionDay_Metric(True)
                        End If
                    End If

                    ' Test rates are added directly, with the dates taken from the test profile's
                    ' own DatesArray.
                    WellTestWaterRateAndTime.Add(TimesArray, ValuesArray)

                End With

            End If
        End If


        ' Called at the same point as on the production path, after history and tests and before
        ' the forecast lines.
        Call SetUpPredictionStartAndEndPointSeries(False)

        ' Each editable scenario entity gets exactly one injection line, clamped and ranged in the
        ' same way as the production lines.
        For Each EditableScenario In MyModelEntity.GetEditableScenarioEntities
            Dim MyProductionModelEntity As IProductionSource = EditableScenario

            Dim DateOfEarliestDeclineStart As Date = MyProductionModelEntity.ProductionModel.EarliestDateForDeclineStart
            If DateOfEarliestDeclineStart < New Date(1900, 1, 1) Then DateOfEarliestDeclineStart = New Date(1900, 1, 1)
            EarliestDateForDeclineStartAsOADate = DateOfEarliestDeclineStart.ToOADate

            'Default design date is equal to the relevant end production date        
            DateOfEndOfProductionPeriodAsOADate = EditableScenario.ParentScenario.ParentModel.TimeSteps.Specifications.Last.EndDate.ToOADate

            'Drop point has enabled false to start with so only enable if fitoption = ftFitManually        
            Dim MyCurrentFunction As AdjustableTeeChartLine.XtoYfunction
            Dim MyNewAdjustableLine As AdjustableLineForInteractiveChart

            If Me.NetworkType = FUTURE.Network.NetworkTypeList.ftWaterInjection Then
                MyCurrentFunction = AddressOf MyProductionModelEntity.ProductionModel.ChartInjectionWaterRateFromOADate
            Else
                MyCurrentFunction = AddressOf MyProductionModelEntity.ProductionModel.ChartInjectionGasRateFromOADate
            End If
            ' The rate function is bound to the model's water-injection or gas-injection chart
            ' function, matching the network type chosen above.
            MyNewAdjustableLine = New AdjustableLineForInteractiveChart(Me, EditableScenario, MyCurrentFunction, EarliestDateForDeclineStartAsOADate, DateOfEndOfProductionPeriodAsOADate, 1, 1)
            With MyNewAdjustableLine
                ' The prediction start and end delegates are set just as on the production lines.
                ' No domain lower bound is set for injection lines.
                .PredictionStart_X = AddressOf MyProductionModelEntity.ProductionModel.PredictionStartDate.ToOADate
                .PredictionEnd_X = AddressOf EditableScenario.ParentScenario.ParentModel.EndDate.ToOADate
                'show Points on DateTime Axis
                With .AdjustablePointsSeries
                    .XValues.DateTime = True
                End With

                ' Injection lines go into MainPhaseAdjustableLines, so the injection update can
                ' walk that list alone.
                MainPhaseAdjustableLines.Add(MyNewAdjustableLine)
                If UseMetricUnits Then
                    ' Metric scaling depends on the injected phase: 0.158987 for water in barrels
                    ' and 0.02831657936 for gas in cubic feet.
                    If Me.NetworkType = FUTURE.Network.NetworkTypeList.ftWaterInjection Then
                        .FunctionYtoPlotMultiplier = 0.158987 'stb in m3
                    Else
                        .FunctionYtoPlotMultiplier = 0.02831657936 'scf in m3
                    End If
                End If
                ' Injection titles always include the scenario name, whether or not several
                ' scenarios are being edited.
                .Title = Prefix & "Injection_" & EditableScenario.ParentScenario.ScenarioName
                .FastLine.Color = ProfileColor
            End With
        Next EditableScenario
    End Sub

    ''' <summary>
    ''' Rebuilds the points of each line in MainPhaseAdjustableLines for an injection model, using
    ''' the fixed injection-gas colour. Only adjustable table models get draggable points. Every
    ''' other model type ends with points disabled and cleared.
    ''' </summary>
    Private Sub UpdateCurveSetUp_DerivedClassSpecific_GasInjection()

        ' Each line's parent entity gives the production model whose table drives that line's
        ' points.
        For Each MyAdjustableLine In MainPhaseAdjustableLines

            Dim MyEntityInScenario As EntityInScenario = MyAdjustableLine.ParentEntity
            Dim MyProductionModelEntity As IProductionSource = MyEntityInScenario
            Dim EarliestDateForDeclineStart As Date = MyProductionModelEntity.ProductionModel.EarliestDateForDeclineStart
            If EarliestDateForDeclineStart < New Date(1900, 1, 1) Then EarliestDateForDeclineStart = New Date(1900, 1, 1)

            ' The pointer brush takes the injection-gas colour before any points are built, so new
            ' points appear in that colour.
            CType(MyAdjustableLine.AdjustablePointsSeries, Steema.TeeChart.Styles.CustomPoint).Pointer.Brush.Color = FUTUREApplication.ChartColorForInjectionGas
            MyAdjustableLine.AdjustablePointsEnabled = False
            ' Points are disabled and cleared before rebuilding. Without this, points from a
            ' previous pass or model type would pile up on the line.
            MyAdjustableLine.ClearAllAdjustablePoints()
            With MyProductionModelEntity.ProductionModel
                ' Points are built only for a table model that has data. A decline or other model
                ' keeps the cleared, disabled state set above.
                If .ProductionModelType = FUTURE.ProductionModel.ProductionModelTypes.Table And Not .Table.NoDataAvailable Then
                    If .TableIsAdjustable = False Then
                        ' A fixed table gets no points. Its X range starts at whichever is
                        ' earlier, the table's first date or the model start, so the curve covers
                        ' both.
                        MyAdjustableLine.Xminimum = Utilities.Min(.Table.OADateLowerBound, MyEntityInScenario.ParentScenario.ParentModel.StartDate.ToOADate)
                    Else
                        MyAdjustableLine.Xminimum = .Table.OADateLowerBound
                        ' An adjustable table gets one draggable point for each adjustable table
                        ' point. The drag handler MoveInjectionPointsOnRateTimeChart writes the
                        ' moves back to the table.
                        MyAdjustableLine.AdjustablePointsEnabled = True
                        Dim MyAdjustableTable As FUTURE.AdjustableTable = .AdjTable
                        Dim MyNewPoint As AdjustablePoint
                        Dim PointXdefiningFunction As AdjustablePoint.SubroutineToSetFunctionXandY = AddressOf MyAdjustableTable.MoveInjectionPointsOnRateTimeChart
                        ' Each table point's X value is converted to a forecast OADate. The first
                        ' point created sets the line's lower X limit and the last sets its upper
                        ' limit. For example, with three table points, point 0 is the minimum and
                        ' point 2 is the maximum.
                        For PointIndex = 0 To MyAdjustableTable.NumberOfAdjustablePoints - 1
                            Dim PointX As Double = MyAdjustableTable.ForecastOADateFromTableIndexVariable(MyAdjustableTable.AdjPt_XValues(PointIndex))
                            MyNewPoint = New AdjustablePoint(MyAdjustableLine, PointXdefiningFunction, PointX)
                            If PointIndex = 0 Then
                                MyAdjustableLine.AdjPointDeterminingXmin = MyNewPoint
                            End If
                        Next
                        ' With zero adjustable points the loop does not run and MyNewPoint is
                        ' Nothing. The check keeps Nothing out of AdjPointDeterminingXmax.
                        If MyAdjustableTable.NumberOfAdjustablePoints > 0 Then
                            MyAdjustableLine.AdjPointDeterminingXmax = MyNewPoint
                        End If
                    End If
                End If
            End With
            ' The model's settings summary is recorded with the points just built, and
            ' ApplyFunction then redraws the line from the model. This order is repeated in every
            ' update method.
            MyAdjustableLine.ProductionModelSettingsSummaryAtTimeOfDefiningAdjustablePoints = MyProductionModelEntity.ProductionModel.ProductionModelSettingsSummary
            MyAdjustableLine.ApplyFunction()
        Next MyAdjustableLine

    End Sub

    ''' <summary>
    ''' Injection update for any network type other than ftProduction. It works like the
    ''' gas-injection variant but colours the points by network type, using the user's
    ''' water-injection colour for water and the injection-gas colour otherwise.
    ''' </summary>
    Private Sub UpdateCurveSetUp_DerivedClassSpecific_Injection()

        Dim ProfileColor As Color
        ' The colour rule matches SetUpCurvesAndAxes_Injection, so the points match their line.
        If Me.NetworkType = FUTURE.Network.NetworkTypeList.ftWaterInjection Then
            ProfileColor = MyFutureUserSettings.ColorForWaterInjection
        Else
            ProfileColor = FUTUREApplication.ChartColorForInjectionGas
        End If
        ' Only MainPhaseAdjustableLines is walked, because the injection setup puts every line
        ' there.
        For Each MyAdjustableLine In MainPhaseAdjustableLines
            Dim MyEntityInScenario As EntityInScenario = MyAdjustableLine.ParentEntity
            Dim MyProductionModelEntity As IProductionSource = MyEntityInScenario
            Dim EarliestDateForDeclineStart As Date = MyProductionModelEntity.ProductionModel.EarliestDateForDeclineStart
            If EarliestDateForDeclineStart < New Date(1900, 1, 1) Then EarliestDateForDeclineStart = New Date(1900, 1, 1)

            CType(MyAdjustableLine.AdjustablePointsSeries, Steema.TeeChart.Styles.CustomPoint).Pointer.Brush.Color = ProfileColor
            MyAdjustableLine.AdjustablePointsEnabled = False
            MyAdjustableLine.ClearAllAdjustablePoints()
            With MyProductionModelEntity.ProductionModel
                ' As in the gas-injection variant, only a table model with data gets an X range.
                ' Only an adjustable table gets draggable points.
                If .ProductionModelType = FUTURE.ProductionModel.ProductionModelTypes.Table And Not .Table.NoDataAvailable Then
                    If .TableIsAdjustable = False Then
                        MyAdjustableLine.Xminimum = Utilities.Min(.Table.OADateLowerBound, MyEntityInScenario.ParentScenario.ParentModel.StartDate.ToOADate)
                    Else
                        MyAdjustableLine.Xminimum = .Table.OADateLowerBound
                        MyAdjustableLine.AdjustablePointsEnabled = True
                        Dim MyAdjustableTable As FUTURE.AdjustableTable = .AdjTable
                        Dim MyNewPoint As AdjustablePoint
                        Dim PointXdefiningFunction As AdjustablePoint.SubroutineToSetFunctionXandY = AddressOf MyAdjustableTable.MoveInjectionPointsOnRateTimeChart
                        For PointIndex = 0 To MyAdjustableTable.NumberOfAdjustablePoints - 1
                            Dim PointX As Double = MyAdjustableTable.ForecastOADateFromTableIndexVariable(MyAdjustableTable.AdjPt_XValues(PointIndex))
                            MyNewPoint = New AdjustablePoint(MyAdjustableLine, PointXdefiningFunction, PointX)
                            If PointIndex = 0 Then
                                MyAdjustableLine.AdjPointDeterminingXmin = MyNewPoint
                            End If
                        Next
                        ' This check keeps the upper-limit point from being set when the table has
                        ' no adjustable points.
                        If MyAdjustableTable.NumberOfAdjustablePoints > 0 Then
                            MyAdjustableLine.AdjPointDeterminingXmax = MyNewPoint
                        End If

                    End If
                End If
            End With

            ' Each line records the settings summary and redraws, whether or not any points were
            ' created.
            MyAdjustableLine.ProductionModelSettingsSummaryAtTimeOfDefiningAdjustablePoints = MyProductionModelEntity.ProductionModel.ProductionModelSettingsSummary
            MyAdjustableLine.ApplyFunction()

        Next MyAdjustableLine

    End Sub

    ''' <summary>
    ''' Production update. It runs three loops: oil lines, gas lines, and water-and-liquid lines.
    ''' Each loop brings the line's points, limits, visibility and enablement in line with its
    ''' scenario's current production model, then records the settings summary and calls
    ''' ApplyFunction. Non-production networks are sent to the injection update instead.
    ''' </summary>
    Public Overrides Sub UpdateCurveSetUp_DerivedClassSpecific()

        ' Injection charts have only MainPhaseAdjustableLines filled, so the three production
        ' loops below do not apply to them.
        If Me.NetworkType <> Network.NetworkTypeList.ftProduction Then
            UpdateCurveSetUp_DerivedClassSpecific_Injection()
            Exit Sub
        End If

        ' Declared outside the loops, so the value set in the oil loop is still in scope for the
        ' gas and water-and-liquid loops that follow.
        Dim EarliestDateForDeclineStart As Date

        ' The oil lines are rebuilt first.
        For Each MyAdjustableLine In MainPhaseAdjustableLines

            Dim MyEntityInScenario As EntityInScenario = MyAdjustableLine.ParentEntity
            Dim MyProductionModelEntity As IProductionSource = MyEntityInScenario
            EarliestDateForDeclineStart = MyProductionModelEntity.ProductionModel.EarliestDateForDeclineStart
            ' The same 1 January 1900 floor used in setup keeps the point limits consistent with
            ' the line's X range.
            If EarliestDateForDeclineStart < New Date(1900, 1, 1) Then EarliestDateForDeclineStart = New Date(1900, 1, 1)


            ' Oil points are coloured here on each pass, since setup does not set the oil pointer
            ' brush.
            CType(MyAdjustableLine.AdjustablePointsSeries, Steema.TeeChart.Styles.CustomPoint).Pointer.Brush.Color = FUTUREApplication.ChartColorForOil
            ' Points start disabled. Each model-type branch below turns them on only for a manual
            ' fit or an adjustable table.
            MyAdjustableLine.AdjustablePointsEnabled = False

            ' The production model type picks how oil points are built. Model types other than
            ' GasOnly, Table and Decline get no case, so their points stay disabled and whatever
            ' points exist are kept.
            Select Case MyProductionModelEntity.ProductionModel.ProductionModelType
                Case ProductionModel.ProductionModelTypes.GasOnly
                    ' For a gas-only model, the oil line is rebuilt on every pass, with an X range
                    ' from the earliest decline start to the end of the last time step.
                    MyAdjustableLine.ClearAllAdjustablePoints()
                    MyAdjustableLine.Xminimum = EarliestDateForDeclineStart.ToOADate
                    MyAdjustableLine.Xmaximum = MyEntityInScenario.ParentScenario.ParentModel.TimeSteps.Specifications.Last.EndDate.ToOADate
                    With MyProductionModelEntity.ProductionModel.GasDeclineModel
                        Dim MyNewPoint As AdjustablePoint
                        Dim PointOnLineDefiningFunction As AdjustablePoint.SubroutineToSetFunctionXandY = AddressOf MyProductionModelEntity.ProductionModel.GasDeclineModel.MoveOilPointsOnRateTimeChart
                        ' With a plateau, a first point at the plateau start becomes the
                        ' lower-limit point. The line then ends up with three points, the first
                        ' two at the same date. Without a plateau it has two points, and no
                        ' lower-limit point is assigned here.
                        If .UsePlateau Then
                            .MoveToPointOnCurves_CumHC(.CumHydrocarbonAtPlateauStart)
                            MyNewPoint = New AdjustablePoint(MyAdjustableLine, PointOnLineDefiningFunction, .DateOfCurrentPointOnCurve.ToOADate)
                            MyAdjustableLine.AdjPointDeterminingXmin = MyNewPoint
                        End If

                        .MoveToPointOnCurves_CumHC(.CumHydrocarbonAtPlateauStart)    'This represents the start of plateau - or the only point in this instance'
                        MyNewPoint = New AdjustablePoint(MyAdjustableLine, PointOnLineDefiningFunction, .DateOfCurrentPointOnCurve.ToOADate)

                        'Plateau end point'            
                        Dim PlateauStartDate As Date = MyAdjustableLine.ParentEntity.ParentScenario.ParentModel.TimeSteps.Specifications.Last.EndDate
                        ' The final point sits at the end of the last time step. EnsureVisible
                        ' keeps it shown even though it marks the end of the range.
                        MyNewPoint = New AdjustablePoint(MyAdjustableLine, PointOnLineDefiningFunction, PlateauStartDate.ToOADate)
                        MyNewPoint.EnsureVisible()

                        ' Points can be dragged only when the model's fit option is ftNoFit. With
                        ' any fitted option the fit sets the curve, so dragging is switched off.
                        If MyProductionModelEntity.ProductionModel.DeclineFitOption = ProductionModel.FitOptions.ftNoFit Then
                            MyAdjustableLine.AdjustablePointsEnabled = True
                        Else
                            MyAdjustableLine.AdjustablePointsEnabled = False
                        End If
                        ' Points on this line can be dragged along X only, so a drag changes a
                        ' date, never a rate.
                        MyAdjustableLine.DragPoint.Style = Steema.TeeChart.Tools.DragPointStyles.X

                    End With
                Case ProductionModel.ProductionModelTypes.Table
                    ' Table models clear their oil points and then follow the same
                    ' fixed-versus-adjustable rules as the injection update, using
                    ' MoveOilPointsOnRateTimeChart as the drag handler.
                    MyAdjustableLine.ClearAllAdjustablePoints()
                    With MyProductionModelEntity.ProductionModel
                        If .ProductionModelType = FUTURE.ProductionModel.ProductionModelTypes.Table And Not .Table.NoDataAvailable Then
                            If .TableIsAdjustable = False Then
                                ' A fixed table's range starts at whichever is earlier, the
                                ' table's first date or the model start.
                                MyAdjustableLine.Xminimum = Utilities.Min(.Table.OADateLowerBound, MyEntityInScenario.ParentScenario.ParentModel.StartDate.ToOADate)
                            Else
                                MyAdjustableLine.Xminimum = .Table.OADateLowerBound
                                MyAdjustableLine.AdjustablePointsEnabled = True
                                Dim MyAdjustableTable As FUTURE.AdjustableTable = .AdjTable
                                Dim MyNewPoint As AdjustablePoint
                                Dim PointXdefiningFunction As AdjustablePoint.SubroutineToSetFunctionXandY = AddressOf MyAdjustableTable.MoveOilPointsOnRateTimeChart
                                For PointIndex = 0 To MyAdjustableTable.NumberOfAdjustablePoints - 1
                                    Dim PointX As Double = MyAdjustableTable.ForecastOADateFromTableIndexVariable(MyAdjustableTable.AdjPt_XValues(PointIndex))
                                    MyNewPoint = New AdjustablePoint(MyAdjustableLine, PointXdefiningFunction, PointX)
                                    If PointIndex = 0 Then
                                        MyAdjustableLine.AdjPointDeterminingXmin = MyNewPoint
                                    End If
                                Next
                                If MyAdjustableTable.NumberOfAdjustablePoints > 0 Then
                                    MyAdjustableLine.AdjPointDeterminingXmax = MyNewPoint
                                End If

                            End If
                        End If
                    End With
                Case ProductionModel.ProductionModelTypes.Decline

                    Dim MyOilWaterDeclineModel As DeclineModel_OilWater = MyProductionModelEntity.ProductionModel.OilWaterDeclineModel
                    ' Decline oil line points are built only on the first pass, as three points:
                    ' plateau start, plateau end, and the end of the last time step. Later passes
                    ' only move points 0 and 1 and re-show point 2. The indexes 0 to 2 below rely
                    ' on exactly those three points existing, so points left by another model type
                    ' (two from a gas well) are built again.
                    If MyAdjustableLine.AdjustablePoints.Count <> 3 Then
                        MyAdjustableLine.ClearAllAdjustablePoints()
                        MyAdjustableLine.Xminimum = EarliestDateForDeclineStart.ToOADate
                        MyAdjustableLine.Xmaximum = MyEntityInScenario.ParentScenario.ParentModel.TimeSteps.Specifications.Last.EndDate.ToOADate

                        With MyProductionModelEntity.ProductionModel.OilWaterDeclineModel
                            Dim MyNewPoint As AdjustablePoint
                            Dim PointOnLineDefiningFunction As AdjustablePoint.SubroutineToSetFunctionXandY = AddressOf MyOilWaterDeclineModel.MoveOilPointsOnRateTimeChart
                            ' Plateau start and end are read from the cut model when liquid is
                            ' calculated from primary and secondary cut declines, and from the
                            ' rate model otherwise.
                            If .LiquidCalculationType = DeclineModel_OilWater.LiquidCalculationTypes.UsingPrimaryAndSecondaryCutDeclineModels Then
                                .MoveToPointOnCurves_CumHC(.CutModel.CumHydrocarbonAtPlateauStart)
                            Else
                                .MoveToPointOnCurves_CumHC(.RateModel.CumHydrocarbonAtPlateauStart)
                            End If

                            MyNewPoint = New AdjustablePoint(MyAdjustableLine, PointOnLineDefiningFunction, .DateOfCurrentPointOnCurve.ToOADate)
                            MyAdjustableLine.AdjPointDeterminingXmin = MyNewPoint

                            'Always add a plateau end point'

                            If .LiquidCalculationType = DeclineModel_OilWater.LiquidCalculationTypes.UsingPrimaryAndSecondaryCutDeclineModels Then
                                .MoveToPointOnCurves_CumHC(.CutModel.CumHydrocarbonAtPlateauEnd)
                            Else
                                .MoveToPointOnCurves_CumHC(.RateModel.CumHydrocarbonAtPlateauEnd)
                            End If
                            MyNewPoint = New AdjustablePoint(MyAdjustableLine, PointOnLineDefiningFunction, .DateOfCurrentPointOnCurve.ToOADate)

                            'The third point, which will usually be the last point on the line, is the prediction end point'            
                            Dim PlateauStartDate As Date = MyAdjustableLine.ParentEntity.ParentScenario.ParentModel.TimeSteps.Specifications.Last.EndDate
                            MyNewPoint = New AdjustablePoint(MyAdjustableLine, PointOnLineDefiningFunction, PlateauStartDate.ToOADate)
                            MyNewPoint.EnsureVisible()
                        End With
                    Else

                        ' On later passes the existing points are only moved. Independent cut and
                        ' rate declines take their plateau dates from the rate model, and every
                        ' other liquid method takes them from the primary decline model.
                        If MyOilWaterDeclineModel.LiquidCalculationType = DeclineModel_OilWater.LiquidCalculationTypes.IndependentCutAndRateDeclines Then
                            With MyOilWaterDeclineModel.RateModel
                                .MoveToPointOnCurves_CumHC(.CumHydrocarbonAtPlateauStart)
                                ' Point 0 is held at or after the earliest decline start. For
                                ' example, a plateau start of 2015 with an earliest decline start
                                ' of 2018 puts the point at 2018.
                                If .DateOfCurrentPointOnCurve > EarliestDateForDeclineStart Then
                                    MyAdjustableLine.AdjustablePoints(0).CurrentFunctionX = .DateOfCurrentPointOnCurve.ToOADate
                                Else
                                    MyAdjustableLine.AdjustablePoints(0).CurrentFunctionX = EarliestDateForDeclineStart.ToOADate
                                End If
                                .MoveToPointOnCurves_CumHC(.CumHydrocarbonAtPlateauEnd)
                                ' Point 1 follows the plateau end with no clamping. Point 2 stays
                                ' at the end of the last time step and is only shown again.
                                MyAdjustableLine.AdjustablePoints(1).CurrentFunctionX = .DateOfCurrentPointOnCurve.ToOADate
                                MyAdjustableLine.AdjustablePoints(2).EnsureVisible()
                            End With
                        Else
                            ' Uses the oil-water model's primary decline for the plateau dates.
                            With MyOilWaterDeclineModel
                                .MoveToPointOnCurves_CumHC(.PrimaryDeclineModel.CumHydrocarbonAtPlateauStart)
                                If .DateOfCurrentPointOnCurve > EarliestDateForDeclineStart Then
                                    MyAdjustableLine.AdjustablePoints(0).CurrentFunctionX = .DateOfCurrentPointOnCurve.ToOADate
                                Else
                                    MyAdjustableLine.AdjustablePoints(0).CurrentFunctionX = EarliestDateForDeclineStart.ToOADate
                                End If
                                .MoveToPointOnCurves_CumHC(.PrimaryDeclineModel.CumHydrocarbonAtPlateauEnd)
                                MyAdjustableLine.AdjustablePoints(1).CurrentFunctionX = .DateOfCurrentPointOnCurve.ToOADate
                                MyAdjustableLine.AdjustablePoints(2).EnsureVisible()
                            End With
                        End If
                    End If
                    ' As with gas-only models, a Decline model's oil points can be dragged only
                    ' under ftNoFit.
                    If MyProductionModelEntity.ProductionModel.DeclineFitOption = ProductionModel.FitOptions.ftNoFit Then
                        MyAdjustableLine.AdjustablePointsEnabled = True
                    Else
                        MyAdjustableLine.AdjustablePointsEnabled = False
                    End If
                    ' Without a plateau the plateau-end point has no meaning. Point 1 is made
                    ' transparent and placed 10% of the way from point 0 to point 2, so it still
                    ' lies between them.
                    If MyOilWaterDeclineModel.PrimaryDeclineModel.UsePlateau = False Then
                        MyAdjustableLine.AdjustablePointsSeries(1).Color = Color.Transparent
                        ' For example, with point 0 at OADate 40000 and point 2 at 50000, point 1
                        ' moves to 0.9 × 40000 + 0.1 × 50000 = 41000.
                        MyAdjustableLine.AdjustablePoints(1).CurrentFunctionX = 0.9 * MyAdjustableLine.AdjustablePoints(0).CurrentFunctionX + 0.1 * MyAdjustableLine.AdjustablePoints(2).CurrentFunctionX
                    Else
                        MyAdjustableLine.AdjustablePointsSeries(1).Color = FUTUREApplication.ChartColorForOil
                    End If

            End Select
            ' The settings summary is recorded and the line redrawn for every oil line, including
            ' model types that no case handled.
            MyAdjustableLine.ProductionModelSettingsSummaryAtTimeOfDefiningAdjustablePoints = MyProductionModelEntity.ProductionModel.ProductionModelSettingsSummary
            MyAdjustableLine.ApplyFunction()

        Next MyAdjustableLine

        ' Gas lines are shown and configured only for a GasOnly model or the active scenario. Gas
        ' lines of other inactive scenarios are hidden, when swapping is enabled, and their points
        ' disabled.
        For Each MyAdjustableLine In GasAdjustableLines
            Dim MyEntityInScenario As EntityInScenario = MyAdjustableLine.ParentEntity
            Dim MyProductionModelEntity As IProductionSource = MyEntityInScenario
            ' Or evaluates both operands, so the active-scenario check is read even for gas-only
            ' models.
            If MyProductionModelEntity.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly Or MyEntityInScenario.ParentScenario.IsActiveScenario Then
                ' When SwapDeclineCurvesWithScenarioChange is on, a line that qualifies is shown
                ' again and removed from the hidden list, so a later pass does not treat it as
                ' hidden.
                If FutureApp.SwapDeclineCurvesWithScenarioChange Then
                    MyAdjustableLine.FastLine.Visible = True
                    If Me.HiddenAdjustableLinesSetToNotVisible.Contains(MyAdjustableLine) Then Me.HiddenAdjustableLinesSetToNotVisible.Remove(MyAdjustableLine)
                End If

                ' With a gas decline, points are built once and then moved on later passes.
                ' Dragging is allowed only under ftNoFit, as for oil.
                If MyProductionModelEntity.ProductionModel.UsingGasDecline Then
                    With MyProductionModelEntity.ProductionModel.GasDeclineModel
                        ' The first build makes three points: plateau start, plateau end, and the
                        ' end of the last time step. Each of the first two is held between the
                        ' earliest decline start and the end of the last time step. Points left by
                        ' another gas option (two from a GOR trend) are built again.
                        If MyAdjustableLine.AdjustablePoints.Count <> 3 Then
                            MyAdjustableLine.ClearAllAdjustablePoints()
                            Dim PointOnLineDefiningFunction As AdjustablePoint.SubroutineToSetFunctionXandY = AddressOf .MovePointsOnRateTimeChart
                            .MoveToPointOnCurves_CumHC(.CumHydrocarbonAtPlateauStart)
                            Dim MinimumX As Date = .DateOfCurrentPointOnCurve
                            ' The first two points are clamped between the earliest decline start
                            ' and the end of the last time step. For example, a plateau start
                            ' computed after the forecast ends is pulled back to the last step's
                            ' end date.
                            If MinimumX > MyEntityInScenario.ParentScenario.ParentModel.TimeSteps.Specifications.Last.EndDate Then MinimumX = MyEntityInScenario.ParentScenario.ParentModel.TimeSteps.Specifications.Last.EndDate
                            If MinimumX < EarliestDateForDeclineStart Then MinimumX = EarliestDateForDeclineStart
                            Dim MyNewPoint As New AdjustablePoint(MyAdjustableLine, PointOnLineDefiningFunction, MinimumX.ToOADate)
                            MyAdjustableLine.AdjPointDeterminingXmin = MyNewPoint

                            .MoveToPointOnCurves_CumHC(.CumHydrocarbonAtPlateauEnd)
                            MinimumX = .DateOfCurrentPointOnCurve

                            If MinimumX > MyEntityInScenario.ParentScenario.ParentModel.TimeSteps.Specifications.Last.EndDate Then MinimumX = MyEntityInScenario.ParentScenario.ParentModel.TimeSteps.Specifications.Last.EndDate
                            If MinimumX < EarliestDateForDeclineStart Then MinimumX = EarliestDateForDeclineStart
                            MyNewPoint = New AdjustablePoint(MyAdjustableLine, PointOnLineDefiningFunction, MinimumX.ToOADate)

                            ' The variable now holds the model's last time-step end, reached
                            ' through the gas decline model's parent entity. It places the third
                            ' point at the end of the forecast.
                            MinimumX = CType(.ParentModel.ParentMsEntity, EntityInModel).ParentModel.TimeSteps.Specifications.Last.EndDate
                            MyNewPoint = New AdjustablePoint(MyAdjustableLine, PointOnLineDefiningFunction, MinimumX.ToOADate)
                        Else
                            ' Later passes move points 0 and 1 in place and leave point 2 where it
                            ' is.
                            .MoveToPointOnCurves_CumHC(.CumHydrocarbonAtPlateauStart)
                            ' The earliest decline start is read again from this line's model,
                            ' without the 1900 floor, before it limits point 0.
                            EarliestDateForDeclineStart = MyProductionModelEntity.ProductionModel.EarliestDateForDeclineStart
                            If .DateOfCurrentPointOnCurve > EarliestDateForDeclineStart Then
                                MyAdjustableLine.AdjustablePoints(0).CurrentFunctionX = .DateOfCurrentPointOnCurve.ToOADate
                            Else
                                MyAdjustableLine.AdjustablePoints(0).CurrentFunctionX = EarliestDateForDeclineStart.ToOADate
                            End If
                            .MoveToPointOnCurves_CumHC(.CumHydrocarbonAtPlateauEnd)
                            MyAdjustableLine.AdjustablePoints(1).CurrentFunctionX = .DateOfCurrentPointOnCurve.ToOADate
                            ' Without a plateau, point 1 is drawn transparent. With a plateau it
                            ' takes the production-gas colour.
                            If Not .UsePlateau Then
                                MyAdjustableLine.AdjustablePointsSeries(1).Color = Color.Transparent
                            Else
                                MyAdjustableLine.AdjustablePointsSeries(1).Color = FUTUREApplication.ChartColorForProductionGas
                            End If
                            MyAdjustableLine.AdjustablePoints(2).EnsureVisible()
                        End If
                    End With
                    If MyProductionModelEntity.ProductionModel.DeclineFitOption = ProductionModel.FitOptions.ftNoFit Then
                        MyAdjustableLine.AdjustablePointsEnabled = True
                    Else
                        MyAdjustableLine.AdjustablePointsEnabled = False
                    End If
                ElseIf MyProductionModelEntity.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Table And MyProductionModelEntity.ProductionModel.TableIsAdjustable Then
                    MyAdjustableLine.AdjustablePointsEnabled = True
                    MyAdjustableLine.ClearAllAdjustablePoints()
                    With MyProductionModelEntity.ProductionModel
                        MyAdjustableLine.Xminimum = .Table.OADateLowerBound
                        Dim MyAdjustableTable As FUTURE.AdjustableTable = .AdjTable
                        Dim MyNewPoint As AdjustablePoint
                        Dim PointXdefiningFunction As AdjustablePoint.SubroutineToSetFunctionXandY = AddressOf MyAdjustableTable.MoveGasPointsOnRateTimeChart
                        For PointIndex = 0 To MyAdjustableTable.NumberOfAdjustablePoints - 1
                            Dim PointX As Double = MyAdjustableTable.ForecastOADateFromTableIndexVariable(MyAdjustableTable.AdjPt_XValues(PointIndex))
                            MyNewPoint = New AdjustablePoint(MyAdjustableLine, PointXdefiningFunction, PointX)
                            If PointIndex = 0 Then
                                MyAdjustableLine.AdjPointDeterminingXmin = MyNewPoint
                            End If
                        Next
                        If MyAdjustableTable.NumberOfAdjustablePoints > 0 Then
                            MyAdjustableLine.AdjPointDeterminingXmax = MyNewPoint
                        End If

                    End With
                ElseIf MyProductionModelEntity.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Decline And MyProductionModelEntity.ProductionModel.GasOptionWithDecline = ProductionModel.GasOptionsWithDecline.GorTrend Then
                    MyAdjustableLine.ClearAllAdjustablePoints()
                    MyAdjustableLine.Xminimum = EarliestDateForDeclineStart.ToOADate
                    MyAdjustableLine.Xmaximum = MyEntityInScenario.ParentScenario.ParentModel.TimeSteps.Specifications.Last.EndDate.ToOADate

                    With MyProductionModelEntity.ProductionModel.OilWaterDeclineModel
                        Dim PointOnLineDefiningFunction As AdjustablePoint.SubroutineToSetFunctionXandY = AddressOf .MoveGasPointsOnRateTimeChartUsingGorTrend
                        Dim FirstPointForGas_ForUsePlateauTrue As Boolean
                        Dim MyNewPoint As AdjustablePoint
                        ' Not applies to the whole comparison, so a plateau start point is added
                        ' only when the primary decline uses a plateau and the liquid method is
                        ' not independent cut and rate declines.
                        If .PrimaryDeclineModel.UsePlateau And Not .LiquidCalculationType = DeclineModel_OilWater.LiquidCalculationTypes.IndependentCutAndRateDeclines Then
                            FirstPointForGas_ForUsePlateauTrue = True
                        Else
                            FirstPointForGas_ForUsePlateauTrue = False
                        End If
                        If FirstPointForGas_ForUsePlateauTrue Then
                            .MoveToPointOnCurves_CumHC(.PrimaryDeclineModel.CumHydrocarbonAtPlateauStart)
                            MyNewPoint = New AdjustablePoint(MyAdjustableLine, PointOnLineDefiningFunction, .DateOfCurrentPointOnCurve.ToOADate)
                            MyAdjustableLine.AdjPointDeterminingXmin = MyNewPoint
                        End If

                        ' A plateau-end point is always added. When no plateau start point was
                        ' created, it becomes the lower-limit point instead. The line ends up with
                        ' three points or two.
                        .MoveToPointOnCurves_CumHC(.PrimaryDeclineModel.CumHydrocarbonAtPlateauEnd)
                        Dim MyNewPoint2 As New AdjustablePoint(MyAdjustableLine, PointOnLineDefiningFunction, .DateOfCurrentPointOnCurve.ToOADate)

                        If Not FirstPointForGas_ForUsePlateauTrue Then
                            MyAdjustableLine.AdjPointDeterminingXmin = MyNewPoint2
                        End If
                        MyNewPoint2.EnsureVisible()

                        ' The last point sits at the end of the final time step, the same end used
                        ' for the oil and water lines.
                        Dim PlateauEndDate As Date = MyAdjustableLine.ParentEntity.ParentScenario.ParentModel.TimeSteps.Specifications.Last.EndDate
                        MyNewPoint = New AdjustablePoint(MyAdjustableLine, PointOnLineDefiningFunction, PlateauEndDate.ToOADate)
                        MyNewPoint.EnsureVisible()
                    End With
                    If MyProductionModelEntity.ProductionModel.DeclineFitOption = ProductionModel.FitOptions.ftNoFit Then
                        MyAdjustableLine.AdjustablePointsEnabled = True
                    Else
                        MyAdjustableLine.AdjustablePointsEnabled = False
                    End If
                Else
                    MyAdjustableLine.AdjustablePointsEnabled = False
                    With MyProductionModelEntity.ProductionModel
                        Dim Xminimum As Double
                        ' Xminimum starts at 0 as declared. For a model that is neither a table
                        ' with data nor a Fglr-trend decline, the minimum below becomes min(0,
                        ' model start OADate), which is 0 for any start after 30 December 1899.
                        If .ProductionModelType = FUTURE.ProductionModel.ProductionModelTypes.Table And Not .Table.NoDataAvailable Then
                            Xminimum = .Table.OADateLowerBound
                        ' For a Fglr trend, the lower limit is the date at which the gas
                        ' breakthrough start is reached. That date is then raised, if needed, to
                        ' the start of the oil model's fully defined range.
                        ElseIf .ProductionModelType = FUTURE.ProductionModel.ProductionModelTypes.Decline And .GasOptionWithDecline = FUTURE.ProductionModel.GasOptionsWithDecline.FglrTrend Then
                            'We should use the first point on Gas-oil curve - if this is after the profile start date of the next phase used for decline then get the first date for which oil decline occurs'
                            If TypeOf MyEntityInScenario Is WellProperties AndAlso CType(MyEntityInScenario, WellProperties).Well.ReadCumsAtPredStartFromHistFlag Then
                                'First date on GOR-time as found on the Historical load parameters tab - or if no such date run out of the historical dataset that is not markered as ReadAtPredStart'
                                Dim HistProfile As DatabaseProductionProfile = CType(MyEntityInScenario, WellProperties).Well.HistoricalProductionProfile
                                ' Wells that read cumulatives at prediction start from history
                                ' take the date from the historical cumulative-liquid-versus-time
                                ' function through InvF. Without usable history they fall back to
                                ' the model start date.
                                If HistProfile IsNot Nothing AndAlso Not HistProfile.NoDataFound Then
                                    Xminimum = HistProfile.CumulativesAsXYfnsOfTime.Liquid.InvF(.FGLRmodel.GasBreakThroughStart, False, False)
                                Else
                                    Xminimum = MyEntityInScenario.ParentScenario.ParentModel.StartDate.ToOADate
                                End If
                            Else
                                ' Otherwise the primary decline is moved to the cumulative liquid
                                ' equal to the breakthrough start, and the date reached there
                                ' becomes the lower limit.
                                .OilWaterDeclineModel.PrimaryDeclineModel.MoveToPointOnCurves_CumLiquid(.FGLRmodel.GasBreakThroughStart)
                                Xminimum = .OilWaterDeclineModel.DateOfCurrentPointOnCurve.ToOADate
                            End If
                            ' Dates before the start of the oil model's fully defined range are
                            ' raised to that start, so the gas curve never begins where oil is
                            ' undefined.
                            Dim StartOfOilDefinedRange As Double = .OilWaterDeclineModel.DateOfStartOfFullyDefinedRange.ToOADate
                            If Xminimum < StartOfOilDefinedRange Then Xminimum = StartOfOilDefinedRange
                        End If
                        ' The earlier of the computed minimum and the model start is used. The
                        ' curve therefore always reaches back at least to the model start.
                        MyAdjustableLine.Xminimum = Utilities.Min(Xminimum, MyEntityInScenario.ParentScenario.ParentModel.StartDate.ToOADate)

                    End With
                End If
            Else
                ' Hidden lines are recorded in HiddenAdjustableLinesSetToNotVisible, so the next
                ' pass can tell which lines to show again.
                If FutureApp.SwapDeclineCurvesWithScenarioChange Then
                    MyAdjustableLine.FastLine.Visible = False
                    Me.HiddenAdjustableLinesSetToNotVisible.Add(MyAdjustableLine)
                End If
                MyAdjustableLine.AdjustablePointsEnabled = False
            End If
            MyAdjustableLine.ProductionModelSettingsSummaryAtTimeOfDefiningAdjustablePoints = MyProductionModelEntity.ProductionModel.ProductionModelSettingsSummary
            MyAdjustableLine.ApplyFunction()

        Next MyAdjustableLine

        ' Holds the X of the last table point created, which becomes the line's upper X limit in
        ' the table branches below.
        Dim newPointX As Double

        ' Water and liquid lines share this loop. Membership in WaterAdjustableLines picks the
        ' water cut-model functions over the liquid primary-decline functions.
        For Each MyAdjustableLine In OtherAdjustableLines

            Dim MyEntityInScenario As EntityInScenario = MyAdjustableLine.ParentEntity
            Dim MyProductionModelEntity As IProductionSource = MyEntityInScenario

            ' In inactive scenarios a line is hidden only if it is currently visible, so it is not
            ' added to the hidden list a second time on repeated passes.
            If Not MyEntityInScenario.ParentScenario.IsActiveScenario Then
                If FutureApp.SwapDeclineCurvesWithScenarioChange Then
                    If MyAdjustableLine.FastLine.Visible Then
                        MyAdjustableLine.FastLine.Visible = False
                        Me.HiddenAdjustableLinesSetToNotVisible.Add(MyAdjustableLine)
                    End If
                End If

                MyAdjustableLine.AdjustablePointsEnabled = False
            Else
                ' In the active scenario, only lines this class hid itself are shown again. A line
                ' made invisible by other means stays hidden.
                If FutureApp.SwapDeclineCurvesWithScenarioChange Then
                    If Me.HiddenAdjustableLinesSetToNotVisible.Contains(MyAdjustableLine) Then
                        Me.HiddenAdjustableLinesSetToNotVisible.Remove(MyAdjustableLine)
                        MyAdjustableLine.FastLine.Visible = True
                    End If
                End If

                ' Decline models build a single point once, when the line has none, and on later
                ' passes only reposition point 0.
                If MyProductionModelEntity.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Decline Then
                    If MyAdjustableLine.AdjustablePoints.Count = 0 Then
                        If WaterAdjustableLines.Contains(MyAdjustableLine) Then
                            With MyProductionModelEntity.ProductionModel.OilWaterDeclineModel
                                Dim PointOnLineDefiningFunction As AdjustablePoint.SubroutineToSetFunctionXandY = AddressOf MyProductionModelEntity.ProductionModel.OilWaterDeclineModel.MoveWaterPointOnRateTimeChart
                                .MoveToPointOnCurves_CumHC(.CutModel.CumHydrocarbonAtPlateauStart)
                                Dim FunctionPlateauDateStart As Date = .DateOfCurrentPointOnCurve
                                ' The single point starts at the model's plateau start, clamped
                                ' between the earliest decline start and the end of the last time
                                ' step. For example, a plateau start before the earliest decline
                                ' start becomes the earliest decline start.
                                If FunctionPlateauDateStart > MyEntityInScenario.ParentScenario.ParentModel.TimeSteps.Specifications.Last.EndDate Then FunctionPlateauDateStart = MyEntityInScenario.ParentScenario.ParentModel.TimeSteps.Specifications.Last.EndDate
                                If FunctionPlateauDateStart < EarliestDateForDeclineStart Then FunctionPlateauDateStart = EarliestDateForDeclineStart
                                Dim MyNewPoint As New AdjustablePoint(MyAdjustableLine, PointOnLineDefiningFunction, FunctionPlateauDateStart.ToOADate)
                                MyAdjustableLine.AdjPointDeterminingXmin = MyNewPoint
                                ' This point can be dragged along X only, so it shifts the start
                                ' date without changing the rate.
                                MyAdjustableLine.DragPoint.Style = Steema.TeeChart.Tools.DragPointStyles.X

                            End With

                        Else
                            With MyProductionModelEntity.ProductionModel.OilWaterDeclineModel
                                Dim PointOnLineDefiningFunction As AdjustablePoint.SubroutineToSetFunctionXandY = AddressOf MyProductionModelEntity.ProductionModel.OilWaterDeclineModel.MoveLiquidPointOnRateTimeChart
                                .MoveToPointOnCurves_CumHC(.PrimaryDeclineModel.CumHydrocarbonAtPlateauStart)
                                Dim FunctionPlateauDateStart As Date = .DateOfCurrentPointOnCurve
                                If FunctionPlateauDateStart > MyEntityInScenario.ParentScenario.ParentModel.TimeSteps.Specifications.Last.EndDate Then FunctionPlateauDateStart = MyEntityInScenario.ParentScenario.ParentModel.TimeSteps.Specifications.Last.EndDate
                                If FunctionPlateauDateStart < EarliestDateForDeclineStart Then FunctionPlateauDateStart = EarliestDateForDeclineStart
                                Dim MyNewPoint As New AdjustablePoint(MyAdjustableLine, PointOnLineDefiningFunction, FunctionPlateauDateStart.ToOADate)
                                MyAdjustableLine.AdjPointDeterminingXmin = MyNewPoint
                                MyAdjustableLine.DragPoint.Style = Steema.TeeChart.Tools.DragPointStyles.X
                            End With

                        End If
                    End If
                    With MyProductionModelEntity.ProductionModel.OilWaterDeclineModel
                        ' Unless liquid comes from primary and secondary cut declines, the point
                        ' is editable, and point 0 follows the rate model's plateau start, held at
                        ' or after the earliest decline start.
                        If .LiquidCalculationType <> DeclineModel_OilWater.LiquidCalculationTypes.UsingPrimaryAndSecondaryCutDeclineModels Then
                            MyAdjustableLine.AdjustablePointsEnabled = True
                            With .RateModel
                                .MoveToPointOnCurves_CumHC(.CumHydrocarbonAtPlateauStart)
                                EarliestDateForDeclineStart = MyProductionModelEntity.ProductionModel.EarliestDateForDeclineStart
                                If .DateOfCurrentPointOnCurve > EarliestDateForDeclineStart Then
                                    MyAdjustableLine.AdjustablePoints(0).CurrentFunctionX = .DateOfCurrentPointOnCurve.ToOADate
                                Else
                                    MyAdjustableLine.AdjustablePoints(0).CurrentFunctionX = EarliestDateForDeclineStart.ToOADate
                                End If

                            End With
                        Else
                            ' With primary and secondary cut declines the line is not editable.
                            ' Only its lower X limit is set, to the later of the fully defined
                            ' range start and the earliest decline start.
                            MyAdjustableLine.AdjustablePointsEnabled = False
                            EarliestDateForDeclineStart = MyProductionModelEntity.ProductionModel.EarliestDateForDeclineStart
                            Dim StartOfCutDefinedRange = .DateOfStartOfFullyDefinedRange
                            If StartOfCutDefinedRange < EarliestDateForDeclineStart Then StartOfCutDefinedRange = EarliestDateForDeclineStart 'Don't allow start of Decline for liquid to be prior to start of Decline for gas'
                            MyAdjustableLine.Xminimum = StartOfCutDefinedRange.ToOADate
                        End If
                    End With
                ElseIf MyProductionModelEntity.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly And WaterAdjustableLines.Contains(MyAdjustableLine) Then
                    ' For a gas-only model the water line is rebuilt on every pass, with the same
                    ' two- or three-point layout as the gas-only oil line, but using the water
                    ' drag handler.
                    MyAdjustableLine.ClearAllAdjustablePoints()
                    MyAdjustableLine.Xminimum = EarliestDateForDeclineStart.ToOADate
                    MyAdjustableLine.Xmaximum = MyEntityInScenario.ParentScenario.ParentModel.TimeSteps.Specifications.Last.EndDate.ToOADate
                    With MyProductionModelEntity.ProductionModel.GasDeclineModel
                        Dim PointOnLineDefiningFunction As AdjustablePoint.SubroutineToSetFunctionXandY = AddressOf MyProductionModelEntity.ProductionModel.GasDeclineModel.MoveWaterPointsOnRateTimeChart
                        ' With a plateau, the first point at the plateau start sets the lower
                        ' limit. Without one, the line has only the plateau-start and end points.
                        If .UsePlateau Then
                            .MoveToPointOnCurves_CumHC(.CumHydrocarbonAtPlateauStart)
                            Dim MyNewPoint As New AdjustablePoint(MyAdjustableLine, PointOnLineDefiningFunction, .DateOfCurrentPointOnCurve.ToOADate)
                            MyAdjustableLine.AdjPointDeterminingXmin = MyNewPoint
                        End If

                        .MoveToPointOnCurves_CumHC(.CumHydrocarbonAtPlateauStart)    'This represents the start of plateau - or the only point in this instance'
                        Dim MyNewPoint2 As New AdjustablePoint(MyAdjustableLine, PointOnLineDefiningFunction, .DateOfCurrentPointOnCurve.ToOADate)

                        'Plateau end point'
                        Dim PlateauEndDate As Date = MyAdjustableLine.ParentEntity.ParentScenario.ParentModel.TimeSteps.Specifications.Last.EndDate
                        Dim MyNewPoint3 As New AdjustablePoint(MyAdjustableLine, PointOnLineDefiningFunction, PlateauEndDate.ToOADate)
                        MyNewPoint3.EnsureVisible()
                    End With
                    If MyProductionModelEntity.ProductionModel.DeclineFitOption = ProductionModel.FitOptions.ftNoFit Then
                        MyAdjustableLine.AdjustablePointsEnabled = True
                    Else
                        MyAdjustableLine.AdjustablePointsEnabled = False
                    End If
                    MyAdjustableLine.DragPoint.Style = Steema.TeeChart.Tools.DragPointStyles.X
                ElseIf MyProductionModelEntity.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Table And MyProductionModelEntity.ProductionModel.TableIsAdjustable Then

                    ' Adjustable tables build one point per table point, through the water or the
                    ' liquid drag handler. The points are then left disabled, and the X range runs
                    ' from the table's first date to the last point created.
                    If WaterAdjustableLines.Contains(MyAdjustableLine) Then
                        MyAdjustableLine.ClearAllAdjustablePoints()
                        With MyProductionModelEntity.ProductionModel
                            MyAdjustableLine.Xminimum = .Table.OADateLowerBound
                            Dim MyAdjustableTable As FUTURE.AdjustableTable = .AdjTable
                            Dim MyNewPoint As AdjustablePoint
                            Dim PointXdefiningFunction As AdjustablePoint.SubroutineToSetFunctionXandY = AddressOf MyAdjustableTable.MoveWaterPointsOnRateTimeChart
                            For PointIndex = 0 To MyAdjustableTable.NumberOfAdjustablePoints - 1
                                newPointX = MyAdjustableTable.ForecastOADateFromTableIndexVariable(MyAdjustableTable.AdjPt_XValues(PointIndex))
                                MyNewPoint = New AdjustablePoint(MyAdjustableLine, PointXdefiningFunction, newPointX)
                                If PointIndex = 0 Then
                                    MyAdjustableLine.AdjPointDeterminingXmin = MyNewPoint
                                End If
                            Next
                            If MyAdjustableTable.NumberOfAdjustablePoints > 0 Then
                                MyAdjustableLine.AdjPointDeterminingXmax = MyNewPoint
                            End If
                        End With
                        MyAdjustableLine.AdjustablePointsEnabled = False
                        ' Xmaximum takes the X of the last table point, so the line's range ends
                        ' at the table's last adjustable date.
                        MyAdjustableLine.Xmaximum = newPointX

                    Else
                        MyAdjustableLine.ClearAllAdjustablePoints()
                        With MyProductionModelEntity.ProductionModel
                            MyAdjustableLine.Xminimum = .Table.OADateLowerBound
                            Dim MyAdjustableTable As FUTURE.AdjustableTable = .AdjTable
                            Dim MyNewPoint As AdjustablePoint
                            Dim PointXdefiningFunction As AdjustablePoint.SubroutineToSetFunctionXandY = AddressOf MyAdjustableTable.MoveLiquidPointsOnRateTimeChart
                            For PointIndex = 0 To MyAdjustableTable.NumberOfAdjustablePoints - 1
                                newPointX = MyAdjustableTable.ForecastOADateFromTableIndexVariable(MyAdjustableTable.AdjPt_XValues(PointIndex))
                                MyNewPoint = New AdjustablePoint(MyAdjustableLine, PointXdefiningFunction, newPointX)
                                If PointIndex = 0 Then
                                    MyAdjustableLine.AdjPointDeterminingXmin = MyNewPoint
                                End If
                            Next
                            If MyAdjustableTable.NumberOfAdjustablePoints > 0 Then
                                MyAdjustableLine.AdjPointDeterminingXmax = MyNewPoint
                            End If
                        End With
                        MyAdjustableLine.AdjustablePointsEnabled = False
                        MyAdjustableLine.Xmaximum = newPointX
                    End If
                Else
                    ' Any other case leaves points disabled. A table with data still sets the
                    ' lower limit: the table's first date for an adjustable table, or the earlier
                    ' of that date and the model start for a fixed one.
                    MyAdjustableLine.AdjustablePointsEnabled = False
                    With MyProductionModelEntity.ProductionModel
                        If .ProductionModelType = ProductionModel.ProductionModelTypes.Table And Not .Table.NoDataAvailable Then
                            If .TableIsAdjustable Then
                                MyAdjustableLine.Xminimum = .Table.OADateLowerBound
                            Else
                                MyAdjustableLine.Xminimum = Utilities.Min(.Table.OADateLowerBound, MyEntityInScenario.ParentScenario.ParentModel.StartDate.ToOADate)
                            End If
                        End If
                    End With

                End If
            End If
            ' As in the other loops, every water and liquid line records the settings summary and
            ' is redrawn, whether active, hidden or unchanged.
            MyAdjustableLine.ProductionModelSettingsSummaryAtTimeOfDefiningAdjustablePoints = MyProductionModelEntity.ProductionModel.ProductionModelSettingsSummary

            MyAdjustableLine.ApplyFunction()


        Next MyAdjustableLine

    End Sub
    ''' <summary>
    ''' The sub-header shows the oil parameter summary string of DataProductionSource's production
    ''' model.
    ''' </summary>
    Protected Overrides Function GetSubHeaderText() As String

        Return DataProductionSource.ProductionModel.OilParameterSummaryDisplayString

    End Function


    ''' <summary>
    ''' Has no Handles clause and an empty body, so nothing in this class runs when the form closes.
    ''' </summary>
    Private Sub InteractivePZChartForm_FormClosed(sender As Object, e As FormClosedEventArgs)

    End Sub

End Class
