''' <summary>
''' Oil and water from two declines against cumulative oil: an oil rate decline (RateModel) and an
''' oil cut decline (CutModel). How they combine is set by LiquidCalculationType: oil rate and cut
''' from their own declines, or one of them with a liquid rate linear in cumulative oil from the
''' plateau end (LiquidRate_Initial) to TechnicalUR (LiquidRate_Terminal). The gas-oil ratio
''' follows a trend of the same kind (Gor_Initial to Gor_Terminal).
''' </summary>
Public Class DeclineModel_OilWater

    ''' <summary>
    ''' Only RateDeclineWithLiquidTrend and CutDeclineWithLiquidTrend use the
    ''' LiquidRate_Initial/Terminal trend. Every other value takes the liquid rate as oil rate over
    ''' cut, and only IndependentCutAndRateDeclines also gives zero oil once the cut falls to zero.
    ''' Beyond that, the values from OilRateIndependentOfLiquidCut onward behave here exactly like
    ''' IndependentCutAndRateDeclines without that zero-cut check.
    ''' </summary>
    Public Enum LiquidCalculationTypes As Integer
        IndependentCutAndRateDeclines = 0
        RateDeclineWithLiquidTrend = 1
        CutDeclineWithLiquidTrend = 2
        OilRateIndependentOfLiquidCut = 3
        GorDeclineFractionalFlow = 4
        UsingPrimaryAndSecondaryCutDeclineModels = 5
    End Enum

    ''' <summary>
    ''' Supplies uptime, the prediction start date, the chart-rate conversion factor, the honoured
    ''' production records and the cumulative liquid at prediction start.
    ''' </summary>
    Private ReadOnly m_ParentModel As ProductionModel
    ''' <summary>
    ''' Built once in New against the same parent as CutModel. MoveToPointOnCurves_CumHC keeps both
    ''' declines at the same cumulative oil.
    ''' </summary>
    Public ReadOnly RateModel As DeclineModel_Rate
    Public ReadOnly CutModel As DeclineModel_Cut
    ''' <summary>
    ''' Changing this field recalculates nothing; it only changes which decline later calls treat as
    ''' primary, and so the span every trend is spread over.
    ''' </summary>
    Public LiquidCalculationType As LiquidCalculationTypes = LiquidCalculationTypes.IndependentCutAndRateDeclines
    ''' <summary>
    ''' Initial applies at the primary decline's plateau-end cumulative and Terminal at its
    ''' TechnicalUR, linear in cumulative oil between. For example, with Initial 1000, Terminal 200,
    ''' plateau end at 0 and UR at 1,000,000, a cumulative of 250,000 gives r = 0.75 and a liquid
    ''' rate of 800.
    ''' </summary>
    Public LiquidRate_Initial As Double
    Public LiquidRate_Terminal As Double
    ''' <summary>
    ''' Same two-point form as the liquid trend. ScaleVolumes leaves these unchanged, since GOR is a
    ''' ratio.
    ''' </summary>
    Public Gor_Initial As Double
    Public Gor_Terminal As Double
    ''' <summary>
    ''' UserSpecified means SetLiquidRateToHonorPredictionStartOption leaves the liquid trend as
    ''' entered.
    ''' </summary>
    Private m_LiquidRateStartOption As ParameterSpecification = ParameterSpecification.UserSpecified

    Public Sub New(ByVal ParentProdModel As ProductionModel)
        m_ParentModel = ParentProdModel
        ' The cut decline starts with a plateau cut of 1 (all oil), set in its own constructor.
        RateModel = New DeclineModel_Rate(DeclineModel.HydrocarbonFluids.Oil, ParentProdModel)
        CutModel = New DeclineModel_Cut(ParentProdModel)
    End Sub

    Public ReadOnly Property ParentModel As ProductionModel
        Get
            Return m_ParentModel
        End Get
    End Property
    ''' <summary>
    ''' The decline that sets the pace: the cut decline when it is combined with a liquid trend,
    ''' otherwise the rate decline.
    ''' </summary>
    Public ReadOnly Property PrimaryDeclineModel As DeclineModel
        Get
            ' The primary decline's plateau end and TechnicalUR fix the span of the GOR and liquid
            ' trends, so switching the calculation type reshapes those trends without changing
            ' their stored values.
            If LiquidCalculationType = LiquidCalculationTypes.CutDeclineWithLiquidTrend Then Return CutModel
            Return RateModel
        End Get
    End Property
    Private ReadOnly Property UsesLiquidTrend As Boolean
        Get
            ' Used here only to decide whether a prediction-start liquid option has anything to
            ' act on.
            Return LiquidCalculationType = LiquidCalculationTypes.RateDeclineWithLiquidTrend OrElse LiquidCalculationType = LiquidCalculationTypes.CutDeclineWithLiquidTrend
        End Get
    End Property

