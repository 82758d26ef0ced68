''' <summary>
''' Gas decline model that adds condensate-to-gas (CGR) and water-to-gas (WGR) trends. Each trend is
''' linear in cumulative gas from the plateau end to TechnicalUR. Before the plateau end, cumulative
''' oil and water use the initial ratio.
''' </summary>
Public Class DeclineModel_Gas
    Inherits DeclineModel_Rate


    Private m_Wgr_Initial As Double 'retained for backwards compatibility only
    Private m_Cgr_Initial As Double 'retained for backwards compatibility only
    Private m_Wgr_Terminal As Double 'retained for backwards compatibility only
    Private m_Cgr_Terminal As Double 'retained for backwards compatibility only
    ''' <summary>
    ''' Starts as UserSpecified, so the trends are anchored to no record until this option is
    ''' changed.
    ''' </summary>
    Private m_CgrWgrStartOption As ParameterSpecification = ParameterSpecification.UserSpecified

    ''' <summary>
    ''' Fits CGR first, then WGR, against cumulative gas. Returns False with no change if there is
    ''' no CGR array. A failed CGR fit returns before WGR is touched; a failed WGR fit leaves the
    ''' new CGR trend in place.
    ''' </summary>
    Friend Function AutoFitCgrWgrTrends() As Boolean

        Dim YA() As Double
        Dim CumGasCgrStartsToHonour As Double, CgrCurrentlyHonoured As Double
        Dim arrValues() As Double

        YA = PrimaryMeasuredProductionProfile.CGR.GetArray()

        If YA Is Nothing Then Return False

        CumGasCgrStartsToHonour = Double.NaN
        CgrCurrentlyHonoured = Double.NaN
        ' For any option other than UserSpecified, both fits are anchored at the same honoured
        ' record. If that record is missing, the anchors stay NaN, as they do when the option is
        ' UserSpecified.
        If CgrWgrStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) <> ParameterSpecification.UserSpecified Then
            CumGasCgrStartsToHonour = CumProdGasAtPointThatCgrWgrStartHonours()
            CgrCurrentlyHonoured = CgrAtPointThatPredictionStartHonours()
        End If

        arrValues = AutoFitSubsidiaryTrend(YA, CumGasCgrStartsToHonour, CgrCurrentlyHonoured)

        ' A NaN first element marks a failed fit.
        If Double.IsNaN(arrValues(0)) Then
            Return False
        Else
            Cgr_Initial = arrValues(0)
            Cgr_Terminal = arrValues(1)
        End If

        YA = PrimaryMeasuredProductionProfile.WGR.GetArray
        If CgrWgrStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) <> ParameterSpecification.UserSpecified Then
            ' CgrCurrentlyHonoured is reused to hold the WGR value; the cumulative-gas anchor
            ' stays the same for both fits.
            CgrCurrentlyHonoured = WgrAtPointThatPredictionStartHonours()
        End If
        arrValues = AutoFitSubsidiaryTrend(YA, CumGasCgrStartsToHonour, CgrCurrentlyHonoured)
        If Double.IsNaN(arrValues(0)) Then
            Return False
        Else
            Wgr_Initial = arrValues(0)
            Wgr_Terminal = arrValues(1)
        End If

        Return True

    End Function
    Sub New(ByVal ParentProdModel As ProductionModel)

        'THIS IS RUN WHEN THE PRODUCTION DECLINE MODEL IS FIRST CREATED, WITH ONLY LIMITED INITIAL PRODUCTION DATA AVAILABLE

        MyBase.New(HydrocarbonFluids.Gas, ParentProdModel)

        ' Default nominal decline for a new gas model, in percent per year.
        d_Nominal_PercentPerYear = 20

    End Sub
    Protected Overrides Function GetArray_Measured_dQ_dX() As Double()

        Dim Profile As DatabaseProductionProfile = PrimaryMeasuredProductionProfile

        ' OrElse keeps NoDataFound from being read on Nothing. Callers get Nothing when there is
        ' no measured data.
        If Profile Is Nothing OrElse Profile.NoDataFound Then
            Return Nothing
        Else
            Return Profile.ProdGas.GetArray_RatePerProductionDay
        End If

    End Function
    Friend Overrides Function GetArray_MeasuredCumulative() As Double()

        Dim Profile As DatabaseProductionProfile = PrimaryMeasuredProductionProfile

        If Profile Is Nothing OrElse Profile.NoDataFound Then
            Return Nothing
        Else
            Return Profile.ProdGas.GetCumArray
        End If

    End Function

    Public ReadOnly Property ParameterSummaryDisplayString() As String
        Get

            Dim Annot As New System.Text.StringBuilder

            'FOR VB6, THIS WAS DONE BY THE "SUMMARY" FUNCTION IN THE MODULEPROPERTIES DYNAMIC LINK LIBRARY

            Dim GasRateVal As Double, GasFactor As Double, sUnitsRateGas As String
            Dim FluidName As String = "GAS"

            Select Case ParentModel.ParentMsEntity.ParentModel.Units
            Case "Metric"
                ' Gas rates are held in kscf/d. The metric branch scales them to km³/d; the field
                ' branch leaves them unchanged. Example: 1000 kscf/d times 0.02831657936 is about
                ' 28.3 km³/d.
                sUnitsRateGas = " km³/d" : GasFactor = 0.02831657936
            Case Else
                sUnitsRateGas = " kscf/d" : GasFactor = 1 'ASSUMES "cf = ft3" IN DEFINITIONS
            End Select

            Annot.Append(ParentModel.AutoFitStatusString)

            ' Reading this summary moves the model's current point to the prediction start, so
            ' HydrocarbonRate below is the rate there. The move stays in effect after the getter
            ' returns.
            MoveToPointOnCurves_CumHC(CumHydrocarbonAtPredictionStart)  'THIS SHOULD PASS CONTROL TO UPDATECURVESDEPENDENTONCP
            '                                                            (WHICH IS IMPLEMENTED BY THE APPROPRIATE CLASS "DeclineModel_Gas")
            GasRateVal = HydrocarbonRate * ParentModel.FactorToConvertFromOperatingDayRateToChartRate * GasFactor

            Annot.Append(FluidName & " AT RUN START" & vbLf & "Rate = " & Math.Round(GasRateVal) & sUnitsRateGas)
            Annot.Append(vbLf & "d_nom = " & Math.Round(d_Nominal_PerOperatingYear * 100, 1) & "% per op year")
            Annot.Append(vbLf & "D_eff = " & Math.Round(Deff_PerCalendarYear * 100, 1) & "% per cal year")
            Annot.Append(vbLf & ParameterValuesString)

            Return Annot.ToString

        End Get
    End Property

    Public ReadOnly Property CondensateParameterSummaryDisplayString As String
        Get

            Dim Annot As New System.Text.StringBuilder

            'FOR VB6, THIS WAS DONE BY THE "SUMMARY" FUNCTION IN THE MODULEPROPERTIES DYNAMIC LINK LIBRARY

            Dim CGR_Units As String, CumLiquid_Units As String

            Select Case ParentModel.ParentMsEntity.ParentModel.Units
            Case "Metric"
                CGR_Units = " m³/km³" : CumLiquid_Units = " MM m³"
            Case Else
                CGR_Units = " stb/MMscf" : CumLiquid_Units = " MM stb"
            End Select

            ' Same move as in ParameterSummaryDisplayString, so Cgr below is the value at
            ' prediction start. The move persists after the getter returns.
            MoveToPointOnCurves_CumHC(CumHydrocarbonAtPredictionStart)  'THIS SHOULD PASS CONTROL TO UPDATECURVESDEPENDENTONCP
            '                                                            (WHICH IS IMPLEMENTED BY THE APPROPRIATE CLASS "DeclineModel_Gas")
            Dim Prefix As String
            Annot.Append(Prefix & "CGR AT RUN START" & vbLf & " = " & ParentModel.ParentMsEntity.ParentModel.ConvertFromFieldToGuiUnitsString(Cgr, PhysicalQuantityList.ftCGR, 1000, 1000) & CGR_Units)

            ' ParentAsScenarioEntity must be a WellProperties, or CType throws
            ' InvalidCastException. Remaining is the UR minus the recorded cumulative oil at
            ' prediction start, and it can come out negative.
            Dim CondURWithoutReserveMult As Double = CType(ParentModel.ParentAsScenarioEntity, WellProperties).OilUR_LimitIgnoringReserveMultiplier 'THIS REFERS TO OIL AND GAS PROFILE, NOT CONDENSATE
            Dim CondRemaining = CondURWithoutReserveMult - ParentModel.ParentAsSource.CumOilAtPredStart
            Annot.Append(vbLf & "---CONDENSATE---" & vbLf & "UR = " & ParentModel.ParentMsEntity.ParentModel.ConvertFromFieldToGuiUnitsString(CondURWithoutReserveMult, PhysicalQuantityList.ftLiquidCumulative, 0.000001, 0.000001) & CumLiquid_Units)
            Annot.Append(vbLf & "Remaining = " & ParentModel.ParentMsEntity.ParentModel.ConvertFromFieldToGuiUnitsString(CondRemaining, PhysicalQuantityList.ftLiquidCumulative, 0.000001, 0.000001) & CumLiquid_Units)

            Return Annot.ToString

        End Get
    End Property

