' Dialog logic that derives well inflow parameters from one of several input forms and shows the
' result for the well's inflow equation. The input forms are a rate with a BHP or THP,
' permeability-thickness with skin, or pressure-squared A and F or C and n coefficients. The
' constructor fills the text boxes from the well, its latest forecast run and its last historical
' rates. After that, each text edit or option change dispatches to CalculateFromKhSkin,
' ConvertRate or ConvertParametersToPseudoPressure. Each of these reads the boxes, converts GUI
' units to field units and writes either GPP_A and GPP_F or FluidPI, then calls
' ActOnSuccessfulConversion; on invalid input it clears m_ConversionSuccessful and disables OK
' instead.
Imports System.Math
Imports FUTURE.Module1

Public Class CalculateInflowPerformanceParameters

    ''' <summary>
    ''' Set only by the constructor that takes a WellProperties; every property and calculation
    ''' below reaches the network, reservoir and unit settings through it.
    ''' </summary>
    Friend Well_Properties As WellProperties
    '----------------------------------------------------
    'All gas pseudo pressure parameters are in field units - psi, ft, days, etc
    '----------------------------------------------------
    Friend GPP_A As Double = Double.NaN
    Friend GPP_F As Double = Double.NaN
    Friend FluidPI As Double = Double.NaN
    ''' <summary>
    ''' Cleared on every failed validation and set by ActOnSuccessfulConversion; read through
    ''' ConversionSuccessful.
    ''' </summary>
    Private m_ConversionSuccessful As Boolean = False
    ''' <summary>
    ''' True when the top pipeline's NALQ exceeds 1. It decides whether lift gas rate is taken from
    ''' history and whether the lift gas box is enabled for the THP option.
    ''' </summary>
    Private m_PipelineTableHasLiftGas As Boolean = False

    Private ReadOnly Property NetworkType As Network.NetworkTypeList
        Get
            Return Well_Properties.Well.ParentNetwork.NetworkType
        End Get
    End Property
    ''' <summary>
    ''' Sign applied to pressure differences: +1 for production and -1 for any other network type,
    ''' so an injector's drawdown, where the well pressure exceeds the reservoir pressure, comes out
    ''' positive.
    ''' </summary>
    Private ReadOnly Property NetworkTypeDrawdownCorrectionFactor As Double
        Get
            If NetworkType = Network.NetworkTypeList.ftProduction Then
                Return 1.0
            Else
                Return -1.0
            End If
        End Get
    End Property

    ''' <summary>
    ''' True for a gas-only production model or a gas injection network. It selects the gas PI,
    ''' using gas FVF and gas rate, over the liquid PI in the non-pseudo-pressure paths.
    ''' </summary>
    Private ReadOnly Property IsGasPI As Boolean
        Get
            If Well_Properties.ProductionModel.ProductionModelType =
               ProductionModel.ProductionModelTypes.GasOnly _
               Or NetworkType = Network.NetworkTypeList.ftGasInjection Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Private ReadOnly Property Reservoir_Properties As ReservoirProperties
        Get
            Return Well_Properties.ParentReservoirProperties
        End Get
    End Property

    ''' <summary>
    ''' Each GUI-to-field factor is 1 in field units and the commented constant in metric units, so
    ''' multiplying a GUI value by it yields field units.
    ''' </summary>
    Private ReadOnly Property GasRateGuiToFieldFactor As Double
        Get
            If IsMetricUnits Then
                Return 35.315 ' converts ksm3/day -> mscf/day
            Else
                Return 1.0
            End If
        End Get
    End Property

    Private ReadOnly Property LiquidRateGuiToFieldFactor As Double
        Get
            If IsMetricUnits Then
                Return 6.2898224 ' converts sm3/day -> stb/day
            Else
                Return 1.0
            End If
        End Get
    End Property
    Private ReadOnly Property PressureGuiToFieldFactor As Double
        Get
            If IsMetricUnits Then
                Return 14.503774 ' converts bara -> psia
            Else
                Return 1.0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Builds the inflow parameters from permeability, thickness and skin using a radial-flow log
    ''' term with fixed outer and well radii. Missing or invalid inputs, or a log term that is not
    ''' positive, end with the failure message and OK disabled.
    ''' </summary>
    Friend Sub CalculateFromKhSkin()

        ' INITIALISATION AND DEFAULTS

        Dim kmD As Double
        ' Permeability is used as typed with no unit conversion, while thickness goes through the
        ' model's length conversion.
        If IsNumeric(kTextBox.Text) Then
            kmD = CDbl(kTextBox.Text)
        Else
            kmD = Double.NaN
        End If

        Dim hFt As Double
        If IsNumeric(hTextBox.Text) Then
            hFt = Well_Properties.Well.ParentModel.ConvertFromGuiStringToFieldUnits(hTextBox.Text, PhysicalQuantityList.ftLength_and_Thickness, 1.0, 1.0)
        Else
            hFt = Double.NaN
        End If

        Dim skin As Double
        ' A blank skin counts as zero rather than as missing; any other non-numeric text is
        ' rejected.
        If IsNumeric(SkinTextBox.Text) Then
            skin = CDbl(SkinTextBox.Text)
        ElseIf String.IsNullOrWhiteSpace(SkinTextBox.Text) Then
            skin = 0.0
        Else
            skin = Double.NaN
        End If

        Dim visco As Double
        ' Viscosity is read only for the linear equation; otherwise it is set to Double.MaxValue
        ' so the positivity check below passes without the box.
        If Well_Properties.InflowEquation = WellProperties.InflowEquationTypes.Linear Then
            If IsNumeric(oilOrGasViscosityTextBox.Text) Then
                visco = CDbl(oilOrGasViscosityTextBox.Text)
            Else
                visco = Double.NaN
            End If
        Else
            visco = Double.MaxValue
        End If

        ' The Not (x > 0.0) form also rejects NaN, since any comparison with NaN is false.
        If Not (hFt > 0.0) Or Not (kmD > 0.0) Or Double.IsNaN(skin) Or Not (visco > 0.0) Then
            ResultsLabel.Text = "Nothing (you need to supply values to all relevant parameters)"
            m_ConversionSuccessful = False
            OK_Button.Enabled = False
            Exit Sub
        End If

        'grid block radius - only magnitude matters
        Dim re As Double = 656.1680005304462

        'The well radius must be left at a fixed value - skin calculated from rw can only have a single value!
        Dim rw As Double = 0.3333
        ' With the fixed radii, Log(re / rw) - 0.75 is about 6.84, so a zero skin gives LogTerm of
        ' about 6.84 and a skin of 2 gives about 8.84.
        Dim LogTerm = Log(re / rw) - 0.75 + skin
        ' A skin below about -6.84 makes LogTerm zero or negative, so A or the PI cannot be found.
        If Not (LogTerm > 0.0) Then
            ResultsLabel.Text = "Nothing (skin is too negative to give a valid result)"
            m_ConversionSuccessful = False
            OK_Button.Enabled = False
            Exit Sub
        End If

        ' In the pseudo-pressure branch, A grows with reservoir temperature and the log term and
        ' falls with kh. F uses a permeability-based coefficient, gas gravity and current gas
        ' viscosity, and is inversely proportional to h squared and rw.
        If Well_Properties.InflowEquation = WellProperties.InflowEquationTypes.GasPseudoPressure Then
            Dim resGasTempR As Double = Well_Properties.ParentReservoirProperties.MaterialBalance.ResTempInRankine
            GPP_A = 1422 * resGasTempR * LogTerm / (kmD * hFt)
            Dim C = 2.73E+10 * kmD ^ -1.1045 '(Standing's approximation)
            Dim sg = Well_Properties.ParentReservoirProperties.GasComposition.SpecificGravity(0)
            Dim gasvisco = Well_Properties.ParentReservoirProperties.MaterialBalance.CurrentGasViscosity
            GPP_F = 3.161E-12 * C * resGasTempR * sg / (gasvisco * hFt * hFt * rw)
        Else
            Dim fvf As Double
            ' The gas PI uses the current gas FVF; the liquid PI falls back to an oil FVF of 1.2
            ' when the reservoir value is not positive.
            If IsGasPI Then
                fvf = Well_Properties.ParentReservoirProperties.MaterialBalance.CurrentGasFVF
            Else
                fvf = Well_Properties.ParentReservoirProperties.MaterialBalance.OilFVF
                If fvf <= 0.0 Then
                    fvf = 1.2
                End If
            End If

            ' Worked example: k = 100, h = 50, visco = 1, fvf = 1.2 and zero skin give 5000 /
            ' (141.21 * 6.84 * 1.2), about 4.3.
            FluidPI = kmD * hFt / (141.21 * LogTerm * visco * fvf)
        End If

        ActOnSuccessfulConversion()

    End Sub

    ''' <summary>
    ''' Derives the inflow parameters from one measured rate set and a reference pressure. The
    ''' reference is a BHP, or for the THP option a THP passed through the top pipeline.
    ''' </summary>
    Friend Sub ConvertRate()

        Dim oilRateGui As Double
        If IsNumeric(OilRateTextBox.Text) Then
            oilRateGui = CDbl(OilRateTextBox.Text)
        Else
            oilRateGui = Double.NaN
        End If

        Dim WaterRateGui As Double
        If IsNumeric(WaterRateTextBox.Text) Then
            WaterRateGui = CDbl(WaterRateTextBox.Text)
        Else
            WaterRateGui = Double.NaN
        End If

        Dim ProdGasRateGui As Double
        If IsNumeric(ProdGasRateTextBox.Text) Then
            ProdGasRateGui = CDbl(ProdGasRateTextBox.Text)
        Else
            ProdGasRateGui = Double.NaN
        End If

        Dim LiftGasRateGui As Double
        If IsNumeric(LiftGasRateTextBox.Text) Then
            LiftGasRateGui = CDbl(LiftGasRateTextBox.Text)
        Else
            ' A blank or non-numeric lift gas rate counts as zero, unlike the other rates, which
            ' must be present.
            LiftGasRateGui = 0.0
        End If

        Dim refPressureGui As Double
        If IsNumeric(ReferencePressureTextBox.Text) Then
            refPressureGui = CDbl(ReferencePressureTextBox.Text)
        Else
            refPressureGui = Double.NaN
        End If

        Dim resPressureGui As Double
        If IsNumeric(ReservoirPressureTextBox.Text) Then
            ' Reservoir pressure is scaled to field units here already, whereas the reference
            ' pressure is scaled later depending on the chosen option.
            resPressureGui = CDbl(ReservoirPressureTextBox.Text) * PressureGuiToFieldFactor
        Else
            resPressureGui = Double.NaN
        End If

        ' Oil and produced gas rates may be zero but not negative, water only has to be a number,
        ' and both pressures must be positive.
        If Not ((refPressureGui > 0.0) And (ProdGasRateGui >= 0.0) And (oilRateGui >= 0.0) And (resPressureGui > 0.0) And Not Double.IsNaN(WaterRateGui)) Then
            ResultsLabel.Text = "Nothing (you need to supply values to all relevant parameters)"
            m_ConversionSuccessful = False
            OK_Button.Enabled = False
            Exit Sub
        End If

        'convert all paramerers to field units
        Dim refPressure As Double
        Dim prodgasRate = ProdGasRateGui * GasRateGuiToFieldFactor
        Dim lifGasRate = LiftGasRateGui * GasRateGuiToFieldFactor
        Dim waterRate = WaterRateGui * LiquidRateGuiToFieldFactor
        Dim oilRate = oilRateGui * LiquidRateGuiToFieldFactor
        Dim resPressure = resPressureGui

        If RateAndBhpRadioButton.Checked Then
            refPressure = refPressureGui * PressureGuiToFieldFactor
        Else
            ' For the THP option, ManifoldPressure receives the field-unit rates, the field-unit
            ' THP and the lift gas rate, and its result becomes the reference pressure used below.
            refPressure = Well_Properties.TopPipeline.ManifoldPressure _
                                            (oilRate, prodgasRate, waterRate, refPressureGui * PressureGuiToFieldFactor, lifGasRate)
        End If
        '--------------------------------------------------
        'check sensible pi value otherwise ignore the well
        If NetworkType = Network.NetworkTypeList.ftProduction Then
            ' Producers need reservoir pressure above the reference and injectors need it below,
            ' with equality rejected either way. After these checks, the drawdown times
            ' NetworkTypeDrawdownCorrectionFactor is positive.
            If resPressure <= refPressure Then
                ResultsLabel.Text = "Nothing (reservoir pressure cannot be less than bottom-hole pressure)"
                m_ConversionSuccessful = False
                OK_Button.Enabled = False
                Exit Sub
            End If
        ElseIf resPressure >= refPressure Then
            ResultsLabel.Text = "Nothing (for injectors, reservoir pressure must be less than bottom-hole pressure)"
            m_ConversionSuccessful = False
            OK_Button.Enabled = False
            Exit Sub
        End If


        ' Scales the well's stored A and F, or defaults of 1000 and 0.01, by one factor C so that
        ' A*q + F*q^2 equals the measured pseudo-pressure difference. The ratio of A to F is kept,
        ' and only their size is fitted.
        If Well_Properties.InflowEquation = WellProperties.InflowEquationTypes.GasPseudoPressure Then
            Dim pwfPP As Double = Reservoir_Properties.MaterialBalance.PseudoPressure(refPressure)
            Dim pstarPP = Reservoir_Properties.MaterialBalance.PseudoPressure(resPressure)
            Dim PP_Difference As Double = NetworkTypeDrawdownCorrectionFactor * (pstarPP - pwfPP)

            Dim TotalGas As Double = prodgasRate
            Dim A As Double
            Dim F As Double

            If (Well_Properties.GPP_A > 0 And Well_Properties.GPP_F > 0) Then
                A = Well_Properties.GPP_A
                F = Well_Properties.GPP_F
            Else
                A = 1000.0
                F = 0.01
            End If

            ' Example with the defaults and q = 1000: the denominator is 1,000,000 + 10,000 =
            ' 1,010,000, so C is the pseudo-pressure difference divided by 1,010,000.
            Dim C As Double = (PP_Difference) _
                / ((A * TotalGas) + (F * TotalGas * TotalGas))
            GPP_A = (C * A)
            GPP_F = (C * F)
        Else
            If IsGasPI Then
                ' Gas PI is rate per unit drawdown; for example, 5000 over a 1000 psi drawdown
                ' gives 5.
                FluidPI = prodgasRate / (NetworkTypeDrawdownCorrectionFactor * (resPressure - refPressure))
            Else
                Dim Pb As Double = Reservoir_Properties.MaterialBalance.BubblePointPressure
                ' Producers with a positive bubble point use Vogel's correlation on the total
                ' liquid rate. Otherwise the PI is total liquid rate over the corrected drawdown.
                If NetworkType = Network.NetworkTypeList.ftProduction And Pb > 0.0 Then 'use Vogel's correlation
                    FluidPI = Well.Vogel_ProductivityIndex(resPressure, Pb, refPressure, oilRate + waterRate)
                Else
                    FluidPI = (oilRate + waterRate) / (NetworkTypeDrawdownCorrectionFactor * (resPressure - refPressure))
                End If
            End If

        End If

        ActOnSuccessfulConversion()

    End Sub

    ''' <summary>
    ''' Converts pressure-squared A and F, or C and n, coefficients to pseudo-pressure A and F. It
    ''' evaluates the given law at two flowing pressures, 80% and 60% of the reference pressure, and
    ''' fits a straight line through the two points of pseudo-pressure drop per unit rate.
    ''' </summary>
    Friend Sub ConvertParametersToPseudoPressure()

        Dim refPressure As Double       'reference pressure, bara usually but could be barg
        If IsNumeric(ReferencePressureTextBox.Text) Then
            refPressure = CDbl(ReferencePressureTextBox.Text)
        Else
            refPressure = Double.NaN
        End If

        Dim A As Double     'A is Darcy flow parameter in  bar.d/sm3
        If IsNumeric(A_TextBox.Text) Then
            A = CDbl(A_TextBox.Text)
        Else
            A = Double.NaN
        End If

        Dim F As Double     'F is Non-Darcy flow parameter in bar^2.d^2/(sm3^2)
        If IsNumeric(F_TextBox.Text) Then
            F = CDbl(F_TextBox.Text)
        Else
            F = Double.NaN
        End If

        Dim C As Double     'scm/d/(bar^2)^n
        If IsNumeric(C_TextBox.Text) Then
            C = CDbl(C_TextBox.Text)
        Else
            C = Double.NaN
        End If

        Dim n As Double
        If IsNumeric(n_TextBox.Text) Then
            n = CDbl(n_TextBox.Text)
        Else
            n = Double.NaN
        End If

        '----------------------------------------------
        'Check everything is present
        Dim blank As Boolean = False
        ' The reference pressure acts as the shut-in pressure here, since both flowing pressures
        ' are fractions of it. F may be zero, but A, C and n must be positive.
        If Not (refPressure > 0.0) Then
            blank = True
        End If

        If PressureSquaredRadioButton.Checked Then
            If Not ((A > 0.0) And (F >= 0.0)) Then
                blank = True
            End If
        Else
            If Not ((C > 0.0) And (n > 0.0)) Then
                blank = True
            End If
        End If

        If blank Then
            ResultsLabel.Text = "Nothing (you need to supply values to all relevant parameters)"
            m_ConversionSuccessful = False
            OK_Button.Enabled = False
            Exit Sub
        End If
        '--------------------------------------------------
        'choose 2 rates to calculate actual drawdown for
        Dim ratesGUI() As Double = New Double(1) {}
        ' These entries hold pressures, not rates; for refPressure = 100 they are 80 and 60.
        ratesGUI(0) = 0.8 * refPressure     'bara
        ratesGUI(1) = 0.6 * refPressure     'bara

        Dim rates_scmd() As Double = New Double(1) {}

        Dim i As Integer
        If PressureSquaredRadioButton.Checked Then
            'calculate actual rate from the quadratic equation
            Dim a2 As Double = F
            Dim b2 As Double = A

            Dim Pdiff As Double
            For i = 0 To 1
                ' Pdiff is pwf^2 - pr^2 and is negative; for 80 and 100 it is 180 * -20 = -3600.
                Pdiff = (ratesGUI(i) + refPressure) * (ratesGUI(i) - refPressure)
                ' Solves F*q^2 + A*q + Pdiff = 0 for its positive root. With F = 0 this reduces to
                ' q = -Pdiff / A, for example 3600 / A.
                If a2 <> 0.0 Then
                    rates_scmd(i) = (-b2 + Math.Sqrt((b2 * b2) - (4 * a2 * Pdiff))) / (2 * a2)
                Else
                    rates_scmd(i) = -Pdiff / b2
                End If
            Next
        Else
            'convert to 12D form
            For i = 0 To 1
                ' Back-pressure form q = C * (pr^2 - pwf^2)^n; for pr = 100, pwf = 80 and n = 1
                ' that is C * 3600.
                rates_scmd(i) = C * (((ratesGUI(i) + refPressure) * (refPressure - ratesGUI(i))) ^ n)
            Next
        End If
        '-------------------------------------------------------
        'increase decrease with rate?
        Dim resPressureGui() As Double = {0.0, 0.0}
        Dim rates_Field() As Double = {0.0, 0.0}
        Dim refPressureFld As Double = PressureGuiToFieldFactor * refPressure
        Dim i2 As Integer
        For i2 = 0 To 1
            ' The resPressureGui entries receive the two flowing pressures scaled to field units,
            ' and the rates are scaled to field units alongside them.
            resPressureGui(i2) = PressureGuiToFieldFactor * ratesGUI(i2)
            rates_Field(i2) = GasRateGuiToFieldFactor * rates_scmd(i2)
        Next

        Dim Pr_Minus_Pwf(1) As Double
        ' Holds the pseudo-pressure at the reference pressure, the upper end of both drops.
        Dim Pr_minus_Pwf_12D As Double = Reservoir_Properties.MaterialBalance.PseudoPressure(refPressureFld)

        For i2 = 0 To 1
            ' Each point is the pseudo-pressure drop divided by its rate, the left side of drop /
            ' q = A + F*q.
            Pr_Minus_Pwf(i2) = (Pr_minus_Pwf_12D - Reservoir_Properties.MaterialBalance.PseudoPressure(resPressureGui(i2))) / rates_Field(i2)
        Next

        'Fit simple equation Pr_Minus_Pwf = A + F(Qg) to get F and A

        GPP_F = (Pr_Minus_Pwf(1) - Pr_Minus_Pwf(0)) / (rates_Field(1) - rates_Field(0))
        ' The slope of the two points gives F. A non-positive slope is set to zero before the
        ' intercept is computed, so A then equals the first point's value.
        If Not (GPP_F > 0.0) Then
            GPP_F = 0.0   'rounding
        End If
        GPP_A = Pr_Minus_Pwf(0) - (GPP_F * rates_Field(0))

        ActOnSuccessfulConversion()

    End Sub

    ''' <summary>
    ''' Shared success step: sets the flag, writes the result in GUI units with the unit suffixes
    ''' chosen by the constructor, and enables OK.
    ''' </summary>
    Private Sub ActOnSuccessfulConversion()
        m_ConversionSuccessful = True

        If Well_Properties.InflowEquation = WellProperties.InflowEquationTypes.GasPseudoPressure Then
            ResultsLabel.Text = "A = " & Well_Properties.Well.ParentModel.ConvertFromFieldToGuiUnitsString(GPP_A, PhysicalQuantityList.ftGpp_A, 1.0, 1.0) & " " & m_GppA_units & vbLf & vbLf &
            "F = " & Well_Properties.Well.ParentModel.ConvertFromFieldToGuiUnitsString(GPP_F, PhysicalQuantityList.ftGpp_F, 1.0, 1.0) & " " & m_GppF_units
        Else
            If IsGasPI Then
                ResultsLabel.Text = "Gas Productivity Index = " & Well_Properties.Well.ParentModel.ConvertFromFieldToGuiUnitsString(FluidPI, PhysicalQuantityList.ftGasProdIndex, 1.0, 1.0) & " " & GasPI_Units
            Else
                ResultsLabel.Text = "Liquid Productivity Index = " & Well_Properties.Well.ParentModel.ConvertFromFieldToGuiUnitsString(FluidPI, PhysicalQuantityList.ftLiquidProdIndex, 1.0, 1.0) & " " & LiquidPI_Units
            End If
        End If

        OK_Button.Enabled = True
    End Sub
    ''' <summary>
    ''' m_Initialising is raised around InitializeComponent, so radio button events fired while the
    ''' designer sets defaults are ignored by OptionRadioButton_CheckedChanged.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        m_Initialising = True
        InitializeComponent()
        m_Initialising = False

    End Sub


    ''' <summary>
    ''' Fills the form for the given well. It chooses THP or BHP input, picks reference and
    ''' reservoir pressures from limits or the latest forecast, fills rates from history or
    ''' potentials, and sets the title and unit labels. Checked and Text are set after
    ''' m_Initialising is cleared, so their change events already run the calculations as each value
    ''' arrives.
    ''' </summary>
    Public Sub New(ByVal WellProps As WellProperties)

        'Note this form should be in modal display mode
        Try
            ' This call is required by the designer.
            m_Initialising = True
            InitializeComponent()
            m_Initialising = False

            Well_Properties = WellProps
            ' The THP option needs a top pipeline and a well that calculates pressures; otherwise
            ' only BHP input is offered.
            If (Well_Properties.TopPipeline IsNot Nothing) And Well_Properties.IsCalculatingPressures Then
                Me.RateAndThpRadioButton.Enabled = True
                Me.RateAndThpRadioButton.Checked = True
                If Well_Properties.TopPipeline.NALQ > 1 Then
                    Me.m_PipelineTableHasLiftGas = True
                End If
            Else
                Me.RateAndThpRadioButton.Enabled = False
                Me.RateAndBhpRadioButton.Checked = True
            End If

            'Let's go find the id of the current ForecastRun, because other data about the state of prediction will also be picked up once we find out
            'For sac-facts run others will return nothing and the flow rates and pressure will be just last observed values.  But for Production forecasts
            'the values are set in AutoInput.
            Dim m = Well_Properties.Well.ParentModel
            Dim ao = CType(Well_Properties.Well, Activity)
            Dim p As Project = ao.Project
            Dim r As ForecastRun
            ' Stops at the first definition whose run belongs to the well's scenario and whose
            ' project, when the activity has one, is either absent from the run or included in the
            ' forecast. After the loop, r holds the last run examined.
            For Each fd In m.ForecastDefinitions
                If fd.ForecastRun IsNot Nothing Then
                    r = fd.ForecastRun
                    If fd.ScenarioRun Is Well_Properties.ParentScenario Then
                        Dim CurrentProject As Project
                        If p IsNot Nothing Then
                            CurrentProject = r.ProjectFoundFromName(p.Name, False)
                        End If
                        If (CurrentProject Is Nothing) OrElse CurrentProject.IncludedInForecast Then
                            Exit For
                        End If
                    End If
                End If
            Next
            'Now we've found the current forecast run - prefer that to anything else.

            Dim resPressure As Double = Well_Properties.ParentReservoirProperties.Pressure
            Dim refPressure As Double
            ' The default reference pressure is the THP limit for the THP option, or the manifold
            ' pressure limit otherwise. Either falls back to the network boundary pressure when it
            ' is NaN.
            If RateAndThpRadioButton.Enabled Then
                refPressure = Well_Properties.ThpLimit
            Else
                refPressure = Well_Properties.ManifoldPressureLimit
            End If
            If Double.IsNaN(refPressure) Then
                refPressure = Well_Properties.ParentNetworkProperties.BoundaryPressure
            End If
            If r IsNot Nothing Then
                Dim w = r.WellSegmentFoundFromName(Well_Properties.Name, False)
                If Not w Is Nothing Then
                    Dim pressures() As Double
                    If RateAndThpRadioButton.Enabled Then
                        pressures = w.ReportingProfile.OutPressure
                    Else
                        pressures = w.ReportingProfile.ReservoirOrInPressure
                    End If
                    Dim dto As Integer = pressures.GetUpperBound(0)
                    Dim sd As DateTimeOffset = r.StartDate

                    ' Takes the first positive pressure in the reporting profile as the reference.
                    ' When the local reservoir pressure at the same step is positive, it replaces
                    ' the reservoir pressure; the loop ends at that first positive entry either
                    ' way.
                    For [when] As Integer = 0 To dto

                        If pressures([when]) > 0.0 Then
                            refPressure = pressures([when])
                            Dim dt = w.ReportingProfile.Dates([when])
                            Dim reportingPressure = w.ReportingProfile.LocalReservoirPressure([when])
                            If Not (reportingPressure > 0) Then
                                Exit For
                            Else
                                resPressure = reportingPressure
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
            Me.ReferencePressureTextBox.Text = Well_Properties.Well.ParentModel.ConvertFromFieldToGuiUnitsString(refPressure, PhysicalQuantityList.ftPressure, 1.0, 1.0)
            ' The reservoir pressure shown includes the well's datum shift.
            Me.ReservoirPressureTextBox.Text = Well_Properties.Well.ParentModel.ConvertFromFieldToGuiUnitsString(resPressure + Well_Properties.ReservoirWellDatumShift, PhysicalQuantityList.ftPressure, 1.0, 1.0)

            Dim gasRate As Double
            Dim oilRate As Double
            Dim waterRate As Double
            Dim liftGasRate As Double
            ' Without history before the prediction start, potential rates at prediction start are
            ' used. Lift gas is filled only when the pipeline table has lift gas, and from the
            ' constraint only if that value is not NaN.
            If Well_Properties.Well.LastHistoricalPriorToStart.NoDataFound Then
                gasRate = Well_Properties.ProductionModel.PotentialGasRateAtPredictionStart
                oilRate = Well_Properties.ProductionModel.PotentialOilRateAtPredictionStart
                waterRate = Well_Properties.ProductionModel.PotentialWaterRateAtPredictionStart
                If m_PipelineTableHasLiftGas And Not Double.IsNaN(Well_Properties.LiftGasConstraint) Then
                    liftGasRate = Well_Properties.LiftGasConstraint
                Else
                    liftGasRate = 0.0
                End If
            Else
                gasRate = Well_Properties.Well.LastHistoricalPriorToStart.ProdGas.RatePerProductionDay(0)
                oilRate = Well_Properties.Well.LastHistoricalPriorToStart.Oil.RatePerProductionDay(0)
                waterRate = Well_Properties.Well.LastHistoricalPriorToStart.Water.RatePerProductionDay(0)
                If m_PipelineTableHasLiftGas Then
                    liftGasRate = Well_Properties.Well.LastHistoricalPriorToStart.LiftGas.RatePerProductionDay(0)
                Else
                    liftGasRate = 0.0
                End If
            End If
            Me.ProdGasRateTextBox.Text = Well_Properties.Well.ParentModel.ConvertFromFieldToGuiUnitsString(gasRate, PhysicalQuantityList.ftGasRate, 0.001, 1.0)
            Me.LiftGasRateTextBox.Text = Well_Properties.Well.ParentModel.ConvertFromFieldToGuiUnitsString(liftGasRate, PhysicalQuantityList.ftGasRate, 0.001, 1.0)
            Me.OilRateTextBox.Text = Well_Properties.Well.ParentModel.ConvertFromFieldToGuiUnitsString(oilRate, PhysicalQuantityList.ftLiquidRate, 1.0, 1.0)
            Me.WaterRateTextBox.Text = Well_Properties.Well.ParentModel.ConvertFromFieldToGuiUnitsString(waterRate, PhysicalQuantityList.ftLiquidRate, 1.0, 1.0)

            If Well_Properties.InflowEquation = WellProperties.InflowEquationTypes.GasPseudoPressure Then
                Me.Text = "Calculate gas pseudo-pressure A and F factors"
                Me.OilRateLabel.Text = "Condensate"
                ' The warning appears when the Other fraction of the reservoir gas composition
                ' exceeds 0.05.
                If Reservoir_Properties.GasComposition.Other(0) > 0.05 Then
                    EvvezoTaskDialog.EvvezoMsgBox("Warning - The conversion of gas inflow parameters uses Z-factors calculated from the reservoir gas composition, but this appears to be incompletely defined. Any pseudo-pressure parameters calculated may be inexact. ", MsgBoxStyle.Exclamation, "Incomplete reservoir gas composition")
                End If
                Me.oilOrGasViscosityLabel.Visible = False
                Me.oilOrGasViscosityTextBox.Visible = False
                Me.oilOrGasViscosityUnitsLabel.Visible = False
            Else
                If IsGasPI Then
                    Me.Text = "Calculate Gas Productivity Index"
                    Me.oilOrGasViscosityLabel.Text = "Gas viscosity"

                    Me.oilOrGasViscosityTextBox.Text = Well_Properties.ParentReservoirProperties.MaterialBalance.CurrentGasViscosity.ToString
                Else
                    Me.Text = "Calculate Liquid Productivity Index"
                    Me.oilOrGasViscosityLabel.Text = "Oil viscosity"
                End If
                ' Coefficient conversions apply only to pseudo-pressure, so both options are
                ' disabled for PI calculations.
                Me.C_and_n_RadioButton.Enabled = False
                Me.PressureSquaredRadioButton.Enabled = False
            End If
            ' Unit labels and the A and F result suffixes follow the model's unit system, and
            ' ActOnSuccessfulConversion appends the suffixes to its results.
            If IsMetricUnits Then
                Me.A_units_Label.Text = "(bar².day) / (ksm³)"
                Me.F_units_Label.Text = "(bar².day²) / ((ksm³)²)"
                Me.C_units_Label.Text = "ksm³ / (day.(bar²)^n) "
                Me.RefPressureUnitsLabel.Text = "bara"
                Me.ReservoirPressureUnitsLabel.Text = "bara"
                m_GppA_units = " (bar².day)/(cp.ksm³)"
                m_GppF_units = " (bar².day²)/(cp.(ksm³)²)"

                Me.hUnitsLabel.Text = "m"

                Me.ProdGasRateUnitsLabel.Text = "ksm³ / op. day"
                Me.LiftGasRateUnitsLabel.Text = "ksm³ / op. day"
                Me.OilRateUnitsLabel.Text = "sm³ / op. day"
                Me.WaterRateUnitsLabel.Text = "sm³ / op. day"
            Else
                Me.A_units_Label.Text = "(psi².day) / (kscf)"
                Me.F_units_Label.Text = "(psi².day²) / ((kscf)²)"
                Me.C_units_Label.Text = "kscf / (day.(psi²)^n) "
                Me.RefPressureUnitsLabel.Text = "psia"
                Me.ReservoirPressureUnitsLabel.Text = "psia"
                m_GppA_units = " (psi².day)/(cp.kscf)"
                m_GppF_units = " (psi².day²)/(cp.(kscf)²)"

                Me.hUnitsLabel.Text = "ft"

                Me.ProdGasRateUnitsLabel.Text = "kscf / op. day"
                Me.LiftGasRateUnitsLabel.Text = "kscf / op. day"
                Me.OilRateUnitsLabel.Text = "stb / op. day"
                Me.WaterRateUnitsLabel.Text = "stb / op. day"
            End If
        Catch ex As Exception
            Dim msg As String
            ' The message names the well when one was passed, and the error goes to
            ' Utilities.ErrorsFromGUI.
            If WellProps IsNot Nothing Then
                msg = "Error occurred with Well '" & WellProps.Well.Name & "' Please contact Contoso - tel +44 20 7946 0000 or email support@contoso.example. "
            Else
                msg = "Error in finding Well. Please contact Contoso - tel +44 20 7946 0000 or email support@contoso.example. "
            End If
            Utilities.ErrorsFromGUI(True, ex, msg, Nothing)
        Finally
            ' Option enabling is applied even after an error, and any failure inside it is
            ' ignored.
            Try
                SetLabelsAndEnablingForOptionRadioButtons()
            Catch
                'ignore
            End Try
        End Try

    End Sub
    Public ReadOnly Property ConversionSuccessful As Boolean
        Get
            Return m_ConversionSuccessful
        End Get
    End Property

    ''' <summary>
    ''' Compares the model's units string with "Metric"; any other value is treated as field units.
    ''' </summary>
    Private ReadOnly Property IsMetricUnits As Boolean
        Get
            Return Reservoir_Properties.ParentModel.Units = "Metric"
        End Get
    End Property

    Private ReadOnly Property GasPI_Units As String
        Get
            If IsMetricUnits Then
                Return "ksm³/day/bar"
            Else
                Return "kscf/day/psi"
            End If
        End Get
    End Property

    Private ReadOnly Property LiquidPI_Units As String
        Get
            If IsMetricUnits Then
                Return "sm³/day/bar"
            Else
                Return "stb/day/psi"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Any edit recalculates with the method matching the checked option. Pressure-squared and C
    ''' and n share one method, and both rate options fall through to ConvertRate.
    ''' </summary>
    Private Sub ParameterTextBox_TextChanged(sender As Object, e As EventArgs) Handles A_TextBox.TextChanged, F_TextBox.TextChanged _
        , n_TextBox.TextChanged, C_TextBox.TextChanged, LiftGasRateTextBox.TextChanged, ProdGasRateTextBox.TextChanged, OilRateTextBox.TextChanged, WaterRateTextBox.TextChanged,
        ReferencePressureTextBox.TextChanged, hTextBox.TextChanged, kTextBox.TextChanged,
        SkinTextBox.TextChanged, ReservoirPressureTextBox.TextChanged, oilOrGasViscosityTextBox.TextChanged

        Try
            If Me.C_and_n_RadioButton.Checked _
                Or Me.PressureSquaredRadioButton.Checked Then
                ConvertParametersToPseudoPressure()
            ElseIf khAndSkinRadioButton.Checked Then
                CalculateFromKhSkin()
            Else
                ConvertRate()
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub


    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Try
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            Me.Close()
        End Try
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Try
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Disables every input group and resets the reference label, then enables only the group for
    ''' the checked option. Each branch relies on that reset having run first.
    ''' </summary>
    Private Sub SetLabelsAndEnablingForOptionRadioButtons()

        RefPressureLabel.Text = "Reference Pressure"
        RequirdRateGroupBox.Text = "Required Rate"
        Me.RequirdRateGroupBox.Enabled = False
        Me.PressureSquaredGroupBox.Enabled = False
        Me.C_and_n_GroupBox.Enabled = False
        Me.KhGroupBox.Enabled = False
        Me.RefPressureLabel.Enabled = True
        Me.ReferencePressureTextBox.Enabled = True
        Me.RefPressureUnitsLabel.Enabled = True


        If Me.PressureSquaredRadioButton.Checked Then
            Me.PressureSquaredGroupBox.Enabled = True
            Exit Sub
        ElseIf Me.C_and_n_RadioButton.Checked Then
            Me.C_and_n_GroupBox.Enabled = True
            Exit Sub
        ElseIf khAndSkinRadioButton.Checked Then
            Me.KhGroupBox.Enabled = True
            ' The kh and skin method does not read the reference pressure, so its controls are
            ' disabled.
            Me.RefPressureLabel.Enabled = False
            Me.ReferencePressureTextBox.Enabled = False
            Me.RefPressureUnitsLabel.Enabled = False
        Else
            Me.RequirdRateGroupBox.Enabled = True
            ' Lift gas input is enabled only for the THP option with a pipeline table that has
            ' lift gas.
            SetLiftGasControlEnabling(False)
            If Me.RateAndThpRadioButton.Checked Then
                RefPressureLabel.Text = "THP"
                If m_PipelineTableHasLiftGas Then
                    SetLiftGasControlEnabling(True)
                End If
            Else
                RefPressureLabel.Text = "BHP"
            End If
        End If

    End Sub

    Private Sub SetLiftGasControlEnabling(ByVal IsEnable As Boolean)
        Me.LiftGasRateLabel.Enabled = IsEnable
        Me.LiftGasRateTextBox.Enabled = IsEnable
        Me.LiftGasRateUnitsLabel.Enabled = IsEnable
    End Sub

    Private m_GppA_units As String
    Private m_GppF_units As String
    ''' <summary>
    ''' True only while InitializeComponent runs inside a constructor.
    ''' </summary>
    Private m_Initialising As Boolean

    Private Sub OptionRadioButton_CheckedChanged _
        (sender As Object, e As EventArgs) _
        Handles C_and_n_RadioButton.CheckedChanged, PressureSquaredRadioButton.CheckedChanged, RateAndThpRadioButton.CheckedChanged, RateAndBhpRadioButton.CheckedChanged, khAndSkinRadioButton.CheckedChanged

        Try
            If m_Initialising Then Exit Sub
            ' A change of option raises CheckedChanged both for the button being unchecked and for
            ' the one being checked. Only the checked one proceeds, so the recalculation runs
            ' once.
            If Not DirectCast(sender, RadioButton).Checked Then Exit Sub
            SetLabelsAndEnablingForOptionRadioButtons()

            If Me.C_and_n_RadioButton.Checked _
                Or Me.PressureSquaredRadioButton.Checked Then
                ConvertParametersToPseudoPressure()
            ElseIf khAndSkinRadioButton.Checked Then
                CalculateFromKhSkin()
            Else
                ConvertRate()
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

End Class