#Region "Values at a cumulative"
    ''' <summary>
    ''' r is the fraction of the plateau-end-to-UR span still to be produced, clamped to 0..1. The
    ''' value is therefore Initial up to the plateau end and Terminal from TechnicalUR on, and a
    ''' zero or negative span gives Terminal everywhere.
    ''' </summary>
    Private Function Trend(ByVal Initial As Double, ByVal Terminal As Double, ByVal CumOil As Double) As Double
        Dim Primary As DeclineModel = PrimaryDeclineModel
        Dim Span As Double = Primary.TechnicalUR - Primary.CumHydrocarbonAtPlateauEnd
        Dim r As Double = If(Span <= 0, 0, Math.Max(0, Math.Min(1, (Primary.TechnicalUR - CumOil) / Span)))
        Dim Value As Double = Terminal + r * (Initial - Terminal)
        ' Written as Not >= 0 so that a NaN result is caught along with negatives.
        If Not Value >= 0 Then Value = 0
        Return Value
    End Function
    Private Function LiquidRateAt(ByVal CumOil As Double) As Double
        Select Case LiquidCalculationType
            Case LiquidCalculationTypes.RateDeclineWithLiquidTrend, LiquidCalculationTypes.CutDeclineWithLiquidTrend
                Return Trend(LiquidRate_Initial, LiquidRate_Terminal, CumOil)
            Case Else
                ' Liquid is oil rate over cut; for example, a rate of 600 and a cut of 0.4 give
                ' 1500. A zero or negative cut returns 0 rather than dividing.
                Dim Cut As Double = CutModel.dQ_dXAtCum(CumOil)
                If Cut <= 0 Then Return 0
                Return RateModel.dQ_dXAtCum(CumOil) / Cut
        End Select
    End Function
    ''' <summary>
    ''' In the cut-with-liquid-trend mode oil is cut times the liquid trend (a cut of 0.5 on 800
    ''' gives 400). Otherwise it is the rate decline's value at that cumulative.
    ''' </summary>
    Friend Function OilRateAt(ByVal CumOil As Double) As Double
        If LiquidCalculationType = LiquidCalculationTypes.CutDeclineWithLiquidTrend Then Return CutModel.dQ_dXAtCum(CumOil) * LiquidRateAt(CumOil)
        ' Independent declines give no oil once the cut decline reaches 100% water (no liquid).
        If LiquidCalculationType = LiquidCalculationTypes.IndependentCutAndRateDeclines AndAlso CutModel.dQ_dXAtCum(CumOil) <= 0 Then Return 0
        Return RateModel.dQ_dXAtCum(CumOil)
    End Function
    Private Function CutAt(ByVal CumOil As Double) As Double
        ' The oil rate from the rate decline over the liquid trend, capped at 1. When the trend
        ' drops below the oil rate, the cut stays at 1 and WaterRate clamps to zero. For example,
        ' a rate of 900 on a liquid trend of 600 gives 1.5, capped to 1.
        If LiquidCalculationType = LiquidCalculationTypes.RateDeclineWithLiquidTrend Then
            Dim Liquid As Double = LiquidRateAt(CumOil)
            If Liquid <= 0 Then Return 0
            Return Math.Min(1, RateModel.dQ_dXAtCum(CumOil) / Liquid)
        End If
        Return CutModel.dQ_dXAtCum(CumOil)
    End Function
    ''' <summary>
    ''' Integral over cumulative oil of 1 / f(Q) from the prediction start (Simpson's rule).
    ''' </summary>
    Private Function IntegrateFromPredictionStart(ByVal CumOil As Double, ByVal f As Func(Of Double, Double)) As Double
        ' Composite Simpson's rule over 100 intervals (101 samples, weights 1,4,2,…,4,1), which
        ' needs an even interval count. With OilRateAt as f the integral of dQ/q gives operating
        ' days; with CutAt it gives liquid volume. The lower limit is always the rate decline's
        ' prediction-start cumulative, and a CumOil below it yields a negative result.
        Const STEPS As Integer = 100
        Dim Q0 As Double = RateModel.CumHydrocarbonAtPredictionStart
        Dim h As Double = (CumOil - Q0) / STEPS, Sum As Double = 0
        ' A CumOil equal to the start makes every sample collapse onto one point, so zero is
        ' returned directly.
        If h = 0 Then Return 0
        For i As Integer = 0 To STEPS
            ' The floor of 1e-9 keeps a zero or negative rate or cut from dividing by zero; such
            ' regions instead add a very large but finite amount.
            Dim v As Double = Math.Max(0.000000001, f(Q0 + i * h))
            Sum += If(i = 0 OrElse i = STEPS, 1, If(i Mod 2 = 1, 4, 2)) / v
        Next
        Return Sum * h / 3
    End Function
    ''' <summary>
    ''' Operating days from the prediction start to cumulative oil CumOil.
    ''' </summary>
    Private Function OperatingDaysSincePredictionStartAt(ByVal CumOil As Double) As Double
        ' Outside the cut-with-liquid-trend mode the rate decline can invert its own curve, so the
        ' span is the difference of its X between CumOil and the prediction start. In that mode
        ' the oil rate comes from cut times liquid and must be integrated numerically.
        If LiquidCalculationType <> LiquidCalculationTypes.CutDeclineWithLiquidTrend Then Return RateModel.XFromCum(CumOil) - RateModel.XFromCum(RateModel.CumHydrocarbonAtPredictionStart)
        Return IntegrateFromPredictionStart(CumOil, AddressOf OilRateAt)
    End Function
#End Region

#Region "Current point"
    ''' <summary>
    ''' The current point shared by every current-point property. Only MoveToPointOnCurves_CumHC
    ''' sets it, and ScaleVolumes rescales it.
    ''' </summary>
    Private m_CumOil As Double
    Public Sub MoveToPointOnCurves_CumHC(ByVal CumOil As Double)
        m_CumOil = CumOil
        RateModel.MoveToPointOnCurves_CumHC(CumOil)
        CutModel.MoveToPointOnCurves_CumHC(CumOil)
    End Sub
    Public Sub MoveToPointOnCurves_CumLiquid(ByVal CumLiquid As Double)
        ' Bisection over the primary decline's plateau-start-to-UR range for the cumulative oil
        ' whose CumLiquid matches. This relies on CumLiquid rising with cumulative oil. Sixty
        ' halvings pin the answer far below any useful precision, and each one runs a 101-sample
        ' integral. A target outside the range settles at the nearer end.
        Dim Low As Double = PrimaryDeclineModel.CumHydrocarbonAtPlateauStart, High As Double = PrimaryDeclineModel.TechnicalUR
        For i As Integer = 1 To 60
            Dim Mid As Double = 0.5 * (Low + High)
            MoveToPointOnCurves_CumHC(Mid)
            ' Me. is needed because the parameter named CumLiquid hides the property of the same
            ' name.
            If Me.CumLiquid < CumLiquid Then Low = Mid Else High = Mid
        Next
        MoveToPointOnCurves_CumHC(0.5 * (Low + High))
    End Sub
    Public Sub MoveToPointOnCurves_OperatingDaysSincePredictionStart(ByVal OperatingDays As Double)
        If LiquidCalculationType <> LiquidCalculationTypes.CutDeclineWithLiquidTrend Then
            ' The rate decline can place itself by time, so its resulting cumulative simply
            ' becomes the shared point.
            RateModel.MoveToPointOnCurves_OperatingDaysSincePredictionStart(OperatingDays)
            MoveToPointOnCurves_CumHC(RateModel.CumHydrocarbon)
            Exit Sub
        End If
        ' In the cut-with-liquid-trend mode time is found by bisection on cumulative oil. The
        ' search runs from the prediction start up to the cut decline's UR at its cut-off,
        ' comparing the integrated operating days at each midpoint.
        Dim Low As Double = CutModel.CumHydrocarbonAtPredictionStart, High As Double = CutModel.URwithCutOff(CutModel.CutOff)
        ' Zero or negative days put the point at the prediction start instead of running the
        ' search.
        If OperatingDays <= 0 Then
            MoveToPointOnCurves_CumHC(Low)
            Exit Sub
        End If
        For i As Integer = 1 To 60
            Dim Mid As Double = 0.5 * (Low + High)
            If OperatingDaysSincePredictionStartAt(Mid) < OperatingDays Then Low = Mid Else High = Mid
        Next
        MoveToPointOnCurves_CumHC(0.5 * (Low + High))
    End Sub
    Public Sub MoveToPointOnCurves_Date(ByVal AtDate As Date)
        ' The parent converts the calendar date, as an OLE Automation date, into operating days
        ' since prediction start.
        MoveToPointOnCurves_OperatingDaysSincePredictionStart(m_ParentModel.OperatingDaysSincePredictionStart(AtDate.ToOADate))
    End Sub
    Public ReadOnly Property DateOfCurrentPointOnCurve As Date
        Get
            ' Calendar days are operating days over uptime, with non-positive uptime treated as 1.
            ' For example, 365 operating days at 0.9 uptime become about 405.6 days.
            Dim Uptime As Double = m_ParentModel.Uptime
            If Uptime <= 0 Then Uptime = 1
            Dim Days As Double = OperatingDaysSincePredictionStartAt(m_CumOil) / Uptime
            ' Keeps AddDays inside the range of Date. Infinity and very large values map to
            ' MaxValue or MinValue by sign, and NaN fails Days > 0 and so gives MinValue.
            If Double.IsInfinity(Days) OrElse Double.IsNaN(Days) OrElse Math.Abs(Days) > 3000000.0 Then Return If(Days > 0, Date.MaxValue, Date.MinValue)
            Return m_ParentModel.PredictionStartDate.AddDays(Days)
        End Get
    End Property
    ''' <summary>
    ''' Date from which both declines are defined: the later of their plateau starts.
    ''' </summary>
    Public ReadOnly Property DateOfStartOfFullyDefinedRange As Date
        Get
            ' Finding a date requires moving the point, so it is saved and re-applied afterwards.
            ' Both declines are moved back to the saved cumulative too.
            Dim Saved As Double = m_CumOil
            ' Plateau starts are compared as cumulative oil, and the larger one is the later
            ' point.
            MoveToPointOnCurves_CumHC(Math.Max(RateModel.CumHydrocarbonAtPlateauStart, CutModel.CumHydrocarbonAtPlateauStart))
            Dim Result As Date = DateOfCurrentPointOnCurve
            MoveToPointOnCurves_CumHC(Saved)
            Return Result
        End Get
    End Property
    Public ReadOnly Property CumOil As Double
        Get
            Return m_CumOil
        End Get
    End Property
    ''' <summary>
    ''' Cumulative liquid at the current point: the entity's at prediction start plus the liquid
    ''' produced with the oil since then.
    ''' </summary>
    Public ReadOnly Property CumLiquid As Double
        Get
            ' Liquid since the start is the integral of dQ/cut. For example, 1000 of oil at a
            ' constant cut of 0.5 adds 2000.
            Return m_ParentModel.ParentAsSource.CumLiquidAtPredStart + IntegrateFromPredictionStart(m_CumOil, AddressOf CutAt)
        End Get
    End Property
    Public ReadOnly Property HydrocarbonRate As Double
        Get
            Return OilRateAt(m_CumOil)
        End Get
    End Property
    Public ReadOnly Property HydrocarbonCut As Double
        Get
            Return CutAt(m_CumOil)
        End Get
    End Property
    Public ReadOnly Property LiquidRate As Double
        Get
            Return LiquidRateAt(m_CumOil)
        End Get
    End Property
    Public ReadOnly Property WaterRate As Double
        Get
            ' Clamped at zero because in the liquid-trend modes the oil rate can exceed the
            ' trend's liquid rate.
            Return Math.Max(0, LiquidRate - HydrocarbonRate)
        End Get
    End Property
    Public ReadOnly Property Gor As Double
        Get
            ' GOR uses the same span as the liquid trend, so it also changes when the primary
            ' decline changes.
            Return Trend(Gor_Initial, Gor_Terminal, m_CumOil)
        End Get
    End Property
    ''' <summary>
    ''' GOR and liquid rate where inputs are given (the plateau end, or the prediction start).
    ''' </summary>
    Public Property Gor_AtChosenStart As Double
        Get
            ' The user setting decides whether inputs mean the plateau-end value itself or the
            ' trend's value at the prediction-start cumulative.
            Return ValueAtChosenStart(Gor_Initial, Gor_Terminal)
        End Get
        Set(value As Double)
            ' Solves for Gor_Initial with Gor_Terminal held, so the trend passes through the given
            ' value at the chosen start.
            Gor_Initial = InitialFromValueAtChosenStart(value, Gor_Terminal)
        End Set
    End Property
    Public Property LiquidRate_AtChosenStart As Double
        Get
            Return ValueAtChosenStart(LiquidRate_Initial, LiquidRate_Terminal)
        End Get
        Set(value As Double)
            LiquidRate_Initial = InitialFromValueAtChosenStart(value, LiquidRate_Terminal)
        End Set
    End Property
    Private Function ValueAtChosenStart(ByVal Initial As Double, ByVal Terminal As Double) As Double
        ' With inputs on the plateau the stored Initial is the chosen-start value, so no
        ' conversion is made.
        If Module1.MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then Return Initial
        Return Trend(Initial, Terminal, PrimaryDeclineModel.CumHydrocarbonAtPredictionStart)
    End Function
    Private Function InitialFromValueAtChosenStart(ByVal Value As Double, ByVal Terminal As Double) As Double
        If Module1.MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart Then Return Value
        Dim Primary As DeclineModel = PrimaryDeclineModel
        Dim Span As Double = Primary.TechnicalUR - Primary.CumHydrocarbonAtPlateauEnd
        ' Inverts Trend: Value = T + r(I − T) gives I = T + (Value − T)/r. For example, T 200,
        ' Value 600 and r 0.5 give 1000. The floor of 1e-9 avoids dividing by zero when the start
        ' sits at the UR, and a non-positive span uses r = 1, returning Value itself. The result
        ' is not clamped here.
        Dim r As Double = If(Span <= 0, 1, Math.Max(0.000000001, Math.Min(1, (Primary.TechnicalUR - Primary.CumHydrocarbonAtPredictionStart) / Span)))
        Return Terminal + (Value - Terminal) / r
    End Function
    ''' <summary>
    ''' Largest cumulative oil for the adjustable points of the charts.
    ''' </summary>
    Public ReadOnly Property MaxCumOilForAdjPointSetup As Double
        Get
            With PrimaryDeclineModel
                ' The cut-off is the primary decline's own, so the range ends where that decline
                ' stops producing.
                Return .URwithCutOff(.CutOff)
            End With
        End Get
    End Property
    Public ReadOnly Property MaxCumOilWithNonzeroLiquidRate As Double
        Get
            Return PrimaryDeclineModel.TechnicalUR
        End Get
    End Property
