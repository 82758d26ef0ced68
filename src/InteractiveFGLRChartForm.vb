''' <summary>
''' Plots free-gas to liquid ratio against cumulative liquid for one model entity.
''' SetUpCurvesAndAxes sets the axis captions for the unit system and plots historical and well-test
''' points, each derived from produced gas-liquid ratio less the solution gas carried by the oil
''' fraction. It then adds one adjustable line per editable scenario entity, drawn from that
''' entity's FGLRfromCumLiquid. UpdateCurveSetUp_DerivedClassSpecific later decides per line whether
''' it gets three draggable points (decline model with FGLR trend) or a clamped X range (table
''' model). AddLineFromOtherWellProperties adds a gray, non-editable comparison line that uses the
''' same right-bound rule as the scenario lines.
''' </summary>
Friend Class InteractiveFGLRChartForm
    Inherits InteractiveChartForm

    Friend Overrides Sub SetFutureDefaultPropertiesToSeries(
            ByVal MySeries As Steema.TeeChart.Styles.Series)
        ' Values show thousands separators and up to three decimals.
        MySeries.ValueFormat = "#,##0.###"
    End Sub
    Protected Overrides Function AddLineFromOtherWellProperties(
            ByVal FromWellProps As WellProperties) As AdjustableTeeChartLine

        ' CType raises InvalidCastException if the properties object does not implement
        ' IProductionSource.
        Dim FromProductionSource As IProductionSource = CType(FromWellProps, IProductionSource)

        Dim GasBreakthroughHalfLife As Double
        ' A zero or negative half-life is replaced by 1e6, so the right bound always reaches past
        ' the breakthrough start.
        If FromProductionSource.ProductionModel.FGLRmodel.GasBreakThroughHalfLife > 0 Then
            GasBreakthroughHalfLife = FromProductionSource.ProductionModel.FGLRmodel.GasBreakThroughHalfLife
        Else
            GasBreakthroughHalfLife = 1000000.0#
        End If

        ' The right bound is the larger of start plus two half-lives and prediction-end cumulative
        ' liquid plus a tenth of a half-life. For example, start 200000 and half-life 50000 give
        ' 300000; with a prediction end at 400000 the other value is 405000, and it wins.
        Dim RightBound As Double = FromProductionSource.ProductionModel.FGLRmodel.GasBreakThroughStart + 2.0 * GasBreakthroughHalfLife
        Dim OtherApproach As Double = FromProductionSource.ProductionModel.CumulativeLiquidAtPredictionEnd + 0.1 * GasBreakthroughHalfLife
        If RightBound < OtherApproach Then RightBound = OtherApproach

        Dim TempFunction As New AdjustableTeeChartLine.XtoYfunction(AddressOf FromProductionSource.ProductionModel.FGLRfromCumLiquid)
        Dim FromLineOnOriginalChart As New AdjustableTeeChartLine(Chart1, TempFunction, 0.0#, RightBound, 1.0#, 1.0#)

        With FromLineOnOriginalChart
            ' The lower bound sits at -1e20, far below any plotted value, so function values are
            ' not cut off from below.
            .FunctionRangeLowerBound.ConstantValue = -1.0E+20
            If UseMetricUnits Then
                ' 0.158987 is cubic metres per barrel, and 178.1062562 converts kscf/stb to
                ' sm3/sm3. The function keeps field units, and only the plotted values are scaled.
                .FunctionXtoPlotMultiplier = 0.158987
                .FunctionYtoPlotMultiplier = 178.1062562
            End If
            .Title = "FGLR_" & FromWellProps.Name
            With CType(.FastLine, Steema.TeeChart.Styles.Line)
                .Color = Color.Gray
                .Legend.Visible = False
            End With
            ' The comparison line is view-only, so its points cannot be dragged.
            .AdjustablePointsEnabled = False
            .ApplyFunction()
            Return (FromLineOnOriginalChart)
        End With

    End Function
    Public Overrides Sub SetUpCurvesAndAxes()
        Dim GasUnitMultiplier As Double
        With Chart1.Axes
            ' Only the exact string "Field" selects field units, and any other value falls to the
            ' metric branch.
            If MyModelEntity.ParentModel.Units = "Field" Then
                .Left.Title.Caption = "FGLR, Free-gas:Liquid ratio (kscf per stb)"
                .Bottom.Title.Caption = "Cumulative Liquid (stb)"
                GasUnitMultiplier = 1.0
            Else
                .Left.Title.Caption = "FGLR, Free-gas:Liquid ratio (sm3 per sm3)"
                .Bottom.Title.Caption = "Cumulative Liquid (sm3)"
                ' This is the same kscf/stb to sm3/sm3 factor that the adjustable lines use as
                ' their Y multiplier.
                GasUnitMultiplier = 178.1062562
            End If
        End With
        ChartShortName = "FGLR vs cum. liquid"
        Dim InitialSolutionGOR As Double = DataProductionSource.CurrentSolutionGOR

        'Historical points
        If Not MyModelEntityWithForecastProfile.HistoricalProductionProfile.NoDataFound Then
            Dim HistoricalSeries As New Steema.TeeChart.Styles.Points(Chart1.Chart)
            With HistoricalSeries
                .Title = "FGLR_History"
                .Color = FUTUREApplication.ChartColorForProductionGas 'fglr color
                With .Pointer
                    .Style = Steema.TeeChart.Styles.PointerStyles.DiagCross
                    ' Integer division halves the default marker size.
                    .HorizSize = .HorizSize \ 2
                    .VertSize = .VertSize \ 2
                    .Pen.Color = FUTUREApplication.ChartColorForProductionGas
                End With
                With MyModelEntityWithForecastProfile.HistoricalProductionProfile
                    Dim A() As Double
                    ReDim A(.UpperBound)
                    For i = 0 To .UpperBound
                        ' Only the oil fraction (1 - BSW) carries solution gas, so it is
                        ' subtracted from PGLR. For example, PGLR 1.2, solution GOR 0.8 and BSW
                        ' 0.25 give 1.2 - 0.8*0.75 = 0.6 before unit scaling.
                        A(i) = GasUnitMultiplier * (.PGLR.Value(i) - DataProductionSource.CurrentSolutionGOR * (1.0 - .BSW.Value(i)))
                    Next
                    If MyModelEntity.ParentModel.Units = "Field" Then
                        ' X values are cumulative liquid in the same unit system as A, and they
                        ' pair with A by index.
                        HistoricalSeries.Add(.Liquid.GetCumArray(False), A, False)
                    Else
                        HistoricalSeries.Add(.Liquid.GetArray_Cumulative_Metric, A, False)
                    End If
                End With
            End With
        End If

        ' Well tests are plotted only for Well entities, and only when the parent model enables
        ' them for decline charts.
        If TypeOf MyModelEntity Is Well And MyModelEntity.ParentModel.ShowWellTestsInDeclineCharts Then
            If Not MyModelEntity.AsWellSegment.WellTestProfile.NoDataFound Then
                Dim WellTestSeries As New Steema.TeeChart.Styles.Points(Chart1.Chart)
                With WellTestSeries
                    .Title = "FGLR_Test"
                    .Color = FUTUREApplication.ChartColorForProductionGas 'FGLR color
                    With .Pointer
                        .Style = Steema.TeeChart.Styles.PointerStyles.Circle
                        .HorizSize = 2 'Controls slightly different than the DeclineChart ones
                        .VertSize = 2 'Controls slightly different than the DeclineChart ones
                        .Pen.Color = FUTUREApplication.ChartColorForProductionGas
                    End With
                    With MyModelEntity.AsWellSegment.WellTestProfile
                        Dim A() As Double
                        ReDim A(.UpperBound)
                        For i = 0 To .UpperBound
                            A(i) = GasUnitMultiplier * (.PGLR.Value(i) - DataProductionSource.CurrentSolutionGOR * (1.0 - .BSW.Value(i)))
                        Next
                        If MyModelEntity.ParentModel.Units = "Field" Then
                            WellTestSeries.Add(.Liquid.GetCumArray(False), A, False)
                        Else
                            WellTestSeries.Add(.Liquid.GetArray_Cumulative_Metric, A, False)
                        End If
                    End With
                End With
            End If
        End If

        ' Prediction start and end markers are set up before the scenario lines are added.
        SetUpPredictionStartAndEndPointSeries(False)

        ' Each editable scenario entity gets its own line, bounded by the same right-bound rule as
        ' the comparison line.
        For Each ThisScenarioEntity As EntityInScenario In MyModelEntity.GetEditableScenarioEntities
            Dim ThisProductionSource As IProductionSource = CType(ThisScenarioEntity, IProductionSource)
            Dim GasBreakthroughStart As Double = ThisProductionSource.ProductionModel.FGLRmodel.GasBreakThroughStart
            Dim GasBreakthroughHalfLife As Double
            If ThisProductionSource.ProductionModel.FGLRmodel.GasBreakThroughHalfLife > 0 Then
                GasBreakthroughHalfLife = ThisProductionSource.ProductionModel.FGLRmodel.GasBreakThroughHalfLife
            Else
                GasBreakthroughHalfLife = 1000000.0#
            End If

            Dim RightBound As Double = ThisProductionSource.ProductionModel.FGLRmodel.GasBreakThroughStart + 2 * GasBreakthroughHalfLife 'arbitrary
            Dim OtherApproach As Double = ThisProductionSource.ProductionModel.CumulativeLiquidAtPredictionEnd + 0.1 * GasBreakthroughHalfLife
            If RightBound < OtherApproach Then RightBound = OtherApproach


            Dim TempFunction As New AdjustableTeeChartLine.XtoYfunction(AddressOf ThisProductionSource.ProductionModel.FGLRfromCumLiquid)
            Dim FromLineOnInteractiveChart As New AdjustableLineForInteractiveChart(Me, ThisScenarioEntity, TempFunction, 0.0#, RightBound, 1.0#, 1.0#)
            With FromLineOnInteractiveChart
                ' These delegates let the line ask the entity for its prediction window whenever
                ' it needs it, not just once at setup.
                .PredictionStart_X = AddressOf ThisProductionSource.CumLiquidAtPredStart
                .PredictionEnd_X = AddressOf ThisProductionSource.ProductionModel.CumulativeLiquidAtPredictionEnd
                .FunctionRangeLowerBound.ConstantValue = -1.0E+20

                If UseMetricUnits Then
                    .FunctionXtoPlotMultiplier = 0.158987
                    .FunctionYtoPlotMultiplier = 178.1062562
                End If

                .Title = "FGLR_" & ThisScenarioEntity.ParentScenario.ScenarioName
                ' Scenario lines take the production-gas colour, which sets them apart from the
                ' gray comparison lines.
                CType(.FastLine, Steema.TeeChart.Styles.Line).Color = FUTUREApplication.ChartColorForProductionGas
                CType(.AdjustablePointsSeries, Steema.TeeChart.Styles.CustomPoint).Pointer.Brush.Color = FUTUREApplication.ChartColorForProductionGas

            End With
        Next

    End Sub

    Friend Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        FormTools.ApplyOSFont(Me)

    End Sub

    Public Overrides Sub UpdateCurveSetUp_DerivedClassSpecific()
        For Each ThisLine As AdjustableLineForInteractiveChart In AdjustableLines
            Dim ProductionSource As IProductionSource = CType(ThisLine.ParentEntity, IProductionSource)

            ' Only a decline model whose gas option is the FGLR trend gets draggable points.
            If ProductionSource.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Decline _
            And ProductionSource.ProductionModel.GasOptionWithDecline = ProductionModel.GasOptionsWithDecline.FglrTrend Then

                ThisLine.AdjustablePointsEnabled = True
                ' Points are created only on the first pass, and later calls reuse them and only
                ' resync them.
                If ThisLine.AdjustablePoints.Count = 0 Then
                    Dim InitialTGOR As Double = ProductionSource.ProductionModel.FGLRmodel.GasBreakThroughStart
                    Dim GasBreakthroughHalfLife As Double
                    If ProductionSource.ProductionModel.FGLRmodel.GasBreakThroughHalfLife > 0 Then
                        GasBreakthroughHalfLife = ProductionSource.ProductionModel.FGLRmodel.GasBreakThroughHalfLife
                    Else
                        GasBreakthroughHalfLife = 1000000.0#
                    End If

                    Dim RightBound As Double = ProductionSource.ProductionModel.FGLRmodel.GasBreakThroughStart + 2 * GasBreakthroughHalfLife
                    Dim OtherApproach As Double = ProductionSource.ProductionModel.CumulativeLiquidAtPredictionEnd + 0.1 * GasBreakthroughHalfLife
                    If RightBound < OtherApproach Then RightBound = OtherApproach

                    ' Dragging any of these points calls the model's AdjustFGLR, which updates the
                    ' FGLR model.
                    Dim TempPtY As New AdjustablePoint.SubroutineToSetFunctionXandY(AddressOf ProductionSource.ProductionModel.AdjustFGLR)

                    ' Each constructor adds its point to ThisLine, so creation order gives indices
                    ' 0, 1 and 2: breakthrough start, midpoint and right bound. With start 200000
                    ' and right bound 405000, the midpoint is 302500.
                    Dim TempPoint As New AdjustablePoint(ThisLine, TempPtY, InitialTGOR) 'pt1
                    TempPoint = New AdjustablePoint(ThisLine, TempPtY, 0.5 * (RightBound + InitialTGOR)) 'pt2
                    TempPoint = New AdjustablePoint(ThisLine, TempPtY, RightBound) 'pt3

                End If
                With ProductionSource.ProductionModel.FGLRmodel
                    ' The first point is moved back to the breakthrough start on every update, in
                    ' case the model value has changed.
                    ThisLine.AdjustablePoints(0).CurrentFunctionX = .GasBreakThroughStart
                    ' When EquilibriumFGLR is NaN, the third point is made transparent so it is
                    ' not shown.
                    If Double.IsNaN(.EquilibriumFGLR) Then
                        CType(ThisLine.AdjustablePointsSeries, Steema.TeeChart.Styles.Series)(2).Color = Color.Transparent
                    Else
                        CType(ThisLine.AdjustablePointsSeries, Steema.TeeChart.Styles.Series)(2).Color = FUTUREApplication.ChartColorForProductionGas
                    End If
                End With

            Else
                ' Other model types have no draggable points, and a table model with data limits X
                ' to the table's cumulative-liquid range.
                ThisLine.AdjustablePointsEnabled = False
                With ProductionSource.ProductionModel
                    If .ProductionModelType = ProductionModel.ProductionModelTypes.Table _
                    And Not .Table.NoDataAvailable Then
                        ThisLine.Xminimum = .Table.CumLiquidLowerBound
                        ThisLine.Xmaximum = .Table.CumLiquidUpperBound
                    End If
                End With

            End If
            ' The function is re-evaluated after the point and range changes above.
            ThisLine.ApplyFunction()
        Next

    End Sub

    Protected Overrides Function GetSubHeaderText() As String
        ' The subheader shows the gas parameter summary of the data production source.
        Return DataProductionSource.ProductionModel.GasParameterSummaryDisplayString
    End Function

    Private Sub InteractivePZChartForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
    End Sub

End Class
