' Plots produced gas rate against cumulative gas on the left axis, with oil-gas and water-gas
' ratios on a right axis. The data appear as historical and well-test point series, plus one
' adjustable forecast line of each kind per editable scenario. SetUpCurvesAndAxes sets the
' captions and adds the point series. For each scenario it then creates a gas-rate, an OGR and a
' WGR line that share cumulative-gas bounds and prediction start and end callbacks.
' UpdateCurveSetUp_DerivedClassSpecific finds those lines again by title prefix through the three
' list properties and places their draggable points from the gas decline model, so the prefixes
' given at creation are what link the two stages.
Imports Steema.TeeChart
Imports Steema.TeeChart.Styles

Friend Class InteractivePZChartForm
    Inherits InteractiveChartForm

    ''' <summary>
    ''' Builds a gray gas-rate line for another well. The curve is that well's gas rate as a
    ''' function of cumulative gas, evaluated between its model's cumulative-gas bounds. Its points
    ''' are disabled, its legend is hidden, and its title is "ProdGas_" plus the well name.
    ''' </summary>
    Protected Overrides Function AddLineFromOtherWellProperties(ByVal FromWellProps As WellProperties) As AdjustableTeeChartLine
        With FromWellProps
            Dim LowerBound = .ProductionModel.ModelCumProdGasLowerBound
            Dim UpperBound = .ProductionModel.ModelCumProdGasUpperBound
            Dim XtoY As New AdjustableTeeChartLine.XtoYfunction(AddressOf .ProductionModel.ChartGasRateFromCumulative)
            Dim TL1 As New AdjustableTeeChartLine(Chart1, XtoY, LowerBound, UpperBound, 1, 1)
            ' Same small positive range floor as the scenario gas-rate lines, so both kinds of
            ' gas-rate curve are bounded alike.
            TL1.FunctionRangeLowerBound.ConstantValue = 0.0001
            ' In metric mode X (cumulative gas) and Y (gas rate) get the same multiplier because
            ' both are gas volumes; in field units the multipliers keep their defaults.
            If UseMetricUnits Then
                TL1.FunctionXtoPlotMultiplier = 0.02831657936#
                TL1.FunctionYtoPlotMultiplier = 0.02831657936#
            End If
            TL1.Title = "ProdGas_" & FromWellProps.Name
            With TL1.FastLine
                .Color = Color.Gray
                .Legend.Visible = False
            End With
            TL1.AdjustablePointsEnabled = False
            ' Evaluated last, after bounds, multipliers and flags are set, so the plotted curve
            ' reflects all of them.
            TL1.ApplyFunction()
            Return TL1
        End With
    End Function

    ''' <summary>
    ''' Rebuilt on each read by scanning AdjustableLines, so callers get a snapshot. A line
    ''' qualifies if its title is longer than seven characters and starts with "ProdGas". Titles
    ''' made in this form ("ProdGas_" plus a name) pass, but a title of exactly "ProdGas" does not.
    ''' </summary>
    Public ReadOnly Property GasRateAdjustableLines() As List(Of AdjustableLineForInteractiveChart)
        Get
            Dim return_ As New List(Of AdjustableLineForInteractiveChart)
            For Each TL1 In AdjustableLines
                If TL1.FastLine.Title.Length > 7 AndAlso TL1.FastLine.Title.Substring(0, 7) = "ProdGas" Then
                    return_.Add(TL1)
                End If
            Next
            Return return_
        End Get
    End Property

    Public ReadOnly Property OgrAdjustableLines() As List(Of AdjustableLineForInteractiveChart)
        Get
            Dim return_ As New List(Of AdjustableLineForInteractiveChart)
            For Each TL1 In AdjustableLines
                ' Selection rests only on the "OGR" title prefix given when the line was created;
                ' renaming that title drops the line from this list and from the OGR updates.
                If TL1.FastLine.Title.Substring(0, 3) = "OGR" Then
                    return_.Add(TL1)
                End If
            Next
            Return return_
        End Get
    End Property

    Public ReadOnly Property WgrAdjustableLines() As List(Of AdjustableLineForInteractiveChart)
        Get
            Dim return_ As New List(Of AdjustableLineForInteractiveChart)
            For Each TL1 In AdjustableLines
                ' Same prefix rule as the OGR list, matching "WGR" instead.
                If TL1.FastLine.Title.Substring(0, 3) = "WGR" Then
                    return_.Add(TL1)
                End If
            Next
            Return return_
        End Get
    End Property

    ''' <summary>
    ''' Sets axis captions, then adds the measured history and well-test point series, then builds
    ''' the scenario forecast lines. Any Units value other than "Field" gets the metric captions and
    ''' the metric arrays.
    ''' </summary>
    Public Overrides Sub SetUpCurvesAndAxes()
        With Chart1.Axes
            If MyModelEntity.ParentModel.Units = "Field" Then
                If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                    .Left.Title.Caption = "Produced gas rate (kscf per calender day)"
                Else
                    .Left.Title.Caption = "Produced gas rate (kscf per operating day)"
                End If
                .Bottom.Title.Caption = "Cumulative gas (kscf)"
                .Right.Title.Caption = "OGR, WGR (stb per MM scf)"
            Else
                If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                    .Left.Title.Caption = "Produced gas rate (ksm3 per calender day)"
                Else
                    .Left.Title.Caption = "Produced gas rate (ksm3 per operating day)"
                End If
                .Bottom.Title.Caption = "Cumulative gas (ksm3)"
                .Right.Title.Caption = "OGR, WGR (sm3 per MM sm3)"
            End If
        End With
        ChartShortName = "Gas rate vs cum."
        ' History series are added only when the profile has data. Gas rate, OGR and WGR all share
        ' cumulative gas on X, and the two ratios sit on the right axis.
        If Not MyModelEntityWithForecastProfile.HistoricalProductionProfile.NoDataFound Then
            Dim s As Points
            s = New Points(Chart1.Chart)
            s.Title = "ProdGas_History"
            s.Color = FUTUREApplication.ChartColorForProductionGas
            With s.Pointer
                .Style = PointerStyles.DiagCross
                ' Halves the pointer's existing size instead of setting a fixed one, so history
                ' crosses are smaller than the default. Test points below use fixed-size circles
                ' instead.
                .HorizSize = .HorizSize / 2
                .VertSize = .VertSize / 2
                .Pen.Color = FUTUREApplication.ChartColorForProductionGas
            End With
            With MyModelEntityWithForecastProfile.HistoricalProductionProfile.ProdGas
                If MyModelEntity.ParentModel.Units = "Field" Then
                    If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                        ' The rate array follows the same per-calendar-day or per-operating-day
                        ' choice that picked the left axis caption, so points and caption agree.
                        s.Add(.GetCumArray(False), .GetArray_RatePerCalendarDay(False), False)
                    Else
                        s.Add(.GetCumArray(False), .GetArray_RatePerProductionDay(False), False)
                    End If
                Else
                    If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                        s.Add(.GetArray_Cumulative_Metric(), .GetArray_RatePerCalendarDay_Metric(False), False)
                    Else
                        s.Add(.GetArray_Cumulative_Metric(), .GetArray_RatePerProductionDay_Metric(False), False)
                    End If
                End If
            End With
            s = New Points(Chart1.Chart)
            s.Title = "OGR_History"
            s.Color = FUTUREApplication.ChartColorForOil
            s.VertAxis = Styles.VerticalAxis.Right
            With s.Pointer
                .Style = PointerStyles.DiagCross
                .HorizSize = .HorizSize / 2
                .VertSize = .VertSize / 2
                .Pen.Color = FUTUREApplication.ChartColorForOil
            End With
            With MyModelEntityWithForecastProfile.HistoricalProductionProfile
                If MyModelEntity.ParentModel.Units = "Field" Then
                    ' The field branch passes False and the metric branch passes True to both the
                    ' cumulative and the ratio arrays, keeping X and Y in one unit system.
                    s.Add(.ProdGas.GetCumArray(False), .CGR.GetArray(False, 1000, Double.NaN), False)
                Else
                    s.Add(.ProdGas.GetCumArray(True), .CGR.GetArray(True, 1000, Double.NaN), False)
                End If
            End With
            s = New Points(Chart1.Chart)
            s.Title = "WGR_History"
            s.Color = Color.Blue
            s.VertAxis = Styles.VerticalAxis.Right
            With s.Pointer
                .Style = PointerStyles.DiagCross
                .HorizSize = .HorizSize / 2
                .VertSize = .VertSize / 2
                .Pen.Color = Color.Blue
            End With
            With MyModelEntityWithForecastProfile.HistoricalProductionProfile
                If MyModelEntity.ParentModel.Units = "Field" Then
                    s.Add(.ProdGas.GetCumArray(False), .WGR.GetArray(False, 1000, Double.NaN), False)
                Else
                    s.Add(.ProdGas.GetCumArray(True), .WGR.GetArray(True, 1000, Double.NaN), False)
                End If
            End With
        End If
        ' Well tests are shown only for Well entities, and only when the parent model enables
        ' them.
        If TypeOf MyModelEntity Is Well And MyModelEntity.ParentModel.ShowWellTestsInDeclineCharts Then
            If Not MyModelEntity.AsWellSegment.WellTestProfile.NoDataFound Then
                Dim s As Points
                s = New Points(Chart1.Chart)
                ' Test series reuse the history colours and axis placement, so the marker shape is
                ' what tells tests from history.
                s.Title = "ProdGas_Test"
                s.Color = FUTUREApplication.ChartColorForProductionGas
                With s.Pointer
                    .Style = PointerStyles.Circle
                    .HorizSize = 2
                    .VertSize = 2
                    .Pen.Color = FUTUREApplication.ChartColorForProductionGas
                End With
                With MyModelEntity.AsWellSegment.WellTestProfile.ProdGas
                    If MyModelEntity.ParentModel.Units = "Field" Then
                        If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                            s.Add(.GetCumArray(False), .GetArray_RatePerCalendarDay(False), False)
                        Else
                            s.Add(.GetCumArray(False), .GetArray_RatePerProductionDay(False), False)
                        End If
                    Else
                        If MyModelEntity.ParentModel.UseProdPerCalDayInDeclineChart Then
                            s.Add(.GetArray_Cumulative_Metric(), .GetArray_RatePerCalendarDay_Metric(False), False)
                        Else
                            s.Add(.GetArray_Cumulative_Metric(), .GetArray_RatePerProductionDay_Metric(False), False)
                        End If
                    End If
                End With
                s = New Points(Chart1.Chart)
                s.Title = "OGR_Test"
                s.Color = FUTUREApplication.ChartColorForOil
                s.VertAxis = Styles.VerticalAxis.Right
                With s.Pointer
                    .Style = PointerStyles.Circle
                    .HorizSize = 2
                    .VertSize = 2
                    .Pen.Color = FUTUREApplication.ChartColorForOil
                End With
                With MyModelEntity.AsWellSegment.WellTestProfile
                    If MyModelEntity.ParentModel.Units = "Field" Then
                        s.Add(.ProdGas.GetCumArray(False), .CGR.GetArray(False, 1000, Double.NaN), False)
                    Else
                        s.Add(.ProdGas.GetCumArray(True), .CGR.GetArray(True, 1000, Double.NaN), False)
                    End If
                End With
                s = New Points(Chart1.Chart)
                s.Title = "WGR_Test"
                s.Color = Color.Blue
                s.VertAxis = Styles.VerticalAxis.Right
                With s.Pointer
                    .Style = PointerStyles.Circle
                    .HorizSize = 2
                    .VertSize = 2
                    .Pen.Color = Color.Blue
                End With
                With MyModelEntity.AsWellSegment.WellTestProfile
                    If MyModelEntity.ParentModel.Units = "Field" Then
                        s.Add(.ProdGas.GetCumArray(False), .WGR.GetArray(False, 1000, Double.NaN), False)
                    Else
                        s.Add(.ProdGas.GetCumArray(True), .WGR.GetArray(True, 1000, Double.NaN), False)
                    End If
                End With
            End If
        End If
        SetUpPredictionStartAndEndPointSeries(True)
        ' Forecast lines are drawn only on the chart of one production well (NetworkType 0, as the
        ' water-cut chart tests it). Injection wells show measured points alone.
        If NetworkType = Network.NetworkTypeList.ftProduction Then
            'solo an cell well
            Dim ThisDataProductionSource As IProductionSource
            ' Creates one set of three lines per editable scenario entity. Each entity must
            ' implement IProductionSource, or the CType cast throws an InvalidCastException.
            For Each ModelEntity_ In MyModelEntity.GetEditableScenarioEntities
                ThisDataProductionSource = CType(ModelEntity_, IProductionSource)
                Dim LowerBound = ThisDataProductionSource.ProductionModel.ModelCumProdGasLowerBound
                Dim UpperBound = ThisDataProductionSource.ProductionModel.ModelCumProdGasUpperBound
                Dim XtoY As New AdjustableTeeChartLine.XtoYfunction(AddressOf ThisDataProductionSource.ProductionModel.ChartGasRateFromCumulative)

                ' The prediction start and end are supplied as callbacks rather than fixed
                ' numbers, so they are read from the model whenever the line asks for them.
                Dim TL1 As New AdjustableLineForInteractiveChart(Me, ModelEntity_, XtoY, LowerBound, UpperBound, 1, 1)
                TL1.PredictionStart_X = New AdjustableLineForInteractiveChart.ParameterlessFn(AddressOf ThisDataProductionSource.CumProdGasAtPredStart)
                TL1.PredictionEnd_X = New AdjustableLineForInteractiveChart.ParameterlessFn(AddressOf ThisDataProductionSource.ProductionModel.CumulativeProdGasAtPredictionEnd)
                TL1.FunctionRangeLowerBound.ConstantValue = 0.0001
                If UseMetricUnits Then
                    TL1.FunctionXtoPlotMultiplier = 0.02831657936#
                    TL1.FunctionYtoPlotMultiplier = 0.02831657936#
                End If
                ' The "ProdGas_" prefix plus the scenario name is what GasRateAdjustableLines
                ' later matches on.
                TL1.Title = "ProdGas_" & ModelEntity_.ParentScenario.ScenarioName
                TL1.FastLine.Color = FUTUREApplication.ChartColorForProductionGas
                TL1.AdjustablePointsSeries.Pointer.Brush.Color = FUTUREApplication.ChartColorForProductionGas

                ' TL1 is reused for the OGR line. It keeps the gas-rate line's X bounds and
                ' prediction callbacks, so all three scenario curves span the same cumulative-gas
                ' range.
                XtoY = New AdjustableTeeChartLine.XtoYfunction(AddressOf ThisDataProductionSource.ProductionModel.CGRFromCumulativeProdGas)
                TL1 = New AdjustableLineForInteractiveChart(Me, ModelEntity_, XtoY, LowerBound, UpperBound, 1, 1)
                TL1.PredictionStart_X = New AdjustableLineForInteractiveChart.ParameterlessFn(AddressOf ThisDataProductionSource.CumProdGasAtPredStart)
                TL1.PredictionEnd_X = New AdjustableLineForInteractiveChart.ParameterlessFn(AddressOf ThisDataProductionSource.ProductionModel.CumulativeProdGasAtPredictionEnd)
                ' For ratio lines the Y multiplier differs from the X one because Y is a
                ' liquid-per-gas ratio, not a gas volume; in field units X gets no multiplier.
                If UseMetricUnits Then
                    TL1.FunctionXtoPlotMultiplier = 0.02831657936#
                    TL1.FunctionYtoPlotMultiplier = 5614.6259  'OK
                Else
                    TL1.FunctionYtoPlotMultiplier = 1000  '  to get stb div MM scf
                End If
                With TL1
                    ' Both the line and its draggable points go on the right axis, matching the
                    ' right caption and the history ratio points.
                    .FastLine.VertAxis = Styles.VerticalAxis.Right
                    .Title = "OGR_" & ModelEntity_.ParentScenario.ScenarioName
                    .FastLine.Color = FUTUREApplication.ChartColorForOil
                End With
                TL1.AdjustablePointsSeries.VertAxis = Styles.VerticalAxis.Right
                TL1.AdjustablePointsSeries.Pointer.Brush.Color = FUTUREApplication.ChartColorForOil

                ' Built like the OGR line, differing only in the model function, the "WGR_" title
                ' prefix and the blue colour.
                XtoY = New AdjustableTeeChartLine.XtoYfunction(AddressOf ThisDataProductionSource.ProductionModel.WGRFromCumulativeProdGas)
                TL1 = New AdjustableLineForInteractiveChart(Me, ModelEntity_, XtoY, LowerBound, UpperBound, 1, 1)
                TL1.PredictionStart_X = New AdjustableLineForInteractiveChart.ParameterlessFn(AddressOf ThisDataProductionSource.CumProdGasAtPredStart)
                TL1.PredictionEnd_X = New AdjustableLineForInteractiveChart.ParameterlessFn(AddressOf ThisDataProductionSource.ProductionModel.CumulativeProdGasAtPredictionEnd)
                If UseMetricUnits Then
                    TL1.FunctionXtoPlotMultiplier = 0.02831657936#
                    TL1.FunctionYtoPlotMultiplier = 5614.6259   ' OK
                Else
                    TL1.FunctionYtoPlotMultiplier = 1000   ' convert from bbl /scf to bbl / mlt scf
                End If
                With TL1
                    .FastLine.VertAxis = Styles.VerticalAxis.Right
                    .Title = "WGR_" & ModelEntity_.ParentScenario.ScenarioName
                    .FastLine.Color = Color.Blue
                End With
                TL1.AdjustablePointsSeries.VertAxis = Styles.VerticalAxis.Right
                TL1.AdjustablePointsSeries.Pointer.Brush.Color = Color.Blue
            Next ' each well
        End If
    End Sub

    Friend Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Called after InitializeComponent, so it acts on a form whose designer-created controls
        ' already exist.
        ApplyOSFont(Me)

    End Sub

    ''' <summary>
    ''' Acts only on production networks. Gas-rate lines get four points, created once and then
    ''' repositioned on later calls; OGR and WGR lines have their points cleared and rebuilt on
    ''' every call. Each loop iteration ends with ApplyFunction, so the curve is redrawn with the
    ''' new points and bounds.
    ''' </summary>
    Public Overrides Sub UpdateCurveSetUp_DerivedClassSpecific()

        If NetworkType = Network.NetworkTypeList.ftProduction Then

            'solo gas well
            For Each TL1 In GasRateAdjustableLines
                Dim DPS As IProductionSource = CType(TL1.ParentEntity, IProductionSource)
                ' Points are handled only when the gas decline model is in use, and dragging is
                ' allowed only when the fit option is all parameters.
                If DPS.ProductionModel.UsingGasDecline Then
                    If DPS.ProductionModel.DeclineFitOption = ProductionModel.DeclineFitOptions.ftAllParameters Then
                        TL1.AdjustablePointsEnabled = True
                    Else
                        TL1.AdjustablePointsEnabled = False
                    End If

                    With DPS.ProductionModel.GasDeclineModel
                        ' Points are created only the first time and reused afterwards. The
                        ' indices used below rely on each AdjustablePoint constructor appending to
                        ' TL1's list in this order: 0 plateau start, 1 plateau end, 2 end of
                        ' default decline, 3 secondary point.
                        If TL1.AdjustablePoints.Count = 0 Then
                            Dim Csf = New AdjustablePoint.SubroutineToSetFunctionXandY(AddressOf .MovePointsOnRateCumChart)
                            Dim ap As New AdjustablePoint(TL1, Csf, .CumHydrocarbonAtPlateauStart)
                            ' The plateau-start point sets the line's lower X limit.
                            TL1.AdjPointDeterminingXmin = ap
                            Csf = New AdjustablePoint.SubroutineToSetFunctionXandY(AddressOf .MovePointsOnRateCumChart)
                            ap = New AdjustablePoint(TL1, Csf, .CumHydrocarbonAtPlateauEnd)
                            ' The starting value is the later of plateau end and cumulative gas at
                            ' prediction start.
                            Dim CumAtPredStrt = Utilities.Max(.CumHydrocarbonAtPlateauEnd, DPS.CumProdGasAtPredStart)
                            ' The default point lies 80% of the way from that start to the well's
                            ' UR limit. With start 1000 and limit 5000 it is 0.2*1000 + 0.8*5000 =
                            ' 4200. A limit below the start, such as 500, gives 600, so the point
                            ' is pushed to start + 1 = 1001.
                            Dim DefaultDeclineAtEndOfDefault = 0.2 * CumAtPredStrt + 0.8 * CType(DPS, WellProperties).ProducedGasUR_Limit
                            If DefaultDeclineAtEndOfDefault < CumAtPredStrt Then
                                DefaultDeclineAtEndOfDefault = CumAtPredStrt + 1
                            End If
                            Csf = New AdjustablePoint.SubroutineToSetFunctionXandY(AddressOf .MovePointsOnRateCumChart)
                            ap = New AdjustablePoint(TL1, Csf, DefaultDeclineAtEndOfDefault)
                            ' The secondary point lies 40% of the way from plateau end to the UR
                            ' with cutoff: 1000 and 6000 give 600 + 2400 = 3000. If the UR is
                            ' below plateau end, the point goes just past plateau end, at +0.5.
                            Dim Y = 0.6 * .CumHydrocarbonAtPlateauEnd + 0.4 * .URwithCutOff(.CutOff)
                            If Y < .CumHydrocarbonAtPlateauEnd Then
                                Y = .CumHydrocarbonAtPlateauEnd + 0.5
                            End If
                            Csf = New AdjustablePoint.SubroutineToSetFunctionXandY(AddressOf .MovePointsOnRateCumChart)
                            ap = New AdjustablePoint(TL1, Csf, Y)
                            ap.IsSecondary = True
                        End If
                        ' Points 0 and 1 are re-synced to the model on every call. Point 2 keeps
                        ' its dragged position unless it falls behind plateau end.
                        TL1.AdjustablePoints(0).CurrentFunctionX = .CumHydrocarbonAtPlateauStart
                        TL1.AdjustablePoints(1).CurrentFunctionX = .CumHydrocarbonAtPlateauEnd
                        ' The upper X limit is refreshed from the UR with cutoff on every call.
                        TL1.Xmaximum = .URwithCutOff(.CutOff)
                        ' A point 2 behind plateau end moves to the midpoint between plateau end
                        ' and a UR: plateau end 1000 and UR 5000 give 3000. The UR with cutoff is
                        ' used when the cutoff is below the plateau dQ_dX, otherwise the technical
                        ' UR.
                        If TL1.AdjustablePoints(2).CurrentFunctionX < .CumHydrocarbonAtPlateauEnd Then
                            If .cutoff < .dQ_dX_OnPlateau Then
                                TL1.AdjustablePoints(2).CurrentFunctionX = 0.5 * (.CumHydrocarbonAtPlateauEnd + .URwithCutOff(.CutOff))
                            Else
                                TL1.AdjustablePoints(2).CurrentFunctionX = 0.5 * (.CumHydrocarbonAtPlateauEnd + .TechnicalUR)
                            End If
                        End If
                        ' Point 3 is hidden with a transparent colour rather than removed, so the
                        ' fixed index layout still holds.
                        If .Equation = DeclineModel.DeclineEquation.ftExponential Or .Equation = DeclineModel.DeclineEquation.ftHarmonic Or MyModelEntity.ParentModel.DisableInteractiveDecline_b Then
                            'in the case of  Exponential, point 3 should not show at all
                            CType(TL1.AdjustablePointsSeries(3), Styles.SeriesPoint).Color = Color.Transparent
                        Else
                            CType(TL1.AdjustablePointsSeries(3), Styles.SeriesPoint).Color = FUTUREApplication.ChartColorForProductionGas
                        End If

                        If .UsePlateau = False Then
                            CType(TL1.AdjustablePointsSeries(1), Styles.SeriesPoint).Color = Color.Transparent
                            ' Without a plateau, point 1 is hidden and placed 10% of the way from
                            ' point 0 to point 2. For example, 0 and 5000 give 500, keeping it
                            ' between the two.
                            TL1.AdjustablePoints(1).CurrentFunctionX = 0.9 * TL1.AdjustablePoints(0).CurrentFunctionX + 0.1 * TL1.AdjustablePoints(2).CurrentFunctionX
                        Else
                            CType(TL1.AdjustablePointsSeries(1), Styles.SeriesPoint).Color = FUTUREApplication.ChartColorForProductionGas
                        End If
                    End With
                Else
                    ' Models without gas decline get no dragging. Only table models with data get
                    ' their X range reset: from injected-gas bounds when the table is indexed on
                    ' injection gas, otherwise from produced-gas bounds. Other model types keep
                    ' their previous range.
                    TL1.AdjustablePointsEnabled = False
                    With DPS.ProductionModel
                        If .ProductionModelType = ProductionModel.ProductionModelTypes.Table And Not .Table.NoDataAvailable Then
                            If .Table.IndexVariable = Module1.TableIndexVariables.ftInjectionGas Then
                                TL1.Xminimum = .Table.CumInjGasLowerBound
                                TL1.Xmaximum = .Table.CumInjGasUpperBound
                            Else
                                TL1.Xminimum = .ModelCumProdGasLowerBound
                                TL1.Xmaximum = .ModelCumProdGasUpperBound
                            End If
                        End If
                    End With
                End If
                TL1.ApplyFunction()
            Next

            For Each TL1 In OgrAdjustableLines
                Dim DPS As IProductionSource = CType(TL1.ParentEntity, IProductionSource)
                ' Cleared on every call, so the point set always matches the current plateau
                ' setting.
                TL1.ClearAllAdjustablePoints()
                With DPS.ProductionModel
                    ' Points are built only for gas-only models; lines of other model types end up
                    ' with no points.
                    If .ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly Then
                        With .GasDeclineModel
                            Dim aPC As AdjustablePoint
                            Dim Csf = New AdjustablePoint.SubroutineToSetFunctionXandY(AddressOf .MoveCgrPointsOnGasRateCumChart)
                            ' With a plateau there are three points starting at plateau start;
                            ' without one there are two starting at plateau end. Index 0 below is
                            ' whichever of these came first.
                            If .UsePlateau Then
                                aPC = New AdjustablePoint(TL1, Csf, .CumHydrocarbonAtPlateauStart)
                            End If
                            aPC = New AdjustablePoint(TL1, Csf, .CumHydrocarbonAtPlateauEnd)
                            TL1.AdjPointDeterminingXmin = TL1.AdjustablePoints(0)  ' may change for multiple model 
                            aPC = New AdjustablePoint(TL1, Csf, .TechnicalUR)
                            ' The last point, at technical UR, sets the upper X limit.
                            TL1.AdjPointDeterminingXmax = aPC
                        End With
                        ' Restricts the drag tool to horizontal moves along cumulative gas.
                        TL1.DragPoint.Style = Tools.DragPointStyles.X
                        If .DeclineFitOption = ProductionModel.DeclineFitOptions.ftAllParameters Then
                            TL1.AdjustablePointsEnabled = True
                        Else
                            TL1.AdjustablePointsEnabled = False
                        End If
                    End If
                    ' The settings summary is recorded for every model type, including lines that
                    ' got no points.
                    TL1.ProductionModelSettingsSummaryAtTimeOfDefiningAdjustablePoints = .ProductionModelSettingsSummary
                End With
                TL1.ApplyFunction()
            Next

            For Each TL1 In WgrAdjustableLines
                Dim DPS As IProductionSource = CType(TL1.ParentEntity, IProductionSource)
                ' Mirrors the OGR update, using the WGR move routine for dragged points.
                TL1.ClearAllAdjustablePoints()
                With DPS.ProductionModel
                    If .ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly Then
                        With .GasDeclineModel
                            Dim aPC As AdjustablePoint
                            Dim Csf = New AdjustablePoint.SubroutineToSetFunctionXandY(AddressOf .MoveWgrPointsOnGasRateCumChart)
                            If .UsePlateau Then
                                aPC = New AdjustablePoint(TL1, Csf, .CumHydrocarbonAtPlateauStart)
                            End If
                            aPC = New AdjustablePoint(TL1, Csf, .CumHydrocarbonAtPlateauEnd)
                            TL1.AdjPointDeterminingXmin = TL1.AdjustablePoints(0)  ' may change for multiple model 
                            aPC = New AdjustablePoint(TL1, Csf, .TechnicalUR)
                            TL1.AdjPointDeterminingXmax = aPC
                        End With
                        TL1.DragPoint.Style = Tools.DragPointStyles.X
                        If .DeclineFitOption = ProductionModel.DeclineFitOptions.ftAllParameters Then
                            TL1.AdjustablePointsEnabled = True
                        Else
                            TL1.AdjustablePointsEnabled = False
                        End If
                    End If
                    TL1.ProductionModelSettingsSummaryAtTimeOfDefiningAdjustablePoints = .ProductionModelSettingsSummary
                End With
                TL1.ApplyFunction()
            Next
        End If

    End Sub

    Protected Overrides Function GetSubHeaderText() As String
        ' The sub-header is the gas parameter summary of the form's DataProductionSource model,
        ' not of the individual scenario lines.
        Return DataProductionSource.ProductionModel.GasParameterSummaryDisplayString
    End Function

    Private Sub InteractivePZChartForm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)

    End Sub
End Class