#End Region

#Region "Prediction start options"
    Public Property LiquidRateStartOption(Optional ByVal MaintainOption As DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption = DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) As ParameterSpecification
        Get
            Return m_LiquidRateStartOption
        End Get
        Set(value As ParameterSpecification)
            m_LiquidRateStartOption = value
            ' Setting the option applies it at once; the Boolean success result is discarded here.
            SetLiquidRateToHonorPredictionStartOption()
        End Set
    End Property
    ''' <summary>
    ''' Makes the liquid trend pass through the liquid rate of the honoured record, keeping its
    ''' terminal value. False if there is no such record.
    ''' </summary>
    Public Function SetLiquidRateToHonorPredictionStartOption() As Boolean
        ' With no liquid trend in use, or a user-specified value, there is nothing to honour, and
        ' that counts as success.
        If m_LiquidRateStartOption = ParameterSpecification.UserSpecified OrElse Not UsesLiquidTrend Then Return True
        ' Honoured records come only from a well, so any other parent entity fails.
        Dim TheWell As Well = TryCast(m_ParentModel.ParentMsEntity, Well)
        If TheWell Is Nothing Then Return False
        ' HonorLastPriorWellTest uses the last well test before the start; every other non-user
        ' option uses the last historical record before the start.
        Dim Record As DatabaseProductionProfile = If(m_LiquidRateStartOption = ParameterSpecification.HonorLastPriorWellTest, TheWell.LastWellTestPriorToStart, TheWell.LastHistoricalPriorToStart)
        If Record Is Nothing OrElse Record.NoDataFound Then Return False
        Dim Liquid As Double = Record.Oil.RatePerProductionDay(0) + Record.Water.RatePerProductionDay(0)
        Dim Primary As DeclineModel = PrimaryDeclineModel
        Dim Span As Double = Primary.TechnicalUR - Primary.CumHydrocarbonAtPlateauEnd
        ' r is taken at the record's cumulative oil, with the same floor and span rule as
        ' InitialFromValueAtChosenStart. The terminal rate is kept and Initial is solved so that
        ' the trend meets the record's liquid rate.
        Dim r As Double = If(Span <= 0, 1, Math.Max(0.000000001, Math.Min(1, (Primary.TechnicalUR - Record.Oil.Cumulative(0)) / Span)))
        LiquidRate_Initial = LiquidRate_Terminal + (Liquid - LiquidRate_Terminal) / r
        Return True
    End Function
    Public Function SetAllValuesToHonorPredictionStartOptions() As Boolean
        ' Combined with And rather than AndAlso so that all three models are updated even when an
        ' earlier one fails.
        Dim RateOk As Boolean = RateModel.Set_dQ_dX_ToHonorPredictionStartOption()
        Dim CutOk As Boolean = CutModel.Set_dQ_dX_ToHonorPredictionStartOption()
        Dim LiquidOk As Boolean = SetLiquidRateToHonorPredictionStartOption()
        Return RateOk And CutOk And LiquidOk
    End Function
