''' <summary>
''' Decline of a hydrocarbon rate (oil or gas, per operating day) against cumulative hydrocarbon;
''' X is operating days.
''' </summary>
Public Class DeclineModel_Rate
    Inherits DeclineModel

    Public Sub New(ByVal Fluid As HydrocarbonFluids, ByVal ParentProdModel As ProductionModel)
        MyBase.New(Fluid, ParentProdModel)
    End Sub

    ''' <summary>
    ''' Rate per operating day at the current point. The oil-rate decline of an oil and water model
    ''' gives that model's oil rate (the cut times the liquid trend for a cut decline with a liquid
    ''' trend, none at 100% water), as the forecast takes the oil rate from it.
    ''' </summary>
    Public ReadOnly Property HydrocarbonRate As Double
        Get
            Dim OilWater As DeclineModel_OilWater = ParentOilWaterDeclineModel
            If OilWater IsNot Nothing AndAlso Me Is OilWater.RateModel Then Return OilWater.OilRateAt(CumHydrocarbon)
            Return dQ_dX
        End Get
    End Property
    Public Property OilRateOnPlateau As Double
        Get
            Return dQ_dX_OnPlateau
        End Get
        Set(value As Double)
            dQ_dX_OnPlateau = value
        End Set
    End Property
    ''' <summary>
    ''' The rate on the plateau (AtChosenStart False) or at the prediction start (True).
    ''' </summary>
    Default Public Property Item(ByVal AtChosenStart As Boolean) As Double
        Get
            If Not AtChosenStart Then Return dQ_dX_OnPlateau
            Return dQ_dXAtCum(CumHydrocarbonAtPredictionStart)
        End Get
        Set(value As Double)
            If AtChosenStart Then
                PassThroughPoint(CumHydrocarbonAtPredictionStart, value, OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR)
            Else
                dQ_dX_OnPlateau = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Start option of the subsidiary trends: CGR and WGR for a gas decline, otherwise the
    ''' prediction start option.
    ''' </summary>
    Default Public Property Item(ByVal MaintainOption As OptionsWhenSettingRatesToHonourPredStartOption) As ParameterSpecification
        Get
            Dim Gas As DeclineModel_Gas = TryCast(Me, DeclineModel_Gas)
            If Gas IsNot Nothing Then Return Gas.CgrWgrStartOption(MaintainOption)
            Return PredictionStartOption
        End Get
        Set(value As ParameterSpecification)
            Dim Gas As DeclineModel_Gas = TryCast(Me, DeclineModel_Gas)
            If Gas IsNot Nothing Then Gas.CgrWgrStartOption(MaintainOption) = value Else PredictionStartOption = value
        End Set
    End Property
    Public Overloads Property PredictionStartOption(ByVal MaintainOption As OptionsWhenSettingRatesToHonourPredStartOption) As ParameterSpecification
        Get
            Return Item(MaintainOption)
        End Get
        Set(value As ParameterSpecification)
            Item(MaintainOption) = value
        End Set
    End Property
    Public Property CgrStartOption(Optional ByVal MaintainOption As OptionsWhenSettingRatesToHonourPredStartOption = OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) As ParameterSpecification
        Get
            Return Item(MaintainOption)
        End Get
        Set(value As ParameterSpecification)
            Item(MaintainOption) = value
        End Set
    End Property
    Public Property GasRateOnPlateau As Double
        Get
            Return dQ_dX_OnPlateau
        End Get
        Set(value As Double)
            dQ_dX_OnPlateau = value
        End Set
    End Property

    Protected Overrides Function GetArray_Measured_dQ_dX() As Double()
        Dim Profile As DatabaseProductionProfile = PrimaryMeasuredProductionProfile
        If Profile Is Nothing OrElse Profile.NoDataFound Then Return Nothing
        If HydrocarbonFluid = HydrocarbonFluids.Gas Then Return Profile.ProdGas.GetArray_RatePerProductionDay
        Return Profile.Oil.GetArray_RatePerProductionDay
    End Function
    Friend Overrides Function GetArray_MeasuredCumulative() As Double()
        Dim Profile As DatabaseProductionProfile = PrimaryMeasuredProductionProfile
        If Profile Is Nothing OrElse Profile.NoDataFound Then Return Nothing
        If HydrocarbonFluid = HydrocarbonFluids.Gas Then Return Profile.ProdGas.GetCumArray
        Return Profile.Oil.GetCumArray
    End Function

    Public Overrides Sub ScaleVolumes(ByVal Multiplier As Double)
        MyBase.ScaleVolumes(Multiplier)
        dQ_dX_OnPlateau *= Multiplier
        CutOff *= Multiplier
    End Sub

End Class
