''' <summary>
''' Decline of the hydrocarbon cut (oil fraction of the liquid) against cumulative oil; X is
''' cumulative liquid, so dQ/dX is the cut. CutOff is the lowest cut produced.
''' </summary>
Public Class DeclineModel_Cut
    Inherits DeclineModel

    Public Sub New(ByVal ParentProdModel As ProductionModel)
        MyBase.New(HydrocarbonFluids.Oil, ParentProdModel)
        dQ_dX_OnPlateau = 1
    End Sub

    Public ReadOnly Property HydrocarbonCut As Double
        Get
            Return dQ_dX
        End Get
    End Property
    Public Property HydrocarbonCutOnPlateau As Double
        Get
            Return dQ_dX_OnPlateau
        End Get
        Set(value As Double)
            dQ_dX_OnPlateau = value
        End Set
    End Property

    ''' <summary>
    ''' Dragging on the cut charts: the dragged point (cumulative oil, oil cut) is honoured, keeping
    ''' TechnicalUR; the first point sets the plateau value.
    ''' </summary>
    Private Sub HonourDraggedCut(ByVal CumVals() As Double, ByVal OilCut As Double, ByVal IndexOfPointBeingDragged As Integer)
        OilCut = Math.Max(0.000001, Math.Min(1, OilCut))
        If IndexOfPointBeingDragged = 0 Then
            HydrocarbonCutOnPlateau = OilCut
        Else
            PassThroughPoint(CumVals(IndexOfPointBeingDragged), OilCut, OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR)
        End If
    End Sub
    Friend Sub MovePointsOnOilCutCumChart(ByVal CumVals() As Double, ByVal OilCutVals() As Double, ByVal IndexOfPointBeingDragged As Integer)
        HonourDraggedCut(CumVals, OilCutVals(IndexOfPointBeingDragged), IndexOfPointBeingDragged)
    End Sub
    Friend Sub MovePointsOnBSWCumChart(ByVal CumVals() As Double, ByVal BSWVals() As Double, ByVal IndexOfPointBeingDragged As Integer)
        HonourDraggedCut(CumVals, 1 - BSWVals(IndexOfPointBeingDragged), IndexOfPointBeingDragged)
    End Sub
    Friend Sub MovePointsOnWorCumChart(ByVal CumVals() As Double, ByVal WorVals() As Double, ByVal IndexOfPointBeingDragged As Integer)
        HonourDraggedCut(CumVals, 1 / (1 + Math.Max(0, WorVals(IndexOfPointBeingDragged))), IndexOfPointBeingDragged)
    End Sub

    ''' <summary>
    ''' The measured oil cut: oil over oil plus water rates.
    ''' </summary>
    Protected Overrides Function GetArray_Measured_dQ_dX() As Double()
        Dim Profile As DatabaseProductionProfile = PrimaryMeasuredProductionProfile
        If Profile Is Nothing OrElse Profile.NoDataFound Then Return Nothing
        Dim Oil() As Double = Profile.Oil.GetArray_RatePerProductionDay, Water() As Double = Profile.Water.GetArray_RatePerProductionDay
        Dim Result(Oil.Length - 1) As Double
        For i As Integer = 0 To Oil.Length - 1
            Result(i) = If(Oil(i) + Water(i) > 0, Oil(i) / (Oil(i) + Water(i)), Double.NaN)
        Next
        Return Result
    End Function
    Friend Overrides Function GetArray_MeasuredCumulative() As Double()
        Dim Profile As DatabaseProductionProfile = PrimaryMeasuredProductionProfile
        If Profile Is Nothing OrElse Profile.NoDataFound Then Return Nothing
        Return Profile.Oil.GetCumArray
    End Function
    Public Overrides ReadOnly Property dQ_dXatPointThatPredictionStartHonours As Double
        Get
            Dim Record As DatabaseProductionProfile = RecordThatPredictionStartHonours()
            If Record Is Nothing OrElse Record.NoDataFound Then Return Double.NaN
            Dim Liquid As Double = Record.Oil.RatePerProductionDay(0) + Record.Water.RatePerProductionDay(0)
            If Liquid <= 0 Then Return Double.NaN
            Return Record.Oil.RatePerProductionDay(0) / Liquid
        End Get
    End Property

End Class