#End Region

#Region "Dragging points on charts"
    Private Function OperatingDayRate(ByVal ChartRate As Double) As Double
        ' Chart rates carry the parent's display factor; dividing restores rates per operating
        ' day, the units the declines use.
        Return ChartRate / m_ParentModel.FactorToConvertFromOperatingDayRateToChartRate
    End Function
    ''' <summary>
    ''' The dragged oil rate (at its date) is honoured by the rate decline, keeping TechnicalUR.
    ''' </summary>
    Friend Sub MoveOilPointsOnRateTimeChart(ByVal OADates() As Double, ByVal RateVals() As Double, ByVal IndexOfPointBeingDragged As Integer)
        ' Positioning at the point's date gives the cumulative oil used in the refit, read from
        ' the curves before they change.
        MoveToPointOnCurves_Date(Date.FromOADate(OADates(IndexOfPointBeingDragged)))
        ' A later point keeps the initial rate and moves the UR: with the UR kept, a point held at its
        ' date has a highest reachable rate, and dragging past it refits without end.
        RateModel.PassThroughPoint(m_CumOil, OperatingDayRate(RateVals(IndexOfPointBeingDragged)), If(IndexOfPointBeingDragged = 0, DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR, DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainPlateauRate))
    End Sub
    ''' <summary>
    ''' The dragged water rate sets the cut at its date (oil over oil plus water).
    ''' </summary>
    Friend Sub MoveWaterPointOnRateTimeChart(ByVal OADates() As Double, ByVal RateVals() As Double, ByVal IndexOfPointBeingDragged As Integer)
        MoveToPointOnCurves_Date(Date.FromOADate(OADates(IndexOfPointBeingDragged)))
        ' The oil rate comes from the current curves at that date, and the dragged water is
        ' converted to operating-day units. For example, oil 300 and water 700 give a cut of 0.3.
        Dim Oil As Double = HydrocarbonRate, Water As Double = OperatingDayRate(RateVals(IndexOfPointBeingDragged))
        ' Zero liquid leaves the cut undefined, so nothing is changed.
        If Oil + Water <= 0 Then Exit Sub
        CutModel.PassThroughPoint(m_CumOil, Oil / (Oil + Water), DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR)
    End Sub
    Friend Sub MoveLiquidPointOnRateTimeChart(ByVal OADates() As Double, ByVal RateVals() As Double, ByVal IndexOfPointBeingDragged As Integer)
        ' The date is turned into cumulative oil first; the index still decides which end of the
        ' trend moves.
        MoveToPointOnCurves_Date(Date.FromOADate(OADates(IndexOfPointBeingDragged)))
        SetLiquidTrendThroughPoint(m_CumOil, OperatingDayRate(RateVals(IndexOfPointBeingDragged)), IndexOfPointBeingDragged)
    End Sub
    Friend Sub MoveLiquidPointsOnRateCumChart(ByVal CumVals() As Double, ByVal LiquidRateVals() As Double, ByVal IndexOfPointBeingDragged As Integer)
        ' On the cumulative chart the point's cumulative oil is read directly, with no
        ' positioning.
        SetLiquidTrendThroughPoint(CumVals(IndexOfPointBeingDragged), OperatingDayRate(LiquidRateVals(IndexOfPointBeingDragged)), IndexOfPointBeingDragged)
    End Sub
    ''' <summary>
    ''' The first point dragged sets the initial liquid rate, any later one the terminal rate, so
    ''' that the trend passes through the dragged point.
    ''' </summary>
    Private Sub SetLiquidTrendThroughPoint(ByVal CumOil As Double, ByVal Liquid As Double, ByVal IndexOfPointBeingDragged As Integer)
        Dim Primary As DeclineModel = PrimaryDeclineModel
        Dim Span As Double = Primary.TechnicalUR - Primary.CumHydrocarbonAtPlateauEnd
        ' Unlike Trend's inverse elsewhere, r here is clamped at 0 with no floor, so the r > 0
        ' test below guards the division.
        Dim r As Double = If(Span <= 0, 1, Math.Max(0, Math.Min(1, (Primary.TechnicalUR - CumOil) / Span)))
        ' The first point, or any point at or before the plateau end (r = 1), solves for Initial
        ' with Terminal kept. At r = 0 (at or past the UR) nothing changes.
        If IndexOfPointBeingDragged = 0 OrElse r >= 1 Then
            If r > 0 Then LiquidRate_Initial = Math.Max(0, LiquidRate_Terminal + (Liquid - LiquidRate_Terminal) / r)
        ElseIf r < 1 Then
            ' Later points keep Initial and solve for Terminal: for example, Initial 1000, r 0.5
            ' and liquid 700 give (700 − 500)/0.5 = 400. The clamp at zero means the trend can
            ' miss a point that would need a negative rate.
            LiquidRate_Terminal = Math.Max(0, (Liquid - r * LiquidRate_Initial) / (1 - r))
        End If
    End Sub