#Region "Properties specific to Gas Profile"

    Property Cgr_Initial As Double
        Get
            Return m_Cgr_Initial
        End Get
        Set(value As Double)
            ' Negative and NaN inputs are stored as 0; positive infinity is kept.
            If value < 0 Or Double.IsNaN(value) Then value = 0
            m_Cgr_Initial = value
        End Set
    End Property
    Property Wgr_Initial As Double
        Get
            Return m_Wgr_Initial
        End Get
        Set(value As Double)
            If value < 0 Or Double.IsNaN(value) Then value = 0
            m_Wgr_Initial = value
        End Set
    End Property
    Property Cgr_Terminal As Double
        Get
            Return m_Cgr_Terminal
        End Get
        Set(value As Double)
            If value < 0 Or Double.IsNaN(value) Then value = 0
            m_Cgr_Terminal = value
        End Set
    End Property
    Property Wgr_Terminal As Double
        Get
            Return m_Wgr_Terminal
        End Get
        Set(value As Double)
            If value < 0 Or Double.IsNaN(value) Then value = 0
            m_Wgr_Terminal = value
        End Set
    End Property
    ReadOnly Property Cgr As Double
        Get
            ' Linear blend by rc between the two end values: rc = 1 gives Cgr_Initial and rc = 0
            ' gives Cgr_Terminal. Example: Initial 50, Terminal 10 and rc 0.25 give 10 + 0.25*40 =
            ' 20. "Not >= 0" also turns NaN into 0, because any comparison with NaN is False.
            Cgr = Cgr_Terminal + rc * (Cgr_Initial - Cgr_Terminal)
            If Not Cgr >= 0 Then Cgr = 0
        End Get
    End Property
    ReadOnly Property Wgr As Double
        Get
            ' Same blend and clamp as Cgr, applied to the water-to-gas ratio.
            Wgr = Wgr_Terminal + rc * (Wgr_Initial - Wgr_Terminal)
            If Not Wgr >= 0 Then Wgr = 0
        End Get
    End Property

    Property Cgr_AtChosenStart As Double
        Get
            ' In plateau mode this returns the stored initial ratio without moving. Otherwise,
            ' reading the property moves the model's current point to the prediction start as a
            ' side effect.
            If Module1.MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart = True Then
                Return Cgr_Initial
            Else
                MoveToPointOnCurves_CumHC(CumHydrocarbonAtPredictionStart) 'THIS AUTOMATICALLY UPDATES DEPENDENTONRC AND DEPENDENTONCP
                '                                                                   AND DEPENDENTONCP WILL IN TURN EXECUTE "UPDATECURVESDEPENDENTONCP"
                Return Cgr
            End If
        End Get
        Set(value As Double)

            'SET CGR SUFFICIENT TO ORIGINAL TREND TO GIVE GIVEN VALUE HERE AS STATED IN NAME OF PROPERTY...
            'THIS ASSUMES THAT MOVETOPOINTONCURVES CumHC HAS BEEN EXECUTED BEFORE READING THIS PROPERTY
            'AND IS NO LONGER VALID (I.E. RC HAS NOT YET BEEN UPDATED TO THE PREDICTION START POINT),
            'SO HAS TO BE EXECUTED AGAIN BEFORE CALCULATING Cgr_Initial...

            If Module1.MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart = True Then
                m_Cgr_Initial = value
            Else
                ' rc must be read at the prediction start, so this move has to come before it.
                MoveToPointOnCurves_CumHC(CumHydrocarbonAtPredictionStart)
                Dim RC_LOCAL As Double = rc
                If RC_LOCAL <= 0 Then RC_LOCAL = 0.000000001
                ' Inverts the Cgr blend so that Cgr at prediction start equals value. Example:
                ' Terminal 10, value 20 and rc 0.25 give 10 + 10/0.25 = 50. The 1e-9 floor on rc
                ' avoids division by zero, but an rc near zero yields a very large initial value.
                ' The field is written directly, so the zero clamp in the Cgr_Initial setter does
                ' not apply here.
                m_Cgr_Initial = Cgr_Terminal + (value - Cgr_Terminal) / RC_LOCAL
            End If
        End Set
    End Property
    Property Wgr_AtChosenStart As Double
        Get
            If Module1.MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart = True Then
                Return Wgr_Initial
            Else
                MoveToPointOnCurves_CumHC(CumHydrocarbonAtPredictionStart) 'THIS AUTOMATICALLY UPDATES DEPENDENTONRC AND DEPENDENTONCP
                '                                                                   AND DEPENDENTONCP WILL IN TURN EXECUTE "UPDATECURVESDEPENDENTONCP"
                Return Wgr
            End If
        End Get
        Set(value As Double)

            If Module1.MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart = True Then
                m_Wgr_Initial = value
            Else
                MoveToPointOnCurves_CumHC(CumHydrocarbonAtPredictionStart)
                Dim RC_LOCAL As Double = rc
                If RC_LOCAL <= 0 Then RC_LOCAL = 0.000000001
                ' Same inversion as Cgr_AtChosenStart. Example: Terminal 2, value 5 and rc 0.5
                ' give 2 + 3/0.5 = 8. The field is written directly, so the Wgr_Initial clamp does
                ' not apply.
                m_Wgr_Initial = Wgr_Terminal + (value - Wgr_Terminal) / RC_LOCAL
            End If
        End Set
    End Property

    Public Sub SetCgrTrendFromTwoPoints(ByVal CumGas_1 As Double, ByVal Cgr_1 As Double, ByVal CumGas_2 As Double, ByVal CGR_2 As Double, ByVal ActionOnNegativeValues As SubsidiaryTrendActionOnNegativeValues)

        Dim arrValues() As Double

        arrValues = GetSubsidiaryTrendFromTwoPoints(CumGas_1, Cgr_1, CumGas_2, CGR_2, ActionOnNegativeValues)

        If Double.IsNaN(arrValues(0)) Then Exit Sub 'NO DATA AVAILABLE, OR ERROR
        ' Initial and terminal values are written together only after the NaN check, so a failed
        ' fit never leaves a half-updated trend.
        Cgr_Initial = arrValues(0)
        Cgr_Terminal = arrValues(1)

    End Sub
    Public Sub SetWgrTrendFromTwoPoints(ByVal CumGas_1 As Double, ByVal WGR_1 As Double, ByVal CumGas_2 As Double, ByVal WGR_2 As Double, ByVal ActionOnNegativeValues As SubsidiaryTrendActionOnNegativeValues)

        Dim arrValues() As Double

        arrValues = GetSubsidiaryTrendFromTwoPoints(CumGas_1, WGR_1, CumGas_2, WGR_2, ActionOnNegativeValues)

        If Double.IsNaN(arrValues(0)) Then Exit Sub 'NO DATA AVAILABLE, OR ERROR
        Wgr_Initial = arrValues(0)
        Wgr_Terminal = arrValues(1)

    End Sub
    Public Sub MoveToPointOnCurves_CumOil(ByVal CumulativeOil As Double)

        ' Cumulative oil is counted from the plateau end, which CumOilAtPlateauEnd works back from
        ' the recorded cumulative oil at prediction start.
        Dim DCumulative As Double = CumulativeOil - CumOilAtPlateauEnd 'SHOULD ALWAYS = "Dt_GE_Plateau"

        Dim Dt As Double, M As Double = Cgr_m, C As Double = Cgr_Initial, Sign As Double

        ' At or before the plateau end the ratio is held at Cgr_Initial, so gas follows from oil
        ' by a plain division. A zero slope also lands here, where the same constant ratio
        ' applies. A zero Cgr_Initial gives an infinite or NaN Dt.
        If DCumulative <= 0 Or M = 0 Then '2nd CONDITION SHOULD BE REDUNDANT
            'SHOULD ONLY HAPPEN IF Q_LT_PlateauRate...
            Dt = DCumulative / Cgr_Initial
        Else
            If C > 0 Then Sign = 1 Else Sign = -1
            ' Inverts CumOilSincePlateauEnd by solving 0.5*M*Dt² + C*Dt = DCumulative for the gas
            ' produced since the plateau end. The sign of the root follows the sign of C. Example:
            ' C = 50, M = -0.5 and DCumulative = 475 give Sqrt(2500 - 475) = 45, so Dt = (-50 +
            ' 45) / -0.5 = 10. If C*C + 2*M*DCumulative is negative, Math.Sqrt returns NaN and the
            ' move target becomes NaN.
            Dt = (-C + Sign * Math.Sqrt(C * C + 2 * M * DCumulative)) / M
        End If

        MoveToPointOnCurves_CumHC(CumHydrocarbonAtPlateauEnd + Dt)

    End Sub
    Private Function CumWaterSincePlateauEnd(ByVal CumGasSincePlateauEnd As Double) As Double
        If CumGasSincePlateauEnd >= 0 Then
            ' Same form as CumOilSincePlateauEnd, using the WGR slope and initial ratio.
            Return CumGasSincePlateauEnd * (0.5 * Wgr_m * CumGasSincePlateauEnd + Wgr_Initial)
        Else
            Return Wgr_Initial * CumGasSincePlateauEnd
        End If
    End Function
    Private Function CumOilSincePlateauEnd(ByVal CumGasSincePlateauEnd As Double) As Double
        If CumGasSincePlateauEnd >= 0 Then
            ' Past the plateau end the result is quadratic in x, the gas produced since the
            ' plateau end: x*(0.5*m*x + c), where c is Cgr_Initial. Example: x = 10, m = -0.5 and
            ' c = 50 give 10*(-2.5 + 50) = 475. Before the plateau end the ratio is constant, so a
            ' negative x gives a negative amount.
            Return CumGasSincePlateauEnd * (0.5 * Cgr_m * CumGasSincePlateauEnd + Cgr_Initial)
        Else
            Return Cgr_Initial * CumGasSincePlateauEnd
        End If
    End Function
    Private ReadOnly Property CumWaterAtPlateauEnd As Double
        Get
            ' Same anchoring as CumOilAtPlateauEnd, using the recorded cumulative water at
            ' prediction start.
            Return ParentModel.ParentAsSource.CumWaterAtPredStart - CumWaterSincePlateauEnd(CumHydrocarbonAtPredictionStart - CumHydrocarbonAtPlateauEnd)
        End Get
    End Property
    Private ReadOnly Property CumOilAtPlateauEnd As Double
        Get
            ' Anchors the model to history. It subtracts the modelled oil between plateau end and
            ' prediction start from the recorded cumulative at prediction start, so CumOil equals
            ' that recorded value whenever the current point is the prediction start.
            Return ParentModel.ParentAsSource.CumOilAtPredStart - CumOilSincePlateauEnd(CumHydrocarbonAtPredictionStart - CumHydrocarbonAtPlateauEnd)
        End Get
    End Property

    Public ReadOnly Property CumOil As Double
        Get
            Return CumOilAtPlateauEnd + CumOilSincePlateauEnd(CumHydrocarbon - CumHydrocarbonAtPlateauEnd)
        End Get
    End Property
    Public ReadOnly Property CumWater As Double
        Get
            Return CumWaterAtPlateauEnd + CumWaterSincePlateauEnd(CumHydrocarbon - CumHydrocarbonAtPlateauEnd)
        End Get
    End Property

    Private ReadOnly Property Cgr_m As Double
        Get
            Dim DeltaVal As Double = Cgr_Terminal - Cgr_Initial
            Dim DeltaCum As Double = TechnicalUR - CumHydrocarbonAtPlateauEnd
            ' Slope of CGR per unit of cumulative gas from the plateau end to TechnicalUR.
            ' Example: Initial 50, Terminal 10, plateau end 20 and TechnicalUR 100 give -40/80 =
            ' -0.5. When TechnicalUR equals the plateau-end cumulative, the slope is 0 and the
            ' ratio stays flat.
            If Not DeltaCum = 0 Then Return DeltaVal / DeltaCum Else Return 0
        End Get
    End Property
    Private ReadOnly Property Wgr_m As Double
        Get
            Dim DeltaVal As Double = Wgr_Terminal - Wgr_Initial
            Dim DeltaCum As Double = TechnicalUR - CumHydrocarbonAtPlateauEnd
            If Not DeltaCum = 0 Then Return DeltaVal / DeltaCum Else Return 0
        End Get
    End Property
    Private ReadOnly Property Cgr_c As Double
        Get
            ' Intercept at zero cumulative gas of the line with slope Cgr_m through (plateau end,
            ' Cgr_Initial). With the numbers given for Cgr_m this is 50 + 0.5*20 = 60.
            Return Cgr_Initial - Cgr_m * CumHydrocarbonAtPlateauEnd
        End Get
    End Property
    Private ReadOnly Property Wgr_c As Double
        Get
            Return Wgr_Initial - Wgr_m * CumHydrocarbonAtPlateauEnd
        End Get
    End Property

    Public Property CgrWgrStartOption(Optional ByVal MaintainOption As OptionsWhenSettingRatesToHonourPredStartOption = OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) As ParameterSpecification
        Get
            Return m_CgrWgrStartOption
        End Get
        Set(ByVal value As ParameterSpecification)

            ' Setting the same value does nothing: no notification and no re-fit. MaintainOption
            ' is used only by the setter; the getter ignores it.
            If value <> m_CgrWgrStartOption Then

                Dim OriginalValue As ParameterSpecification = m_CgrWgrStartOption 'SO VALID OPTION CAN BE RESTORED IF NOT VALIDATED BELOW

                ' The new value must be stored before the re-fits below, because they read
                ' CgrWgrStartOption to choose which record to honour.
                m_CgrWgrStartOption = value
                ' Change notification fires before the re-fits. The re-fits run only when there is
                ' no forecast run. They are joined with And, not AndAlso, so the WGR re-fit runs
                ' even when the CGR one fails. A failure restores only the option field, and any
                ' trend already re-fitted stays changed.
                OnParametersChanged() 'FOR UPDATE OF CHART DISPLAY AND SCENARIO STATUS
                'NOTE, THERE IS NO CHECK ON STATUS OF "HonorLastPriorHistorical" AND "HonorLastPriorWellTest" ETC..

                'IF CALLED BY USER INTERACTION (NOT MULTI-WELL RE-FORECAST with no user interaction),
                'APPLY CHANGE TO CGR AND/OR WGR, PERHAPS REVERT CHANGE TO STARTOPTION IF CGR OR WGR OPTION NOT FULLY EXECUTED..

                If _
                ParentModel.ParentMsEntity.ParentModel.MeAsForecastRun Is Nothing AndAlso _
                Not (SetCgrToHonorPredictionStartOption(MaintainOption) And _
                SetWgrToHonorPredictionStartOption(MaintainOption)) Then _
                  m_CgrWgrStartOption = OriginalValue

            End If

        End Set
    End Property

    Property FluidProductionRate As Double

