' Models an editable production or injection forecast as a short list of points. Each point is
' indexed by a cumulative volume: cumulative oil for production, or cumulative injected gas or
' water for injection. Each point carries a reference fluid rate, an oil cut and a produced GOR.
' SetUpFromArrays is the single place where point arrays are validated and stored, and it rebuilds
' one nested TableSegment per gap so operating days and produced gas can be integrated and
' inverted in closed form. Chart-drag handlers turn what the user moved into new point arrays,
' reading the current table before funnelling into SetUpFromArrays. Database read/write and the
' base-class rate, cumulative and bound queries work from these arrays and segments.
Option Explicit On

Imports FUTURECommon

Partial Public Class AdjustableTable
    Inherits TableModel

    ''' <summary>
    ''' Point count shared by every AdjPt_ array; the NumberOfAdjustablePoints setter keeps them all
    ''' sized 0 to m_NumberOfAdjustablePoints - 1. It is declared before the arrays so their
    ''' initializers see the value 5.
    ''' </summary>
    Private m_NumberOfAdjustablePoints As Integer = 5

    ''' <summary>
    ''' Index-variable value of each point (cumulative oil, or cumulative injected gas or water).
    ''' SetUpFromArrays requires these to be strictly increasing.
    ''' </summary>
    Public AdjPt_XValues((m_NumberOfAdjustablePoints - 1)) As Double
    ''' <summary>
    ''' Per-operating-day rate of the reference fluid at each point: oil rate for production,
    ''' injection rate otherwise. After SetUpFromArrays it is never below MinimumRateForAdjTable.
    ''' </summary>
    Friend AdjPt_RefFluidRate((m_NumberOfAdjustablePoints - 1)) As Double
    ''' <summary>
    ''' Oil fraction of liquid at each point, kept between 1 - MaxWaterCut and 1 so that dividing by
    ''' it stays finite.
    ''' </summary>
    Friend AdjPt_OilCut((m_NumberOfAdjustablePoints - 1)) As Double
    ''' <summary>
    ''' Produced gas-oil ratio per point, floored at zero; TableSegment treats it as linear in the
    ''' index variable between points.
    ''' </summary>
    Friend AdjPt_PGOR((m_NumberOfAdjustablePoints - 1)) As Double
    ''' <summary>
    ''' Derived by SetUpFromArrays, not set directly: reference rate divided by oil cut for
    ''' production, equal to the reference rate for injection.
    ''' </summary>
    Friend AdjPt_LiquidRate((m_NumberOfAdjustablePoints - 1)) As Double
    ''' <summary>
    ''' Running total filled from each segment's TotalOpDays; element 0 is always zero, so entry i
    ''' is operating days from the first point to point i.
    ''' </summary>
    Friend AdjPt_OpDaysFromTableStart((m_NumberOfAdjustablePoints - 1)) As Double
    ''' <summary>
    ''' Running total of produced gas from the first point, built the same way from each segment's
    ''' TotalProdGas.
    ''' </summary>
    Friend AdjPt_CumProdGasFromTableStart((m_NumberOfAdjustablePoints - 1)) As Double


    ''' <summary>
    ''' One TableSegment per gap between consecutive points, kept in order so Segments(k) spans
    ''' points k and k+1. SetUpFromArrays clears and rebuilds it.
    ''' </summary>
    Private Segments As New List(Of TableSegment)

    ''' <summary>
    ''' Floor for any reference rate; it keeps 1/rate and the logs of rate ratios finite.
    ''' </summary>
    Private Const MinimumRateForAdjTable As Double = 0.001 'm3/d
    Private Const MaxWORforAdjTable As Double = 100000 'm3/m3
    ''' <summary>
    ''' Water-cut cap, so oil cut never falls below 0.00001.
    ''' </summary>
    Private Const MaxWaterCut As Double = 0.99999

    ''' <summary>
    ''' Allowed range for NumberOfAdjustablePoints, enforced in its setter.
    ''' </summary>
    Friend Const MinNumberOfPoints As Integer = 2
    Friend Const MaxNumberOfPoints As Integer = 100

    Public Sub New(ParentModel As ProductionModel)
        MyBase.New(ParentModel)
        ' Placeholder index values until a real table is loaded or created; the other arrays stay
        ' zero-filled.
        AdjPt_XValues = {0, 1, 2, 3, 4}
    End Sub
    ''' <summary>
    ''' Read through the parent model on every call. Changing the setting changes interpolation at
    ''' once, but segments already built keep the mode they were created with until SetUpFromArrays
    ''' runs again.
    ''' </summary>
    Private ReadOnly Property IsLinearInLiquidRate() As Boolean
        Get
            Return Me.Parent.ParentMsEntity.ParentModel.AdjTableLinearInterpolationInLiquid
        End Get
    End Property


    ''' <summary>
    ''' Scales index values and rates by the same factor while keeping oil cut and PGOR, so each
    ''' segment's operating days (volume over rate) stay the same. Example: factor 2 turns a point
    ''' at 100 with rate 50 into a point at 200 with rate 100. A factor of zero or less breaks the
    ''' strictly increasing rule, and SetUpFromArrays throws.
    ''' </summary>
    Friend Sub Annonymize(Multiplier As Double)
        Dim NewXvals((m_NumberOfAdjustablePoints - 1)) As Double
        Dim NewRates((m_NumberOfAdjustablePoints - 1)) As Double
        For i = 0 To m_NumberOfAdjustablePoints - 1
            NewXvals(i) = AdjPt_XValues(i) * Multiplier
            NewRates(i) = AdjPt_RefFluidRate(i) * Multiplier
        Next
        SetUpFromArrays(NewXvals, NewRates, AdjPt_OilCut, AdjPt_PGOR)
    End Sub

    ''' <summary>
    ''' The adjustable table always reports itself as specified, with data available, and
    ''' adjustable.
    ''' </summary>
    Public Overrides ReadOnly Property NotProperlySpecified() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overrides ReadOnly Property NoDataAvailable As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overrides ReadOnly Property IsAdjustable As Boolean
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Handles a drag on the GOR-versus-cumulative-oil chart. The user supplies new positions and
    ''' GOR values; oil rate and oil cut are re-read from the current table at the new positions
    ''' before the table is rebuilt.
    ''' </summary>
    Friend Sub MovePointsOnGORCumOilChart(CumVals() As Double, GORVals() As Double, IndexOfPointBeingDragged As Integer)
        Dim i As Integer
        Dim n As Integer = CumVals.GetUpperBound(0)
        Dim MaxCumRefFluidAvailable As Double = Parent.ParentAsSource.CumOilAtPredStart
        ' The first point may not lie beyond the cumulative oil at prediction start, so the table
        ' always covers the forecast start. The caller's array is changed in place.
        If CumVals(0) > MaxCumRefFluidAvailable Then CumVals(0) = MaxCumRefFluidAvailable
        Dim NewOilRateVals(n) As Double
        Dim NewOilCutVals(n) As Double
        For i = 0 To n
            ' Evaluated on the table as it stands, before SetUpFromArrays replaces it.
            NewOilRateVals(i) = OilRateFromOilCumulative(CumVals(i))
            NewOilCutVals(i) = OilCutFromCumulative(CumVals(i))
        Next
        SetUpFromArrays(CumVals, NewOilRateVals, NewOilCutVals, GORVals)
    End Sub

    ''' <summary>
    ''' Converts water-oil ratio to water cut and reuses the BSW handler. Example: WOR 4 gives 4 / 5
    ''' = 0.8.
    ''' </summary>
    Friend Sub MovePointsOnWorCumChart(CumVals() As Double, WorVals() As Double, IndexOfPointBeingDragged As Integer)
        Dim n As Integer = WorVals.GetUpperBound(0)
        Dim BSWVals(n) As Double
        For i = 0 To n
            BSWVals(i) = WorVals(i) / (WorVals(i) + 1)
        Next
        MovePointsOnBSWCumChart(CumVals, BSWVals, IndexOfPointBeingDragged)
    End Sub
    ''' <summary>
    ''' Example: oil cut 0.3 becomes BSW 0.7 and then follows the BSW path.
    ''' </summary>
    Friend Sub MovePointsOnOilCutCumChart(CumVals() As Double, OilCutVals() As Double, IndexOfPointBeingDragged As Integer)
        Dim n As Integer = OilCutVals.GetUpperBound(0)
        Dim BSWVals(n) As Double
        For i = 0 To n
            BSWVals(i) = 1 - OilCutVals(i)
        Next
        MovePointsOnBSWCumChart(CumVals, BSWVals, IndexOfPointBeingDragged)
    End Sub


    ''' <summary>
    ''' Core handler for ratio drags against cumulative oil. The new water cut sets the oil cut, GOR
    ''' is re-read from the current table, and a user setting decides whether oil rate or liquid
    ''' rate is held.
    ''' </summary>
    Friend Sub MovePointsOnBSWCumChart(CumVals() As Double, BSWVals() As Double, IndexOfPointBeingDragged As Integer)
        Dim i As Integer
        Dim n As Integer = CumVals.GetUpperBound(0)
        Dim NewOilRateVals(n) As Double
        Dim NewPgorVals(n) As Double
        Dim NewOilCutVals(n) As Double
        Dim MaxCumOilAvailable As Double = Parent.ParentAsSource.CumOilAtPredStart
        If CumVals(0) > MaxCumOilAvailable Then CumVals(0) = MaxCumOilAvailable
        For i = 0 To n
            ' Capping BSW at MaxWaterCut keeps oil cut at least 0.00001. A negative BSW would give
            ' an oil cut above 1, which the next line clamps.
            NewOilCutVals(i) = 1 - Min(BSWVals(i), MaxWaterCut)
            If NewOilCutVals(i) > 1 Then NewOilCutVals(i) = 1
            ' Holding oil rate lets liquid rate change implicitly, because SetUpFromArrays derives
            ' liquid as rate / oil cut. Otherwise the current liquid rate is kept and oil rate
            ' scales with the new cut; for example, liquid 500 with cut 0.2 gives oil 100.
            If MyFutureUserSettings.KeepOilRateFixedWhenAdjustingBSW Then
                NewOilRateVals(i) = OilRateFromOilCumulative(CumVals(i))
            Else
                NewOilRateVals(i) = NewOilCutVals(i) * LiquidRateFromCumulativeOil(CumVals(i))
            End If
            NewPgorVals(i) = PGORFromCumulativeOil(CumVals(i))
        Next
        SetUpFromArrays(CumVals, NewOilRateVals, NewOilCutVals, NewPgorVals)
    End Sub


    Friend Sub MoveWaterPointsOnRateTimeChart(OADates() As Double, RateVals() As Double, IndexOfPointBeingDragged As Integer)
    End Sub
    Friend Sub MoveLiquidPointsOnRateTimeChart(OADates() As Double, RateVals() As Double, IndexOfPointBeingDragged As Integer)
    End Sub
    ''' <summary>
    ''' Turns a drag on the gas rate-time chart into a GOR edit. Each date is mapped to cumulative
    ''' oil on the current table, GOR is set to the per-operating-day gas rate over the oil rate
    ''' there, and the GOR-cum handler rebuilds the table.
    ''' </summary>
    Friend Sub MoveGasPointsOnRateTimeChart(OADates() As Double, RateVals() As Double, IndexOfPointBeingDragged As Integer)
        Dim n As Integer = OADates.GetUpperBound(0)
        Dim IndexVariableVals(n) As Double
        Dim PGORvals(n) As Double
        Dim PredictionStartDate As Double = Parent.ParentMsEntity.ParentModel.StartDate.ToOADate
        ' For a well whose termination date is later than the model start, that termination date
        ' is used as the prediction start instead.
        If TypeOf Parent.ParentMsEntity Is Well AndAlso DirectCast(Parent.ParentAsScenarioEntity, WellProperties).TerminationDate > Parent.ParentMsEntity.ParentModel.StartDate Then PredictionStartDate = DirectCast(Parent.ParentAsScenarioEntity, WellProperties).TerminationDate.ToOADate
        ' These clamps keep the first point at or before the prediction start and the last point
        ' at least one day after it.
        If OADates(0) > PredictionStartDate Then OADates(0) = PredictionStartDate
        If OADates(n) <= PredictionStartDate Then OADates(n) = PredictionStartDate + 1
        ' With zero uptime no rate conversion is possible, so the drag is ignored.
        If Parent.Uptime = 0 Then Exit Sub
        ' Chart rates are divided by the parent's factor to get the per-operating-day rates the
        ' table stores.
        Dim FactorToConvertFromChartRateToOaRate = 1 / Parent.FactorToConvertFromOperatingDayRateToChartRate
        Dim OilRate As Double
        For i = 0 To n
            ' Non-positive, infinite or NaN rates are replaced by the 0.001 floor before use.
            If RateVals(i) <= MinimumRateForAdjTable Or Double.IsInfinity(RateVals(i)) Or Double.IsNaN(RateVals(i)) Then RateVals(i) = MinimumRateForAdjTable
            IndexVariableVals(i) = IndexVariableFromForecastOADate(OADates(i))
            ' A date that cannot be mapped onto the current table aborts the whole drag with
            ' nothing changed.
            If Double.IsNaN(IndexVariableVals(i)) Or Double.IsInfinity(IndexVariableVals(i)) Then
                Exit Sub
            End If
            OilRate = OilRateFromOilCumulative(IndexVariableVals(i))
            ' Example: a gas rate of 5000 per operating day over an oil rate of 100 gives a PGOR
            ' of 50.
            PGORvals(i) = FactorToConvertFromChartRateToOaRate * RateVals(i) / OilRate
        Next
        MovePointsOnGORCumOilChart(IndexVariableVals, PGORvals, IndexOfPointBeingDragged)
    End Sub

    ''' <summary>
    ''' Turns a drag on the oil rate-time chart into new cumulative positions. Cumulative oil is
    ''' known only at the prediction start, so the segment containing that date is rebuilt first and
    ''' anchored there. The loops then walk outward, subtracting segment volumes backwards and
    ''' adding them forwards. Segments whose ends did not move keep their current width; changed
    ''' ones are rebuilt from their rates and calendar length. The result goes to
    ''' MoveOilPointsOnRateCumChart together with the chart rates.
    ''' </summary>
    Friend Sub MoveOilPointsOnRateTimeChart(OADates() As Double, RateVals() As Double, IndexOfPointBeingDragged As Integer)
        Dim n As Integer = OADates.GetUpperBound(0)
        Dim NewOilCumVals(n) As Double
        Dim i, k As Integer
        Dim PointHasChanged(n) As Boolean
        Dim CumKnownAt As Double = Parent.PredictionStartDate.ToOADate
        If OADates(0) > CumKnownAt Then OADates(0) = CumKnownAt
        ' The clamps make sure some pair of points k, k+1 brackets the prediction start, which the
        ' anchor step below relies on.
        If OADates(n) <= CumKnownAt Then OADates(n) = CumKnownAt + 1

        Dim MaxCumRefFluidAvailable As Double = Parent.ParentAsSource.CumOilAtPredStart
        Dim FactorToConvertFromChartRateToOaRate, OpDaysPerYr, RateAtSegmentStart, RateAtSegmentEnd,
            CumulativeRefFluidOverSegment, CumulativeDifferentBetweenSegmentEndAndKnownAt As Double
        Dim TempSeg As TableSegment
        Dim CumulativeOilOverSegment As Double
        Dim xArr(n) As Double
        Dim Irate(n) As Double

        If Parent.Uptime = 0 Then Exit Sub
        FactorToConvertFromChartRateToOaRate = 1 / Parent.FactorToConvertFromOperatingDayRateToChartRate
        ' Operating days over a segment are Uptime times its calendar length in days.
        OpDaysPerYr = Parent.Uptime
        For i = 0 To n
            If RateVals(i) <= MinimumRateForAdjTable Or Double.IsInfinity(RateVals(i)) Or Double.IsNaN(RateVals(i)) Then RateVals(i) = MinimumRateForAdjTable
            xArr(i) = ForecastOADateFromTableIndexVariable(AdjPt_XValues(i))
            ' The table's current rate is put back into chart units so it can be compared with
            ' RateVals.
            Irate(i) = OilRateFromOilCumulative(AdjPt_XValues(i)) / FactorToConvertFromChartRateToOaRate
            ' A point counts as changed unless both its date and its chart rate are within
            ' tolerance 0.1 of where the table currently puts it.
            If IsWithinTolerance(OADates(i), xArr(i), 0.1) And IsWithinTolerance(RateVals(i), Irate(i), 0.1) Then
                PointHasChanged(i) = False
            Else
                PointHasChanged(i) = True
            End If
        Next
        ' The dragged point is always treated as changed, even if the move was tiny.
        PointHasChanged(IndexOfPointBeingDragged) = True
        ' k is the last point dated at or before the prediction start, so segment k to k+1
        ' contains it.
        k = FindIndexLessThanOrEqualToDoubleToLocateInOrderedArray(OADates, CumKnownAt, False)
        ' Anchor segment: cumulative at point k is the known cumulative at prediction start minus
        ' what the rebuilt segment produces before that date. Example: rates 100 falling to 80
        ' over 90 operating days hold 90 * (80 - 100) / ln(0.8) ≈ 8067. If the start is 36
        ' operating days in, the segment has produced about 3444 by then, so point k sits 3444
        ' below the known cumulative.
        If PointHasChanged(k) Or PointHasChanged(k + 1) Then
            RateAtSegmentStart = FactorToConvertFromChartRateToOaRate * RateVals(k)
            RateAtSegmentEnd = FactorToConvertFromChartRateToOaRate * RateVals(k + 1)
            CumulativeRefFluidOverSegment = OpDaysPerYr * (OADates(k + 1) - OADates(k))
            TempSeg = New TableSegment
            ' In liquid mode a user setting picks what is held. With BSW held, the current ratio
            ' of oil rate to liquid rate at each end is kept as the oil cut, and liquid is
            ' back-calculated from the new oil rate. Otherwise the current liquid rates are kept,
            ' and the oil cut becomes the new oil rate over that liquid.
            If IsLinearInLiquidRate Then
                If MyFutureUserSettings.KeepBSWfixedWhenAdjustingOilRate Then
                    Dim BSWatStart, BSWatEnd As Double
                    Dim LiquidAtStart, LiquidAtEnd As Double
                    BSWatStart = OilRateFromOADate(OADates(k)) / LiquidRateFromOADate(OADates(k))
                    BSWatEnd = OilRateFromOADate(OADates(k + 1)) / LiquidRateFromOADate(OADates(k + 1))
                    LiquidAtStart = RateAtSegmentStart / BSWatStart
                    LiquidAtEnd = RateAtSegmentEnd / BSWatEnd
                    TempSeg.SetUpFromOpDays_LinearInLiquidRate(CumulativeRefFluidOverSegment, LiquidAtStart, LiquidAtEnd, BSWatStart, BSWatEnd)
                Else
                    Dim LRate0 As Double = LiquidRateFromOADate(OADates(k))
                    Dim LRate1 As Double = LiquidRateFromOADate(OADates(k + 1))
                    Dim BSW0 As Double = RateAtSegmentStart / LRate0
                    Dim BSW1 As Double = RateAtSegmentEnd / LRate1
                    TempSeg.SetUpFromOpDays_LinearInLiquidRate(CumulativeRefFluidOverSegment, LRate0, LRate1, BSW0, BSW1)
                End If

            Else
                TempSeg.SetUpFromOpDays_LinearInRefFluidRate(CumulativeRefFluidOverSegment, RateAtSegmentStart, RateAtSegmentEnd)
            End If
            ' Operating days from point k to the prediction start.
            CumulativeDifferentBetweenSegmentEndAndKnownAt = OpDaysPerYr * (CumKnownAt - OADates(k))
            CumulativeOilOverSegment = TempSeg.RefFluidCumulativeFromOperatingDays(CumulativeDifferentBetweenSegmentEndAndKnownAt)
            NewOilCumVals(k) = MaxCumRefFluidAvailable - CumulativeOilOverSegment
            ' Point k+1 follows from the full volume of the rebuilt segment.
            NewOilCumVals(k + 1) = NewOilCumVals(k) + TempSeg.RefFluidCumOverInterval
        Else
            ' An unchanged anchor segment keeps its current positions.
            NewOilCumVals(k) = AdjPt_XValues(k)
            NewOilCumVals(k + 1) = AdjPt_XValues(k + 1)
        End If
        ' Walks backwards from the anchor. The first segment (i = 0) is always rebuilt from its
        ' rates, whether or not its ends moved.
        For i = k - 1 To 0 Step -1
            If PointHasChanged(i) Or PointHasChanged(i + 1) Or i = 0 Then
                RateAtSegmentStart = FactorToConvertFromChartRateToOaRate * RateVals(i)
                RateAtSegmentEnd = FactorToConvertFromChartRateToOaRate * RateVals(i + 1)
                CumulativeRefFluidOverSegment = OpDaysPerYr * (OADates(i + 1) - OADates(i))
                TempSeg = New TableSegment
                If IsLinearInLiquidRate Then
                    If MyFutureUserSettings.KeepBSWfixedWhenAdjustingOilRate Then
                        Dim BSWatStart, BSWatEnd As Double
                        Dim LiquidAtStart, LiquidAtEnd As Double
                        BSWatStart = OilRateFromOADate(OADates(i)) / LiquidRateFromOADate(OADates(i))
                        BSWatEnd = OilRateFromOADate(OADates(i + 1)) / LiquidRateFromOADate(OADates(i + 1))
                        LiquidAtStart = RateAtSegmentStart / BSWatStart
                        LiquidAtEnd = RateAtSegmentEnd / BSWatEnd

                        TempSeg.SetUpFromOpDays_LinearInLiquidRate(CumulativeRefFluidOverSegment, LiquidAtStart, LiquidAtEnd, BSWatStart, BSWatEnd)
                    Else
                        Dim LRate0 As Double = LiquidRateFromOADate(OADates(i))
                        Dim LRate1 As Double = LiquidRateFromOADate(OADates(i + 1))
                        Dim BSW0 As Double = RateAtSegmentStart / LRate0
                        Dim BSW1 As Double = RateAtSegmentEnd / LRate1
                        TempSeg.SetUpFromOpDays_LinearInLiquidRate(CumulativeRefFluidOverSegment, LRate0, LRate1, BSW0, BSW1)
                    End If

                Else
                    TempSeg.SetUpFromOpDays_LinearInRefFluidRate(CumulativeRefFluidOverSegment, RateAtSegmentStart, RateAtSegmentEnd)
                End If
                CumulativeOilOverSegment = TempSeg.RefFluidCumOverInterval
            Else
                ' An unchanged segment keeps its current cumulative width.
                CumulativeOilOverSegment = AdjPt_XValues(i + 1) - AdjPt_XValues(i)
            End If
            NewOilCumVals(i) = NewOilCumVals(i + 1) - CumulativeOilOverSegment
        Next
        ' Walks forwards past the anchor, adding each segment's volume to the previous point.
        For i = k + 2 To n
            If PointHasChanged(i - 1) Or PointHasChanged(i) Then
                RateAtSegmentStart = FactorToConvertFromChartRateToOaRate * RateVals(i - 1)
                RateAtSegmentEnd = FactorToConvertFromChartRateToOaRate * RateVals(i)
                CumulativeRefFluidOverSegment = OpDaysPerYr * (OADates(i) - OADates(i - 1))
                TempSeg = New TableSegment
                If IsLinearInLiquidRate Then
                    If MyFutureUserSettings.KeepBSWfixedWhenAdjustingOilRate Then
                        Dim BSWatStart, BSWatEnd As Double
                        Dim LiquidAtStart, LiquidAtEnd As Double
                        BSWatStart = OilRateFromOADate(OADates(i - 1)) / LiquidRateFromOADate(OADates(i - 1))
                        BSWatEnd = OilRateFromOADate(OADates(i)) / LiquidRateFromOADate(OADates(i))
                        LiquidAtStart = RateAtSegmentStart / BSWatStart
                        LiquidAtEnd = RateAtSegmentEnd / BSWatEnd

                        TempSeg.SetUpFromOpDays_LinearInLiquidRate(CumulativeRefFluidOverSegment, LiquidAtStart, LiquidAtEnd, BSWatStart, BSWatEnd)
                    Else
                        Dim LRate0 As Double = LiquidRateFromOADate(OADates(i - 1))
                        Dim LRate1 As Double = LiquidRateFromOADate(OADates(i))
                        Dim BSW0 As Double = RateAtSegmentStart / LRate0
                        Dim BSW1 As Double = RateAtSegmentEnd / LRate1
                        TempSeg.SetUpFromOpDays_LinearInLiquidRate(CumulativeRefFluidOverSegment, LRate0, LRate1, BSW0, BSW1)
                    End If

                Else
                    TempSeg.SetUpFromOpDays_LinearInRefFluidRate(CumulativeRefFluidOverSegment, RateAtSegmentStart, RateAtSegmentEnd)
                End If
                CumulativeOilOverSegment = TempSeg.RefFluidCumOverInterval
            Else
                CumulativeOilOverSegment = AdjPt_XValues(i) - AdjPt_XValues(i - 1)
            End If
            NewOilCumVals(i) = NewOilCumVals(i - 1) + CumulativeOilOverSegment
        Next
        'Only move the points on the Cum Oil chart if resultant OIL CUM VALS have no NaN or Infinity.
        '(which is possible then a user is trying to drag a sloped segment up to a high rate).
        For i = 0 To n
            If Double.IsNaN(NewOilCumVals(i)) Or Double.IsInfinity(NewOilCumVals(i)) Then Exit Sub
        Next
        ' RateVals are still in chart units, already floored; the next handler converts them.
        MoveOilPointsOnRateCumChart(NewOilCumVals, RateVals, IndexOfPointBeingDragged)
    End Sub

    ''' <summary>
    ''' Uses the same anchoring walk as the oil handler, but anchors at cumulative injected gas or
    ''' water at prediction start. Segments are always linear in injection rate here, because there
    ''' is no oil cut to hold.
    ''' </summary>
    Friend Sub MoveInjectionPointsOnRateTimeChart(OADates() As Double, RateVals() As Double, IndexOfPointBeingDragged As Integer)
        Dim n As Integer = OADates.GetUpperBound(0)
        Dim NewOilCumVals(n) As Double
        Dim i, k As Integer
        Dim PointHasChanged(n) As Boolean
        Dim CumKnownAt As Double = Parent.PredictionStartDate.ToOADate
        If OADates(0) > CumKnownAt Then OADates(0) = CumKnownAt
        If OADates(n) <= CumKnownAt Then OADates(n) = CumKnownAt + 1
        Dim InjCumAtStartOfPlan As Double
        ' Gas-injection networks anchor on injected gas; every other network type here anchors on
        ' injected water.
        If Parent.NetworkType = Network.NetworkTypeList.ftGasInjection Then
            InjCumAtStartOfPlan = Parent.ParentAsSource.CumGasInjAtPredStart
        Else
            InjCumAtStartOfPlan = Parent.ParentAsSource.CumWaterInjAtPredStart
        End If

        Dim FactorToConvertFromChartRateToOaRate, OpDaysPerYr, RateAtSegmentStart, RateAtSegmentEnd,
            CumulativeRefFluidOverSegment, CumulativeDifferentBetweenSegmentEndAndKnownAt As Double
        Dim TempSeg As TableSegment
        Dim CumulativeOilOverSegment As Double
        Dim xArr(n) As Double
        Dim Irate(n) As Double

        If Parent.Uptime = 0 Then Exit Sub
        FactorToConvertFromChartRateToOaRate = 1 / Parent.FactorToConvertFromOperatingDayRateToChartRate
        OpDaysPerYr = Parent.Uptime

        For i = 0 To n
            If RateVals(i) <= MinimumRateForAdjTable Or Double.IsInfinity(RateVals(i)) Or Double.IsNaN(RateVals(i)) Then RateVals(i) = MinimumRateForAdjTable
            xArr(i) = ForecastOADateFromTableIndexVariable(AdjPt_XValues(i))
            ' InjRateFromInjCumulative interpolates the stored reference rate without checking the
            ' network type.
            Irate(i) = InjRateFromInjCumulative(AdjPt_XValues(i)) / FactorToConvertFromChartRateToOaRate
            If IsWithinTolerance(OADates(i), xArr(i), 0.1) And IsWithinTolerance(RateVals(i), Irate(i), 0.1) Then
                PointHasChanged(i) = False
            Else
                PointHasChanged(i) = True
            End If
        Next
        PointHasChanged(IndexOfPointBeingDragged) = True
        k = FindIndexLessThanOrEqualToDoubleToLocateInOrderedArray(OADates, CumKnownAt, False)
        If PointHasChanged(k) Or PointHasChanged(k + 1) Then
            RateAtSegmentStart = FactorToConvertFromChartRateToOaRate * RateVals(k)
            RateAtSegmentEnd = FactorToConvertFromChartRateToOaRate * RateVals(k + 1)
            CumulativeRefFluidOverSegment = OpDaysPerYr * (OADates(k + 1) - OADates(k))
            TempSeg = New TableSegment
            TempSeg.SetUpFromOpDays_LinearInRefFluidRate(CumulativeRefFluidOverSegment, RateAtSegmentStart, RateAtSegmentEnd)
            CumulativeDifferentBetweenSegmentEndAndKnownAt = OpDaysPerYr * (CumKnownAt - OADates(k))
            CumulativeOilOverSegment = TempSeg.RefFluidCumulativeFromOperatingDays(CumulativeDifferentBetweenSegmentEndAndKnownAt)
            ' Cumulative at point k is the injection total at prediction start minus what was
            ' injected between point k's date and the prediction start.
            NewOilCumVals(k) = InjCumAtStartOfPlan - CumulativeOilOverSegment
            NewOilCumVals(k + 1) = NewOilCumVals(k) + TempSeg.RefFluidCumOverInterval
        Else
            NewOilCumVals(k) = AdjPt_XValues(k)
            NewOilCumVals(k + 1) = AdjPt_XValues(k + 1)
        End If
        For i = k - 1 To 0 Step -1
            If PointHasChanged(i) Or PointHasChanged(i + 1) Or i = 0 Then
                RateAtSegmentStart = FactorToConvertFromChartRateToOaRate * RateVals(i)
                RateAtSegmentEnd = FactorToConvertFromChartRateToOaRate * RateVals(i + 1)
                CumulativeRefFluidOverSegment = OpDaysPerYr * (OADates(i + 1) - OADates(i))
                TempSeg = New TableSegment
                TempSeg.SetUpFromOpDays_LinearInRefFluidRate(CumulativeRefFluidOverSegment, RateAtSegmentStart, RateAtSegmentEnd)
                CumulativeOilOverSegment = TempSeg.RefFluidCumOverInterval
            Else
                CumulativeOilOverSegment = AdjPt_XValues(i + 1) - AdjPt_XValues(i)
            End If
            NewOilCumVals(i) = NewOilCumVals(i + 1) - CumulativeOilOverSegment
        Next
        For i = k + 2 To n
            If PointHasChanged(i - 1) Or PointHasChanged(i) Then
                RateAtSegmentStart = FactorToConvertFromChartRateToOaRate * RateVals(i - 1)
                RateAtSegmentEnd = FactorToConvertFromChartRateToOaRate * RateVals(i)
                CumulativeRefFluidOverSegment = OpDaysPerYr * (OADates(i) - OADates(i - 1))
                TempSeg = New TableSegment
                TempSeg.SetUpFromOpDays_LinearInRefFluidRate(CumulativeRefFluidOverSegment, RateAtSegmentStart, RateAtSegmentEnd)
                CumulativeOilOverSegment = TempSeg.RefFluidCumOverInterval
            Else
                CumulativeOilOverSegment = AdjPt_XValues(i) - AdjPt_XValues(i - 1)
            End If
            NewOilCumVals(i) = NewOilCumVals(i - 1) + CumulativeOilOverSegment
        Next
        'Only move the points on the Cum Oil chart if resultant OIL CUM VALS have no NaN or Infinity.
        '(which is possible then a user is trying to drag a sloped segment up to a high rate).
        For i = 0 To n
            If Double.IsNaN(NewOilCumVals(i)) Or Double.IsInfinity(NewOilCumVals(i)) Then Exit Sub
        Next
        MoveInjectionPointsOnRateCumChart(NewOilCumVals, RateVals, IndexOfPointBeingDragged)
    End Sub

    ''' <summary>
    ''' Handles a drag of oil rate against cumulative oil. GOR is always re-read from the current
    ''' table. A user setting decides whether oil cut is held, with liquid then following as rate /
    ''' cut, or whether liquid rate is held.
    ''' </summary>
    Friend Sub MoveOilPointsOnRateCumChart(CumVals() As Double, RateVals() As Double, IndexOfPointBeingDragged As Integer)
        Dim n As Integer = CumVals.GetUpperBound(0)
        Dim PGORvals(n) As Double
        Dim NewOilCutVals(n) As Double
        Dim NewOilRateVals(n) As Double
        Dim i As Integer
        Dim TempLiquidRate As Double
        Dim MaxCumOilAvailable As Double = Parent.ParentAsSource.CumOilAtPredStart
        If CumVals(0) > MaxCumOilAvailable Then CumVals(0) = MaxCumOilAvailable
        For i = 0 To n
            ' Chart rate becomes a per-operating-day rate, then is floored at 0.001.
            NewOilRateVals(i) = RateVals(i) / Parent.FactorToConvertFromOperatingDayRateToChartRate
            If NewOilRateVals(i) <= MinimumRateForAdjTable Then NewOilRateVals(i) = MinimumRateForAdjTable
            PGORvals(i) = PGORFromCumulativeOil(CumVals(i))
            If MyFutureUserSettings.KeepBSWfixedWhenAdjustingOilRate Then
                NewOilCutVals(i) = OilCutFromCumulative(CumVals(i))
            Else
                TempLiquidRate = LiquidRateFromCumulativeOil(CumVals(i))
                ' Liquid is raised to at least the new oil rate so that oil cut cannot exceed 1.
                ' Example: liquid 200 with new oil 50 gives a cut of 0.25; new oil 250 lifts
                ' liquid to 250 and the cut to 1.
                If TempLiquidRate < NewOilRateVals(i) Then TempLiquidRate = NewOilRateVals(i)
                NewOilCutVals(i) = NewOilRateVals(i) / TempLiquidRate
            End If

        Next
        SetUpFromArrays(CumVals, NewOilRateVals, NewOilCutVals, PGORvals)
    End Sub
    ''' <summary>
    ''' Injection drags need only rates. Oil cut and PGOR are both passed as the zero array;
    ''' SetUpFromArrays raises the oil cut to its minimum and leaves PGOR at zero, and liquid rate
    ''' then equals the injection rate.
    ''' </summary>
    Friend Sub MoveInjectionPointsOnRateCumChart(CumVals() As Double, InjectionRateVals() As Double, IndexOfPointBeingDragged As Integer)
        Dim n As Integer = CumVals.GetUpperBound(0)
        Dim NewOilCutVals(n) As Double
        Dim NewLiquidRateVals(n) As Double
        Dim i As Integer
        Dim InjCumAtStartOfPlan As Double
        If Parent.NetworkType = Network.NetworkTypeList.ftGasInjection Then
            InjCumAtStartOfPlan = Parent.ParentAsSource.CumGasInjAtPredStart
        Else
            InjCumAtStartOfPlan = Parent.ParentAsSource.CumWaterInjAtPredStart
        End If
        ' The first point is clamped to the injected cumulative at prediction start, gas or water
        ' according to network type.
        If CumVals(0) > InjCumAtStartOfPlan Then CumVals(0) = InjCumAtStartOfPlan
        For i = 0 To n
            NewLiquidRateVals(i) = InjectionRateVals(i) / Parent.FactorToConvertFromOperatingDayRateToChartRate
            If NewLiquidRateVals(i) <= MinimumRateForAdjTable Then NewLiquidRateVals(i) = MinimumRateForAdjTable
            NewOilCutVals(i) = 0
        Next
        SetUpFromArrays(CumVals, NewLiquidRateVals, NewOilCutVals, NewOilCutVals)
    End Sub

    ''' <summary>
    ''' Handles a drag of liquid rate against cumulative oil; chart values are converted to
    ''' per-operating-day rates inside the loop.
    ''' </summary>
    Friend Sub MoveLiquidPointsOnRateCumChart(CumVals() As Double, LiquidRateVals() As Double, IndexOfPointBeingDragged As Integer)
        Dim n As Integer = CumVals.GetUpperBound(0)
        Dim NewOilRateVals(n) As Double
        Dim PGORvals(n) As Double
        Dim NewOilCutVals(n) As Double
        Dim FactorToConvertFromChartRateToOaRate As Double
        Dim i As Integer
        Dim MaxCumOilAvailable As Double = Parent.ParentAsSource.CumOilAtPredStart
        If CumVals(0) > MaxCumOilAvailable Then CumVals(0) = MaxCumOilAvailable
        FactorToConvertFromChartRateToOaRate = 1 / Parent.FactorToConvertFromOperatingDayRateToChartRate
        For i = 0 To n
            ' The floor is applied to the chart value before conversion, and the caller's array is
            ' changed in place.
            If LiquidRateVals(i) < MinimumRateForAdjTable Then LiquidRateVals(i) = MinimumRateForAdjTable
            PGORvals(i) = PGORFromCumulativeOil(CumVals(i))
            ' Holding water cut makes oil rate scale with liquid. Otherwise the current oil rate
            ' is kept, capped at the new liquid so oil cut stays at most 1. Example: liquid 100
            ' with a current oil rate of 120 gives oil 100 and cut 1; a current oil rate of 40
            ' gives cut 0.4.
            If MyFutureUserSettings.KeepBSWfixedWhenAdjustingLiquidRate Then
                NewOilCutVals(i) = OilCutFromCumulative(CumVals(i))
                NewOilRateVals(i) = NewOilCutVals(i) * FactorToConvertFromChartRateToOaRate * LiquidRateVals(i)
            Else
                Dim variableOilRate As Double = FactorToConvertFromChartRateToOaRate * LiquidRateVals(i)
                NewOilRateVals(i) = OilRateFromOilCumulative(CumVals(i))
                If NewOilRateVals(i) > variableOilRate Then NewOilRateVals(i) = variableOilRate
                NewOilCutVals(i) = NewOilRateVals(i) / variableOilRate
            End If
        Next
        SetUpFromArrays(CumVals, NewOilRateVals, NewOilCutVals, PGORvals)
    End Sub


    ''' <summary>
    ''' Builds the insertion template for the AdjustableTables table. Run and entity name are text,
    ''' followed by X and the per-unit-X derivatives of date, oil, gas, water and lift gas, all
    ''' initially unset.
    ''' </summary>
    Friend Shared Function GetSqlInsertion(ForDatabase As FUTUREDatabase) As SqlInsertion
        'Run (string) Name (string) X dOADate_dX dOil_dX dGas_dX dWater_dX dLiftGas_dX
        Dim sql As SqlInsertion
        sql = New SqlInsertion(ForDatabase)
        sql.TableName = "AdjustableTables"
        sql.AddField("Run", Nothing, FutureDataType.ftString)
        sql.AddField("Name", Nothing, FutureDataType.ftString)
        sql.AddField("X", Nothing, FutureDataType.ftdouble)
        sql.AddField("dOADate_dX", Nothing, FutureDataType.ftdouble)
        sql.AddField("dOil_dX", Nothing, FutureDataType.ftdouble)
        sql.AddField("dGas_dX", Nothing, FutureDataType.ftdouble)
        sql.AddField("dWater_dX", Nothing, FutureDataType.ftdouble)
        sql.AddField("dLiftGas_dX", Nothing, FutureDataType.ftdouble)
        GetSqlInsertion = sql
    End Function

    ''' <summary>
    ''' Writes one row per point through the database's adjustable-table insertion, keyed by run ID
    ''' and entity name.
    ''' </summary>
    Friend Sub WritePropertiesToDatabaseIfAdjustable(Database As FUTUREDatabase, RunID As String)
        'Run (string) Name (string) X dOADate_dX dOil_dX dGas_dX dWater_dX dLiftGas_dX
        Dim sql As SqlInsertion
        sql = New SqlInsertion(Database)
        With Database.SqlInsertionForAdjustableTables
            .ChangeValue("Run", RunID)
            .ChangeValue("Name", Parent.ParentMsEntity.Name)
            For i = 0 To Me.NumberOfAdjustablePoints - 1
                Dim x As Double = AdjPt_XValues(i)
                Dim xDecreasing As Boolean = False
                If i > 0 AndAlso AdjPt_XValues(i) <= AdjPt_XValues(i - 1) Then
                    xDecreasing = True
                End If

                'Only write the point to the database if its index variable is not decreasing. This is needed because the user can do a CumOil move on the chart
                'which leads to the points not being equally spaced or ordered on CumOil. Because of this, when a Cum Oil move is done, two points could be left with the 
                'same CumOil value
                If xDecreasing = False Then
                    .ChangeValue("X", x)
                    ' Operating days per unit of index variable, the reciprocal of the rate; rates
                    ' are floored at 0.001, so this is at most 1000.
                    .ChangeValue("dOADate_dX", 1 / AdjPt_RefFluidRate(i))
                    Select Case Parent.NetworkType
                        Case Network.NetworkTypeList.ftGasInjection
                            .ChangeValue("dGas_dX", 1.0)
                        Case Network.NetworkTypeList.ftWaterInjection
                            .ChangeValue("dWater_dX", 1.0)
                        Case Network.NetworkTypeList.ftProduction
                            .ChangeValue("dOil_dX", 1.0)
                            .ChangeValue("dGas_dX", AdjPt_PGOR(i))
                            ' Water per unit oil is WOR = 1 / oilcut - 1, capped at
                            ' MaxWORforAdjTable. Example: oil cut 0.25 gives 3.
                            Dim WOR As Double = Min((1 / AdjPt_OilCut(i) - 1), MaxWORforAdjTable)
                            .ChangeValue("dWater_dX", WOR)
                    End Select
                    .SubmitCurrentValuesToGroup()
                End If

            Next
        End With
    End Sub

    ''' <summary>
    ''' Loads the table from the scenario's in-memory rows when reading the active delta run (never
    ''' the undo database), or otherwise by querying the given database ordered by X. It then
    ''' rebuilds through SetUpFromArraysIndX. If no rows match, it raises an ApplicationException
    ''' naming the entity and the database address.
    ''' </summary>
    Friend Sub ReadAdjustableTableFromDatabase(DatabaseToRead As FUTUREDatabase, RunID As String)
        'Run (string) Name (string) X dOADate_dX dOil_dX dGas_dX dWater_dX dLiftGas_dX
        Dim ThereIsNotATable As Boolean = False, dt As DataTable, DeltaRows() As DataRow, ReadFromDelta As Boolean
        Dim DeltaTables As Scenario = Parent.ParentAsScenarioEntity.ParentScenario
        If DatabaseToRead IsNot FutureApp.DBForUndoChanges _
            AndAlso (DeltaTables.DataTableOfAllAdjustableTables IsNot Nothing) _
            AndAlso (DeltaTables.Delta IsNot Nothing) _
            AndAlso RunID = DeltaTables.Delta.ID Then

            ReadFromDelta = True
        Else
            ReadFromDelta = False
        End If

        If ReadFromDelta Then
            ' Single quotes in the name are doubled so the filter stays one string literal. Rows
            ' chosen this way keep their stored order, and SetUpFromArraysIndX throws if X
            ' decreases.
            DeltaRows = DeltaTables.DataTableOfAllAdjustableTables.Select("Name = '" & Replace(Parent.ParentMsEntity.Name, "'", "''") & "'")
            If DeltaRows.Count > 0 Then
                'Creates a temp datatable with the selected rows
                dt = DeltaRows.CopyToDataTable
            Else
                ThereIsNotATable = True
            End If
        Else
            Dim sql As String

            ' The same quote doubling is applied to both the run ID and the name; ORDER BY X gives
            ' SetUpFromArraysIndX rows in increasing X.
            sql = "SELECT * FROM AdjustableTables WHERE Run = '" & Replace(RunID, "'", "''") & "' AND Name = '" & Replace(Parent.ParentMsEntity.Name, "'", "''") & "' ORDER BY X"
            dt = DatabaseToRead.OpenDataTable(sql, Nothing)
            If dt.Rows.Count = 0 Then ThereIsNotATable = True
        End If

        If (ThereIsNotATable = False) Then
            Dim n As Integer = dt.Rows.Count - 1
            Dim x(n) As Double
            Dim Ioil(n) As Double
            Dim Igas(n) As Double
            Dim Iwater(n) As Double
            Dim IOpDays(n) As Double
            For i = 0 To n
                ' Missing values become 0. A missing dOADate_dX therefore makes
                ' SetUpFromArraysIndX reject the table as having infinite rates.
                x(i) = RemoveDBNulls(dt.Rows(i).Item("X"), 0)
                Ioil(i) = RemoveDBNulls(dt.Rows(i).Item("dOil_dX"), 0)
                Igas(i) = RemoveDBNulls(dt.Rows(i).Item("dGas_dX"), 0)
                Iwater(i) = RemoveDBNulls(dt.Rows(i).Item("dWater_dX"), 0)
                IOpDays(i) = RemoveDBNulls(dt.Rows(i).Item("dOADate_dX"), 0)
            Next
            ' Argument order is X, oil, water, gas, days, which matches the SetUpFromArraysIndX
            ' signature.
            SetUpFromArraysIndX(x, Ioil, Iwater, Igas, IOpDays)
        Else
            Throw New System.ApplicationException(Parent.ParentMsEntity.Name & " - unable to read adjustable table from " & DatabaseToRead.Address)
        End If

    End Sub

    ''' <summary>
    ''' Builds a five-point starter table that begins at the current cumulative for the network
    ''' type.
    ''' </summary>
    Friend Sub CreateDefaultAdjustableTable()
        Dim x(4) As Double
        Dim Ioil(4) As Double
        Dim Iwater(4) As Double
        Dim PGOR(4) As Double
        Dim IOpDays(4) As Double
        Dim ILiftGas(4) As Double
        Dim WCi, InjectionRateAtStart As Double
        Dim i As Integer
        Dim IntegratedXsincePred As Double
        If Parent.NetworkType = Network.NetworkTypeList.ftProduction Then
            ' Production points are 200000 apart from cumulative oil at prediction start. Water
            ' cut rises 0, 0.2 ... 0.8, giving dWater 0, 0.25, 0.667, 1.5, 4. Oil rate = 1 /
            ' IOpDays = 10000 * (1 - WCi), so it runs from 10000 down to 2000 while liquid rate
            ' stays at 10000.
            IntegratedXsincePred = Parent.ParentAsSource.CumOilAtPredStart
            For i = 0 To 4
                x(i) = i * 200000.0# + IntegratedXsincePred
                Ioil(i) = 1
                ' Passed as dGas_dx; since dOil_dx is 1, this becomes a PGOR of 0.5.
                PGOR(i) = 0.5
                WCi = i * 0.2
                Iwater(i) = WCi / (1 - WCi)
                ILiftGas(i) = 0
                IOpDays(i) = 0.0001 / (1 - WCi)
            Next
        Else
            If Parent.NetworkType = Network.NetworkTypeList.ftGasInjection Then
                IntegratedXsincePred = Parent.ParentAsSource.CumGasInjAtPredStart
            Else
                IntegratedXsincePred = Parent.ParentAsSource.CumWaterInjAtPredStart
            End If
            For i = 0 To 4
                ' Injection points are 2000000 apart, and injection rate falls from 10000 to 2000
                ' in steps of 2000.
                x(i) = i * 2000000.0# + IntegratedXsincePred
                Ioil(i) = 0
                ' dGas = 1 makes gas the reference fluid for gas injection, and dWater = 1 does
                ' the same for water injection.
                If Parent.NetworkType = Network.NetworkTypeList.ftGasInjection Then
                    PGOR(i) = 1
                    Iwater(i) = 0
                Else
                    PGOR(i) = 0
                    Iwater(i) = 1
                End If
                ILiftGas(i) = 0
                InjectionRateAtStart = 10000 - 2000 * i
                IOpDays(i) = 1 / InjectionRateAtStart
            Next
        End If

        SetUpFromArraysIndX(x, Ioil, Iwater, PGOR, IOpDays)
    End Sub

    ''' <summary>
    ''' Converts per-unit-X derivatives, as stored in the database, into point arrays and hands them
    ''' to SetUpFromArrays. The count is set first through NumberOfAdjustablePoints, which throws
    ''' outside 2 to 100 points. dWater_dx and dOpDays_dx may be capped in place, which changes the
    ''' caller's arrays.
    ''' </summary>
    Friend Sub SetUpFromArraysIndX(x() As Double, dOil_dx() As Double, dWater_dx() As Double, dGas_dx() As Double, dOpDays_dx() As Double)
        Dim n As Integer = x.GetUpperBound(0)
        Dim OilCut(n) As Double
        Dim PGOR(n) As Double
        Dim RefFluidRate(n) As Double
        Dim TempRateA As Double
        Dim i As Integer
        Dim MaxRateForAdjTab As Double = 1000 ' m3/d
        ' Assigning a different count first resamples the existing table to the new size;
        ' SetUpFromArrays below then overwrites those values.
        NumberOfAdjustablePoints = n + 1
        For i = 0 To n
            ' Zero or negative days per unit X would mean an infinite or negative rate.
            If dOpDays_dx(i) <= 0 Then Throw New ApplicationException(Parent.ParentMsEntity.Name & " - infinite rates in adjustable table")
            If i > 0 Then
                ' Equal X values pass this check but fail the strictly increasing check in
                ' SetUpFromArrays.
                If x(i) < x(i - 1) Then
                    Throw New ApplicationException(Parent.ParentMsEntity.Name & " - adjustable table x variable cannot be decreasing")
                End If
            End If
            If dWater_dx(i) > MaxWORforAdjTable Then dWater_dx(i) = MaxWORforAdjTable
            ' Capping days per unit X at 1000 floors the reference rate, so dOil 1 gives at least
            ' 0.001.
            If dOpDays_dx(i) > MaxRateForAdjTab Then dOpDays_dx(i) = MaxRateForAdjTab
            ' Oil cut is dOil / (dOil + dWater), so 1 and 3 give 0.25. With neither oil nor water
            ' the cut defaults to 1.
            TempRateA = dOil_dx(i) + dWater_dx(i)
            If TempRateA > 0 Then
                OilCut(i) = dOil_dx(i) / TempRateA
            Else
                OilCut(i) = 1
            End If
            ' PGOR is gas per unit oil, and it is zero when there is no oil, as in injection
            ' tables.
            If dOil_dx(i) > 0 Then
                PGOR(i) = dGas_dx(i) / dOil_dx(i)
            Else
                PGOR(i) = 0
            End If
            ' The reference rate is the network's own fluid per unit X divided by days per unit X.
            ' Any other network type leaves it at 0, which SetUpFromArrays floors to 0.001.
            Select Case Parent.NetworkType
                Case Network.NetworkTypeList.ftProduction
                    RefFluidRate(i) = dOil_dx(i) / dOpDays_dx(i)
                Case Network.NetworkTypeList.ftGasInjection
                    RefFluidRate(i) = dGas_dx(i) / dOpDays_dx(i)
                Case Network.NetworkTypeList.ftWaterInjection
                    RefFluidRate(i) = dWater_dx(i) / dOpDays_dx(i)
            End Select
        Next
        SetUpFromArrays(x, RefFluidRate, OilCut, PGOR)
    End Sub

    ''' <summary>
    ''' Re-applies the stored arrays, rebuilding liquid rates, segments and running totals after the
    ''' arrays were edited directly.
    ''' </summary>
    Friend Sub RereadArrays()
        SetUpFromArrays(AdjPt_XValues, AdjPt_RefFluidRate, AdjPt_OilCut, AdjPt_PGOR)
    End Sub


    ''' <summary>
    ''' Fits index value as a function of the given operating days and sets each point's rate to the
    ''' slope dX/dOpDays there. Returns False with nothing changed when the table is linear in
    ''' liquid. Only the rate array is written; segments and running totals still reflect the old
    ''' rates until SetUpFromArrays runs again, for example through RereadArrays.
    ''' </summary>
    Friend Function AdjustRatesToHonourOperatingDays(OpDays() As Double) As Boolean
        Dim i As Integer
        Dim f As xyFunction
        If OpDays.GetUpperBound(0) <> Me.NumberOfAdjustablePoints - 1 Then
            Throw New ApplicationException("Operating days array must have the same number of points as the adjustable table")
        End If
        If IsLinearInLiquidRate Then Return False
        f = New xyFunction
        Call f.LoadData(OpDays, AdjPt_XValues)
        For i = 0 To Me.NumberOfAdjustablePoints - 1
            AdjPt_RefFluidRate(i) = f.dF_Quadratic(OpDays(i))
        Next
        Return True
    End Function


    ''' <summary>
    ''' The single place where point data is validated and stored. x must be strictly increasing
    ''' over NumberOfAdjustablePoints entries, and every input array needs at least that many
    ''' entries. Each slot is read before it is written, so callers such as RereadArrays may pass
    ''' the AdjPt_ arrays themselves.
    ''' </summary>
    Friend Sub SetUpFromArrays(x() As Double, RefFluidRate() As Double, OilCut() As Double, PGOR() As Double)
        Dim i As Integer
        Dim S As TableSegment

        ' Checked before anything is written, so rejected input leaves the table unchanged.
        For i = 1 To NumberOfAdjustablePoints - 1
            If x(i) <= x(i - 1) Then
                Throw New ApplicationException("Adjustable points must be increasing")
            End If
        Next

        For i = 0 To NumberOfAdjustablePoints - 1
            AdjPt_XValues(i) = x(i)
            AdjPt_RefFluidRate(i) = Max(RefFluidRate(i), MinimumRateForAdjTable)
            ' Example: an oil cut of 0 is stored as 0.00001, and 1.2 is stored as 1.
            AdjPt_OilCut(i) = ApplyLowerAndUpperBounds(OilCut(i), 1 - MaxWaterCut, 1)
            AdjPt_PGOR(i) = Max(PGOR(i), 0.0)
            If Parent.NetworkType = Network.NetworkTypeList.ftProduction Then
                AdjPt_LiquidRate(i) = AdjPt_RefFluidRate(i) / AdjPt_OilCut(i)
            Else
                AdjPt_LiquidRate(i) = AdjPt_RefFluidRate(i)
            End If

        Next
        ' Segments must be rebuilt only after all points are stored, because each new TableSegment
        ' reads the point arrays, appends itself and takes its number from the list count.
        Segments.Clear()
        AdjPt_OpDaysFromTableStart(0) = 0
        AdjPt_CumProdGasFromTableStart(0) = 0
        For i = 0 To NumberOfAdjustablePoints - 2
            S = New TableSegment(Me)
            ' Accumulating segment totals gives cumulative operating days and produced gas from
            ' the first point to each point.
            AdjPt_OpDaysFromTableStart(i + 1) = AdjPt_OpDaysFromTableStart(i) + S.TotalOpDays
            AdjPt_CumProdGasFromTableStart(i + 1) = AdjPt_CumProdGasFromTableStart(i) + S.TotalProdGas
        Next

    End Sub

    Public ReadOnly Property CumProdGasAtTableStart As Double
        Get
            ' Produced gas at the first point: gas known at prediction start minus gas produced
            ' from the first point to the start value. The result is NaN when the start value lies
            ' outside the X range.
            Return Parent.ParentAsSource.CumProdGasAtPredStart - CumProdGasSinceTableStartFromIndexVariable(StartValue)
        End Get
    End Property

    ''' <summary>
    ''' Zero or negative: minus the operating days from the first point to the start value. For
    ''' example, it is -150 when the prediction start is 150 operating days after the first point,
    ''' and 0 when the table starts after the start value.
    ''' </summary>
    Public ReadOnly Property OpDaysAtTableStart As Double
        Get
            If StartValue >= AdjPt_XValues(0) Then
                Return 0 - OperatingDaysSinceTableStartFromIndexVariable(StartValue)
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Changing the count resamples the current table at equal spacing over the same X range.
    ''' Example: 5 points over 0..800000 become 3 points at 0, 400000 and 800000, interpolating rate
    ''' and, for production, oil cut and PGOR.
    ''' </summary>
    Public Property NumberOfAdjustablePoints As Integer
        Get
            Return m_NumberOfAdjustablePoints
        End Get
        Set(value As Integer)
            If value < MinNumberOfPoints Or value > MaxNumberOfPoints Then
                Throw New ApplicationException(Parent.ParentMsEntity.Name & " - The number of points on its adjustable table must be between " &
                                               MinNumberOfPoints.ToString & " and " & MaxNumberOfPoints.ToString & " (inclusive)")
            End If
            If value <> m_NumberOfAdjustablePoints Then
                ' New values are computed from the current table before ReDim discards the old
                ' arrays.
                Dim n As Integer = value - 1
                Dim NewXvals(n) As Double
                Dim NewRates(n) As Double
                Dim NewOilCuts(n) As Double
                Dim NewPGORs(n) As Double
                Dim Spacing As Double = (AdjPt_XValues(m_NumberOfAdjustablePoints - 1) - AdjPt_XValues(0)) / n
                For i = 0 To n
                    NewXvals(i) = AdjPt_XValues(0) + i * Spacing
                    NewRates(i) = AdjTab_ReferenceFluidRate(NewXvals(i))
                    ' Injection tables leave oil cut and PGOR at zero, and SetUpFromArrays then
                    ' applies its floors.
                    If Parent.NetworkType = Network.NetworkTypeList.ftProduction Then
                        NewOilCuts(i) = OilCutFromCumulative(NewXvals(i))
                        NewPGORs(i) = PGORFromCumulativeOil(NewXvals(i))
                    End If
                Next
                ReDim AdjPt_XValues(n)
                ReDim AdjPt_RefFluidRate(n)
                ReDim AdjPt_OilCut(n)
                ReDim AdjPt_PGOR(n)
                ReDim AdjPt_LiquidRate(n)
                ReDim AdjPt_OpDaysFromTableStart(n)
                ReDim AdjPt_CumProdGasFromTableStart(n)
                ' The count must be updated before SetUpFromArrays, which loops over it.
                m_NumberOfAdjustablePoints = value
                SetUpFromArrays(NewXvals, NewRates, NewOilCuts, NewPGORs)
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property IndexVariableLowerBound As Double
        Get
            Return AdjPt_XValues(0)
        End Get
    End Property

    Public Overrides ReadOnly Property IndexVariableUpperBound As Double
        Get
            Return AdjPt_XValues(NumberOfAdjustablePoints - 1)
        End Get
    End Property

    ''' <summary>
    ''' Setting the count first sizes the other table's arrays, then SetUpFromArrays overwrites its
    ''' resampled values with this table's points. DirectCast throws if the target is not an
    ''' AdjustableTable.
    ''' </summary>
    Public Overrides Sub CopySettingsTo(AnotherTableModel As TableModel)
        Dim OtherTable As AdjustableTable = DirectCast(AnotherTableModel, AdjustableTable)
        OtherTable.NumberOfAdjustablePoints = NumberOfAdjustablePoints
        OtherTable.SetUpFromArrays(AdjPt_XValues, AdjPt_RefFluidRate, AdjPt_OilCut, AdjPt_PGOR)
    End Sub

    ''' <summary>
    ''' Returns 0 for a date-indexed table. For an oil-indexed table with
    ''' LinearInterpolationInLiquidRate set, liquid rate and oil cut are interpolated separately and
    ''' multiplied, so the rate is quadratic between points.
    ''' </summary>
    Friend Function AdjTab_ReferenceFluidRate(ValOfIndexVariable As Double) As Double
        Dim RetVal As Double
        If IndexVariable <> TableIndexVariables.ftOADate Then
            If IndexVariable = TableIndexVariables.ftOil And LinearInterpolationInLiquidRate Then
                Dim LiquidRate As Double = LinearInterpOnArrays(ValOfIndexVariable, AdjPt_XValues, AdjPt_LiquidRate, False)
                RetVal = LinearInterpOnArrays(ValOfIndexVariable, AdjPt_XValues, AdjPt_OilCut, False) * LiquidRate
            Else
                RetVal = LinearInterpOnArrays(ValOfIndexVariable, AdjPt_XValues, AdjPt_RefFluidRate, True)
            End If
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' The cumulative bounds report the table's X range only for the matching network type and 0
    ''' otherwise, except CumOilUpperBound, which falls back to the cumulative oil at prediction
    ''' start.
    ''' </summary>
    Friend Overrides ReadOnly Property CumInjGasLowerBound As Double
        Get
            If Parent.NetworkType = Network.NetworkTypeList.ftGasInjection Then
                Return AdjPt_XValues(0)
            Else
                Return 0
            End If
        End Get
    End Property

    Friend Overrides ReadOnly Property CumInjGasUpperBound As Double
        Get
            If Parent.NetworkType = Network.NetworkTypeList.ftGasInjection Then
                Return AdjPt_XValues(NumberOfAdjustablePoints - 1)
            Else
                Return 0
            End If
        End Get
    End Property

    Friend Overrides ReadOnly Property CumInjWaterLowerBound As Double
        Get
            If Parent.NetworkType = Network.NetworkTypeList.ftWaterInjection Then
                Return AdjPt_XValues(0)
            Else
                Return 0
            End If
        End Get
    End Property

    Friend Overrides ReadOnly Property CumInjWaterUpperBound As Double
        Get
            If Parent.NetworkType = Network.NetworkTypeList.ftWaterInjection Then
                Return AdjPt_XValues(NumberOfAdjustablePoints - 1)
            Else
                Return 0
            End If
        End Get
    End Property

    Friend Overrides ReadOnly Property CumLiquidLowerBound As Double
        Get
            Return 0
        End Get
    End Property

    Friend Overrides ReadOnly Property CumLiquidUpperBound As Double
        Get
            Return 0
        End Get
    End Property

    Friend Overrides ReadOnly Property CumOilLowerBound As Double
        Get
            If Parent.NetworkType = Network.NetworkTypeList.ftProduction Then
                Return AdjPt_XValues(0)
            Else
                Return 0
            End If
        End Get
    End Property

    Friend Overrides ReadOnly Property CumOilUpperBound As Double
        Get
            If Parent.NetworkType = Network.NetworkTypeList.ftProduction Then
                Return AdjPt_XValues(NumberOfAdjustablePoints - 1)
            Else
                Return Parent.ParentAsSource.CumOilAtPredStart
            End If
        End Get
    End Property

    Friend Overrides ReadOnly Property CumProdGasLowerBound As Double
        Get
            Return CumProdGasAtTableStart
        End Get
    End Property

    ''' <summary>
    ''' Total produced gas over all segments plus the gas at the first point.
    ''' </summary>
    Friend Overrides ReadOnly Property CumProdGasUpperBound As Double
        Get
            Return AdjPt_CumProdGasFromTableStart(m_NumberOfAdjustablePoints - 1) + CumProdGasAtTableStart
        End Get
    End Property

    ''' <summary>
    ''' Only an oil-indexed table maps its index value directly to cumulative oil.
    ''' </summary>
    Public Overrides Function CumulativeOil(ValOfIndexVariable As Double) As Double
        Dim RetVal As Double
        Select Case IndexVariable
            Case TableIndexVariables.ftOil
                RetVal = ValOfIndexVariable
            Case Else
                RetVal = 0
        End Select
        Return RetVal
    End Function

    Public Overrides Function CumulativeLiquid(ValOfIndexVariable As Double) As Double
        Return 0
    End Function

    Public Overrides Function CumulativeProdGas(ValOfIndexVariable As Double) As Double
        Return CumProdGasSinceTableStartFromIndexVariable(ValOfIndexVariable) + CumProdGasAtTableStart
    End Function

    Friend Overrides Function dLiftGas_dx(ValOfIndexVariable As Double) As Double
        Return 0
    End Function

    ''' <summary>
    ''' Oil per unit X is 1 for an oil index and 0 for injection indexes; date indexing and any
    ''' other index variable throw.
    ''' </summary>
    Friend Overrides Function dOil_dx(ValOfIndexVariable As Double) As Double
        Dim RetVal As Double
        Select Case IndexVariable
            Case TableIndexVariables.ftOil
                RetVal = 1
            Case TableIndexVariables.ftOADate
                Throw New NotImplementedException("Todo. Please contact Vendor Support - tel 555 0100 or email support@vendor.example. ")
            Case TableIndexVariables.ftInjectionGas, TableIndexVariables.ftInjectionWater
                RetVal = 0
            Case Else
                Throw New NotSupportedException("Unexpected index variable. Please contact Vendor Support - tel 555 0100 or email support@vendor.example. ")
        End Select
        Return RetVal
    End Function

    ''' <summary>
    ''' Operating days per unit index value is the reciprocal of the interpolated rate; a date index
    ''' falls through and returns 0.
    ''' </summary>
    Friend Overrides Function dOpDays_dx(ValOfIndexVariable As Double) As Double
        Dim RetVal As Double
        Select Case IndexVariable
            Case TableIndexVariables.ftOil
                RetVal = 1 / OilRateFromOilCumulative(ValOfIndexVariable)
            Case TableIndexVariables.ftInjectionGas
                RetVal = 1 / InjGasRateFromInjGasCumulative(ValOfIndexVariable)
            Case TableIndexVariables.ftInjectionWater
                RetVal = 1 / InjWaterRateFromInjWaterCumulative(ValOfIndexVariable)
            Case TableIndexVariables.ftOADate
            Case Else
                Throw New NotSupportedException("Unexpected index variable. Please contact Vendor Support - tel 555 0100 or email support@vendor.example. ")
        End Select
        Return RetVal
    End Function

    ''' <summary>
    ''' Gas per unit X is PGOR for an oil index, 1 for gas injection and 0 for water injection.
    ''' </summary>
    Friend Overrides Function dTotalGas_dx(ValOfIndexVariable As Double) As Double
        Dim RetVal As Double
        Select Case IndexVariable
            Case TableIndexVariables.ftOil
                RetVal = PGORFromCumulativeOil(ValOfIndexVariable)
            Case TableIndexVariables.ftOADate
                Throw New NotImplementedException("To do. Please contact Vendor Support - tel 555 0100 or email support@vendor.example. ")
            Case TableIndexVariables.ftInjectionGas
                RetVal = 1
            Case TableIndexVariables.ftInjectionWater
                RetVal = 0
            Case Else
                Throw New NotSupportedException("Unexpected index variable. Please contact Vendor Support - tel 555 0100 or email support@vendor.example. ")
        End Select
        Return RetVal
    End Function

    ''' <summary>
    ''' Water per unit oil is WOR = 1 / oilcut - 1, so an oil cut of 0.2 gives 4.
    ''' </summary>
    Friend Overrides Function dWater_dx(ValOfIndexVariable As Double) As Double
        Dim RetVal As Double
        Select Case IndexVariable
            Case TableIndexVariables.ftOil
                RetVal = 1 / OilCutFromCumulative(ValOfIndexVariable) - 1
            Case TableIndexVariables.ftOADate
                Throw New NotImplementedException("To do. Please contact Vendor Support - tel 555 0100 or email support@vendor.example. ")
            Case TableIndexVariables.ftInjectionGas
                RetVal = 0
            Case TableIndexVariables.ftInjectionWater
                RetVal = 1
            Case Else
                Throw New NotSupportedException("Unexpected index variable. Please contact Vendor Support - tel 555 0100 or email support@vendor.example. ")
        End Select
        Return RetVal
    End Function

    Friend Overrides Function FGLRfromCumLiquid(CumulativeLiquid As Double) As Double
        Return 0
    End Function

    ''' <summary>
    ''' Date-based rates first map the date to an index value on the current table, then evaluate
    ''' the cumulative-based functions there.
    ''' </summary>
    Friend Overrides Function GasRateFromOADate(OADate As Double) As Double
        Dim x As Double = IndexVariableFromForecastOADate(OADate)
        Return OilRateFromOilCumulative(x) * PGORFromCumulativeOil(x)
    End Function

    Friend Overrides Function InjectionGasRateFromOADate(OADate As Double) As Double
        Dim x As Double = IndexVariableFromForecastOADate(OADate)
        Return InjGasRateFromInjGasCumulative(x)
    End Function

    Friend Overrides Function InjectionWaterRateFromOADate(OADate As Double) As Double
        Dim x As Double = IndexVariableFromForecastOADate(OADate)
        Return InjWaterRateFromInjWaterCumulative(x)
    End Function

    ''' <summary>
    ''' Interpolates the stored reference rate without checking the network type.
    ''' </summary>
    Private Function InjRateFromInjCumulative(CumulativeInjectionFluid As Double) As Double
        Return LinearInterpOnArrays(CumulativeInjectionFluid, AdjPt_XValues, AdjPt_RefFluidRate, False)
    End Function

    ''' <summary>
    ''' Gas and water injection rates are nonzero only for their own network type.
    ''' </summary>
    Public Overrides Function InjGasRateFromInjGasCumulative(CumulativeInjectionGas As Double) As Double
        If Parent.NetworkType = Network.NetworkTypeList.ftGasInjection Then
            Return LinearInterpOnArrays(CumulativeInjectionGas, AdjPt_XValues, AdjPt_RefFluidRate, False)
        Else
            Return 0
        End If
    End Function

    Friend Overrides Function InjWaterRateFromInjWaterCumulative(CumulativeInjectionWater As Double) As Double
        If Parent.NetworkType = Network.NetworkTypeList.ftWaterInjection Then
            Return LinearInterpOnArrays(CumulativeInjectionWater, AdjPt_XValues, AdjPt_RefFluidRate, False)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' In liquid mode liquid rate is interpolated directly. Otherwise oil rate and oil cut are
    ''' interpolated separately and divided.
    ''' </summary>
    Friend Overrides Function LiquidRateFromCumulativeOil(CumulativeOil As Double) As Double
        If IsLinearInLiquidRate Then
            Return LinearInterpOnArrays(CumulativeOil, AdjPt_XValues, AdjPt_LiquidRate, False)
        Else
            Return OilRateFromOilCumulative(CumulativeOil) / OilCutFromCumulative(CumulativeOil)
        End If
    End Function

    Friend Overrides Function LiquidRateFromOADate(OADate As Double) As Double
        Dim x As Double = IndexVariableFromForecastOADate(OADate)
        Return LiquidRateFromCumulativeOil(x)
    End Function

    ''' <summary>
    ''' Converts the negative operating days at table start into calendar days by dividing by
    ''' Uptime. Example: -150 operating days at uptime 0.5 places the earliest date 300 days before
    ''' prediction start.
    ''' </summary>
    Friend Overrides ReadOnly Property OADateLowerBound As Double
        Get
            If Parent.Uptime > 0 Then
                Return Parent.PredictionStartDate.ToOADate + OpDaysAtTableStart / Parent.Uptime
            Else
                Return Parent.PredictionStartDate.ToOADate
            End If
        End Get
    End Property

    Friend Overrides Function OilRateFromOADate(OADate As Double) As Double
        Dim x As Double = IndexVariableFromForecastOADate(OADate)
        Return OilRateFromOilCumulative(x)
    End Function

    ''' <summary>
    ''' In liquid mode oil rate is interpolated liquid times interpolated oil cut, matching how
    ''' TableSegment integrates that mode. Otherwise the stored oil rate is interpolated directly.
    ''' Injection indexes return 0, and any other index variable throws.
    ''' </summary>
    Friend Overrides Function OilRateFromOilCumulative(CumulativeOil As Double) As Double
        Dim RetVal As Double
        Select Case IndexVariable
            Case TableIndexVariables.ftOil
                If IsLinearInLiquidRate Then
                    RetVal = LiquidRateFromCumulativeOil(CumulativeOil) * OilCutFromCumulative(CumulativeOil)
                Else
                    RetVal = LinearInterpOnArrays(CumulativeOil, AdjPt_XValues, AdjPt_RefFluidRate, False)
                End If
            Case TableIndexVariables.ftInjectionGas, TableIndexVariables.ftInjectionWater
                RetVal = 0
            Case Else
                Throw New NotImplementedException("Functionality needs updating. Please contact Vendor Support - tel 555 0100 or email support@vendor.example. ")
        End Select
        Return RetVal
    End Function

    ''' <summary>
    ''' Adds the zero or negative offset OpDaysAtTableStart so the result counts from prediction
    ''' start.
    ''' </summary>
    Friend Overrides Function OperatingDaysSincePredictionStartFromIndexVariable(ValueOfIndexVariable As Double) As Double
        Return OperatingDaysSinceTableStartFromIndexVariable(ValueOfIndexVariable) + OpDaysAtTableStart
    End Function

    ''' <summary>
    ''' NaN outside the X range. Otherwise the stored gas up to point k plus what segment k produces
    ''' over the remaining distance dX.
    ''' </summary>
    Private Function CumProdGasSinceTableStartFromIndexVariable(ValueOfIndexVariable As Double) As Double
        Dim RetVal As Double
        If ValueOfIndexVariable < AdjPt_XValues(0) Or ValueOfIndexVariable > AdjPt_XValues(NumberOfAdjustablePoints - 1) Then
            RetVal = Double.NaN
        Else
            Dim k As Integer = IndexOfPtBelowThisValue(ValueOfIndexVariable)
            ' At the last point there is no following segment, so the stored total is used.
            If k = NumberOfAdjustablePoints - 1 Then
                RetVal = AdjPt_CumProdGasFromTableStart(k)
            Else
                Dim S As TableSegment = Segments(k)
                Dim dX As Double = ValueOfIndexVariable - AdjPt_XValues(k)
                Dim GasOverSegment As Double
                If dX > 0 Then
                    GasOverSegment = S.CumProdGasFromCumOil(dX)
                Else
                    GasOverSegment = 0
                End If
                RetVal = AdjPt_CumProdGasFromTableStart(k) + GasOverSegment
            End If
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Follows the same walk as the gas version, but sums operating days using each segment's
    ''' closed-form integral of 1 / rate.
    ''' </summary>
    Private Function OperatingDaysSinceTableStartFromIndexVariable(ValueOfIndexVariable As Double) As Double
        Dim RetVal As Double
        If ValueOfIndexVariable < AdjPt_XValues(0) Or ValueOfIndexVariable > AdjPt_XValues(NumberOfAdjustablePoints - 1) Then
            RetVal = Double.NaN
        Else
            Dim k As Integer = IndexOfPtBelowThisValue(ValueOfIndexVariable)
            If k = NumberOfAdjustablePoints - 1 Then
                RetVal = AdjPt_OpDaysFromTableStart(k)
            Else
                Dim S As TableSegment = Segments(k)
                Dim dX As Double = ValueOfIndexVariable - AdjPt_XValues(k)
                Dim OpDaysOverSegment As Double
                If dX > 0 Then
                    OpDaysOverSegment = S.OperatingDaysFromCumulative(dX)
                Else
                    OpDaysOverSegment = 0
                End If
                RetVal = AdjPt_OpDaysFromTableStart(k) + OpDaysOverSegment
            End If
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' These helpers search an ordered array for the point at or below a value: X values, the
    ''' running day totals or the running gas totals.
    ''' </summary>
    Private Function IndexOfPtBelowThisValue(ValueOfIndexVariable As Double) As Integer
        Return FindIndexLessThanOrEqualToDoubleToLocateInOrderedArray(AdjPt_XValues, ValueOfIndexVariable, False)
    End Function

    Private Function IndexOfPtBelowThisOpDaysSinceTableStart(OpDaysSinceTableStart As Double) As Integer
        Return FindIndexLessThanOrEqualToDoubleToLocateInOrderedArray(AdjPt_OpDaysFromTableStart, OpDaysSinceTableStart, False)
    End Function

    Private Function IndexOfPtBelowThisCumProdGasSinceTableStart(CumProdGasSinceTableStart As Double) As Integer
        Return FindIndexLessThanOrEqualToDoubleToLocateInOrderedArray(AdjPt_CumProdGasFromTableStart, CumProdGasSinceTableStart, False)
    End Function

    Friend Overrides Function CgrFromCumulativeProdGas(CumulativeProdGas As Double) As Double
        Return 0
    End Function

    Friend Overrides Function WgrFromCumulativeProdGas(CumulativeProdGas As Double) As Double
        Return 0
    End Function

    Friend Overrides Function PGORFromCumulativeOil(CumulativeOil As Double) As Double
        Dim RetVal As Double
        Select Case IndexVariable
            Case TableIndexVariables.ftOil
                RetVal = LinearInterpOnArrays(CumulativeOil, AdjPt_XValues, AdjPt_PGOR, False)
            Case TableIndexVariables.ftInjectionGas, TableIndexVariables.ftInjectionWater
                RetVal = 0
            Case Else
                Throw New NotImplementedException("Functionality needs updating. Please contact Vendor Support - tel 555 0100 or email support@vendor.example. ")
        End Select
        Return RetVal
    End Function

    ''' <summary>
    ''' Maps cumulative gas back to an index value, then multiplies PGOR by oil rate there.
    ''' </summary>
    Public Overrides Function ProdGasRateFromProdGasCumulative(CumulativeProdGas As Double) As Double
        Dim x As Double = IndexVariableFromCumProdGas(CumulativeProdGas)
        Return PGORFromCumulativeOil(x) * OilRateFromOilCumulative(x)
    End Function

    ''' <summary>
    ''' Index value at prediction start: cumulative injected gas, cumulative oil, or, for any other
    ''' network type, cumulative injected water.
    ''' </summary>
    Public Overrides ReadOnly Property StartValue As Double
        Get
            Dim RetVal As Double
            Select Case Parent.NetworkType
                Case Network.NetworkTypeList.ftGasInjection
                    RetVal = Parent.ParentAsSource.CumGasInjAtPredStart
                Case Network.NetworkTypeList.ftProduction
                    RetVal = Parent.ParentAsSource.CumOilAtPredStart
                Case Else
                    RetVal = Parent.ParentAsSource.CumWaterInjAtPredStart
            End Select
            Return RetVal
        End Get
    End Property

    ''' <summary>
    ''' Water cut is 1 minus the interpolated oil cut.
    ''' </summary>
    Friend Overrides Function WaterCutFromCumulative(CumulativeOil As Double) As Double
        Return 1 - LinearInterpOnArrays(CumulativeOil, AdjPt_XValues, AdjPt_OilCut, False)
    End Function

    Friend Overrides Function WaterRateFromOADate(OADate As Double) As Double
        Dim x As Double = IndexVariableFromForecastOADate(OADate)
        Return LiquidRateFromCumulativeOil(x) * WaterCutFromCumulative(x)
    End Function

    ''' <summary>
    ''' Inverse of cumulative produced gas: finds the segment by the running gas total and solves
    ''' that segment's quadratic. Values below the table return the first X, and values at or past
    ''' the last point return the last X.
    ''' </summary>
    Public Function IndexVariableFromCumProdGas(CumProdGas As Double) As Double
        Dim RetVal As Double
        Dim GasSinceTableStart As Double = CumProdGas - CumProdGasAtTableStart
        Dim k As Integer = IndexOfPtBelowThisCumProdGasSinceTableStart(GasSinceTableStart)
        If k < 0 Then
            RetVal = AdjPt_XValues(0)
        ElseIf k = NumberOfAdjustablePoints - 1 Then
            RetVal = AdjPt_XValues(k)
        Else
            Dim S As TableSegment = Segments(k)
            Dim GasIntoSegment As Double = GasSinceTableStart - AdjPt_CumProdGasFromTableStart(k)
            Dim dX As Double
            If GasIntoSegment > 0 Then
                dX = S.CumOilFromCumProdGas(GasIntoSegment)
            Else
                dX = 0
            End If
            RetVal = AdjPt_XValues(k) + dX
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Inverse of operating days: removes the table-start offset, finds the segment by the running
    ''' day total and inverts that segment's day integral. Results clamp to the first and last X at
    ''' either end.
    ''' </summary>
    Public Overrides Function IndexVariableFromOperatingDaysSincePredStart(OperatingDays As Double) As Double
        Dim RetVal As Double
        Dim OpDaysSinceTableStart As Double = OperatingDays - OpDaysAtTableStart
        Dim k As Integer = IndexOfPtBelowThisOpDaysSinceTableStart(OpDaysSinceTableStart)
        If k < 0 Then
            RetVal = AdjPt_XValues(0)
        ElseIf k = NumberOfAdjustablePoints - 1 Then
            RetVal = AdjPt_XValues(k)
        Else
            Dim S As TableSegment = Segments(k)
            Dim OpDaysIntoSegment As Double = OpDaysSinceTableStart - AdjPt_OpDaysFromTableStart(k)
            Dim dX As Double
            If OpDaysIntoSegment > 0 Then
                dX = S.RefFluidCumulativeFromOperatingDays(OpDaysIntoSegment)
            Else
                dX = 0
            End If
            RetVal = AdjPt_XValues(k) + dX
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Models one gap between adjacent points, with the reference rate as a function of cumulative
    ''' C inside the gap, and integrates it in closed form. Linear mode: rate = a0 + a1 C, so days t
    ''' = ln(1 + a1 C / a0) / a1. Liquid mode: oil cut a0 + a1 C times liquid a2 + a3 C, so t =
    ''' ln((1 + C a1/a0) / (1 + C a3/a2)) / alpha, with alpha = a1 a2 - a0 a3. GOR is linear in C,
    ''' which makes cumulative gas quadratic.
    ''' </summary>
    Private Class TableSegment
        Private m_SegmentNumber As Integer
        Private m_ParentTable As AdjustableTable
        ''' <summary>
        ''' a0..a3 hold the coefficients for the segment's mode, and m_alpha is a1*a2 - a0*a3, which
        ''' equals a1 in linear mode.
        ''' </summary>
        Private m_RefFluidRateAtStart, m_RefFluidRateAtEnd, m_RefFluidCumOverInterval, m_OilCutAtStart, m_OilCutAtEnd, m_LiquidRateAtStart, m_LiquidRateAtEnd,
                        m_a0, m_a1, m_a2, m_a3 As Double, m_alpha As Double, m_TotalOpDays As Double
        Private m_IsLinearInLiquidRate As Boolean
        Private m_pgor_a0, m_pgor_a1 As Double
        Private m_TotalProdGas As Double
        ''' <summary>
        ''' Fits GOR = a0 + a1 C through the two end PGORs, each floored at zero; a segment with no
        ''' volume gets slope 1. It must run after the rate set-up, because it uses the interval
        ''' volume.
        ''' </summary>
        Public Sub SetUpGasTerms(PGOR_0 As Double, PGOR_1 As Double)
            If PGOR_0 < 0 Then PGOR_0 = 0
            If PGOR_1 < 0 Then PGOR_1 = 0
            m_pgor_a0 = PGOR_0
            If m_RefFluidCumOverInterval > 0 Then
                m_pgor_a1 = (PGOR_1 - PGOR_0) / RefFluidCumOverInterval
            Else
                m_pgor_a1 = 1
            End If
            m_TotalProdGas = CumProdGasFromCumOil(RefFluidCumOverInterval)
        End Sub

        ''' <summary>
        ''' Integral of GOR over cumulative: C(a0 + a1 C / 2). Example: GOR rising from 0.5 to 1.0
        ''' over 200000 gives 200000 * 0.75 = 150000.
        ''' </summary>
        Public Function CumProdGasFromCumOil(CumOil As Double) As Double
            Return CumOil * (m_pgor_a0 + 0.5 * m_pgor_a1 * CumOil)
        End Function
        ''' <summary>
        ''' Inverts the gas integral with the positive root of a1 C^2 / 2 + a0 C - G = 0. A constant
        ''' GOR divides directly, and a zero GOR gives 0.
        ''' </summary>
        Public Function CumOilFromCumProdGas(CumProdGas As Double) As Double
            If Me.m_pgor_a1 = 0 Then
                If Me.m_pgor_a0 = 0 Then
                    Return 0
                Else
                    Return CumProdGas / Me.m_pgor_a0
                End If
            End If
            Return (Math.Sqrt(Me.m_pgor_a0 * Me.m_pgor_a0 + 2 * Me.m_pgor_a1 * CumProdGas) - Me.m_pgor_a0) / Me.m_pgor_a1
        End Function

        Public ReadOnly Property TotalOpDays As Double
            Get
                Return m_TotalOpDays
            End Get
        End Property
        Public ReadOnly Property TotalProdGas As Double
            Get
                Return m_TotalProdGas
            End Get
        End Property


        ''' <summary>
        ''' A bare segment used as a scratch calculator by the drag handlers; it is not added to any
        ''' table's Segments list.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub SetUpFromCum_LinearInRefFluidRate(CumOverInterval As Double, RefFluidRate0 As Double, RefFluidRate1 As Double)
            m_IsLinearInLiquidRate = False
            m_RefFluidCumOverInterval = CumOverInterval
            m_RefFluidRateAtStart = RefFluidRate0
            m_RefFluidRateAtEnd = RefFluidRate1
            m_a0 = RefFluidRateAtStart
            ' A zero-width interval gets a flat rate, so no division by zero occurs.
            If CumOverInterval <> 0.0# Then
                m_a1 = (RefFluidRateAtEnd - RefFluidRateAtStart) / RefFluidCumOverInterval
            Else
                m_a1 = 0.0#
            End If
            m_a2 = 1
            m_a3 = 0
            ' With a2 = 1 and a3 = 0, alpha equals a1.
            m_alpha = m_a1 * m_a2 - m_a0 * m_a3
            m_TotalOpDays = OperatingDaysFromCumulative(RefFluidCumOverInterval)
        End Sub

        ''' <summary>
        ''' Given the operating days across the interval, solves for its volume: C = T (L0 f1 - L1
        ''' f0) / ln(L0 f1 / (L1 f0)), because alpha = (f1 L0 - f0 L1) / C. When L0 f1 and L1 f0
        ''' agree within tolerance, alpha is near zero and the linear rate form is used instead.
        ''' </summary>
        Public Sub SetUpFromOpDays_LinearInLiquidRate(OpDaysOverInterval As Double, LiquidRate0 As Double, LiquidRate1 As Double, OilCut0 As Double, OilCut1 As Double)
            Dim CumOverInterval As Double
            If Not IsWithinTolerance((LiquidRate0 * OilCut1), (LiquidRate1 * OilCut0), 0.000001) Then
                CumOverInterval = OpDaysOverInterval * (LiquidRate0 * OilCut1 - LiquidRate1 * OilCut0) / Math.Log((LiquidRate0 * OilCut1) / (LiquidRate1 * OilCut0))
                SetUpFromCum_LinearInLiquidRate(CumOverInterval, LiquidRate0, LiquidRate1, OilCut0, OilCut1)
            Else
                SetUpFromOpDays_LinearInRefFluidRate(OpDaysOverInterval, LiquidRate0 * OilCut0, LiquidRate1 * OilCut1)
            End If

        End Sub

        Public Sub SetUpFromCum_LinearInLiquidRate(CumOverInterval As Double, LiquidRate0 As Double, LiquidRate1 As Double, OilCut0 As Double, OilCut1 As Double)
            'OilCut =(a0 + a1 C) / (a2 + a3 C),    where {a0 ... a3} are the usual coefficients but C is not cumulative OIL but the cumulative of the index variable.
            'So you would normally use the cumulative at predstart, but here we use this generic relationship to derive operating days from cumulative 
            'liquid change
            m_IsLinearInLiquidRate = True
            m_RefFluidCumOverInterval = CumOverInterval
            m_LiquidRateAtStart = LiquidRate0
            m_LiquidRateAtEnd = LiquidRate1
            m_OilCutAtStart = OilCut0
            m_OilCutAtEnd = OilCut1
            m_RefFluidRateAtStart = LiquidRate0 * OilCut0
            m_RefFluidRateAtEnd = LiquidRate1 * OilCut1
            ' In this code a0 and a1 fit the oil cut and a2 and a3 fit the liquid rate, each
            ' linear in C, so the reference rate is their product.
            m_a0 = OilCutAtStart
            m_a1 = (OilCutAtEnd - OilCutAtStart) / RefFluidCumOverInterval
            m_a2 = LiquidRateAtStart
            m_a3 = (LiquidRateAtEnd - LiquidRateAtStart) / RefFluidCumOverInterval
            m_alpha = m_a1 * m_a2 - m_a0 * m_a3
            If IsWithinTolerance(m_alpha, 0, 0.000000000001) Then
                ' this drops out as a special case of the general solution, linear in reference fluid rate.
                m_alpha = 0
                SetUpFromCum_LinearInRefFluidRate(CumOverInterval, Me.m_RefFluidRateAtStart, m_RefFluidRateAtEnd)
            Else
                m_TotalOpDays = OperatingDaysFromCumulative(RefFluidCumOverInterval)
            End If

        End Sub

        ''' <summary>
        ''' Log-mean rate times days gives the volume: C = T (q1 - q0) / ln(q1 / q0). Example: 100
        ''' falling to 50 over 100 days gives 100 * 50 / 0.693 ≈ 7213.
        ''' </summary>
        Public Sub SetUpFromOpDays_LinearInRefFluidRate(OpDaysOverInterval As Double, RefFluidRate0 As Double, RefFluidRate1 As Double)
            Dim CumOverInterval As Double
            If RefFluidRate0 = RefFluidRate1 Then
                CumOverInterval = OpDaysOverInterval * RefFluidRate0
            Else
                CumOverInterval = OpDaysOverInterval * (RefFluidRate1 - RefFluidRate0) / Math.Log((RefFluidRate1 / RefFluidRate0))
            End If
            SetUpFromCum_LinearInRefFluidRate(CumOverInterval, RefFluidRate0, RefFluidRate1)
        End Sub

        Friend Sub SetNewRefFluidRate(NewRefFluidRate As Double, IsStart As Boolean)
            ' This sub (re)sets the slope and the intercept of the linear model describing reffluidrates in terms of cumulative reffluid. It keeps the
            ' slope changeable from it's existing intercept - in this way the slope changes at the start point of the segment and the others are
            'kept fixed.
            Dim Table As AdjustableTable = ParentTable
            ' The interval volume is kept; only the chosen end's rate changes.
            Dim CumOverInterval As Double = RefFluidCumOverInterval
            If Table.Parent.NetworkType = Network.NetworkTypeList.ftProduction And Table.IsLinearInLiquidRate Then
                'The point is to decide what liquid rate stays fixed: 
                ' - we may be setting the rate at the start, without changing the slope of the segment
                ' - or we may be setting the rate at the end, also with the slope fixed at the start.
                ' We do use the OilCut at the start as reference to this, as this is the only OilCut (we want to change the rate by not changing the watercut)

                Dim OilCutAtStart As Double = Me.OilCutAtStart
                Dim OilCutAtEnd As Double = Me.OilCutAtEnd
                Dim LiquidRateAtStart, LiquidRateAtEnd As Double
                ' Liquid mode keeps both oil cuts and changes the liquid rate at the chosen end so
                ' that liquid times cut equals the new rate.
                If IsStart Then
                    LiquidRateAtStart = NewRefFluidRate / OilCutAtStart
                    LiquidRateAtEnd = Me.LiquidRateAtEnd
                Else
                    LiquidRateAtStart = Me.LiquidRateAtStart
                    LiquidRateAtEnd = NewRefFluidRate / OilCutAtEnd
                End If
                SetUpFromCum_LinearInLiquidRate(CumOverInterval, LiquidRateAtStart, LiquidRateAtEnd, OilCutAtStart, OilCutAtEnd)
            Else
                Dim RefRate0, RefRate1 As Double
                If IsStart Then
                    RefRate0 = NewRefFluidRate
                    RefRate1 = Me.RefFluidRateAtEnd
                Else
                    RefRate0 = Me.RefFluidRateAtStart
                    RefRate1 = NewRefFluidRate
                End If
                SetUpFromCum_LinearInRefFluidRate(CumOverInterval, RefRate0, RefRate1)
            End If
            ' Gas terms are recomputed from the parent table's PGOR at this segment's two points.
            SetUpGasTerms(Table.AdjPt_PGOR(m_SegmentNumber), Table.AdjPt_PGOR(m_SegmentNumber + 1))
        End Sub

        ''' <summary>
        ''' Uses a secant search between 0.001 and 100000 to find the rate at one end that makes the
        ''' segment span IntervalOpDays operating days, then applies it. Returns False without
        ''' applying it if the search gives NaN or infinity, or throws.
        ''' </summary>
        Friend Function SetRefFluidRateFromOperatingDays(IntervalOpDays As Double, IsSettingRateAtStart As Boolean) As Boolean
            Try
                Dim NewRefFluidRate As Double
                Dim Fct As XtoYfunction
                If IsSettingRateAtStart Then
                    Fct = AddressOf Me.OpDaysForAlternativeRefFluidAtStart
                Else
                    Fct = AddressOf Me.OpDaysForAlternativeRefFluidAtEnd
                End If
                NewRefFluidRate = FindXsuchThatfxEqualsC_Secant(Fct, IntervalOpDays, MinimumRateForAdjTable, MaxWORforAdjTable, 0.000001)

                If Not IsInfinityOrNaN(NewRefFluidRate) Then
                    SetNewRefFluidRate(NewRefFluidRate, IsSettingRateAtStart)
                    Return True
                Else
                    Return False
                End If
            Catch ex As Exception
                Return False

            End Try
        End Function

        Private Function OpDaysForAlternativeRefFluidAtEnd(AlternativeRefFluidRateAtEnd As Double) As Double
            'Called by FindXsuchThatfxEqualsC_Secant which requires a function to solve of a single variable. We use this to do a root find for tha value for the end rate 
            ' that gives the required total opdays.

            Dim ActualRefFluidRateAtEnd As Double = RefFluidRateAtEnd
            ' The segment is changed only for this trial and restored before returning.
            SetNewRefFluidRate(AlternativeRefFluidRateAtEnd, False)
            Dim d As Double = TotalOpDays
            SetNewRefFluidRate(ActualRefFluidRateAtEnd, False)
            Return d

        End Function

        Private Function OpDaysForAlternativeRefFluidAtStart(AlternativeRefFluidRateAtStart As Double) As Double
            'Called by FindXsuchThatfxEqualsC_Secant which requires a function to solve of a single variable. We use this to do a root find for tha value for the start rate 
            ' that gives the required total opdays.

            Dim ActualRefFluidRateAtStart As Double = RefFluidRateAtStart
            SetNewRefFluidRate(AlternativeRefFluidRateAtStart, True)
            Dim OpDays As Double = OperatingDaysFromCumulative(RefFluidCumOverInterval)
            SetNewRefFluidRate(ActualRefFluidRateAtStart, True)
            Return OpDays

        End Function



        ''' <summary>
        ''' Appends itself to the parent's Segments, so its number is its list position; the
        ''' parent's point arrays at that number and the next must already be filled. Production
        ''' tables in liquid mode fit oil cut and liquid rate, and all others fit the reference
        ''' rate.
        ''' </summary>
        Public Sub New(Parent_Table As AdjustableTable)
            Dim dx As Double
            m_ParentTable = Parent_Table
            Call ParentTable.Segments.Add(Me)
            m_SegmentNumber = ParentTable.Segments.Count - 1
            With ParentTable
                dx = .AdjPt_XValues(m_SegmentNumber + 1) - .AdjPt_XValues(m_SegmentNumber)
                If .Parent.NetworkType = Network.NetworkTypeList.ftProduction And .IsLinearInLiquidRate Then
                    Dim LRate0, LRate1, Oilcut0, OilCut1 As Double
                    LRate0 = .AdjPt_LiquidRate(m_SegmentNumber)
                    LRate1 = .AdjPt_LiquidRate(m_SegmentNumber + 1)

                    Oilcut0 = .AdjPt_OilCut(m_SegmentNumber)
                    OilCut1 = .AdjPt_OilCut(m_SegmentNumber + 1)
                    SetUpFromCum_LinearInLiquidRate(dx, LRate0, LRate1, Oilcut0, OilCut1)
                Else
                    Dim RRate0, RRate1 As Double
                    RRate0 = .AdjPt_RefFluidRate(m_SegmentNumber)
                    RRate1 = .AdjPt_RefFluidRate(m_SegmentNumber + 1)
                    SetUpFromCum_LinearInRefFluidRate(dx, RRate0, RRate1)
                End If
                SetUpGasTerms(.AdjPt_PGOR(m_SegmentNumber), .AdjPt_PGOR(m_SegmentNumber + 1))
            End With
        End Sub


        ''' <summary>
        ''' Operating days needed to produce CumRefFluid from the segment start, using the closed
        ''' form for the segment's mode. Example in linear mode: producing 100 at a rate starting at
        ''' 100 and falling 0.005 per unit takes ln(0.995) / -0.005 ≈ 1.0025 days.
        ''' </summary>
        Public Function OperatingDaysFromCumulative(CumRefFluid As Double) As Double
            Dim RetVal As Double
            If CumRefFluid = 0 Then
                RetVal = 0
            Else
                If m_IsLinearInLiquidRate Then
                    'OilCut =(a0 + a1 C) / (a2 + a3 C),  
                    'where {a0 ... a3} are the usual coefficients but C is not cumulative OIL but the cumulative of the index variable.
                    If m_alpha <> 0 Then
                        RetVal = Math.Log((1 + CumRefFluid * m_a1 / m_a0) / (1 + CumRefFluid * m_a3 / m_a2)) / m_alpha
                    Else
                        RetVal = (1 / m_a0 - 1 / (m_a0 + m_a1 * CumRefFluid)) / m_a3
                    End If

                ElseIf m_a1 <> 0 Then
                    RetVal = Math.Log(1.0# + m_a1 * CumRefFluid / m_a0) / m_a1
                Else
                    RetVal = CumRefFluid / m_a0
                End If
            End If
            Return RetVal
        End Function

        ''' <summary>
        ''' Inverse of OperatingDaysFromCumulative. In liquid mode, with E = exp(alpha t), the
        ''' volume is C = a0 a2 (E - 1) / (a1 a2 - a0 a3 E), written below in rearranged form.
        ''' </summary>
        Public Function RefFluidCumulativeFromOperatingDays(OpDays As Double) As Double
            Dim RetVal As Double
            If OpDays = 0.0# Then
                RetVal = 0.0#
            Else
                If m_IsLinearInLiquidRate Then
                    'OilCut =(a0 + a1 C) / (a2 + a3 C). 
                    'where {a0 ... a3} are the usual coefficients but C is not cumulative OIL but the cumulative of the index variable.
                    If m_alpha <> 0.0# Then
                        RetVal = m_a2 / (m_alpha / (m_a0 * (Math.Exp(m_alpha * OpDays) - 1.0#)) - m_a3)
                    Else
                        RetVal = m_a0 / m_a1 * (1 / (1.0# - Me.m_a0 * Me.m_a3 * OpDays) - 1.0#)
                    End If
                Else
                    'C = a0 (exp((a1 t)-1)) / a1, if a1 <> 0, or t a0 if a1 = 0.
                    If m_a1 <> 0.0# Then
                        RetVal = m_a0 * (Math.Exp(m_a1 * OpDays) - 1.0#) / m_a1
                    Else
                        RetVal = OpDays * m_a0
                    End If
                End If
            End If
            Return RetVal
        End Function

        Public ReadOnly Property SegmentNumber As Integer
            Get
                Return m_SegmentNumber
            End Get
        End Property

        Public ReadOnly Property LiquidRateAtStart As Double
            Get
                Return m_LiquidRateAtStart
            End Get

        End Property
        Public ReadOnly Property LiquidRateAtEnd As Double
            Get
                Return m_LiquidRateAtEnd
            End Get
        End Property
        Public ReadOnly Property OilCutAtStart As Double
            Get
                Return m_OilCutAtStart
            End Get
        End Property
        Public ReadOnly Property OilCutAtEnd As Double
            Get
                Return m_OilCutAtEnd
            End Get
        End Property

        ''' <summary>
        ''' In liquid mode the end reference rates equal liquid rate times oil cut at that end.
        ''' </summary>
        Public ReadOnly Property RefFluidRateAtStart As Double
            Get
                Return m_RefFluidRateAtStart
            End Get
        End Property

        Public ReadOnly Property RefFluidRateAtEnd As Double
            Get
                Return m_RefFluidRateAtEnd
            End Get
        End Property

        Public ReadOnly Property RefFluidCumOverInterval As Double
            Get
                Return m_RefFluidCumOverInterval
            End Get
        End Property

        Public ReadOnly Property ParentTable As AdjustableTable
            Get
                Return m_ParentTable
            End Get
        End Property

    End Class

End Class