#End Region

#Region "GOR and liquid trends"
    Private m_GorStartOption As ParameterSpecification = ParameterSpecification.UserSpecified
    Public Property GorStartOption(Optional ByVal MaintainOption As DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption = DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) As ParameterSpecification
        Get
            Return m_GorStartOption
        End Get
        Set(value As ParameterSpecification)
            ' Applying at once passes the caller's MaintainOption through to the GOR update.
            m_GorStartOption = value
            SetGorToHonorPredictionStartOption(MaintainOption)
        End Set
    End Property
    ''' <summary>
    ''' The GOR start option, as the table edit form and the GOR option buttons call it.
    ''' </summary>
    Default Public Property Item(ByVal MaintainOption As DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption) As ParameterSpecification
        Get
            ' Item and Parameter both forward to GorStartOption, so reading or setting through
            ' either is the same as through that property.
            Return GorStartOption(MaintainOption)
        End Get
        Set(value As ParameterSpecification)
            GorStartOption(MaintainOption) = value
        End Set
    End Property
    Public Property Parameter(ByVal MaintainOption As DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption) As ParameterSpecification
        Get
            Return GorStartOption(MaintainOption)
        End Get
        Set(value As ParameterSpecification)
            GorStartOption(MaintainOption) = value
        End Set
    End Property
    Public ReadOnly Property CumOilAtPointThatGorStartHonours As Double
        Get
            ' The parent picks the record for the option. A missing or empty record gives NaN,
            ' which makes SetGorToHonorPredictionStartOption fail.
            Dim Record As DatabaseProductionProfile = m_ParentModel.RecordHonouredBy(m_GorStartOption)
            If Record Is Nothing OrElse Record.NoDataFound Then Return Double.NaN
            Return Record.Oil.Cumulative(0)
        End Get
    End Property
    Public ReadOnly Property GorAtPointThatPredictionStartHonours As Double
        Get
            Dim Record As DatabaseProductionProfile = m_ParentModel.RecordHonouredBy(m_GorStartOption)
            If Record Is Nothing OrElse Record.NoDataFound Then Return Double.NaN
            Dim Oil As Double = Record.Oil.RatePerProductionDay(0)
            ' A record with zero oil gives a GOR of 0 rather than NaN, so it is still honoured.
            If Oil = 0 Then Return 0
            Return Record.ProdGas.RatePerProductionDay(0) / Oil
        End Get
    End Property
    Public ReadOnly Property CumOilAtPointThatLiquidStartHonours As Double
        Get
            Dim Record As DatabaseProductionProfile = m_ParentModel.RecordHonouredBy(m_LiquidRateStartOption)
            If Record Is Nothing OrElse Record.NoDataFound Then Return Double.NaN
            Return Record.Oil.Cumulative(0)
        End Get
    End Property
    Public ReadOnly Property LiquidRateAtPointThatLiquidRateStartHonours As Double
        Get
            Dim Record As DatabaseProductionProfile = m_ParentModel.RecordHonouredBy(m_LiquidRateStartOption)
            If Record Is Nothing OrElse Record.NoDataFound Then Return Double.NaN
            ' Liquid is the sum of the first oil and water rates per production day, matching how
            ' the liquid trend is honoured.
            Return Record.Oil.RatePerProductionDay(0) + Record.Water.RatePerProductionDay(0)
        End Get
    End Property
    ''' <summary>
    ''' Keeps the terminal GOR and turns the trend to pass through the honoured record's GOR.
    ''' </summary>
    Public Function SetGorToHonorPredictionStartOption(Optional ByVal MaintainOption As DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption = DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) As Boolean
        If m_GorStartOption = ParameterSpecification.UserSpecified Then Return True
        Dim Cum As Double = CumOilAtPointThatGorStartHonours, Value As Double = GorAtPointThatPredictionStartHonours
        If Double.IsNaN(Cum) OrElse Double.IsNaN(Value) Then Return False
        ' The record's point and (TechnicalUR, Gor_Terminal) define the trend, so the terminal GOR
        ' is kept while the initial value moves.
        SetGorTrendFromTwoPoints(Cum, Value, PrimaryDeclineModel.TechnicalUR, Gor_Terminal, DeclineModel.SubsidiaryTrendActionOnNegativeValues.HonourFirstPoint)
        Return True
    End Function
    Public Sub SetGorTrendFromTwoPoints(ByVal Cum1 As Double, ByVal Gor1 As Double, ByVal Cum2 As Double, ByVal Gor2 As Double, ByVal ActionOnNegativeValues As DeclineModel.SubsidiaryTrendActionOnNegativeValues)
        Dim Values() As Double = PrimaryDeclineModel.GetSubsidiaryTrendFromTwoPoints(Cum1, Gor1, Cum2, Gor2, ActionOnNegativeValues)
        ' A NaN first value means no usable trend came back, so both stored values stay as they
        ' were.
        If Double.IsNaN(Values(0)) Then Exit Sub
        Gor_Initial = Values(0)
        Gor_Terminal = Values(1)
    End Sub
    Public Sub SetLiquidRateTrendFromTwoPoints(ByVal Cum1 As Double, ByVal Rate1 As Double, ByVal Cum2 As Double, ByVal Rate2 As Double, ByVal ActionOnNegativeValues As DeclineModel.SubsidiaryTrendActionOnNegativeValues)
        Dim Values() As Double = PrimaryDeclineModel.GetSubsidiaryTrendFromTwoPoints(Cum1, Rate1, Cum2, Rate2, ActionOnNegativeValues)
        If Double.IsNaN(Values(0)) Then Exit Sub
        LiquidRate_Initial = Values(0)
        LiquidRate_Terminal = Values(1)
    End Sub
    ''' <summary>
    ''' Dragging GOR points: the dragged point and its neighbour (or the honoured record) define the
    ''' trend.
    ''' </summary>
    Friend Sub MoveGorTrendPointsOnGorCumChart(ByVal CumVals() As Double, ByVal GorVals() As Double, ByVal IndexOfPointBeingDragged As Integer)
        Dim i As Integer = IndexOfPointBeingDragged
        ' The partner is the previous point, or for the first point the second one. For example, i
        ' = 0 with three points pairs with 1, and i = 2 pairs with 1. A single point has no
        ' partner, and nothing changes.
        Dim j As Integer = If(i > 0, i - 1, Math.Min(1, CumVals.Length - 1))
        If j = i Then Exit Sub
        ' The dragged point is passed second, so HonourSecondPoint keeps it when negative values
        ' must be resolved.
        SetGorTrendFromTwoPoints(CumVals(j), GorVals(j), CumVals(i), GorVals(i), DeclineModel.SubsidiaryTrendActionOnNegativeValues.HonourSecondPoint)
    End Sub
    ''' <summary>
    ''' A dragged gas rate at a date becomes the GOR there (gas over the oil rate at that date).
    ''' </summary>
    Friend Sub MoveGasPointsOnRateTimeChartUsingGorTrend(ByVal OADates() As Double, ByVal RateVals() As Double, ByVal IndexOfPointBeingDragged As Integer)
        ' Every point's cumulative and GOR are rebuilt from the current curves so the GOR chart
        ' method can pair neighbours. Each date moves the current point, which is left at the last
        ' date.
        Dim Cums(OADates.Length - 1) As Double, Gors(OADates.Length - 1) As Double
        For k As Integer = 0 To OADates.Length - 1
            MoveToPointOnCurves_Date(Date.FromOADate(OADates(k)))
            Cums(k) = m_CumOil
            Dim Oil As Double = HydrocarbonRate
            ' Gas is converted to operating-day units and divided by oil; for example, gas 500
            ' over oil 250 gives a GOR of 2. Zero oil gives 0.
            Gors(k) = If(Oil > 0, RateVals(k) / m_ParentModel.FactorToConvertFromOperatingDayRateToChartRate / Oil, 0)
        Next
        MoveGorTrendPointsOnGorCumChart(Cums, Gors, IndexOfPointBeingDragged)
    End Sub
    Friend Sub MovePointsOnRateCumChart(ByVal CumVals() As Double, ByVal RateVals() As Double, ByVal IndexOfPointBeingDragged As Integer)
        ' Rate-cumulative dragging always refits the primary decline only.
        PrimaryDeclineModel.MovePointsOnRateCumChart(CumVals, RateVals, IndexOfPointBeingDragged)
    End Sub
#End Region

    Public ReadOnly Property ParameterSummaryDisplayString As String
        Get
            Dim sb As New System.Text.StringBuilder
            sb.Append(m_ParentModel.AutoFitStatusString)
            ' Reading this summary moves the current point to the prediction start and leaves it
            ' there.
            MoveToPointOnCurves_CumHC(PrimaryDeclineModel.CumHydrocarbonAtPredictionStart)
            ' The rate is converted back to chart units, and the water cut shown is 1 minus the
            ' hydrocarbon cut, in percent.
            sb.Append("OIL AT RUN START" & vbLf & "Rate = " & Math.Round(HydrocarbonRate * m_ParentModel.FactorToConvertFromOperatingDayRateToChartRate) & " stb/d")
            sb.Append(vbLf & "Water cut = " & Math.Round(100 * (1 - HydrocarbonCut), 1) & "%")
            sb.Append(vbLf & "d_nom = " & Math.Round(RateModel.d_Nominal_PerOperatingYear * 100, 1) & "% per op year")
            sb.Append(vbLf & RateModel.ParameterValuesString)
            Return sb.ToString
        End Get
    End Property
    ''' <summary>
    ''' The current point is not copied, and the start options are copied without being re-applied.
    ''' </summary>
    Public Sub CopyAllValuesFromAnotherModel(ByVal ModelToBeCopied As DeclineModel_OilWater)
        RateModel.CopyAllValuesFromAnotherModel(ModelToBeCopied.RateModel)
        CutModel.CopyAllValuesFromAnotherModel(ModelToBeCopied.CutModel)
        LiquidCalculationType = ModelToBeCopied.LiquidCalculationType
        LiquidRate_Initial = ModelToBeCopied.LiquidRate_Initial
        LiquidRate_Terminal = ModelToBeCopied.LiquidRate_Terminal
        Gor_Initial = ModelToBeCopied.Gor_Initial
        Gor_Terminal = ModelToBeCopied.Gor_Terminal
        m_LiquidRateStartOption = ModelToBeCopied.m_LiquidRateStartOption
        m_GorStartOption = ModelToBeCopied.m_GorStartOption
    End Sub
    ''' <summary>
    ''' GOR values stay unchanged as ratios. The current point is scaled too, so it stays at the
    ''' same place relative to the scaled declines.
    ''' </summary>
    Public Sub ScaleVolumes(ByVal Multiplier As Double)
        RateModel.ScaleVolumes(Multiplier)
        CutModel.ScaleVolumes(Multiplier)
        LiquidRate_Initial *= Multiplier
        LiquidRate_Terminal *= Multiplier
        m_CumOil *= Multiplier
    End Sub

End Class