#End Region

#Region "Subroutines added 29-Sep-2011 to allow CgrWgr 'Maintain' options"

    ''' <summary>
    ''' Returns NaN when the option is UserSpecified, when the parent is not exactly a Well, or when
    ''' the chosen record has no data.
    ''' </summary>
    Public Function CumProdGasAtPointThatCgrWgrStartHonours() As Double
        If CgrWgrStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified Then
            Return Double.NaN
        Else

            ' Exact type match: a type derived from Well does not pass and gets NaN.
            If Not ParentModel.ParentMsEntity.GetType Is GetType(Well) Then
                Return Double.NaN 'SHOULD BE "WELL" IF LAST HISTORICAL OR LAST WELL TEST OPTION
            End If

            Dim OurWell As Well = CType(ParentModel.ParentMsEntity, Well)
            Dim TargetHealthState As DatabaseProductionProfile
            ' Only HonorLastPriorHistorical and HonorLastPriorWellTest select a record to honour.
            If CgrWgrStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.HonorLastPriorHistorical Then
                TargetHealthState = OurWell.LastHistoricalPriorToStart
            End If
            If CgrWgrStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.HonorLastPriorWellTest Then
                TargetHealthState = OurWell.LastWellTestPriorToStart
            End If

            Dim TargetYear As DatabaseProductionProfile = TargetHealthState
            If TargetYear.NoDataFound Then
                'NO CUMGAS IDENTIFIED AS STARTPOINT FOR CGR/WGR MAINTAIN
                Return Double.NaN
            Else
                ' The first entry's cumulative gas places the honoured point on the cumulative-gas
                ' axis.
                Return TargetYear.ProdGas.Cumulative(0)
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns True when nothing is to be done (UserSpecified or OmitChecks) as well as on success.
    ''' Returns False when there is no honoured point, or when that point is at or past TechnicalUR.
    ''' </summary>
    Public Function SetCgrToHonorPredictionStartOption(
        Optional ByVal MaintainOption As OptionsWhenSettingRatesToHonourPredStartOption = OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) _
    As Boolean 'RETURNS "TRUE" IF SUCCESSFUL

        'THIS APPLIES MethodMaintainCgrHonorPredictionStartRate() BY KEEPING TECHNICAL
        '(I.E. DCA-DERIVED) CGR CONSTANT AT THE POINT THAT CGR "STARTS TO HONOUR"
        'I.E. THE PRODGAS VALUE WHERE THERE IS FIRST USEABLE PRODGAS,CONDENSATE DATA PAIR
        'ON OR PRIOR TO THE CURRENTLY SELECTED PREDICTION START POINT, AND TO PURPORT TO
        'ASSUME ALL GAS PRODUCED BY THAT POINT WAS FROM WELLS WITH CGR AS DETERMINED AT THAT POINT.
        'THE PRESENT CGR (AND WGR) ARE THEREFORE REDEFINED IF THE CUMGAS PROD UP TO THAT POINT HAS
        'BEEN EXCEEDED TO INCLUDE THAT POINT NOTIONALLY AT CONSTANT CGR (AND WGR).

        If CgrWgrStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified Then
            Return True 'NO CHANGE IF USER-ENTERED CGR
        End If

        ' With OmitChecks set, this returns True without re-fitting, so the current trend is kept.
        If ParentModel.ParentMsEntity.ParentModel.OmitChecks Then
            Return True
        End If

        Dim CumGasCgrStartsToHonour As Double = CumProdGasAtPointThatCgrWgrStartHonours()
        If Double.IsNaN(CumGasCgrStartsToHonour) Then
            Return False
        End If

        ' The honoured point must lie before TechnicalUR. A point at or past it returns False and
        ' leaves both trend values unchanged.
        If CumGasCgrStartsToHonour >= TechnicalUR Then
            'GO FOR IT, EVER THOUGH MAY CAUSE CGR_INITIAL AND CGR_TERMINAL TO DISAGREE......
            Return False 'CAUSES COMMENTS ABOUT "CAN'T HONOUR CGR AT PRED START BECAUSE..."
        End If

        Dim CgrCurrentlyHonoured As Double = CgrAtPointThatPredictionStartHonours()
        If Double.IsNaN(CgrCurrentlyHonoured) Then Return False

        Select Case MaintainOption

            Case OptionsWhenSettingRatesToHonourPredStartOption.MaintainURwithCutOff

                'CALLED FROM STARTTOHONOUR MODULE...FIRST MOVE TO CUTOFF POINT ON PLATEAU DECLINE (PRESUMED TECHNICAL DECLINE)
                'AND THEN USE THAT POINT AND THE CUMHC POINT THAT CGR STARTS TO HONOUR (CUMGAS AND CGR)
                'TO DESCRIBE THE CGR TREND FOR ALL "DOWNSTREAM" OF THESE TWO POINTS...
                MoveToPointOnCurves_CumHC(URwithCutOff(CutOff))
                ' The arguments are evaluated after the move, so the line runs from the honoured
                ' point to the CGR the model gives at the cutoff.
                SetCgrTrendFromTwoPoints(CumGasCgrStartsToHonour, CgrCurrentlyHonoured, _
                CumHydrocarbon, Cgr, SubsidiaryTrendActionOnNegativeValues.HonourFirstPoint)

            ' Keeps Cgr_Terminal at TechnicalUR and swings the line so it passes through the
            ' honoured point.
            Case OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR

                If Not ParentModel.ParentMsEntity.ParentModel.OmitChecks Then
                    If CumGasCgrStartsToHonour >= TechnicalUR Then
                        'GO FOR IT, EVER THOUGH MAY CAUSE CGR_INITIAL AND CGR_TERMINAL TO DISAGREE......
                        Return False 'CAUSES COMMENTS ABOUT "CAN'T HONOUR CGR AT PRED START BECAUSE..."
                    End If
                End If
                'NO NEED TO MOVE TO POINT ON CURVES - SHOULD HAVE BEEN DONE BY CALLING PROCEDURE
                SetCgrTrendFromTwoPoints(CumGasCgrStartsToHonour, CgrCurrentlyHonoured, _
                TechnicalUR, Cgr_Terminal, SubsidiaryTrendActionOnNegativeValues.HonourFirstPoint)
            ' Keeps Cgr_Initial at the plateau end and runs the line to the honoured point. Any
            ' other MaintainOption leaves the trend unchanged and still returns True.
            Case OptionsWhenSettingRatesToHonourPredStartOption.MaintainPlateauRate
                'MOVED HERE FROM HANDLECGRWGRSTARTOPTION LEVEL ABOVE
                SetCgrTrendFromTwoPoints(CumHydrocarbonAtPlateauEnd, Cgr_Initial, _
                CumGasCgrStartsToHonour, CgrCurrentlyHonoured, SubsidiaryTrendActionOnNegativeValues.HonourSecondPoint)
        End Select

        Return True

    End Function
    ''' <summary>
    ''' Same NaN rules as CumProdGasAtPointThatCgrWgrStartHonours. Otherwise it returns the ratio of
    ''' oil rate to gas rate for the record's first entry.
    ''' </summary>
    Public Function CgrAtPointThatPredictionStartHonours() As Double
        If CgrWgrStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified Then
            Return Double.NaN
        Else

            If Not ParentModel.ParentMsEntity.GetType Is GetType(Well) Then
                Return Double.NaN 'SHOULD BE "WELL" IF LAST HISTORICAL OR LAST WELL TEST OPTION
            End If

            Dim OurWell As Well = CType(ParentModel.ParentMsEntity, Well)
            Dim TargetHealthState As DatabaseProductionProfile
            If CgrWgrStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.HonorLastPriorHistorical Then
                TargetHealthState = OurWell.LastHistoricalPriorToStart
            End If
            If CgrWgrStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.HonorLastPriorWellTest Then
                TargetHealthState = OurWell.LastWellTestPriorToStart
            End If

            Dim TargetYear As DatabaseProductionProfile = TargetHealthState
            If TargetYear.NoDataFound Then
                'NO CGR IDENTIFIED AS STARTPOINT FOR CGR/WGR MAINTAIN
                Return Double.NaN
            Else
                ' A zero gas rate gives 0 rather than NaN, so callers that check only for NaN take
                ' it as a valid zero ratio. Condensate is read from the record's Oil series.
                If TargetYear.ProdGas.RatePerProductionDay(0) <> 0 Then
                    Return TargetYear.Oil.RatePerProductionDay(0) / TargetYear.ProdGas.RatePerProductionDay(0)
                Else
                    Return 0
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Mirror of SetCgrToHonorPredictionStartOption for WGR, with the same True/False rules.
    ''' </summary>
    Public Function SetWgrToHonorPredictionStartOption(
        Optional ByVal MaintainOption As OptionsWhenSettingRatesToHonourPredStartOption = OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) _
        As Boolean

        'THIS APPLIES MethodMaintainWgrHonorPredictionStartRate() BY KEEPING TECHNICAL
        '(I.E. DCA-DERIVED) WGR CONSTANT AT THE POINT THAT WGR "STARTS TO HONOUR"
        'I.E. THE PRODGAS VALUE WHERE THERE IS FIRST USEABLE PRODGAS,WATER DATA PAIR
        'ON OR PRIOR TO THE CURRENTLY SELECTED PREDICTION START POINT, AND TO PURPORT TO
        'ASSUME ALL GAS PRODUCED BY THAT POINT WAS FROM WELLS WITH WGR AS DETERMINED AT THAT POINT.
        'THE PRESENT WGR IS THEREFORE REDEFINED IF THE CUMGAS PROD UP TO THAT POINT HAS
        'BEEN EXCEEDED TO INCLUDE THAT POINT NOTIONALLY AT CONSTANT WGR.
        'NOTE, ADDED BACK IN RETURN VALUE 30-SEP-2011, TO ALLOW CALLING PROCEDURE TO HANDLE ALTERNATIVE SCENARIOS FOR ACTION FOR ERROR....

        If CgrWgrStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified Then
            Return True 'NO CHANGE IF USER-ENTERED WGR
        End If

        If ParentModel.ParentMsEntity.ParentModel.OmitChecks Then
            Return True
        End If

        Dim CumGasWgrStartsToHonour As Double = CumProdGasAtPointThatCgrWgrStartHonours()
        If Double.IsNaN(CumGasWgrStartsToHonour) Then
            'COMMENTS ABOUT "NO HISTORICAL PROD DATA AVAILABLE"
            Return False
        End If

        If CumGasWgrStartsToHonour >= TechnicalUR Then
            'GO FOR IT EVEN THOUGH MAY CAUSE WGR_INITIAL AND WGR_TERMINAL TO DISAGREE...
            Return False 'CAUSES COMMENTS ABOUT "CAN'T HONOUR WGR AT PRED START BECAUSE..."
        End If

        Dim WgrCurrentlyHonoured As Double = WgrAtPointThatPredictionStartHonours()

        If Double.IsNaN(WgrCurrentlyHonoured) Then
            'COMMENTS ABOUT HAVING ALREADY SET CGR TO HONOUR RUN START
            Return False
        End If

        ' Same three cases as the CGR version, each applied to the WGR trend.
        Select Case MaintainOption

            Case OptionsWhenSettingRatesToHonourPredStartOption.MaintainURwithCutOff

                'CALLED FROM STARTTOHONOUR MODULE...FIRST MOVE TO CUTOFF POINT ON PLATEAU DECLINE (PRESUMED TECHNICAL DECLINE)
                'AND THEN USE THAT POINT AND THE GASCUM POINT THAT WGR STARTS TO HONOUR
                'TO DESCRIBE THE WGR TREND FOR ALL "DOWNSTREAM" OF THESE TWO POINTS...
                MoveToPointOnCurves_CumHC(URwithCutOff(CutOff))
                SetWgrTrendFromTwoPoints(CumGasWgrStartsToHonour, WgrCurrentlyHonoured, _
                    CumHydrocarbon, Wgr, SubsidiaryTrendActionOnNegativeValues.HonourFirstPoint)

            Case OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR

                If Not ParentModel.ParentMsEntity.ParentModel.OmitChecks Then
                    If CumGasWgrStartsToHonour >= TechnicalUR Then
                        'GO FOR IT, EVEN THOUGH MAY CAUSE WGR_INITIAL AND WGR_TERMINAL TO DISAGREE......
                        Return False 'CAUSES COMMENTS ABOUT "CAN'T HONOUR WGR AT PRED START BECAUSE..."
                    End If
                End If
                'NO NEED TO MOVE TO POINT ON CURVES - SHOULD HAVE BEEN DONE BY CALLING PROCEDURE
                SetWgrTrendFromTwoPoints(CumGasWgrStartsToHonour, WgrCurrentlyHonoured, _
                TechnicalUR, Wgr_Terminal, SubsidiaryTrendActionOnNegativeValues.HonourFirstPoint)

            Case OptionsWhenSettingRatesToHonourPredStartOption.MaintainPlateauRate
                'MOVED HERE FROM HANDLECGRWGRSTARTOPTION LEVEL ABOVE
                SetWgrTrendFromTwoPoints(CumHydrocarbonAtPlateauEnd, Wgr_Initial, _
                CumGasWgrStartsToHonour, WgrCurrentlyHonoured, SubsidiaryTrendActionOnNegativeValues.HonourSecondPoint)

        End Select ' Case MethodMaintainWgrHonorPredictionStartRate

        Return True

    End Function
    Public Function WgrAtPointThatPredictionStartHonours() As Double
        If CgrWgrStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified Then
            Return Double.NaN
        Else

            If Not ParentModel.ParentMsEntity.GetType Is GetType(Well) Then
                Return Double.NaN 'SHOULD BE "WELL" IF LAST HISTORICAL OR LAST WELL TEST OPTION
            End If

            Dim OurWell As Well = CType(ParentModel.ParentMsEntity, Well)
            Dim TargetHealthState As DatabaseProductionProfile
            If CgrWgrStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.HonorLastPriorHistorical Then
                TargetHealthState = OurWell.LastHistoricalPriorToStart
            End If
            If CgrWgrStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.HonorLastPriorWellTest Then
                TargetHealthState = OurWell.LastWellTestPriorToStart
            End If

            Dim TargetYear As DatabaseProductionProfile = TargetHealthState
            If TargetYear.NoDataFound Then
                'NO WGR IDENTIFIED AS STARTPOINT FOR CGR/WGR MAINTAIN
                Return Double.NaN
            Else
                ' Same as the CGR case but with the Water series: a zero gas rate gives 0, not
                ' NaN.
                If TargetYear.ProdGas.RatePerProductionDay(0) <> 0 Then
                    Return TargetYear.Water.RatePerProductionDay(0) / TargetYear.ProdGas.RatePerProductionDay(0)
                Else
                    Return 0
                End If
            End If
        End If
    End Function

    Public Overrides Sub CopyAllValuesFromAnotherModel(ByVal ModelToBeCopied As DeclineModel)
        MyBase.CopyAllValuesFromAnotherModel(ModelToBeCopied)
        ' ModelToBeCopied must be a DeclineModel_Gas, or CType throws InvalidCastException.
        With CType(ModelToBeCopied, DeclineModel_Gas)
            Cgr_Initial = .Cgr_Initial
            Cgr_Terminal = .Cgr_Terminal
            Wgr_Initial = .Wgr_Initial
            Wgr_Terminal = .Wgr_Terminal
            ' This goes through the property, not the field. If the option differs and no forecast
            ' run is active, the setter fires OnParametersChanged and re-fits CGR and WGR, which
            ' can overwrite the values just copied above.
            CgrWgrStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = .CgrWgrStartOption()
        End With
    End Sub

#End Region

#Region "Methods used when moving points on rate-time chart"

    ''' <summary>
    ''' On the rate-time chart, dragging the oil series re-fits CGR and dragging the water series
    ''' re-fits WGR.
    ''' </summary>
    Friend Sub MoveWaterPointsOnRateTimeChart(ByVal OADates() As Double, ByVal RateVals() As Double, ByVal IndexOfPointBeingDragged As Integer)
        MoveOilOrWaterPointsOnRateTimeChart(OADates, RateVals, IndexOfPointBeingDragged, False)
    End Sub
    Friend Sub MoveOilPointsOnRateTimeChart(ByVal OADates() As Double, ByVal RateVals() As Double, ByVal IndexOfPointBeingDragged As Integer)
        MoveOilOrWaterPointsOnRateTimeChart(OADates, RateVals, IndexOfPointBeingDragged, True)
    End Sub
    Private Sub MoveOilOrWaterPointsOnRateTimeChart(ByVal OADates() As Double, ByVal RateVals() As Double, ByVal IndexOfPointBeingDragged As Integer, ByVal IsOilFlag As Boolean)

        'ADDED 03-SEP-2011 FOR MOVE OF CGR OR WGR POINTS.
        'DATES AND RATES CORRESPOND TO THE POINT (OR TWO POINTS IF HAVE CalcIndex = 1) THAT HAVE
        'JUST BEEN DRAGGED ON THE CHART, WITH THE COORDINATES FROM TWO SERIES "ROLLED INTO 1"
        'COMBINING PLATEAU AND TECHNICAL DECLINE IF APPROPRIATE.

        Dim ConversionFactor_To_OpDayRate As Double = 1 / ParentModel.FactorToConvertFromOperatingDayRateToChartRate
        Dim CgrWgr1 As Double, Cum1 As Double, CgrWgr2 As Double, Cum2 As Double
        Dim IndexOfPointOnCurves As Integer
        ' The kink point is at index 2 when there is a plateau and at index 1 otherwise. The point
        ' before it is at that index minus one, so both arrays must reach these indexes.
        If UsePlateau Then IndexOfPointOnCurves = 2 Else IndexOfPointOnCurves = 1

        ' Positions the model at the dragged date, so HydrocarbonRate and CumHydrocarbon below
        ' belong to that point. Each later read of them follows a fresh move.
        MoveToPointOnCurves_Date(Date.FromOADate(OADates(IndexOfPointBeingDragged)))

        Dim SubsidiaryTrendActionOn As SubsidiaryTrendActionOnNegativeValues
        If IndexOfPointBeingDragged = IndexOfPointOnCurves Then

            'THIS IS THE POINT WHERE THE KINK OCCURS OR THE ONLY POINT IF NO PLATEAU...

            'SO FIRST DEAL WITH ABSOLUTE VALUE OF RATE AND CUMULATIVE ASSOCIATED WITH THE CURRENTLY MOVED POINT...

            CgrWgr2 = RateVals(IndexOfPointOnCurves) * ConversionFactor_To_OpDayRate / HydrocarbonRate
            Cum2 = CumHydrocarbon

            'NOW DEAL WITH RATE, AND ALSO CUMULATIVE IF START OPTION NOT TECHNICAL, ASSOCIATED WITH OTHER POINT PRIOR TO OR DOWNTREND FROM POINT BEING MOVED...

            If CgrWgrStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified Then

                'ASSUMES STILL HAVE UNIFORM CGRWGR TREND SO ONLY THE RATE OF A PRIOR OR SEQUENCE POINT IS RELEVANT, NOT THE CUM GAS OR OIL.........

                SubsidiaryTrendActionOn = SubsidiaryTrendActionOnNegativeValues.HonourSecondPoint
                ' Moves to the previous point's date before reading its gas rate and cumulative.
                ' The dragged point stays second and is passed with HonourSecondPoint.
                MoveToPointOnCurves_Date(Date.FromOADate(OADates(IndexOfPointOnCurves - 1)))
                CgrWgr1 = RateVals(IndexOfPointOnCurves - 1) * ConversionFactor_To_OpDayRate / HydrocarbonRate
                Cum1 = CumHydrocarbon

            ElseIf IsOilFlag = True Then

                'START OPTION IS NOT USER-SPECIFIED, AND HAVE A SECOND DEGREE CGR ALSO TO HANDLE...

                SubsidiaryTrendActionOn = SubsidiaryTrendActionOnNegativeValues.HonourFirstPoint

                'RATE_1 DEPENDS ON START OPTION, AND IF "SECOND POINT HONOURED" THEN THERE IS NO CUM HERE.......
                'IN OTHER WORDS, IF NOT USER-SPECIFIED, THEN LAST POINT BEFORE PRED START MUST BE CONSTANT RATE/CGR MAINTAIN POINT..........

                CgrWgr1 = CgrAtPointThatPredictionStartHonours()
                ' The honoured record becomes the first point and the dragged kink point the
                ' second.
                Cum1 = CumProdGasAtPointThatCgrWgrStartHonours
                '...EVEN THOUGH CGR CONSTANT RATE MAY BE HONOURED NOT INITIAL RATE, WOULD GET CONFUSED WITH TWO COMBINED
                'POINTS (RATE AND CUM). HOW WOULD THE COMPUTER KNOW THAT THE VALUE NEEDED TO BE SOMETHING ELSE??????
                'ACTUALLY, IF DRAG A POINT WOULD SUGGEST CONSTANT RATE ABOVE PRED START BUT FOLLOW DUTIFULLY THE SUBSEQUENT CUMGAS,CGR
                'CONSISTENT WITH THIS CONSTANT RATE....TO DO THIS, THE VALUES OF RATE AND CUMGAS MUST BE PASSED IN FROM CHART AND
                'PROCEDED WITH AS IF THE CGR VALUE HAD BEEN LIFTED AND DRAGGED.....

            Else

                'START OPTION IS NOT USER-SPECIFIED, AND HAVE A SECOND DEGREE WGR ALSO TO HANDLE...

                SubsidiaryTrendActionOn = SubsidiaryTrendActionOnNegativeValues.HonourFirstPoint

                'RATE_1 DEPENDS ON START OPTION, AND IF "SECOND POINT HONOURED" THEN THERE IS NO CUM HERE.......
                'IN OTHER WORDS, IF NOT USER-SPECIFIED, THEN LAST POINT BEFORE PRED START MUST BE CONSTANT RATE/WGR MAINTAIN POINT..........

                CgrWgr1 = WgrAtPointThatPredictionStartHonours()
                Cum1 = CumProdGasAtPointThatCgrWgrStartHonours
                '...EVEN THOUGH CGR CONSTANT RATE MAY BE HONOURED NOT INITIAL RATE, WOULD GET CONFUSED WITH TWO COMBINED
                'POINTS (RATE AND CUM). HOW WOULD THE COMPUTER KNOW THAT THE VALUE NEEDED TO BE SOMETHING ELSE??????
                'ACTUALLY, IF DRAG A POINT WOULD SUGGEST CONSTANT RATE ABOVE PRED START BUT FOLLOW DUTIFULLY THE SUBSEQUENT CUMGAS,CGR
                'CONSISTENT WITH THIS CONSTANT RATE....TO DO THIS, THE VALUES OF RATE AND CUMGAS MUST BE PASSED IN FROM CHART AND
                'PROCEDED WITH AS IF THE CGR VALUE HAD BEEN LIFTED AND DRAGGED.....

            End If 'STARTOPTION = USERSPECIFIED OR NOT

        Else

            'POINT BEING DRAGGED IS ON THE DECLINETRHOUGHTECHNICALUR PART OF THE 'RATE' CHART, THAT IS ON THE FLAT PLATEAU PORTION.......
            CgrWgr1 = RateVals(IndexOfPointBeingDragged) * ConversionFactor_To_OpDayRate / HydrocarbonRate
            ' On the plateau branch, the first point's cumulative is always the plateau end,
            ' whatever date was dragged.
            Cum1 = CumHydrocarbonAtPlateauEnd

            If CgrWgrStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified Then

                'ASSUMES STILL HAVE UNIFORM CGRWGR TREND SO ONLY THE RATE OF A PRIOR OR SEQUENCE POINT IS RELEVANT, NOT THE CUM GAS OR OIL.........

                SubsidiaryTrendActionOn = SubsidiaryTrendActionOnNegativeValues.HonourFirstPoint
                ' Fits through the dragged plateau value and the kink point, passing
                ' HonourFirstPoint.
                MoveToPointOnCurves_Date(Date.FromOADate(OADates(IndexOfPointOnCurves)))
                CgrWgr2 = RateVals(IndexOfPointOnCurves) * ConversionFactor_To_OpDayRate / HydrocarbonRate
                Cum2 = CumHydrocarbon

            ElseIf IsOilFlag = True Then

                'START OPTION IS NOT USER-SPECIFIED, AND HAVE A SECOND DEGREE CGR ALSO TO HANDLE...

                SubsidiaryTrendActionOn = SubsidiaryTrendActionOnNegativeValues.HonourSecondPoint

                'RATE_1 DEPENDS ON START OPTION, AND IF "SECOND POINT HONOURED" THEN MUST ALSO HAVE CGR RATE_1...
                CgrWgr2 = CgrAtPointThatPredictionStartHonours()
                ' The honoured record becomes the second point, passed with HonourSecondPoint.
                Cum2 = CumProdGasAtPointThatCgrWgrStartHonours

            Else

                'START OPTION IS NOT USER-SPECIFIED, AND HAVE A SECOND DEGREE WGR ALSO TO HANDLE...

                SubsidiaryTrendActionOn = SubsidiaryTrendActionOnNegativeValues.HonourSecondPoint

                'RATE_1 DEPENDS ON START OPTION, AND IF "SECOND POINT HONOURED" THEN MUST ALSO HAVE WGR RATE_1...
                CgrWgr2 = WgrAtPointThatPredictionStartHonours()
                Cum2 = CumProdGasAtPointThatCgrWgrStartHonours

            End If 'STARTOPTION = USERSPECIFIED OR NOT

        End If 'INDEXOFPOINTBEINGDRAGGED = INDEXOFPOINTONCURVES OR NOT

        'NOW MAKE THE INTERPRETATION OF CGR(_INIT AND _TERM) FROM RATES, CUM VALUES AND SUBSIDIARYTRENDACTIONONNEGATIVEVALUES (ALREADY SET)...
        If IsOilFlag = True Then
            ' Only the trend of the dragged series is re-fitted; the other ratio is left
            ' unchanged.
            SetCgrTrendFromTwoPoints(Cum1, CgrWgr1, Cum2, CgrWgr2, SubsidiaryTrendActionOn)
        Else
            SetWgrTrendFromTwoPoints(Cum1, CgrWgr1, Cum2, CgrWgr2, SubsidiaryTrendActionOn)
        End If


    End Sub

    ''' <summary>
    ''' Entry points for dragging on the ratio-against-cumulative-gas chart. The flag chooses which
    ''' trend is re-fitted.
    ''' </summary>
    Friend Sub MoveCgrPointsOnGasRateCumChart(ByVal GasCumVals() As Double, ByVal CgrVals() As Double, ByVal IndexOfPointBeingDragged As Integer)
        MoveCgrOrWgrPointsOnGasRateCumChart(GasCumVals, CgrVals, IndexOfPointBeingDragged, True)
    End Sub
    Friend Sub MoveWgrPointsOnGasRateCumChart(ByVal GasCumVals() As Double, ByVal WgrVals() As Double, ByVal IndexOfPointBeingDragged As Integer)
        MoveCgrOrWgrPointsOnGasRateCumChart(GasCumVals, WgrVals, IndexOfPointBeingDragged, False)
    End Sub
    Private Sub MoveCgrOrWgrPointsOnGasRateCumChart(ByVal GasCumVals() As Double, ByVal CgrOrWgrVals() As Double, ByVal IndexOfPointBeingDragged As Integer, ByVal IsCGRFlag As Boolean)

        Dim CgrWgr1 As Double, Cum1 As Double, CgrWgr2 As Double, Cum2 As Double
        Dim IndexOfPointOnCurves As Integer
        If UsePlateau Then IndexOfPointOnCurves = 2 Else IndexOfPointOnCurves = 1

        Dim SubsidiaryTrendActionOn As SubsidiaryTrendActionOnNegativeValues
        If IndexOfPointBeingDragged = IndexOfPointOnCurves Then

            ' On this chart the values are already ratios against cumulative gas, so no rate
            ' conversion or move is needed.
            CgrWgr2 = CgrOrWgrVals(IndexOfPointOnCurves)
            Cum2 = GasCumVals(IndexOfPointOnCurves)

            If CgrWgrStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified Then

                'ASSUMES STILL HAVE UNIFORM CGRWGR TREND SO ONLY THE CUM GAS OF A PRIOR OR SEQUENCE POINT IS RELEVANT, NOT THE CGR, RATE OR CUM OIL.........

                SubsidiaryTrendActionOn = SubsidiaryTrendActionOnNegativeValues.HonourSecondPoint
                CgrWgr1 = CgrOrWgrVals(IndexOfPointOnCurves - 1)
                Cum1 = GasCumVals(IndexOfPointOnCurves - 1)

            ElseIf IsCGRFlag Then

                'START OPTION IS NOT USER-SPECIFIED, AND HAVE A SECOND DEGREE CGR ALSO TO HANDLE...

                SubsidiaryTrendActionOn = SubsidiaryTrendActionOnNegativeValues.HonourFirstPoint
                CgrWgr1 = CgrAtPointThatPredictionStartHonours()
                Cum1 = CumProdGasAtPointThatCgrWgrStartHonours

            Else

                'START OPTION IS NOT USER-SPECIFIED, AND HAVE A SECOND DEGREE WGR ALSO TO HANDLE...

                SubsidiaryTrendActionOn = SubsidiaryTrendActionOnNegativeValues.HonourFirstPoint
                CgrWgr1 = WgrAtPointThatPredictionStartHonours()
                Cum1 = CumProdGasAtPointThatCgrWgrStartHonours

            End If 'STARTOPTION = USERSPECIFIED OR NOT

        Else

            'POINT BEING DRAGGED IS ON THE DECLINETRHOUGHTECHNICALUR PART OF THE 'RATE' CHART, THAT IS ON THE FLAT PLATEAU PORTION.......

            CgrWgr1 = CgrOrWgrVals(IndexOfPointBeingDragged)
            ' Cumulative is clamped to no earlier than the plateau end, so a point dragged onto
            ' the plateau is placed at its end.
            If GasCumVals(IndexOfPointBeingDragged) > CumHydrocarbonAtPlateauEnd Then
                Cum1 = GasCumVals(IndexOfPointBeingDragged)
            Else
                Cum1 = CumHydrocarbonAtPlateauEnd
            End If

            If CgrWgrStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified Then

                'ASSUMES STILL HAVE UNIFORM CGRWGR TREND SO ONLY THE CUM GAS POINT OF A SEQUENCE POINT IS RELEVANT, NOT THE CGR, RATE OR CUM OIL.........

                SubsidiaryTrendActionOn = SubsidiaryTrendActionOnNegativeValues.HonourFirstPoint
                CgrWgr2 = CgrOrWgrVals(IndexOfPointOnCurves)
                Cum2 = GasCumVals(IndexOfPointOnCurves)

            ElseIf IsCGRFlag Then

                'START OPTION IS NOT USER-SPECIFIED, AND HAVE A SECOND DEGREE CGR ALSO TO HANDLE...

                SubsidiaryTrendActionOn = SubsidiaryTrendActionOnNegativeValues.HonourSecondPoint
                CgrWgr2 = CgrAtPointThatPredictionStartHonours()
                Cum2 = CumProdGasAtPointThatCgrWgrStartHonours

            Else

                'START OPTION IS NOT USER-SPECIFIED, AND HAVE A SECOND DEGREE WGR ALSO TO HANDLE...

                SubsidiaryTrendActionOn = SubsidiaryTrendActionOnNegativeValues.HonourSecondPoint
                CgrWgr2 = WgrAtPointThatPredictionStartHonours()
                Cum2 = CumProdGasAtPointThatCgrWgrStartHonours

            End If 'STARTOPTION = USERSPECIFIED OR NOT

        End If 'INDEXOFPOINTBEINGDRAGGED = INDEXOFPOINTONCURVES OR NOT

        'NOW MAKE THE INTERPRETATION OF CGR(_INIT AND _TERM) FROM RATES, CUM VALUES AND SUBSIDIARYTRENDACTIONONNEGATIVEVALUES (ALREADY SET)...
        If IsCGRFlag Then
            SetCgrTrendFromTwoPoints(Cum1, CgrWgr1, Cum2, CgrWgr2, SubsidiaryTrendActionOn)
        Else
            SetWgrTrendFromTwoPoints(Cum1, CgrWgr1, Cum2, CgrWgr2, SubsidiaryTrendActionOn)
        End If

    End Sub

#End Region

End Class
