' Fills the decline-model part of the well editing form from the segment's production model:
' oil/water cut and rate declines, the gas rate decline, free-GLR trend, CGR/WGR and GOR trends.
' FillBoxesEtcFromFormDeclineModel is the entry point and calls the FillabBoxes_ helpers for the
' equation controls and the FillInDeclineURandD_ helpers for the UR, decline and reserves text.
' The models are shared and stateful: MoveToPointOnCurves_CumHC sets the point that later reads of
' rate, cut, GOR, CGR and WGR come from. Each read therefore follows its own move, and the order
' of moves and reads matters.
Imports FUTURE_BASE
Imports FUTUREApplication
Imports FutureUtilities

Partial Friend Class EditWellForm
	Inherits EditRunEntityForm
	
    ''' <summary>
    ''' Runs top to bottom. Any exception escaping the inner block goes to the outer catch, which
    ''' reports it with ErrorsFromGUI(False, ...) and leaves the remaining boxes as they were.
    ''' </summary>
    Private Sub FillBoxesEtcFromFormDeclineModel()
        Try
            Dim oilModel As DeclineModel_OilWater = _
              DataWellSegment.ProductionModel.OilWaterDeclineModel

            ' Failures while re-applying the prediction-start options are reported with
            ' ErrorsFromGUI(True, ...) but do not stop the boxes from being filled.
            Try
                'Just to make sure are set correctly
                oilModel.SetAllValuesToHonorPredictionStartOptions()

                If DataWellSegment.ProductionModel.UsingGasDecline Then
                    DataWellSegment.ProductionModel.GasDeclineModel.PredictionStartOption = DataWellSegment.ProductionModel.GasDeclineModel.PredictionStartOption
                End If

            Catch ex As Exception
                Utilities.ErrorsFromGUI(True, ex)
            End Try

            ' Shows the frames for the liquid calculation type. A type not listed here leaves
            ' visibility and radio buttons unchanged.
            Select Case oilModel.LiquidCalculationType
                Case DeclineModel_OilWater.LiquidCalculationTypes.CutDeclineWithLiquidTrend
                    cutDeclineWithLiquidTrendRadioButton.Checked = True
                    cutDeclineFrame.Visible = True
                    rateDeclineFrame.Visible = False
                    LiquidRateAtStartGroupBox.Visible = True
                    LiquidRateAtEndGroupBox.Visible = True
                Case DeclineModel_OilWater.LiquidCalculationTypes.RateDeclineWithLiquidTrend
                    rateDeclineWithLiquidTrendRadioButton.Checked = True
                    cutDeclineFrame.Visible = False
                    ' Stacks the rate frame 10 units below the calculation-type frame. For
                    ' example, Top 20 and Height 100 give Top 130; the cut frame is hidden in this
                    ' case.
                    rateDeclineFrame.Top = LiquidCalculationTypeFrame.Top + LiquidCalculationTypeFrame.Height _
                      + 10
                    rateDeclineFrame.Visible = True
                    LiquidRateAtStartGroupBox.Visible = True
                    LiquidRateAtEndGroupBox.Visible = True
                Case DeclineModel_OilWater.LiquidCalculationTypes.IndependentCutAndRateDeclines
                    twoDeclineCurvesRadioButton.Checked = True
                    cutDeclineFrame.Visible = True
                    ' With both declines shown, the rate frame goes under the cut frame, for
                    ' example cut frame Top 150 and Height 200 give Top 360.
                    rateDeclineFrame.Top = cutDeclineFrame.Top + cutDeclineFrame.Height _
                      + 10
                    rateDeclineFrame.Visible = True
                    ' Independent declines have no liquid trend, so the liquid start and end rate
                    ' boxes are hidden.
                    LiquidRateAtStartGroupBox.Visible = False
                    LiquidRateAtEndGroupBox.Visible = False
            End Select

            ' Sets the equation radio buttons and the a/b boxes for the cut and oil-rate declines
            ' before their values are written below.
            FillabBoxes_Cut()
            FillabBoxes_Rate()

            ' Moves the cut model itself to plateau end or prediction start, so the cut model is
            ' moved again further down before the water-cut is read.
            FillInDeclineURandD_Cut()

            With oilModel.CutModel
                ' Plateau start is shown only when a plateau is used, else blanked. Plateau end is
                ' always shown. Both are divided by Million before unit conversion.
                If .UsePlateau Then
                    cumOilAtCutStartTextBox.Text = ConvertFromFieldToGuiUnitsString(.CumHydrocarbonAtPlateauStart / Million, PhysicalQuantityList.ftLiquidCumulative)
                Else
                    cumOilAtCutStartTextBox.Text = ""
                End If
                plateauEnd_CutTextBox.Text = ConvertFromFieldToGuiUnitsString(.CumHydrocarbonAtPlateauEnd / Million, PhysicalQuantityList.ftLiquidCumulative)
            End With

            'Liquid Rate decline...
            Select Case oilModel.LiquidRateStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR)
                ' Only these three options tick a button; any other value leaves the liquid-start
                ' buttons as they were.
                Case ParameterSpecification.UserSpecified
                    LiquidRateAtStartUserSpecifiedRadioButton.Checked = True
                Case ParameterSpecification.HonorLastPriorWellTest
                    LiquidRateAtStartLastWelltestRadioButton.Checked = True
                Case ParameterSpecification.HonorLastPriorHistorical
                    LiquidRateAtStartLastHistoricalRadioButton.Checked = True
            End Select
            ' Rates held per operating day are scaled by the production model's factor so the box
            ' matches the chart rate.
            LiquidRateAtStartTextBox.Text = ConvertFromFieldToGuiUnitsString(oilModel.LiquidRate_AtChosenStart * DataWellSegment.ProductionModel. _
             FactorToConvertFromOperatingDayRateToChartRate, PhysicalQuantityList.ftLiquidRate)

            ' With the cut-off relevant to trends, the end liquid rate is read at the primary
            ' decline's UR with cut-off; otherwise the terminal liquid rate is used.
            If CutOffOption_RelevantForLiquidAndGorTrends.Checked Then
                oilModel.MoveToPointOnCurves_CumHC(oilModel.PrimaryDeclineModel.URwithCutOff(oilModel.PrimaryDeclineModel.CutOff))
                LiquidRateAtEndTextBox.Text = ConvertFromFieldToGuiUnitsString(oilModel.LiquidRate * DataWellSegment.ProductionModel. _
                  FactorToConvertFromOperatingDayRateToChartRate, PhysicalQuantityList.ftLiquidRate)
            Else
                LiquidRateAtEndTextBox.Text = ConvertFromFieldToGuiUnitsString(oilModel.LiquidRate_Terminal * DataWellSegment.ProductionModel. _
                  FactorToConvertFromOperatingDayRateToChartRate, PhysicalQuantityList.ftLiquidRate)
            End If


            ' Re-positions the oil model, because the cut-off move above would otherwise leave it
            ' at the end point when the water-cut is read.
            If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
                oilModel.MoveToPointOnCurves_CumHC(oilModel.CutModel.CumHydrocarbonAtPlateauEnd)
            Else
                oilModel.MoveToPointOnCurves_CumHC(oilModel.CutModel.CumHydrocarbonAtPredictionStart)
            End If
            'WC at start...
            WcAtStartTextBox.Text = ConvertFromFieldToGuiUnitsString(1 - oilModel.CutModel.HydrocarbonCut, PhysicalQuantityList.ftOther)

            ' Unlike the liquid-start selection, any option other than the two honour cases ticks
            ' the user-specified button.
            Select Case oilModel.CutModel.PredictionStartOption
                Case ParameterSpecification.HonorLastPriorHistorical
                    WcStartHonorLastHistorical.Checked = True
                Case ParameterSpecification.HonorLastPriorWellTest
                    WcStartHonorLastWellTest.Checked = True
                Case Else
                    WcStartUserSpecified.Checked = True
            End Select


            'Rate-decline parameters...
            If oilModel.RateModel.UsePlateau Then
                ' Same plateau handling as the cut model: start blank without a plateau, end
                ' always shown, both in millions.
                cumOilAtRateStartTextBox.Text = ConvertFromFieldToGuiUnitsString(oilModel.RateModel.CumHydrocarbonAtPlateauStart / Million, PhysicalQuantityList.ftLiquidCumulative)
            Else
                cumOilAtRateStartTextBox.Text = ""
            End If
            plateauEnd_RateTextBox.Text = ConvertFromFieldToGuiUnitsString(oilModel.RateModel.CumHydrocarbonAtPlateauEnd / Million, PhysicalQuantityList.ftLiquidCumulative)

            ' The oil rate shown next is read at the rate model's plateau end or prediction start,
            ' according to the user setting.
            If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
                oilModel.MoveToPointOnCurves_CumHC(oilModel.RateModel.CumHydrocarbonAtPlateauEnd)
            Else
                oilModel.MoveToPointOnCurves_CumHC(oilModel.RateModel.CumHydrocarbonAtPredictionStart)
            End If
            ' Uses the parent model's operating-day-to-chart factor, the same scaling applied to
            ' the liquid rates.
            OilRateAtDeclineStartTextBox.Text = ConvertFromFieldToGuiUnitsString(oilModel.HydrocarbonRate *  _
              oilModel.ParentModel.FactorToConvertFromOperatingDayRateToChartRate, PhysicalQuantityList.ftLiquidRate)

            ' Unlisted options again fall to user-specified.
            Select Case oilModel.RateModel.PredictionStartOption
                Case ParameterSpecification.HonorLastPriorHistorical
                    OilRateStartHonorLastHistorical.Checked = True
                Case ParameterSpecification.HonorLastPriorWellTest
                    OilRateStartHonorLastWellTest.Checked = True
                Case Else
                    OilRateStartUserSpecified.Checked = True
            End Select
            ' Later blocks reach the oil/water model through DataWellSegment again instead of this
            ' local.
            oilModel = Nothing


            With DataWellSegment.ProductionModel.GasDeclineModel
                ' Sets the gas equation controls before the gas plateau and rate values are
                ' written.
                FillabBoxes_GasRate()
                If .UsePlateau Then
                    ' Gas cumulatives are not divided by Million here; the two extra arguments go
                    ' to the conversion routine instead.
                    cumGasAtRateStartTextBox.Text = ConvertFromFieldToGuiUnitsString(.CumHydrocarbonAtPlateauStart, PhysicalQuantityList.ftGasCumulative, 0.000000001, 0.000001)
                Else
                    cumGasAtRateStartTextBox.Text = ""
                End If
                plateauEnd_GasRateTextBox.Text = ConvertFromFieldToGuiUnitsString(.CumHydrocarbonAtPlateauEnd, PhysicalQuantityList.ftGasCumulative, 0.000000001, 0.000001)
                ' Positions the gas model so the rate read below comes from plateau end or
                ' prediction start.
                If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then
                    .MoveToPointOnCurves_CumHC(.CumHydrocarbonAtPlateauEnd)
                Else
                    .MoveToPointOnCurves_CumHC(.CumHydrocarbonAtPredictionStart)
                End If

                ' Gas rate is scaled to chart rate like the oil rate, with its own extra
                ' conversion arguments.
                GasRateAtDeclineStartTextBox.Text = ConvertFromFieldToGuiUnitsString(.HydrocarbonRate * .ParentModel.FactorToConvertFromOperatingDayRateToChartRate, _
                  PhysicalQuantityList.ftGasRate, 0.001, 1)
                ' Any option other than the two honour cases ticks user-specified.
                Select Case .PredictionStartOption
                    Case ParameterSpecification.HonorLastPriorHistorical
                        GasRateStartHonorLastHistorical.Checked = True
                    Case ParameterSpecification.HonorLastPriorWellTest
                        GasRateStartHonorLastWellTest.Checked = True
                    Case Else
                        GasRateStartUserSpecified.Checked = True
                End Select
            End With
            'Rates: oil and gas rate decline params...
            FillInDeclineURandD_Rate()
            ' Runs after the gas block, so any repositioning it does comes after the gas start
            ' rate has been read.
            FillInDeclineURandD_GasRate()

            'GLR/ WGR

            With DataWellSegment.ProductionModel.FGLRmodel
                ' Break-through half-life and start are shown with the liquid-cumulative quantity;
                ' the two GOR values use the GOR quantity.
                wf1_gasbreakthrough.Text = _
                  ConvertFromFieldToGuiUnitsString(.GasBreakThroughHalfLife, PhysicalQuantityList.ftLiquidCumulative, 0.000001, 0.000001)
                wf1_freeglr.Text = ConvertFromFieldToGuiUnitsString(.InitialFGLR, PhysicalQuantityList.ftGOR)
                equilFGLRbox.Text = ConvertFromFieldToGuiUnitsString(.EquilibriumFGLR, PhysicalQuantityList.ftGOR)
                gasBreakStartTextBox.Text _
                  = ConvertFromFieldToGuiUnitsString(.GasBreakThroughStart, PhysicalQuantityList.ftLiquidCumulative, 0.000001, 0.000001)
            End With

            With DataWellSegment.ProductionModel.GasDeclineModel
                ' Start CGR/WGR come from the chosen-start properties and need no move on the
                ' curve.
                CgrAtStartTextBox.Text = ConvertFromFieldToGuiUnitsString(.Cgr_AtChosenStart, PhysicalQuantityList.ftCGR, 1000, 1000)
                WgrAtStartTextBox.Text = ConvertFromFieldToGuiUnitsString(.Wgr_AtChosenStart, PhysicalQuantityList.ftCGR, 1000, 1000)
                ' With no gas cut-off the terminal ratios are shown; otherwise the gas model is
                ' moved to its UR with cut-off and the ratios are read there, leaving it
                ' positioned at that point.
                If NoCutOffsOption_GasRate.Checked Then
                    CgrAtEndTextBox.Text = ConvertFromFieldToGuiUnitsString(.Cgr_Terminal, PhysicalQuantityList.ftCGR, 1000, 1000)
                    WgrAtEndTextBox.Text = ConvertFromFieldToGuiUnitsString(.Wgr_Terminal, PhysicalQuantityList.ftCGR, 1000, 1000)
                Else
                    .MoveToPointOnCurves_CumHC(.URwithCutOff(.CutOff))
                    CgrAtEndTextBox.Text = ConvertFromFieldToGuiUnitsString(.Cgr, PhysicalQuantityList.ftCGR, 1000, 1000)
                    WgrAtEndTextBox.Text = ConvertFromFieldToGuiUnitsString(.Wgr, PhysicalQuantityList.ftCGR, 1000, 1000)
                End If


                ' Only these three options tick a CGR/WGR button; other values leave them
                ' unchanged.
                Select Case .CgrStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR)
                    Case ParameterSpecification.UserSpecified
                        CgrWgrStartUserSpecifiedRadioButton.Checked = True
                    Case ParameterSpecification.HonorLastPriorWellTest
                        CgrWgrStartOptionWellTestRadioButton.Checked = True
                    Case ParameterSpecification.HonorLastPriorHistorical
                        CgrWgrStartOptionHistoricalsRadioButton.Checked = True
                End Select
            End With

            With DataWellSegment.ProductionModel.OilWaterDeclineModel
                ' Start GOR is read without a move; the end GOR is read at the primary decline's
                ' UR with cut-off when that option is ticked, else the terminal GOR.
                gorAtStartTextBox.Text = ConvertFromFieldToGuiUnitsString(.Gor_AtChosenStart, PhysicalQuantityList.ftGOR)
                If CutOffOption_RelevantForLiquidAndGorTrends.Checked Then
                    .MoveToPointOnCurves_CumHC(.PrimaryDeclineModel.URwithCutOff(.PrimaryDeclineModel.CutOff))
                    gorAtEndTextBox.Text = ConvertFromFieldToGuiUnitsString(.Gor, PhysicalQuantityList.ftGOR)
                Else
                    gorAtEndTextBox.Text = ConvertFromFieldToGuiUnitsString(.Gor_Terminal, PhysicalQuantityList.ftGOR)
                End If


                ' No Else branch, so an unlisted option leaves the GOR start buttons as they were.
                Select Case .GorStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR)
                    Case ParameterSpecification.UserSpecified
                        gorAtStartUserSpecifiedOption.Checked = True
                    Case ParameterSpecification.HonorLastPriorWellTest
                        gorAtStartLastWellTestOption.Checked = True
                    Case ParameterSpecification.HonorLastPriorHistorical
                        gorAtStartLastHistoricalOption.Checked = True
                End Select
            End With
        Catch ex As Exception
            Utilities.ErrorsFromGUI(False, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the cut decline's equation controls. Exponential and harmonic disable both a and b.
    ''' Hyperbolic enables only b and fills it with bh. Any other equation is handled as a c-curve
    ''' with both enabled.
    ''' </summary>
    Private Sub FillabBoxes_Cut()
        'Sub-procedure of FillBoxesEtcFromFormDeclineModel...
        'Equation...
        With DataWellSegment.ProductionModel.OilWaterDeclineModel.CutModel
            Select Case .Equation
                Case DeclineModel.DeclineEquation.ftExponential
                    a_cutTextBox.Enabled = False
                    Label24.Enabled = False
                    b_cutTextBox.Enabled = False
                    Label23.Enabled = False
                    optionExponentialCut.Checked = True
                Case DeclineModel.DeclineEquation.ftHyperbolic
                    a_cutTextBox.Enabled = False
                    Label24.Enabled = False
                    b_cutTextBox.Text = ConvertFromFieldToGuiUnitsString(.bh, PhysicalQuantityList.ftOther)
                    b_cutTextBox.Enabled = True
                    Label23.Enabled = True
                    optionHyperbolicCut.Checked = True
                Case DeclineModel.DeclineEquation.ftHarmonic
                    a_cutTextBox.Enabled = False
                    Label24.Enabled = False
                    b_cutTextBox.Enabled = False
                    Label23.Enabled = False
                    optionHarmonicCut.Checked = True
                Case Else
                    'c-Curve...
                    a_cutTextBox.Text = ConvertFromFieldToGuiUnitsString(.ac, PhysicalQuantityList.ftOther)
                    ' When the default bc is in use, the b box keeps whatever text it already had.
                    If .UseDefaultBc = False Then b_cutTextBox.Text = ConvertFromFieldToGuiUnitsString(.bc, PhysicalQuantityList.ftOther)
                    a_cutTextBox.Enabled = True
                    Label24.Enabled = True
                    b_cutTextBox.Enabled = True
                    Label23.Enabled = True
                    optionCcurveCut.Checked = True
            End Select
        End With

    End Sub
    ''' <summary>
    ''' Same equation handling as the cut decline, applied to the oil rate model.
    ''' </summary>
    Private Sub FillabBoxes_Rate()
        'Sub-procedure of FillBoxesEtcFromFormDeclineModel...
        'Equations...
        With DataWellSegment.ProductionModel.OilWaterDeclineModel
            Select Case .RateModel.Equation
                Case DeclineModel.DeclineEquation.ftExponential
                    a_rateTextBox.Enabled = False
                    Label36.Enabled = False
                    b_rateTextBox.Enabled = False
                    Label37.Enabled = False
                    optionExponentialRate.Checked = True
                Case DeclineModel.DeclineEquation.ftHyperbolic
                    a_rateTextBox.Enabled = False
                    Label36.Enabled = False
                    b_rateTextBox.Text = ConvertFromFieldToGuiUnitsString(.RateModel.bh, PhysicalQuantityList.ftOther)
                    b_rateTextBox.Enabled = True
                    Label37.Enabled = True
                    optionHyperbolicRate.Checked = True
                Case DeclineModel.DeclineEquation.ftHarmonic
                    a_rateTextBox.Enabled = False
                    Label36.Enabled = False
                    b_rateTextBox.Enabled = False
                    Label37.Enabled = False
                    optionHarmonicRate.Checked = True
                Case Else
                    'c-Curve...
                    a_rateTextBox.Text = ConvertFromFieldToGuiUnitsString(.RateModel.ac, PhysicalQuantityList.ftOther)
                    ' The b box is left untouched while the default bc applies.
                    If .RateModel.UseDefaultBc = False Then b_rateTextBox.Text = ConvertFromFieldToGuiUnitsString(.RateModel.bc,
                      PhysicalQuantityList.ftOther)
                    a_rateTextBox.Enabled = True
                    Label36.Enabled = True
                    b_rateTextBox.Enabled = True
                    Label37.Enabled = True
                    optionCcurveRate.Checked = True
            End Select
        End With

    End Sub
    ''' <summary>
    ''' Same equation handling for the gas rate model: a and b boxes, their labels and the equation
    ''' radio button.
    ''' </summary>
    Private Sub FillabBoxes_GasRate()
        'Sub-procedure of FillBoxesEtcFromFormDeclineModel...
        'Equations...
        With DataWellSegment.ProductionModel.GasDeclineModel
            Select Case .Equation
                Case DeclineModel.DeclineEquation.ftExponential
                    a_GasRateTextBox.Enabled = False
                    Label45.Enabled = False
                    b_GasRateTextBox.Enabled = False
                    Label44.Enabled = False
                    optionGasExponentialRate.Checked = True
                Case DeclineModel.DeclineEquation.ftHyperbolic
                    a_GasRateTextBox.Enabled = False
                    Label45.Enabled = False
                    b_GasRateTextBox.Text = ConvertFromFieldToGuiUnitsString(.bh, PhysicalQuantityList.ftOther)
                    b_GasRateTextBox.Enabled = True
                    Label44.Enabled = True
                    optionGasHyperbolicRate.Checked = True
                Case DeclineModel.DeclineEquation.ftHarmonic
                    a_GasRateTextBox.Enabled = False
                    Label45.Enabled = False
                    b_GasRateTextBox.Enabled = False
                    Label44.Enabled = False
                    optionGasHarmonicRate.Checked = True
                Case Else
                    'c-Curve...
                    a_GasRateTextBox.Text = ConvertFromFieldToGuiUnitsString(.ac, PhysicalQuantityList.ftOther)
                    ' The b box keeps its text while the default bc applies.
                    If .UseDefaultBc = False Then b_GasRateTextBox.Text = ConvertFromFieldToGuiUnitsString(.bc, PhysicalQuantityList.ftOther)
                    a_GasRateTextBox.Enabled = True
                    Label44.Enabled = True
                    b_GasRateTextBox.Enabled = True
                    Label45.Enabled = True
                    optionGasCcurveRate.Checked = True
            End Select
        End With

    End Sub
    ''' <summary>
    ''' Fills the cut decline's UR-or-decline box, its label, the reserves label and the cut-off
    ''' option caption. It moves the cut model to plateau end or prediction start before reading the
    ''' nominal declines.
    ''' </summary>
    Private Sub FillInDeclineURandD_Cut()

        Dim URwithCutOffWRTliqudHydrocarbon As Double
        Dim revisedCutoffPercent As String
        Dim ReservesEtcLabelString As String
        Dim cutModel As DeclineModel_Cut = DataWellSegment.ProductionModel.OilWaterDeclineModel.CutModel
        Dim d_Nominal, d_Nominal_PerOperatingYear As Double
        Dim temp As Double
        Dim UseBeyondPlateau As Boolean

        ' The UR is the technical UR without a cut-off, else the UR at the model's cut-off.
        If NoCutOffsOption_Cut.Checked Then
            URwithCutOffWRTliqudHydrocarbon = cutModel.TechnicalUR
        Else
            URwithCutOffWRTliqudHydrocarbon = cutModel.URwithCutOff(cutModel.CutOff)
        End If
        ' Reserves are UR less cumulative at prediction start, floored at zero. For example, UR
        ' 5,000,000 with cumulative 6,000,000 gives 0, not a negative value.
        temp = URwithCutOffWRTliqudHydrocarbon - cutModel.CumHydrocarbonAtPredictionStart
        If temp < 0 Then temp = 0  ' deals w historicals > URwithCutOff

        'Plateau....
        UseBeyondPlateau = False

        ' The plateau-end point is used when the user setting asks for it or when prediction start
        ' lies before plateau end. That choice also selects the label wording.
        If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Or cutModel.CumHydrocarbonAtPredictionStart < cutModel.CumHydrocarbonAtPlateauEnd Then
            UseBeyondPlateau = True
            cutModel.MoveToPointOnCurves_CumHC(cutModel.CumHydrocarbonAtPlateauEnd)
        Else
            cutModel.MoveToPointOnCurves_CumHC(cutModel.CumHydrocarbonAtPredictionStart)
        End If

        d_Nominal = cutModel.d_Nominal
        d_Nominal_PerOperatingYear = cutModel.d_Nominal_PerOperatingYear
        ' The cut-off is a hydrocarbon fraction, shown as a water-cut percent: a cut-off of 0.05
        ' gives (1 - 0.05) × 100 = 95.
        revisedCutoffPercent = ConvertFromFieldToGuiUnitsString((1 - cutModel.CutOff) * 100, PhysicalQuantityList.ftOther)

        ' In decline-rate mode the box holds d per million liquid and the label carries UR. In UR
        ' mode the box holds UR and the label carries d.
        If GUIWellSegment.ParentModel.UserInputsDeclineRateNotUR Then
            'user-specified nominal decline rate...
            urOrDeclineCutTextBox.Text = ConvertFromFieldToGuiUnitsString(d_Nominal * Million, PhysicalQuantityList.ftInverseLiquid)
            If UseBeyondPlateau Then
                OilUrOrDeclineCutLabel.Text = "Oil-cut nominal Decline Rate (d) at plateau end"
            Else
                OilUrOrDeclineCutLabel.Text = "Oil-cut nominal Decline Rate (d) at prediction start"
            End If
            ReservesEtcLabelString = "d per year = " & d_Nominal_PerOperatingYear.ToString("G3")
            ReservesEtcLabelString = ReservesEtcLabelString & " UR = " & ConvertFromFieldToGuiUnitsDbl(URwithCutOffWRTliqudHydrocarbon / Million, PhysicalQuantityList.ftLiquidCumulative).ToString("G3")
            If UnitsLabel.IsMetric Then
                OilUrOrDeclineCutLabel.Text = OilUrOrDeclineCutLabel.Text & " (fraction per MM m3 liquid)"
                ReservesEtcLabelString = ReservesEtcLabelString & " MM sm³"
            Else
                OilUrOrDeclineCutLabel.Text = OilUrOrDeclineCutLabel.Text & " (fraction per MM stb liquid)"
                ReservesEtcLabelString = ReservesEtcLabelString & " MM stb"
            End If

        Else
            urOrDeclineCutTextBox.Text = ConvertFromFieldToGuiUnitsString(URwithCutOffWRTliqudHydrocarbon, PhysicalQuantityList.ftLiquidCumulative, 0.000001, 0.000001)
            If NoCutOffsOption_Cut.Checked Then
                ' Without a cut-off, the harmonic equation is labelled to 99% water-cut and the
                ' other equations to 100%.
                If cutModel.Equation <> DeclineModel.DeclineEquation.ftHarmonic Then
                    OilUrOrDeclineCutLabel.Text = "Oil ultimate recovery (UR) to 100% water-cut"
                Else
                    OilUrOrDeclineCutLabel.Text = "Oil ultimate recovery (UR) to 99% water-cut"
                End If

            Else
                OilUrOrDeclineCutLabel.Text = "Oil ultimate recovery (UR) to " & revisedCutoffPercent & "% water-cut"
            End If

            ' d is multiplied by Million so it reads per million units of liquid; G3 keeps three
            ' significant figures, e.g. 0.01234 shows as 0.0123.
            ReservesEtcLabelString = "d = " & ConvertFromFieldToGuiUnitsDbl(d_Nominal * Million, PhysicalQuantityList.ftInverseLiquid).ToString("G3")
            If UnitsLabel.IsMetric Then
                OilUrOrDeclineCutLabel.Text = OilUrOrDeclineCutLabel.Text & " (MM sm³)"
                ReservesEtcLabelString = ReservesEtcLabelString & " per MM m3 liquid"
            Else
                OilUrOrDeclineCutLabel.Text = OilUrOrDeclineCutLabel.Text & " (MM stb)"
                ReservesEtcLabelString = ReservesEtcLabelString & " per MM stb liquid"
            End If
            ReservesEtcLabelString = ReservesEtcLabelString & "; " & d_Nominal_PerOperatingYear.ToString("G3") & " per year"
        End If

        ' Reserves use the floored value from above, in millions, on a second line of the label.
        ReservesEtcLabelString = ReservesEtcLabelString & vbLf & "Reserves = " & ConvertFromFieldToGuiUnitsDbl(temp / Million, PhysicalQuantityList.ftLiquidCumulative).ToString("G3")
        If UnitsLabel.IsMetric = False Then
            ReservesEtcLabelString = ReservesEtcLabelString & " MM stb"
        Else
            ReservesEtcLabelString = ReservesEtcLabelString & " MM sm³"
        End If
        reservesEtcCutLabel.Text = ReservesEtcLabelString

        ' The cut-off radio caption repeats the same water-cut percent used in the UR label.
        CutOffOption_Cut.Text = "To abandonment water-cut (" & revisedCutoffPercent & "%)"
    End Sub

    ''' <summary>
    ''' Fills the oil-rate decline's UR-or-decline box, label, reserves text and cut-off caption.
    ''' Unlike the cut version, d is shown per operating year.
    ''' </summary>
    Private Sub FillInDeclineURandD_Rate()

        Dim URwithCutOffWRTliqudHydrocarbon As Double
        Dim ReservesEtcLabelString As String
        Dim rateModel As DeclineModel_Rate = DataWellSegment.ProductionModel.OilWaterDeclineModel.RateModel
        Dim d_Nominal_PerOperatingYear As Double
        Dim temp As Double
        Dim UseBeyondPlateau As Boolean
        Dim revisedCutoff_Bd_Fraction As String

        ' Same UR choice as for the cut: technical UR without cut-off, else UR at the rate
        ' cut-off.
        If NoCutOffsOption_Rate.Checked Then
            URwithCutOffWRTliqudHydrocarbon = rateModel.TechnicalUR
        Else
            URwithCutOffWRTliqudHydrocarbon = rateModel.URwithCutOff(rateModel.CutOff)
        End If
        ' Same floor at zero when historical cumulative passes the UR.
        temp = URwithCutOffWRTliqudHydrocarbon - rateModel.CumHydrocarbonAtPredictionStart
        If temp < 0 Then temp = 0

        'Plateau....
        UseBeyondPlateau = False
        ' Same plateau rule as the cut decline: the user setting, or a prediction start before
        ' plateau end, picks plateau end.
        If MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Or rateModel.CumHydrocarbonAtPredictionStart < rateModel.CumHydrocarbonAtPlateauEnd Then
            UseBeyondPlateau = True
            rateModel.MoveToPointOnCurves_CumHC(rateModel.CumHydrocarbonAtPlateauEnd)
        Else
            rateModel.MoveToPointOnCurves_CumHC(rateModel.CumHydrocarbonAtPredictionStart)
        End If

        d_Nominal_PerOperatingYear = rateModel.d_Nominal_PerOperatingYear

        ' The rate cut-off is converted to GUI units and scaled by the segment's peak-to-chart
        ' factor, then formatted with three significant figures, e.g. 25.44 becomes 25.4.
        revisedCutoff_Bd_Fraction = (ConvertFromFieldToGuiUnitsDbl(rateModel.CutOff, PhysicalQuantityList.ftLiquidRate) _
            * DataWellSegment.FactorToConvertFromPeakRatesToChartRates).ToString("G3")

        ' In decline-rate mode the box holds d per year and the reserves text carries UR;
        ' otherwise the box holds UR and the text carries d.
        If GUIWellSegment.ParentModel.UserInputsDeclineRateNotUR Then
            'user-specified nominal decline rate...
            urOrDeclineRateTextBox.Text = ConvertFromFieldToGuiUnitsString(d_Nominal_PerOperatingYear, PhysicalQuantityList.ftOther)
            If UseBeyondPlateau Then
                OilUrOrDeclineRateLabel.Text = "Oil-rate nominal Decline Rate (d) at plateau end (fraction per year)"
            Else
                OilUrOrDeclineRateLabel.Text = "Oil-rate nominal Decline Rate (d) at prediction start (fraction per year)"
            End If
            ReservesEtcLabelString = "UR = " & ConvertFromFieldToGuiUnitsDbl(URwithCutOffWRTliqudHydrocarbon / Million, PhysicalQuantityList.ftLiquidCumulative).ToString("G3")
            If UnitsLabel.IsMetric Then
                ReservesEtcLabelString = ReservesEtcLabelString & " MM sm³"
            Else
                ReservesEtcLabelString = ReservesEtcLabelString & " MM stb"
            End If

        Else
            urOrDeclineRateTextBox.Text = ConvertFromFieldToGuiUnitsString(URwithCutOffWRTliqudHydrocarbon, PhysicalQuantityList.ftLiquidCumulative, 0.000001, 0.000001)
            If NoCutOffsOption_Rate.Checked Then
                ' Without a cut-off, non-harmonic equations are labelled to 0. Harmonic ones get a
                ' fixed value that depends on the unit system.
                If rateModel.Equation <> DeclineModel.DeclineEquation.ftHarmonic Then
                    OilUrOrDeclineRateLabel.Text = "Oil ultimate recovery (UR) to 0"
                ElseIf UnitsLabel.IsMetric Then
                    OilUrOrDeclineRateLabel.Text = "Oil ultimate recovery (UR) to 0.159"
                Else
                    OilUrOrDeclineRateLabel.Text = "Oil ultimate recovery (UR) to 1"
                End If

            Else
                OilUrOrDeclineRateLabel.Text = "Oil ultimate recovery (UR) to " & revisedCutoff_Bd_Fraction
            End If

            ' The chart liquid-rate unit follows the rate value, then the cumulative unit in
            ' brackets.
            OilUrOrDeclineRateLabel.Text = OilUrOrDeclineRateLabel.Text & " " & UnitsLabel.LiqRateInChart
            If UnitsLabel.IsMetric Then
                OilUrOrDeclineRateLabel.Text = OilUrOrDeclineRateLabel.Text & " (MM sm³)"
            Else
                OilUrOrDeclineRateLabel.Text = OilUrOrDeclineRateLabel.Text & " (MM stb)"
            End If

            ReservesEtcLabelString = "Nominal Decline, d = " & ConvertFromFieldToGuiUnitsDbl(d_Nominal_PerOperatingYear, PhysicalQuantityList.ftOther).ToString("G3") & " per year"
        End If

        ' Reserves line built like the cut version, from the floored UR minus prediction-start
        ' cumulative.
        ReservesEtcLabelString = ReservesEtcLabelString & vbLf & "Reserves = " & ConvertFromFieldToGuiUnitsDbl(temp / Million, PhysicalQuantityList.ftLiquidCumulative).ToString("G3")
        If UnitsLabel.IsMetric = False Then
            ReservesEtcLabelString = ReservesEtcLabelString & " MM stb"
        Else
            ReservesEtcLabelString = ReservesEtcLabelString & " MM sm³"
        End If
        ReservesEtcRateLabel.Text = ReservesEtcLabelString

        ' The cut-off radio caption shows the same formatted rate as the UR label.
        CutOffOption_Rate.Text = "To abandonment oil rate (" & revisedCutoff_Bd_Fraction & ")"
    End Sub

End Class
