''' <summary>
''' Holds one well's settings for one scenario. Reserve limits are cached as NaN until they are
''' needed, and any status or settings change resets them.
''' </summary>
Public Class WellProperties
    Inherits NodeProperties
    Implements IProductionSource, IComparable(Of WellProperties)

#Region " FIELDS AND PROPERTIES"

    ''' <summary>
    ''' These types are saved and read by member name. Renaming a member stops existing rows from
    ''' parsing; the numbers themselves are not stored.
    ''' </summary>
    Public Enum InflowEquationTypes
        Linear = 1
        GasPseudoPressure = 2
    End Enum

    ''' <summary>
    ''' Saved and read by name, like InflowEquationTypes.
    ''' </summary>
    Public Enum LocalReservoirPressureOptions
        FromReservoir = 0
        FromWellTableBhp = 1
        FromWellTableThp = 2
    End Enum

    Public Const HIGH_PI As Double = 1.0E+20

    Private m_PrimaryControlIsProdModelRates As Boolean = True
    Private m_ResWellDatumShiftOption As ParameterSpecification
    Private m_DrillingWork As WorkItem
    Private m_Cost As Double
    Public TGLRonlyBelowMaxLiftGas As Boolean = False
    Private m_GPP_A As Double
    Private m_GPP_F As Double
    Private m_ReservoirWellDatumShift As Double

    Public Property InflowEquation As WellProperties.InflowEquationTypes = WellProperties.InflowEquationTypes.Linear

    Public Property GPP_A As Double
        Get
            Return m_GPP_A
        End Get
        Set(value As Double)
            ' Negative values are stored as 0.
            If value < 0 Then value = 0
            m_GPP_A = value
        End Set
    End Property
    Public Property GPP_F As Double
        Get
            Return m_GPP_F
        End Get
        Set(value As Double)
            If value < 0 Then value = 0
            m_GPP_F = value
        End Set
    End Property

    Public Property ReservoirWellDatumShift As Double
        Get
            ' The datum shift applies only when pressure comes from the reservoir. In the other
            ' modes this getter returns 0, but the stored value is kept. CopySettingsTo and the
            ' database writer both go through this getter.
            If LocalReservoirPressureOption = LocalReservoirPressureOptions.FromReservoir Then
                Return m_ReservoirWellDatumShift
            Else
                Return 0.0
            End If
        End Get
        Set(value As Double)
            m_ReservoirWellDatumShift = value
        End Set
    End Property
    Public Property ResWellDatumShiftOption As ParameterSpecification
        Get
            Return m_ResWellDatumShiftOption
        End Get
        Set(value As ParameterSpecification)
            m_ResWellDatumShiftOption = value
        End Set
    End Property

    Public Overrides Property PressureCalcType As PressureCalcTypes
        Get
            ' Increment-profile wells never calculate pressure, so None is returned whatever type
            ' is stored. Assigning to the property name sets the value this getter returns.
            If Well.ProfileType = Well.ProfileTypes.Increment Then
                PressureCalcType = PressureCalcTypes.None
            Else
                Return MyBase.PressureCalcType
            End If
        End Get
        Set(value As PressureCalcTypes)
            ' These three calculation types are rejected for wells and raise an exception before
            ' anything is stored.
            If value = PressureCalcTypes.HeadVsLiquidRateTable Or value = PressureCalcTypes.CompressionRatioVsGasRateTable Or value = PressureCalcTypes.Linear Then
                Throw New FUTUREException(Name & " - WellElements cannot have their pressure calculation type set to " & value.ToString & ". ")
            End If
            MyBase.PressureCalcType = value
        End Set
    End Property
    Private m_LocalReservoirPressureOption As LocalReservoirPressureOptions = LocalReservoirPressureOptions.FromReservoir

    Public Property LocalReservoirPressureOption As LocalReservoirPressureOptions
        Get
            ' Only a non-adjustable Table model honours the stored option. Every other model
            ' reports FromReservoir. The THP option needs a top pipeline id; without one it
            ' reports BHP. Assigning to the property name sets the value this getter returns.
            If ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Table And Not ProductionModel.TableIsAdjustable Then
                LocalReservoirPressureOption = m_LocalReservoirPressureOption
                If m_LocalReservoirPressureOption = LocalReservoirPressureOptions.FromWellTableThp And String.IsNullOrWhiteSpace(TopPipelineId) Then
                    LocalReservoirPressureOption = LocalReservoirPressureOptions.FromWellTableBhp
                End If
            Else
                Return LocalReservoirPressureOptions.FromReservoir
            End If
        End Get
        Set(value As LocalReservoirPressureOptions)
            m_LocalReservoirPressureOption = value
        End Set
    End Property

    ''' <summary>
    ''' The default counts the well as one whole producer in the automatic share of reservoir
    ''' production.
    ''' </summary>
    Protected m_WellCountContribution As Double = 1.0
    Public Property WellCountContribution As Double
        Get
            Return m_WellCountContribution
        End Get
        Set(value As Double)
            m_WellCountContribution = value
        End Set
    End Property
    ''' <summary>
    ''' Any update to the underlying entity may change the limits, so both caches are reset.
    ''' </summary>
    Protected Overrides Sub m_MsEntity_GuiNeedsUpdating(sender As Object, e As FutureEventArgs)
        RequireReCalculationOfOilAndGasUrLimits()
    End Sub

    ''' <summary>
    ''' NaN marks a cached limit as stale. The limit getters recompute it on their next read.
    ''' </summary>
    Friend Sub RequireReCalculationOfOilAndGasUrLimits()
        m_OilUR_Limit = Double.NaN
        m_ProducedGasUR_Limit = Double.NaN
    End Sub

    Public Overrides Property ThpLimitType As Constraint.ConstraintTypes
        Get
            Return Well.ParentNetwork.DefaultRateLimitingTypeOfPressureConstraint
        End Get
        Set(value As Constraint.ConstraintTypes)

        End Set
    End Property

    Public Property UdfOilWeight As Double
        Get
            Return m_UdfOilWeight
        End Get
        Set(value As Double)
            ' NaN and infinite weights are stored as 0, so they cannot spread through weighted
            ' sums.
            If Double.IsNaN(value) Or Double.IsInfinity(value) Then
                value = 0
            End If
            m_UdfOilWeight = value
        End Set
    End Property
    Public Property UdfWaterWeight As Double
        Get
            Return m_UdfWaterWeight
        End Get
        Set(value As Double)
            If Double.IsNaN(value) Or Double.IsInfinity(value) Then
                value = 0
            End If
            m_UdfWaterWeight = value
        End Set
    End Property
    Public Property UdfProdGasWeight As Double
        Get
            Return m_UdfProdGasWeight
        End Get
        Set(value As Double)
            If Double.IsNaN(value) Or Double.IsInfinity(value) Then
                value = 0
            End If
            m_UdfProdGasWeight = value
        End Set
    End Property
    Public Property UdfLiftGasWeight As Double
        Get
            Return m_UdfLiftGasWeight
        End Get
        Set(value As Double)
            If Double.IsNaN(value) Or Double.IsInfinity(value) Then
                value = 0
            End If
            m_UdfLiftGasWeight = value
        End Set
    End Property

    Private m_ReservesMultiplier As Double
    Private m_ValueMultiplier As Double = 1
    Private m_RateMultiplier As Double

    Public Property ReservesMultiplier As Double
        Get
            Return m_ReservesMultiplier
        End Get
        Set(value As Double)
            ' NaN and infinity raise an exception. Zero or negative values become 1e-8, so the
            ' multiplier stays positive and the reverse scaling never divides by zero.
            If IsInfinityOrNaN(value) Then Throw New ApplicationException(Me.Name & " - anomalous reserves multiplier. Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ")
            If value <= 0 Then value = 0.00000001
            m_ReservesMultiplier = value
        End Set
    End Property

    Public Property RateMultiplier As Double
        Get
            Return m_RateMultiplier
        End Get
        Set(value As Double)
            If IsInfinityOrNaN(value) Then Throw New ApplicationException(Me.Name & " - anomalous reserves multiplier. Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ")
            If value <= 0 Then value = 0.00000001
            m_RateMultiplier = value
        End Set
    End Property

    Public Property ValueMultiplier As Double
        Get
            Return m_ValueMultiplier
        End Get
        Set(value As Double)
            ' No lower bound is applied here, unlike the rate and reserves multipliers, so zero
            ' and negative values are kept.
            If IsInfinityOrNaN(value) Then Throw New ApplicationException(Me.Name & " - anomalous reserves multiplier. Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ")
            m_ValueMultiplier = value
        End Set
    End Property

    Public APIatZeroCumOil As Double = Double.NaN
    Public delAPI_delCumOil As Double = Double.NaN

    ''' <summary>
    ''' Exactly one of this property and UptimeFactorForChartRates equals Uptime; the other is 1.
    ''' Their product is therefore always Uptime. Example: with per-calendar-day charts and uptime
    ''' 0.9, peak rates are multiplied by 0.9 here.
    ''' </summary>
    Public ReadOnly Property FactorToConvertFromPeakRatesToChartRates As Double
        Get
            If Well.ParentModel.UseProdPerCalDayInDeclineChart Then
                Return Uptime
            Else
                Return 1
            End If
        End Get
    End Property
    Public ReadOnly Property UptimeFactorForChartRates As Double
        Get
            If Well.ParentModel.UseProdPerCalDayInDeclineChart Then
                Return 1
            Else
                Return Uptime
            End If
        End Get
    End Property


    ''' <summary>
    ''' On every scenario including historical or forecast, the total cumulative injected water volume over the whole history of a well at the start of the specified scenario.
    ''' </summary>
    Public Function CumWaterInjAtPredStart() As Double Implements IProductionSource.CumWaterInjAtPredStart
        Return Well.CumWaterInjAtPredStart
    End Function

    ''' <summary>
    ''' On every scenario including historical or forecast, the total cumulative injected gas volume over the whole history of a well at the start of the specified scenario.
    ''' </summary>
    Public Function CumGasInjAtPredStart() As Double Implements IProductionSource.CumGasInjAtPredStart
        Return Well.CumGasInjAtPredStart
    End Function


    ''' <summary>
    ''' On every scenario including historical or forecast, the total cumulative produced gas volume over the whole history of a well at the start of the specified scenario.
    ''' </summary>
    Public Function CumProdGasAtPredStart() As Double Implements IProductionSource.CumProdGasAtPredStart
        Return Well.CumProdGasAtPredStart
    End Function

    ''' <summary>
    ''' On every scenario including historical or forecast, the total cumulative produced oil volume over the whole history of a well at the start of the specified scenario.
    ''' </summary>
    Public Function CumOilAtPredStart() As Double Implements IProductionSource.CumOilAtPredStart
        Return Well.CumOilAtPredStart
    End Function

    ''' <summary>
    ''' On every scenario including historical or forecast, the total cumulative produced liquid volume over the whole history of a well at the start of the specified scenario.
    ''' </summary>
    Public Function CumLiquidAtPredStart() As Double Implements IProductionSource.CumLiquidAtPredStart
        ' Example: 40 water plus 60 oil gives 100.
        Return CumWaterAtPredStart() + CumOilAtPredStart()
    End Function

    ''' <summary>
    ''' On every scenario including historical or forecast, the total cumulative total gas (lift, natural and produced) volume over the whole history of a well at the start of the specified scenario.
    ''' </summary>
    Public Function CumTotalGasAtPredStart() As Double Implements IProductionSource.CumTotalGasAtPredStart
        Return Well.CumTotalGasAtPredStart
    End Function
    Public Function CumLiftGasAtPredStart() As Double Implements IProductionSource.CumLiftGasAtPredStart
        Return Well.CumLiftGasAtPredStart
    End Function
    ''' <summary>
    ''' On every scenario including historical or forecast, the total cumulative water production over the whole history of a well at the start of the specified scenario.
    ''' </summary>
    Public Function CumWaterAtPredStart() As Double Implements IProductionSource.CumWaterAtPredStart
        Return Well.CumWaterAtPredStart
    End Function
    Public Function CumOpDaysAtPredStart() As Double Implements IProductionSource.CumOpDaysAtPredStart
        ' Taken from the first point, index 0, of the well's results profile.
        Return Well.ResultsProfile.CumulativeOperatingDays(0)
    End Function
    Public Overrides Property ImplementationDate As DateTime
        Get
            ' Without a work item, implementation and date on production are the same date.
            If ImplementationWork Is Nothing Then   'Then the completion date is not activity dependent and can be set from the data in database table GUIWells DateOnProduction field
                Return TerminationDate
            Else
                Return MyBase.ImplementationDate
            End If
        End Get
        Set(value As DateTime)
            MyBase.ImplementationDate = value
        End Set
    End Property
    Private m_CompletionDateCachedForForecast As Date = Nothing 'cached when WellCompletionDate is read on a forecast scenario - forces WellCompletion date to be constant even when the historical profiles change

    Public Overrides Property TerminationDate As DateTime
        Get
            ' A Date compared with Nothing means DateTime.MinValue, so the cache counts as empty
            ' until it is first filled. Once filled on a forecast run, the date stays fixed even
            ' if the date of the first historicals later changes.
            If m_CompletionDateCachedForForecast = Nothing Then
                Dim ReturnedDate As DateTime
                ' A well with historical production starts on its first historical date, whatever
                ' date is stored.
                If Well.HistoricalProductionExistsAtRunStart Then
                    ReturnedDate = Well.DateOfFirstHistoricals
                    If ParentModel.MeAsForecastRun IsNot Nothing Then
                        m_CompletionDateCachedForForecast = ReturnedDate
                    End If
                Else
                    ReturnedDate = MyBase.TerminationDate
                End If
                Return ReturnedDate
            Else
                Return m_CompletionDateCachedForForecast
            End If
        End Get
        Set(value As Date)
            ' The stored date is kept only for wells without a work item. When a work item exists
            ' the value is dropped, but the default-dates flag is still cleared.
            m_IsUsingDefaultDates = False
            If ImplementationWork Is Nothing Then Me.m_TerminationDate = value
        End Set
    End Property
    ''' <summary>
    ''' Wells sort by date on production. Equal dates compare as 0, so their relative order is not
    ''' fixed by this method.
    ''' </summary>
    Friend Function CompareToByOrderOfDateOnProduction(OtherWell As WellProperties) As Integer
        If Me.TerminationDate < OtherWell.TerminationDate Then Return -1
        If Me.TerminationDate = OtherWell.TerminationDate Then Return 0
        Return 1
    End Function
    Private Function IComparable_CompareTo(ByVal OtherWell As WellProperties) As Integer Implements IComparable(Of WellProperties).CompareTo
        Return CompareToByOrderOfDateOnProduction(OtherWell)
    End Function

    Private m_InitialLiquidPI As Double
    Public Property InitialLiquidPI As Double
        Get
            Return m_InitialLiquidPI
        End Get
        Set(Value As Double)
            m_InitialLiquidPI = Value
        End Set
    End Property

    ''' <summary>
    ''' A user-specified share overrides the count-based share. Example: a contribution of 1 in a
    ''' reservoir with 4 producers gives 0.25.
    ''' </summary>
    Public ReadOnly Property ShareOfReservoirProductionInCalculations As Double
        Get
            If Not Double.IsNaN(ShareOfReservoirProductionUserSpecified) Then
                Return ShareOfReservoirProductionUserSpecified
            Else
                Return WellCountContribution / ParentReservoirProperties.NumberOfProductionWells
            End If
        End Get
    End Property

    Public Property ShareOfReservoirProductionUserSpecified As Double
        Get
            Return m_ShareOfReservoirProductionUserSpecified
        End Get
        Set(value As Double)
            ' Zero or negative means no user share. It is stored as NaN, so the count-based share
            ' is used instead.
            If value <= 0 Then value = Double.NaN
            m_ShareOfReservoirProductionUserSpecified = value
        End Set
    End Property
    Private m_ShareOfReservoirProductionUserSpecified As Double = Double.NaN

    Private m_ProductionModel As ProductionModel

    Public ReadOnly Property ProductionModel As ProductionModel Implements IProductionSource.ProductionModel
        Get
            Return m_ProductionModel
        End Get
    End Property

    Public ReadOnly Property CurrentSolutionGOR As Double Implements IProductionSource.CurrentSolutionGOR
        Get
            Return ParentReservoirProperties.MaterialBalance.CurrentSolutionGOR
        End Get
    End Property

    Public ReadOnly Property ParentReservoirProperties As ReservoirProperties
        Get
            Return Well.ParentReservoir.Properties(ParentScenario)
        End Get
    End Property

    Public ReadOnly Property Well As Well
        Get
            Return ModelEntity
        End Get
    End Property

    Public Overrides Property ImplementationWork As WorkItem
        Get
            Return MyBase.ImplementationWork
        End Get
        Set(value As WorkItem)
            ' Clearing the work item reloads the cumulatives at prediction start from history,
            ' unless the model is closing.
            MyBase.ImplementationWork = value
            If value Is Nothing AndAlso Well.ReadCumsAtPredStartFromHistFlag AndAlso Not Well.ParentModel.IsClosing Then
                'so that multiple scenario wells share the cums at pred start read from the properties of one master well
                Well.ReadCumsAtPredStartFromHistIfNecessary()
            End If
        End Set
    End Property

    Public Property PrimaryControlIsProdModelRates As Boolean
        Get
            ' The model-wide setting and every profile type other than 0 force production-model
            ' rates, whatever value is stored.
            If (Well.ParentModel.PrimaryWellControlIsAlwaysProdModelRates Or Well.ProfileType <> 0) Then Return True
            Return m_PrimaryControlIsProdModelRates
        End Get
        Set(value As Boolean)
            m_PrimaryControlIsProdModelRates = value
        End Set
    End Property


    Friend Sub ReadOilUR_Limit(OilUR As Double)    'a setter allowing "m_OilUR_Limit" to be set from the ProductionModel class
        m_OilUR_Limit = OilUR
    End Sub

    Public ReadOnly Property OilUR_Limit As Double
        Get
            ' The limit is computed lazily on first read after being reset.
            If Double.IsNaN(m_OilUR_Limit) Then GetOilUR_Limit()
            Return m_OilUR_Limit
        End Get
    End Property

    Public ReadOnly Property OilUR_LimitIgnoringReserveMultiplier As Double
        Get
            If Double.IsNaN(m_OilUR_Limit) Then GetOilUR_Limit()
            ' This reverses the scaling applied in GetOilUR_Limit. Example: cumulative 100, limit
            ' 200, multiplier 0.5 gives 100 + (200 - 100) / 0.5 = 300. The ReservesMultiplier
            ' setter replaces values at or below zero with 1e-8, so a value assigned through it
            ' never makes this a division by zero.
            Return CumOilAtPredStart() + (m_OilUR_Limit - CumOilAtPredStart()) / ReservesMultiplier
        End Get
    End Property

    Private m_OilUR_Limit As Double = Double.NaN
    Private m_ProducedGasUR_Limit As Double = Double.NaN

    Friend Sub GetOilUR_Limit()
        Dim CumOilAtLastTimePoint As Double = Well.CumulativeOil(0)
        Dim ModelCumOilUpperBound As Double
        If Status > NodeStates.AncestorDisabled Then
            ModelCumOilUpperBound = ProductionModel.ModelCumOilUpperBound
        Else
            ModelCumOilUpperBound = 0
        End If
        ' The reserves multiplier scales only the volume still to come, not the cumulative already
        ' produced. Example: cumulative 100, model upper bound 300, multiplier 0.5 gives 100 + 0.5
        ' * (300 - 100) = 200. A disabled well has an upper bound of 0, so its limit is clamped to
        ' the cumulative.
        Dim CumOilAtEndOfForecast As Double = CumOilAtLastTimePoint + ReservesMultiplier * (ModelCumOilUpperBound - CumOilAtLastTimePoint)
        If CumOilAtEndOfForecast < CumOilAtLastTimePoint Then CumOilAtEndOfForecast = CumOilAtLastTimePoint
        m_OilUR_Limit = CumOilAtEndOfForecast
    End Sub

    Friend ReadOnly Property BoeReservesForStochasticCalculations As Double
        Get
            ' Oil and produced gas still to come are added in barrels of oil equivalent and then
            ' scaled by the reserves multiplier. Example: 50 oil plus 0.2 BOE per kscf times 100
            ' kscf gas gives 70, and a multiplier of 0.5 gives 35.
            Return ReservesMultiplier * (ProductionModel.CumulativeOilAtPredictionEnd() - CumOilAtPredStart() + ParentModel.BoePerKscfProdGas * (ProductionModel.CumulativeProdGasAtPredictionEnd() - CumProdGasAtPredStart()))
        End Get
    End Property

    Public ReadOnly Property BoePotentialRateAtPredictionStart As Double
        Get
            ' NaN and infinite results are reported as 0. The same holds for the potential rates
            ' below.
            Dim Value As Double = RateMultiplier * (ProductionModel.BoePotentialRateAtPredictionStart)
            If Double.IsNaN(Value) Or Double.IsInfinity(Value) Then Value = 0
            Return Value
        End Get
    End Property

    Public ReadOnly Property PotentialOilRateAtPredictionStart As Double
        Get
            Dim Value As Double = RateMultiplier * (ProductionModel.PotentialOilRateAtPredictionStart)
            If Double.IsNaN(Value) Or Double.IsInfinity(Value) Then Value = 0
            Return Value
        End Get
    End Property

    Public ReadOnly Property PotentialGasRateAtPredictionStart As Double
        Get
            Dim Value As Double = RateMultiplier * (ProductionModel.PotentialGasRateAtPredictionStart)
            If Double.IsNaN(Value) Or Double.IsInfinity(Value) Then Value = 0
            Return Value
        End Get
    End Property

    Public ReadOnly Property PotentialInjectionWaterRateAtPredictionStart As Double
        Get
            Dim Value As Double = RateMultiplier * (ProductionModel.PotentialInjectionWaterRateAtPredictionStart)
            If Double.IsNaN(Value) Or Double.IsInfinity(Value) Then Value = 0
            Return Value
        End Get
    End Property

    Public ReadOnly Property PotentialInjectionGasRateAtPredictionStart As Double
        Get
            Dim Value As Double = RateMultiplier * (ProductionModel.PotentialInjectionGasRateAtPredictionStart)
            If Double.IsNaN(Value) Or Double.IsInfinity(Value) Then Value = 0
            Return Value
        End Get
    End Property

    Public ReadOnly Property OilTechnicalReservesAtPredictionStart(Optional ApplyReserveMultiplier As Boolean = True) As Double
        Get
            ' Wells at AncestorDisabled or below have no remaining reserves.
            If Status > NodeStates.AncestorDisabled Then
                If ApplyReserveMultiplier Then
                    Return OilUR_Limit - CumOilAtPredStart()
                Else
                    Return OilUR_LimitIgnoringReserveMultiplier - CumOilAtPredStart()
                End If
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property ProducedGasTechnicalReservesAtPredictionStart(Optional ApplyReserveMultiplier As Boolean = True) As Double
        Get
            If Status > NodeStates.AncestorDisabled Then
                If ApplyReserveMultiplier Then
                    Return ProducedGasUR_Limit - CumProdGasAtPredStart()
                Else
                    Return ProducedGasUR_LimitIgnoringReserveMultiplier() - CumProdGasAtPredStart()
                End If
            Else
                Return 0
            End If
        End Get
    End Property

    Friend Sub ReadProducedGasUR_Limit(ProdGasUR As Double)    'a setter allowing "m_ProducedGasUR_Limit" to be set from the ProductionModel class
        m_ProducedGasUR_Limit = ProdGasUR
    End Sub

    Public ReadOnly Property ProducedGasUR_Limit As Double
        Get
            If Double.IsNaN(m_ProducedGasUR_Limit) Then GetProducedGasUR_Limit()
            Return m_ProducedGasUR_Limit
        End Get
    End Property

    Public ReadOnly Property ProducedGasUR_LimitIgnoringReserveMultiplier(Optional ApplyReserveMultiplier As Boolean = True) As Double
        Get
            If Double.IsNaN(m_ProducedGasUR_Limit) Then GetProducedGasUR_Limit()
            Return CumProdGasAtPredStart() + (m_ProducedGasUR_Limit - CumProdGasAtPredStart()) / ReservesMultiplier
        End Get
    End Property

    Friend Sub GetProducedGasUR_Limit()
        Dim CumProdGasAtPredStartLocal As Double = CumProdGasAtPredStart()
        Dim ModelCumProdGasUpperBound As Double
        ' Only production-network wells take the model's gas upper bound. Injection wells and
        ' disabled wells get a limit equal to the cumulative at prediction start, so their
        ' remaining produced-gas reserves are zero.
        If Well.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
            If Status > NodeStates.AncestorDisabled Then
                ModelCumProdGasUpperBound = ProductionModel.ModelCumProdGasUpperBound
            Else
                ModelCumProdGasUpperBound = CumProdGasAtPredStartLocal
            End If
        Else
            ModelCumProdGasUpperBound = CumProdGasAtPredStartLocal
        End If
        Dim CumGasAtEndOfForecast As Double = CumProdGasAtPredStartLocal + ReservesMultiplier * (ModelCumProdGasUpperBound - CumProdGasAtPredStartLocal)
        ' The test is written as Not >= so that a NaN result is replaced by the cumulative at
        ' prediction start, as well as a result below it.
        If Not (CumGasAtEndOfForecast >= CumProdGasAtPredStartLocal) Then CumGasAtEndOfForecast = CumProdGasAtPredStartLocal
        m_ProducedGasUR_Limit = CumGasAtEndOfForecast
    End Sub

#End Region 'fields and properties

#Region " PUBLIC SUBROUTINES "
    Public Overrides Sub CopySettingsTo(ByVal AnotherEntity As Entity)
        MyBase.CopySettingsTo(AnotherEntity)
        'The prime objective of the following code is so that the newly added well lies on the same yellow line as its copied well ======================================
        Dim NewWellProps As WellProperties = AnotherEntity
        If NewWellProps.ImplementationWork Is Nothing Then
            NewWellProps.Cost = Cost
            ' A well with historicals takes its date from them, so the date is copied only to
            ' wells without historicals.
            If Not NewWellProps.Well.HistoricalProductionExistsAtRunStart Then NewWellProps.TerminationDate = TerminationDate()
            ' The work item is recreated only when the source has one and the copy belongs to a
            ' different scenario. Within the same scenario no work item is created here.
            If ImplementationWork IsNot Nothing And Not NewWellProps.ParentScenario Is ParentScenario Then
                Dim MatchingWorkSequence As WorkSequenceProperties = NewWellProps.ParentScenario.WorkSequencePropsFoundFromName(ImplementationWork.ParentSequenceProperties.Name)
                If MatchingWorkSequence IsNot Nothing Then
                    ' This starts at the count of the source sequence, which places the copy at
                    ' the end when no later activity matches. The loops then lower it to the
                    ' smallest index in the matching sequence whose name equals an activity that
                    ' follows the source work item.
                    Dim MoveToStep As Integer = ImplementationWork.ParentSequenceProperties.Count   'Then the movetoact is reset to be the step of the activity with the definedstep closest before it
                    Dim Ws As Integer, Ws1 As Integer
                    For Ws = 0 To ImplementationWork.ParentSequenceProperties.Count - 1    'If there is a step which the new activity lies immediately before and it is not defined then the we use
                        Dim Work As WorkItem = ImplementationWork.ParentSequenceProperties(Ws)
                        If Work.CurrentPlaceInSequence > ImplementationWork.CurrentPlaceInSequence Then
                            For Ws1 = 0 To MatchingWorkSequence.Count - 1
                                If MatchingWorkSequence.Item(Ws1).Name = Work.Name And MoveToStep > Ws1 Then
                                    MoveToStep = Ws1
                                End If
                            Next
                        End If
                    Next
                    ' A new work item is created in the target scenario's sequence of the same
                    ' name. It takes the source duration and places the copied well at the step
                    ' found above.
                    Dim ActivityCopy As New WorkItem(MatchingWorkSequence, Guid.NewGuid.ToString)
                    ActivityCopy.ActivityBaseProps = AnotherEntity
                    ActivityCopy.MoveTo(MoveToStep, ActivityCopy.ParentSequenceProperties)
                    ActivityCopy.Duration = ImplementationWork.Duration
                End If
            End If
        End If
        'End of code that ensures the copied well lies on the same yellow line as its parent =============================================================

        ProductionModel.CopySettingsTo(NewWellProps.ProductionModel)
        NewWellProps.ShareOfReservoirProductionUserSpecified = ShareOfReservoirProductionUserSpecified
        NewWellProps.PrimaryControlIsProdModelRates = PrimaryControlIsProdModelRates
        NewWellProps.InflowEquation = InflowEquation
        ' This option and the datum shift below are read through their getters. The copy therefore
        ' receives the effective values: FromReservoir for non-table models, and a shift of 0 when
        ' the option is not FromReservoir.
        NewWellProps.LocalReservoirPressureOption = LocalReservoirPressureOption
        NewWellProps.InitialLiquidPI = InitialLiquidPI
        NewWellProps.GPP_A = GPP_A
        NewWellProps.GPP_F = GPP_F
        NewWellProps.ResWellDatumShiftOption = ResWellDatumShiftOption
        NewWellProps.ReservoirWellDatumShift = ReservoirWellDatumShift
        ' These assignments go through the setters, so a copied multiplier of zero or less becomes
        ' 1e-8 on the target.
        NewWellProps.RateMultiplier = RateMultiplier
        NewWellProps.ReservesMultiplier = ReservesMultiplier
        NewWellProps.ValueMultiplier = ValueMultiplier
        NewWellProps.UdfOilWeight = UdfOilWeight
        NewWellProps.UdfWaterWeight = UdfWaterWeight
        NewWellProps.UdfProdGasWeight = UdfProdGasWeight
        NewWellProps.UdfLiftGasWeight = UdfLiftGasWeight
        NewWellProps.APIatZeroCumOil = APIatZeroCumOil
        NewWellProps.delAPI_delCumOil = delAPI_delCumOil
        NewWellProps.WellCountContribution = WellCountContribution
        NewWellProps.TGLRonlyBelowMaxLiftGas = TGLRonlyBelowMaxLiftGas
    End Sub

#End Region 'public subroutines

#Region " EXTERNAL PACKAGE METHODS, OVERLOADS AND OVERRIDES"

    Public Sub New()
        MyBase.New()
    End Sub

    Friend Sub New(ByVal Parent_Scenario As Scenario, ParentMsEntity As EntityInModel)
        MyBase.New(Parent_Scenario, ParentMsEntity)
    End Sub

    Friend Overrides Sub New_SetupProperties()
        m_ProductionModel = New ProductionModel(Me)
        m_ReservesMultiplier = 1
        m_RateMultiplier = 1
        ' ShareOfReservoirProductionUserSpecified = 0 on the next line becomes NaN, which selects
        ' the automatic share. The date assignment is kept only when the well has no work item.
        InitialLiquidPI = 50.0
        TerminationDate = ParentScenario.ParentModel.StartDate
        ShareOfReservoirProductionUserSpecified = 0.0
        ' Injection wells start as constant-PI models with a 100000 limit on their injected fluid.
        ' Other network types keep the ProductionModel default type.
        Select Case Well.ParentNetwork.NetworkType
            Case Network.NetworkTypeList.ftProduction
                ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Decline
            Case Network.NetworkTypeList.ftWaterInjection
                WaterConstraint = 100000
                ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.ConstantPI
            Case Network.NetworkTypeList.ftGasInjection
                TotalGasConstraint = 100000
                ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.ConstantPI
        End Select
        UpdateUptimeFactorsForMeAndLowerNodes()
    End Sub

    Friend Overrides Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet, ByVal RunID As String, ByVal DatabaseToRead As FUTUREDatabase)
        ' This flag is set for the duration of the read and cleared at the end.
        m_IsReadingFromDatabaseQuery = True
        Dim InflowEquationInDatabase, LocalReservoirPressureOptionInDatabase, ResWellDatumShiftOptionInDatabase As String
        Dim CompletionLinkageInDatabase, DeclineFitMethodInDatabase, NodeStateInDatabase As String

        UptimeFactor = RemoveDBNulls(RS.Fields("WellUptime").Value, Double.NaN)
        LiquidConstraint = RemoveDBNulls(RS.Fields("MaxLiquidRate").Value, Double.NaN)
        OilConstraint = RemoveDBNulls(RS.Fields("MaxOilRate").Value, Double.NaN)
        WaterConstraint = RemoveDBNulls(RS.Fields("MaxWaterRate").Value, Double.NaN)
        TotalGasConstraint = RemoveDBNulls(RS.Fields("MaxGasRate").Value, Double.NaN)
        ProdGasConstraint = RemoveDBNulls(RS.Fields("MaxProdGasRate").Value, Double.NaN)
        LiftGasConstraint = RemoveDBNulls(RS.Fields("MaxLiftGasRate").Value, Double.NaN)
        PowerUsedConstant = RemoveDBNulls(RS.Fields("PowerUsedConstant").Value, 0.0)
        PowerUsedPerFluid.Oil = RemoveDBNulls(RS.Fields("PowerUsedPerOil").Value, 0.0)
        PowerUsedPerFluid.TotalGas = RemoveDBNulls(RS.Fields("PowerUsedPerTotalGas").Value, 0.0)
        PowerUsedPerFluid.LiftGas = RemoveDBNulls(RS.Fields("PowerUsedPerLiftGas").Value, 0.0)
        PowerUsedPerFluid.Water = RemoveDBNulls(RS.Fields("PowerUsedPerWater").Value, 0.0)
        PowerUsedPerFluid.InjectionGas = RemoveDBNulls(RS.Fields("PowerUsedPerInjGas").Value, 0.0)
        PowerUsedPerFluid.InjectionWater = RemoveDBNulls(RS.Fields("PowerUsedPerInjWater").Value, 0.0)

        InflowEquationInDatabase = RemoveDBNullsFromString(RS.Fields("InflowEquation").Value, WellProperties.InflowEquationTypes.Linear.ToString)
        ' Enum.Parse raises an exception for text that names no member, so a stored value must
        ' match a current member name exactly.
        InflowEquation = [Enum].Parse(GetType(WellProperties.InflowEquationTypes), InflowEquationInDatabase)
        InitialLiquidPI = RemoveDBNulls(RS.Fields("InitialPI").Value, 0.0)
        GPP_A = RemoveDBNulls(RS.Fields("GPP_A").Value, 0.0)
        GPP_F = RemoveDBNulls(RS.Fields("GPP_F").Value, 0.0)
        ResWellDatumShiftOptionInDatabase = RemoveDBNullsFromString(RS.Fields("ResWellDatumShiftOption").Value, ParameterSpecification.UserSpecified.ToString)
        ResWellDatumShiftOption = [Enum].Parse(GetType(ParameterSpecification), ResWellDatumShiftOptionInDatabase)
        ReservoirWellDatumShift = RemoveDBNulls(RS.Fields("ReservoirWellDatumShift").Value, 0.0)

        LocalReservoirPressureOptionInDatabase = RemoveDBNullsFromString(RS.Fields("LocalReservoirPressureOption").Value, WellProperties.LocalReservoirPressureOptions.FromReservoir.ToString)
        LocalReservoirPressureOption = [Enum].Parse(GetType(WellProperties.LocalReservoirPressureOptions), LocalReservoirPressureOptionInDatabase)

        ShareOfReservoirProductionUserSpecified = RemoveDBNulls(RS.Fields("WeightFactor").Value, Double.NaN)
        If ImplementationWork Is Nothing Then TerminationDate = RemoveDBNullsFromDate(RS.Fields("DateOnProduction").Value, #1/1/1900#)
        CompletionLinkageInDatabase = RemoveDBNullsFromString(RS.Fields("CompletionLinkage").Value, LinkageToGroup.ToGroupEnd.ToString)
        CompletionLinkage = [Enum].Parse(GetType(LinkageToGroup), CompletionLinkageInDatabase)
        CompletionLag = RemoveDBNulls(RS.Fields("CompletionLag").Value, 0.0)
        DeclineFitMethodInDatabase = RemoveDBNullsFromString(RS.Fields("DeclineFitMethod").Value, ProductionModel.DeclineFitOptions.ManualFit.ToString)
        ProductionModel.DeclineFitOption = [Enum].Parse(GetType(ProductionModel.DeclineFitOptions), DeclineFitMethodInDatabase)
        ProductionModel.AutoFitFailed_ReadFromDatabase(RemoveDBNullsFromBoolean(RS.Fields("AutoFitFailed").Value, False))
        Dim ProdModelInDatabase As String = RemoveDBNullsFromString(RS.Fields("ProdModel").Value, "Decline")
        Select Case ProdModelInDatabase
            Case "ConstantPI"
                ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.ConstantPI
            Case "Table"
                ' IsAdjustable is set before the model type. An adjustable table is read from its
                ' own table for this run; a fixed table is read from this record.
                ProductionModel.SetIsAdjustable(RemoveDBNullsFromBoolean(RS.Fields("TableIsAdjustable").Value, False), False)
                ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Table
                If ProductionModel.TableIsAdjustable Then
                    ProductionModel.AdjTable.ReadAdjustableTableFromDatabase(DatabaseToRead, RunID)
                Else
                    ProductionModel.TableFromProfile.ReadPropertiesFromRecordSet(RS)
                End If
            Case "GasOnly"
                ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly
            Case "Decline" 'decline
                ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Decline
                With ProductionModel.OilWaterDeclineModel
                    Dim DeclineTextString As String
                    If IsDBNull(RS.Fields("DeclineLiquidCalculationType").Value) Then
                        ' When the calculation-type column is null, the
                        ' IndependentRateAndCutDeclines flag chooses the mode instead.
                        If RemoveDBNullsFromBoolean(RS.Fields("IndependentRateAndCutDeclines").Value, False) Then
                            .LiquidCalculationType = DeclineModel_OilWater.LiquidCalculationTypes.IndependentCutAndRateDeclines
                        Else
                            .LiquidCalculationType = DeclineModel_OilWater.LiquidCalculationTypes.CutDeclineWithLiquidTrend 'From FUTURE v4.90 on, the liquid rate is automatically modelled in oil and cut mode. If the box is unchecked the model must be NodeProperties.LiquidCalculationTypes.CutDeclineWithLiquidTrend
                        End If
                    Else
                        DeclineTextString = RemoveDBNullsFromString(RS.Fields("DeclineLiquidCalculationType").Value, DeclineModel_OilWater.LiquidCalculationTypes.CutDeclineWithLiquidTrend.ToString)
                        .LiquidCalculationType = [Enum].Parse(GetType(DeclineModel_OilWater.LiquidCalculationTypes), DeclineTextString)
                    End If
                    With .CutModel
                        .TechnicalUR = RemoveDBNulls(RS.Fields("UR_cut").Value, 10000)

                        .HydrocarbonCutOnPlateau = RemoveDBNulls(RS.Fields("OilCutOnPlateau").Value, 1.0)
                        ' A null plateau fraction means no plateau. In that case the stored
                        ' plateau-start cumulative is loaded as the plateau end.
                        If IsDBNull(RS.Fields("PlateauFraction_cut").Value) Then
                            .UsePlateau = False
                            .CumHydrocarbonAtPlateauEnd = RemoveDBNulls(RS.Fields("CumOilAtPlateauStart_cut").Value, 0.0)
                        Else
                            .UsePlateau = True
                            .CumHydrocarbonAtPlateauStart = RemoveDBNulls(RS.Fields("CumOilAtPlateauStart_cut").Value, 0.0)
                            .PlateauFraction = RemoveDBNulls(RS.Fields("PlateauFraction_cut").Value, 0.0)
                        End If
                        Select Case RemoveDBNullsFromString(RS.Fields("OilcutDeclineEquation").Value, DeclineModel.DeclineEquation.ftExponential.ToString)
                            'Then there is no need to set the exponential or bc value
                            Case "Exponential"
                                .Equation = DeclineModel.DeclineEquation.ftExponential
                            Case "Hyperbolic"
                                .Equation = DeclineModel.DeclineEquation.ftHyperbolic
                                .ac = 0.0
                                .bc = RemoveDBNulls(RS.Fields("bc_cut").Value, 0.00000001)
                            Case "Harmonic"
                                .Equation = DeclineModel.DeclineEquation.ftHarmonic
                            ' Any equation text other than the three names lands here, including
                            ' the "C-curve" text that WritePropertiesToSqlInsertion stores. A null
                            ' column also lands here, because its default is the enum member name,
                            ' which matches none of the cases.
                            Case Else
                                ' This case may occur when an error causes the file not to be written so late that all the DeclineEquation data is NULL.
                                .Equation = DeclineModel.DeclineEquation.ftCcurve
                                .ac = RemoveDBNulls(RS.Fields("ac_cut").Value, 1)
                                If Math.Abs(.bc - RemoveDBNulls(RS.Fields("bc_cut").Value, 1)) > 0.0000000001 Then
                                    .bc = RemoveDBNulls(RS.Fields("bc_cut").Value, 1)
                                End If
                        End Select
                        Select Case RemoveDBNullsFromString(RS.Fields("OilCutPredictionStartOption").Value, "")
                            Case "HonorLastPriorHistorical"
                                .PredictionStartOption = ParameterSpecification.HonorLastPriorHistorical
                            Case "HonorLastPriorWellTest"
                                .PredictionStartOption = ParameterSpecification.HonorLastPriorWellTest
                            Case Else
                                .PredictionStartOption = ParameterSpecification.UserSpecified
                        End Select
                    End With
                    Dim OptionString As String

                    ' The rate model is read unless the oil rate comes from the cut and the liquid trend.
                    If .LiquidCalculationType <> DeclineModel_OilWater.LiquidCalculationTypes.CutDeclineWithLiquidTrend Then
                        With .RateModel
                            .TechnicalUR = RemoveDBNulls(RS.Fields("UR_rate").Value, 10000)
                            .OilRateOnPlateau = RemoveDBNulls(RS.Fields("OilRateOnPlateau").Value, 10000)

                            If IsDBNull(RS.Fields("PlateauFraction_rate").Value) Then
                                .UsePlateau = False
                                .CumHydrocarbonAtPlateauEnd = RemoveDBNulls(RS.Fields("CumOilAtPlateauStart_rate").Value, 0.0)
                            Else
                                .UsePlateau = True
                                .CumHydrocarbonAtPlateauStart = RemoveDBNulls(RS.Fields("CumOilAtPlateauStart_rate").Value, 0.0)
                                .PlateauFraction = RemoveDBNulls(RS.Fields("PlateauFraction_rate").Value, 0.0)
                            End If
                            Select Case RemoveDBNullsFromString(RS.Fields("OilrateDeclineEquation").Value, DeclineModel.DeclineEquation.ftExponential.ToString)
                                Case "Exponential"
                                    .Equation = DeclineModel.DeclineEquation.ftExponential
                                Case "Hyperbolic"
                                    .Equation = DeclineModel.DeclineEquation.ftHyperbolic
                                    .bc = RemoveDBNulls(RS.Fields("bc_rate").Value, 0.00000001)
                                Case "Harmonic" 'Then there is no need to set the bc value
                                    .Equation = DeclineModel.DeclineEquation.ftHarmonic
                                Case Else
                                    .Equation = DeclineModel.DeclineEquation.ftCcurve
                                    .ac = RemoveDBNulls(RS.Fields("ac_rate").Value, 1)
                                    If Math.Abs(.bc - RemoveDBNulls(RS.Fields("bc_rate").Value, 0.00000001)) > 0.0000000001 Then
                                        .bc = RemoveDBNulls(RS.Fields("bc_rate").Value, 0.00000001)
                                    End If
                            End Select
                            Select Case RemoveDBNullsFromString(RS.Fields("OilRatePredictionStartOption").Value, "")
                                Case "HonorLastPriorHistorical"
                                    .PredictionStartOption = ParameterSpecification.HonorLastPriorHistorical
                                Case "HonorLastPriorWellTest"
                                    .PredictionStartOption = ParameterSpecification.HonorLastPriorWellTest
                                Case Else
                                    .PredictionStartOption = ParameterSpecification.UserSpecified
                            End Select
                        End With
                    End If

                    If .LiquidCalculationType <> DeclineModel_OilWater.LiquidCalculationTypes.IndependentCutAndRateDeclines Then
                        If Not IsDBNull(RS.Fields("LiquidRate_Initial").Value) Then
                            .LiquidRate_Initial = RS.Fields("LiquidRate_Initial").Value
                            Select Case RemoveDBNullsFromString(RS.Fields("LiquidRateStartOption").Value, "")
                                Case "HonorLastPriorHistorical"
                                    .LiquidRateStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.HonorLastPriorHistorical
                                Case "HonorLastPriorWellTest"
                                    .LiquidRateStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.HonorLastPriorWellTest
                                Case Else
                                    .LiquidRateStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified
                            End Select
                        Else
                            ' When no initial liquid rate is stored, the liquid constraint just
                            ' read from MaxLiquidRate becomes the initial rate, and the constraint
                            ' itself is cleared to NaN. MaxLiquidRate must therefore be read
                            ' before this point.
                            .LiquidRate_Initial = LiquidConstraint
                            LiquidConstraint = Double.NaN
                        End If
                        .LiquidRate_Terminal = RemoveDBNulls(RS.Fields("LiquidRate_Terminal").Value, .LiquidRate_Initial)
                    End If

                    OptionString = RemoveDBNullsFromString(RS.Fields("GorStartOption").Value, "")
                    .Gor_Initial = RemoveDBNulls(RS.Fields("Gor_Initial").Value, 0.0)
                    .Gor_Terminal = RemoveDBNulls(RS.Fields("Gor_Terminal").Value, 0.0)
                    Select Case OptionString
                        Case "HonorLastPriorHistorical"
                            .GorStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.HonorLastPriorHistorical
                        Case "HonorLastPriorWellTest"
                            .GorStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.HonorLastPriorWellTest
                        Case Else
                            .GorStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified
                    End Select
                End With
            Case Else   'then the well profile value and ProductionModel.ProductionModelType should be set to reservoir
                Me.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Reservoir
        End Select
        ' When the model's database format number is below 517, Decline and GasOnly wells always
        ' produce at production-model rates and the stored flag is ignored. If ParentModel is
        ' Nothing, the lifted comparison gives Nothing, which If treats as False, so the stored
        ' flag is read instead.
        If ParentModel?.DatabaseRunOpenedFrom?.DBformat < 517 AndAlso (ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Decline Or ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly) Then
            PrimaryControlIsProdModelRates = True
        Else
            PrimaryControlIsProdModelRates = RemoveDBNullsFromBoolean(RS.Fields("ProduceAtTableRates").Value, True)
        End If

        Dim TubingName As String = RemoveDBNullsFromString(RS.Fields("TubingName").Value, "")
        TopPipelineId = TubingName

        ManifoldPressureLimit = RemoveDBNulls(RS.Fields("BhpLimit").Value, Double.NaN)
        ThpLimit = RemoveDBNulls(RS.Fields("ThpLimit").Value, Double.NaN)
        ' The CalculateThp flag maps to VfpTable or None only. The setter accepts both of these.
        If RemoveDBNullsFromBoolean(RS.Fields("CalculateThp").Value, False) Then PressureCalcType = NodeProperties.PressureCalcTypes.VfpTable Else PressureCalcType = NodeProperties.PressureCalcTypes.None

        ProductionModel.FGLRmodel.InitialFGLR = RemoveDBNulls(RS.Fields("InitialFreeGLR").Value, 0.0)
        ProductionModel.FGLRmodel.EquilibriumFGLR = RemoveDBNulls(RS.Fields("WellEquilibriumFGLR").Value, Double.NaN) 'the well upside model data
        ProductionModel.FGLRmodel.GasBreakThroughHalfLife = RemoveDBNulls(RS.Fields("GasBreakThroughHalfLife").Value, 1000000.0)       'the well upside model data
        ProductionModel.FGLRmodel.GasBreakThroughStart = RemoveDBNulls(RS.Fields("GasBreakThroughStart").Value, 0.0)      'the well upside model data
        RateMultiplier = RemoveDBNulls(RS.Fields("RateMultiplier").Value, 1.0)
        Dim UptimeUsedInProductionTable As Double = RemoveDBNulls(RS.Fields("UptimeUsedInProductionTable").Value, 0.0)
        ' The table's uptime is divided out of the rate multiplier after the stored multiplier is
        ' set. Example: multiplier 1 and table uptime 0.8 give 1.25. An uptime of zero or less
        ' leaves the multiplier unchanged.
        If UptimeUsedInProductionTable > 0 Then
            RateMultiplier = RateMultiplier * (1 / UptimeUsedInProductionTable)
        End If
        ReservesMultiplier = RemoveDBNulls(RS.Fields("ReservesMultiplier").Value, 1.0)
        ValueMultiplier = RemoveDBNulls(RS.Fields("ValueMultiplier").Value, 1.0)

        Dim OldPprodFormat As String = "FglrTrend"

        If RemoveDBNullsFromBoolean(RS.Fields("UseGasDecline").Value, False) Then
            OldPprodFormat = "DeclineModel"
        End If

        ' When the GasOptionWithDecline column is null, the older UseGasDecline flag chooses
        ' between DeclineModel and FglrTrend. Any other text raises an exception.
        Select Case RemoveDBNullsFromString(RS.Fields("GasOptionWithDecline").Value, OldPprodFormat)
            Case "FglrTrend"
                ProductionModel.GasOptionWithDecline = ProductionModel.GasOptionsWithDecline.FglrTrend
            Case "GorTrend"
                ProductionModel.GasOptionWithDecline = ProductionModel.GasOptionsWithDecline.GorTrend
            Case "DeclineModel"
                ProductionModel.GasOptionWithDecline = ProductionModel.GasOptionsWithDecline.DeclineModel
            Case Else
                Throw New ApplicationException("Unexpected value for GasOptionWithDecline. Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ")
        End Select

        ' This repeats the GOR read so that GorTrend wells get their GOR settings whatever the
        ' model type. For Decline wells it writes the same values again.
        If ProductionModel.GasOptionWithDecline = FUTURE.ProductionModel.GasOptionsWithDecline.GorTrend Then
            With ProductionModel.OilWaterDeclineModel
                .Gor_Initial = RemoveDBNulls(RS.Fields("Gor_Initial").Value, 0.0)
                .Gor_Terminal = RemoveDBNulls(RS.Fields("Gor_Terminal").Value, 0.0)
                Select Case RemoveDBNullsFromString(RS.Fields("GorStartOption").Value, "")
                    Case "HonorLastPriorHistorical"
                        .GorStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.HonorLastPriorHistorical
                    Case "HonorLastPriorWellTest"
                        .GorStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.HonorLastPriorWellTest
                    Case Else
                        .GorStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified
                End Select
            End With
        End If

        With ProductionModel.GasDeclineModel
            .TechnicalUR = RemoveDBNulls(RS.Fields("UR_Gasrate").Value, 1000)
            .GasRateOnPlateau = RemoveDBNulls(RS.Fields("GasRateOnPlateau").Value, 5000)
            If IsDBNull(RS.Fields("PlateauFraction_Gasrate").Value) Then
                .UsePlateau = False
                .CumHydrocarbonAtPlateauEnd = RemoveDBNulls(RS.Fields("CumGasAtPlateauStart_rate").Value, 0.0)
            Else
                .UsePlateau = True
                .CumHydrocarbonAtPlateauStart = RemoveDBNulls(RS.Fields("CumGasAtPlateauStart_rate").Value, 0.0)
                .PlateauFraction = RemoveDBNulls(RS.Fields("PlateauFraction_Gasrate").Value, 0.0)
            End If
            Select Case RemoveDBNullsFromString(RS.Fields("GasrateDeclineEquation").Value, "")
                Case "Exponential" 'Then there is no need to set the bc value
                    .Equation = DeclineModel.DeclineEquation.ftExponential
                Case "Hyperbolic"
                    .Equation = DeclineModel.DeclineEquation.ftHyperbolic
                    .bc = RemoveDBNulls(RS.Fields("bc_Gasrate").Value, 0.5)
                Case "Harmonic"
                    .Equation = DeclineModel.DeclineEquation.ftHarmonic
                Case Else
                    .Equation = DeclineModel.DeclineEquation.ftCcurve
                    .ac = RemoveDBNulls(RS.Fields("ac_Gasrate").Value, 1)
                    If Math.Abs(.bc - RemoveDBNulls(RS.Fields("bc_Gasrate").Value, 0)) > 0.0000000001 Then
                        .bc = RemoveDBNulls(RS.Fields("bc_Gasrate").Value, 0)
                    End If
            End Select
            Select Case RemoveDBNullsFromString(RS.Fields("GasRatePredictionStartOption").Value, "")
                Case "HonorLastPriorHistorical"
                    .PredictionStartOption = ParameterSpecification.HonorLastPriorHistorical
                Case "HonorLastPriorWellTest"
                    .PredictionStartOption = ParameterSpecification.HonorLastPriorWellTest
                Case Else
                    .PredictionStartOption = ParameterSpecification.UserSpecified
            End Select

            .Cgr_Initial = RemoveDBNulls(RS.Fields("CgrConstant").Value, 0.0)
            .Wgr_Initial = RemoveDBNulls(RS.Fields("WgrConstant").Value, 0.0)
            .Cgr_Terminal = RemoveDBNulls(RS.Fields("Cgr_Terminal").Value, .Cgr_Initial)
            .Wgr_Terminal = RemoveDBNulls(RS.Fields("Wgr_Terminal").Value, .Wgr_Initial)
            Select Case RemoveDBNullsFromString(RS.Fields("CgrWgrStartOption").Value, "")
                Case "HonorLastPriorHistorical"
                    .CgrWgrStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.HonorLastPriorHistorical
                Case "HonorLastPriorWellTest"
                    .CgrWgrStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.HonorLastPriorWellTest
                Case Else
                    .CgrWgrStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) = ParameterSpecification.UserSpecified
            End Select
        End With

        With TopChoke
            .AbandonmentWaterCut = RemoveDBNulls(RS.Fields("AbandonmentBSW").Value, Double.NaN)
            .AbandonmentPGOR = RemoveDBNulls(RS.Fields("AbandonmentGOR").Value, Double.NaN)
            .AbandonmentOilRate = RemoveDBNulls(RS.Fields("AbandonmentOilRate").Value, Double.NaN)
            .AbandonmentGasRate = RemoveDBNulls(RS.Fields("AbandonmentGasRate").Value, Double.NaN)
        End With

        TGLRConstraint = RemoveDBNulls(RS.Fields("GasLiftTargetTGLR").Value, Double.NaN)
        TGLRonlyBelowMaxLiftGas = RemoveDBNullsFromBoolean(RS.Fields("TGLRonlyBelowMaxLiftGas").Value, False)

        UdfOilWeight = RemoveDBNulls(RS.Fields("UdfOilWeight").Value, 0)
        UdfWaterWeight = RemoveDBNulls(RS.Fields("UdfWaterWeight").Value, 0)
        UdfProdGasWeight = RemoveDBNulls(RS.Fields("UdfProdGasWeight").Value, 0)
        UdfLiftGasWeight = RemoveDBNulls(RS.Fields("UdfLiftGasWeight").Value, 0)
        NodeStateInDatabase = RemoveDBNullsFromString(RS.Fields("Enabled").Value, "")
        ' An empty Enabled column falls back to the status read for the well itself.
        If String.IsNullOrEmpty(NodeStateInDatabase) Then NodeStateInDatabase = Well.NodeStatusReadFromDatabase  'This will only happen if a well is being added to a Future model
        If RemoveDBNullsFromBoolean(RS.Fields("DisabledInScenario").Value, False) Then NodeStateInDatabase = False.ToString
        ' The comparison is against the text "False". A DisabledInScenario flag overrides the
        ' Enabled column. A well whose parent is not enabled is read back as AncestorDisabled,
        ' never as active.
        If NodeStateInDatabase = False.ToString Then
            Status = NodeStates.Disabled
        ElseIf ParentNodeProperties.Status > NodeStates.AncestorDisabled Then     'Status should never be set to "active" since this may give results not consistent with the parent well settings
            Status = NodeStates.Enabled
        Else
            Status = NodeStates.AncestorDisabled
        End If

        APIatZeroCumOil = RemoveDBNulls(RS.Fields("APIatZeroCumOil").Value, Double.NaN)
        delAPI_delCumOil = RemoveDBNulls(RS.Fields("delAPI_delCumOil").Value, Double.NaN)
        Cost = RemoveDBNulls(RS.Fields("Cost").Value, Double.NaN)
        WellCountContribution = RemoveDBNulls(RS.Fields("WellCountContribution").Value, 1)
        ReadOilUR_Limit(RemoveDBNulls(RS.Fields("OilUR_Limit").Value, Double.NaN))
        ReadProducedGasUR_Limit(RemoveDBNulls(RS.Fields("ProducedGasUR_Limit").Value, Double.NaN))
        ' After all fields are read, the decline fit is marked for refresh and the UR limit caches
        ' are reset to NaN.
        m_IsReadingFromDatabaseQuery = False
        ProductionModel.AutoFitWouldNeedRefreshing = True
        RequireReCalculationOfOilAndGasUrLimits()
    End Sub

    Protected Overrides Sub WritePropertiesToSqlInsertion(ByVal SharedSqlInsertion As SqlInsertion)
        'Calling the base function should no longer be needed, as the NodeSqlInsertion was removed as of FUTURE v4.80
        With SharedSqlInsertion
            .ChangeValue("Well", Name)
            .ChangeValue("InflowEquation", InflowEquation.ToString)
            ' The effective option is written, not the stored one. A non-table well therefore
            ' always saves FromReservoir.
            .ChangeValue("LocalReservoirPressureOption", LocalReservoirPressureOption.ToString)
            .ChangeValue("InitialPI", InitialLiquidPI)
            .ChangeValue("GPP_A", GPP_A)
            .ChangeValue("GPP_F", GPP_F)
            .ChangeValue("ResWellDatumShiftOption", ResWellDatumShiftOption.ToString)
            .ChangeValue("ReservoirWellDatumShift", ReservoirWellDatumShift)
            ' This is written through the getter, which gives the first historical date for wells
            ' with historicals.
            .ChangeValue("DateOnProduction", TerminationDate)
            .ChangeValue("CompletionLinkage", CompletionLinkage.ToString)
            .ChangeValue("CompletionLag", CompletionLag)
            .ChangeValue("WeightFactor", ShareOfReservoirProductionUserSpecified)
            .ChangeValue("MaxLiquidRate", LiquidConstraint)
            .ChangeValue("MaxOilRate", OilConstraint)
            .ChangeValue("MaxWaterRate", WaterConstraint)
            .ChangeValue("MaxGasRate", TotalGasConstraint)
            .ChangeValue("MaxProdGasRate", ProdGasConstraint)
            .ChangeValue("MaxLiftGasRate", LiftGasConstraint)
            .ChangeValue("GasLiftTargetTGLR", TGLRConstraint)
            .ChangeValue("TGLRonlyBelowMaxLiftGas", TGLRonlyBelowMaxLiftGas)
            .ChangeValue("PowerUsedConstant", PowerUsedConstant)
            .ChangeValue("PowerUsedPerOil", PowerUsedPerFluid.Oil)
            .ChangeValue("PowerUsedPerTotalGas", PowerUsedPerFluid.TotalGas)
            .ChangeValue("PowerUsedPerLiftGas", PowerUsedPerFluid.LiftGas)
            .ChangeValue("PowerUsedPerWater", PowerUsedPerFluid.Water)
            .ChangeValue("PowerUsedPerInjGas", PowerUsedPerFluid.InjectionGas)
            .ChangeValue("PowerUsedPerInjWater", PowerUsedPerFluid.InjectionWater)
            .ChangeValue("UdfOilWeight", UdfOilWeight)
            .ChangeValue("UdfWaterWeight", UdfWaterWeight)
            .ChangeValue("UdfProdGasWeight", UdfProdGasWeight)
            .ChangeValue("UdfLiftGasWeight", UdfLiftGasWeight)
            .ChangeValue("WellUptime", UptimeFactor)
            Select Case ProductionModel.ProductionModelType
                Case ProductionModel.ProductionModelTypes.Reservoir
                    .ChangeValue("ProdModel", "Reservoir")
                Case ProductionModel.ProductionModelTypes.Table
                    .ChangeValue("ProdModel", "Table")
                Case ProductionModel.ProductionModelTypes.Decline
                    .ChangeValue("ProdModel", "Decline")
                Case ProductionModel.ProductionModelTypes.GasOnly
                    .ChangeValue("ProdModel", "GasOnly")
                Case ProductionModel.ProductionModelTypes.ConstantPI
                    .ChangeValue("ProdModel", "ConstantPI")
                Case Else
                    Throw New NotImplementedException("Unexpected error. Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ")
            End Select
            .ChangeValue("DeclineFitMethod", ProductionModel.DeclineFitOption.ToString)
            .ChangeValue("AutoFitFailed", ProductionModel.AutoFitFailed)
            .ChangeValue("ProduceAtTableRates", PrimaryControlIsProdModelRates)
            .ChangeValue("TableIsAdjustable", ProductionModel.TableIsAdjustable)
            ProductionModel.TableFromProfile.WritePropertiesToSqlInsertion(SharedSqlInsertion)

            .ChangeValue("UR_cut", ProductionModel.OilWaterDeclineModel.CutModel.TechnicalUR)
            If ProductionModel.OilWaterDeclineModel.CutModel.UsePlateau Then
                .ChangeValue("PlateauFraction_cut", ProductionModel.OilWaterDeclineModel.CutModel.PlateauFraction)
            Else
                .ChangeValue("PlateauFraction_cut", Nothing)
            End If
            .ChangeValue("CumOilAtPlateauStart_cut", ProductionModel.OilWaterDeclineModel.CutModel.CumHydrocarbonAtPlateauStart)
            .ChangeValue("OilCutOnPlateau", ProductionModel.OilWaterDeclineModel.CutModel.HydrocarbonCutOnPlateau)

            Select Case ProductionModel.OilWaterDeclineModel.CutModel.Equation
                Case DeclineModel.DeclineEquation.ftExponential
                    .ChangeValue("OilcutDeclineEquation", "Exponential")
                    .ChangeValue("ac_cut", Nothing)
                    .ChangeValue("bc_cut", Nothing)
                Case DeclineModel.DeclineEquation.ftHyperbolic
                    .ChangeValue("OilcutDeclineEquation", "Hyperbolic")
                    .ChangeValue("ac_cut", 0.0)
                    .ChangeValue("bc_cut", ProductionModel.OilWaterDeclineModel.CutModel.bc)
                Case DeclineModel.DeclineEquation.ftHarmonic
                    .ChangeValue("OilcutDeclineEquation", "Harmonic")
                    .ChangeValue("ac_cut", Nothing)
                    .ChangeValue("bc_cut", Nothing)
                Case Else
                    .ChangeValue("OilcutDeclineEquation", "C-curve")
                    .ChangeValue("ac_cut", ProductionModel.OilWaterDeclineModel.CutModel.ac)
                    .ChangeValue("bc_cut", ProductionModel.OilWaterDeclineModel.CutModel.bc)
            End Select
            .ChangeValue("OilCutPredictionStartOption", ProductionModel.OilWaterDeclineModel.CutModel.PredictionStartOption.ToString)

            .ChangeValue("LiquidRate_Initial", ProductionModel.OilWaterDeclineModel.LiquidRate_Initial)
            .ChangeValue("LiquidRate_Terminal", ProductionModel.OilWaterDeclineModel.LiquidRate_Terminal)
            .ChangeValue("LiquidRateStartOption", ProductionModel.OilWaterDeclineModel.LiquidRateStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR).ToString)
            .ChangeValue("Gor_Initial", ProductionModel.OilWaterDeclineModel.Gor_Initial)
            .ChangeValue("Gor_Terminal", ProductionModel.OilWaterDeclineModel.Gor_Terminal)
            .ChangeValue("GorStartOption", ProductionModel.OilWaterDeclineModel(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR).ToString)
            .ChangeValue("DeclineLiquidCalculationType", ProductionModel.OilWaterDeclineModel.LiquidCalculationType.ToString)

            .ChangeValue("UR_rate", ProductionModel.OilWaterDeclineModel.RateModel.TechnicalUR)
            If ProductionModel.OilWaterDeclineModel.RateModel.UsePlateau Then
                .ChangeValue("PlateauFraction_rate", ProductionModel.OilWaterDeclineModel.RateModel.PlateauFraction)
            Else
                .ChangeValue("PlateauFraction_rate", Nothing)
            End If
            .ChangeValue("CumOilAtPlateauStart_rate", ProductionModel.OilWaterDeclineModel.RateModel.CumHydrocarbonAtPlateauStart)
            .ChangeValue("OilRateOnPlateau", ProductionModel.OilWaterDeclineModel.RateModel.OilRateOnPlateau)

            Select Case ProductionModel.OilWaterDeclineModel.RateModel.Equation
                Case DeclineModel.DeclineEquation.ftExponential
                    .ChangeValue("OilrateDeclineEquation", "Exponential")
                    .ChangeValue("ac_rate", Nothing)
                    .ChangeValue("bc_rate", Nothing)
                Case DeclineModel.DeclineEquation.ftHyperbolic
                    .ChangeValue("OilrateDeclineEquation", "Hyperbolic")
                    .ChangeValue("ac_rate", 0.0)
                    .ChangeValue("bc_rate", ProductionModel.OilWaterDeclineModel.RateModel.bc)
                Case DeclineModel.DeclineEquation.ftHarmonic
                    .ChangeValue("OilrateDeclineEquation", "Harmonic")
                    .ChangeValue("ac_rate", Nothing)
                    .ChangeValue("bc_rate", Nothing)
                Case Else
                    .ChangeValue("OilrateDeclineEquation", "C-curve")
                    .ChangeValue("ac_rate", ProductionModel.OilWaterDeclineModel.RateModel.ac)
                    .ChangeValue("bc_rate", ProductionModel.OilWaterDeclineModel.RateModel.bc)
            End Select
            .ChangeValue("OilRatePredictionStartOption", ProductionModel.OilWaterDeclineModel.RateModel.PredictionStartOption.ToString)

            .ChangeValue("InitialFreeGLR", ProductionModel.FGLRmodel.InitialFGLR)
            .ChangeValue("WellEquilibriumFGLR", ProductionModel.FGLRmodel.EquilibriumFGLR)
            .ChangeValue("GasBreakThroughHalfLife", ProductionModel.FGLRmodel.GasBreakThroughHalfLife)
            .ChangeValue("GasBreakThroughStart", ProductionModel.FGLRmodel.GasBreakThroughStart)

            .ChangeValue("GasOptionWithDecline", ProductionModel.GasOptionWithDecline.ToString)
            .ChangeValue("UR_Gasrate", ProductionModel.GasDeclineModel.TechnicalUR)
            If ProductionModel.GasDeclineModel.UsePlateau Then
                .ChangeValue("PlateauFraction_Gasrate", ProductionModel.GasDeclineModel.PlateauFraction)
            Else
                .ChangeValue("PlateauFraction_Gasrate", Nothing)
            End If
            .ChangeValue("CumGasAtPlateauStart_rate", ProductionModel.GasDeclineModel.CumHydrocarbonAtPlateauStart)
            .ChangeValue("GasRateOnPlateau", ProductionModel.GasDeclineModel.GasRateOnPlateau)


            Select Case ProductionModel.GasDeclineModel.Equation
                Case DeclineModel.DeclineEquation.ftExponential
                    .ChangeValue("GasrateDeclineEquation", "Exponential")
                    .ChangeValue("ac_Gasrate", Nothing)
                    .ChangeValue("bc_Gasrate", Nothing)
                Case DeclineModel.DeclineEquation.ftHyperbolic
                    .ChangeValue("GasrateDeclineEquation", "Hyperbolic")
                    .ChangeValue("ac_Gasrate", 0.0)
                    .ChangeValue("bc_Gasrate", ProductionModel.GasDeclineModel.bc)
                Case DeclineModel.DeclineEquation.ftHarmonic
                    .ChangeValue("GasrateDeclineEquation", "Harmonic")
                    .ChangeValue("ac_Gasrate", Nothing)
                    .ChangeValue("bc_Gasrate", Nothing)
                Case Else
                    .ChangeValue("GasrateDeclineEquation", "C-curve")
                    .ChangeValue("ac_Gasrate", ProductionModel.GasDeclineModel.ac)
                    .ChangeValue("bc_Gasrate", ProductionModel.GasDeclineModel.bc)
            End Select
            .ChangeValue("GasRatePredictionStartOption", ProductionModel.GasDeclineModel.PredictionStartOption.ToString)
            .ChangeValue("CgrConstant", ProductionModel.GasDeclineModel.Cgr_Initial)
            .ChangeValue("WgrConstant", ProductionModel.GasDeclineModel.Wgr_Initial)
            .ChangeValue("Cgr_Terminal", ProductionModel.GasDeclineModel.Cgr_Terminal)
            .ChangeValue("Wgr_Terminal", ProductionModel.GasDeclineModel.Wgr_Terminal)
            .ChangeValue("CgrWgrStartOption", ProductionModel.GasDeclineModel.CgrWgrStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR).ToString)

            .ChangeValue("RateMultiplier", RateMultiplier)
            .ChangeValue("ReservesMultiplier", ReservesMultiplier)
            .ChangeValue("ValueMultiplier", ValueMultiplier)
            .ChangeValue("AbandonmentBSW", TopChoke.AbandonmentWaterCut)
            .ChangeValue("AbandonmentGOR", TopChoke.AbandonmentPGOR)
            .ChangeValue("AbandonmentOilRate", TopChoke.AbandonmentOilRate)
            .ChangeValue("AbandonmentGasRate", TopChoke.AbandonmentGasRate)
            ' With no top pipeline the tubing name is stored as null. On reading it becomes an
            ' empty id, which turns a THP pressure option into BHP.
            If TopPipeline IsNot Nothing Then
                .ChangeValue("TubingName", TopPipeline.DatabaseId)
            Else    'then we are are only permitted to specify the DatumPressure on the upstream adaptor
                .ChangeValue("TubingName", Nothing)
            End If
            .ChangeValue("BhpLimit", ManifoldPressureLimit)
            .ChangeValue("ThpLimit", ThpLimit)
            .ChangeValue("CalculateThp", IsCalculatingPressures)
            ' Only Disabled is written as "False". AncestorDisabled is written as "True", and on
            ' reading it is worked out again from the parent's status.
            If Status = NodeStates.Disabled Then
                .ChangeValue("Enabled", "False")
            Else
                .ChangeValue("Enabled", "True")
            End If
            ' A NaN value is stored as null, and reading a null gives NaN back.
            If Not Double.IsNaN(APIatZeroCumOil) Then
                .ChangeValue("APIatZeroCumOil", APIatZeroCumOil)
            Else
                .ChangeValue("APIatZeroCumOil", Nothing)
            End If
            If Not Double.IsNaN(delAPI_delCumOil) Then
                .ChangeValue("delAPI_delCumOil", delAPI_delCumOil)
            Else
                .ChangeValue("delAPI_delCumOil", Nothing)
            End If
            .ChangeValue("Cost", Cost)
            .ChangeValue("WellCountContribution", WellCountContribution)
            ' Both UR limits are written through their getters, so a NaN cache is computed before
            ' it is stored.
            .ChangeValue("OilUR_Limit", OilUR_Limit)
            .ChangeValue("ProducedGasUR_Limit", ProducedGasUR_Limit)
        End With
    End Sub

    Friend Overrides Function GetSqlInsertion(Database As FUTUREDatabase) As SqlInsertion
        ' The field names here match those set in WritePropertiesToSqlInsertion.
        ' GasrateDeclineEquation is the only field with an initial value that is not Nothing.
        Dim SharedSqlInsertion As New SqlInsertion(Database) With {.TableName = "GUIWells"}
        'Adding the parameters. As of FUTURE v4.80 the original SQL insertion included additional variables used in earlier systems, but never written or read in FUTURE, which have been deleted in this code.
        'The FUTURE v4.65 code did not include "DatumPressure" or "GasDeclineEquation" but these may have been obtained via SQL statements
        SharedSqlInsertion.AddField("Run", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("Well", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("InflowEquation", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("LocalReservoirPressureOption", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("InitialPI", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("GPP_A", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("GPP_F", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("ResWellDatumShiftOption", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("ReservoirWellDatumShift", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("DateOnProduction", Nothing, FutureDataType.ftDate)
        SharedSqlInsertion.AddField("CompletionLinkage", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("CompletionLag", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("WeightFactor", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("MaxLiquidRate", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("MaxOilRate", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("MaxWaterRate", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("MaxGasRate", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("MaxProdGasRate", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("MaxLiftGasRate", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("GasLiftTargetTGLR", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("TGLRonlyBelowMaxLiftGas", Nothing, FutureDataType.ftBoolean)
        SharedSqlInsertion.AddField("PowerUsedConstant", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("PowerUsedPerOil", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("PowerUsedPerTotalGas", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("PowerUsedPerLiftGas", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("PowerUsedPerWater", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("PowerUsedPerInjGas", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("PowerUsedPerInjWater", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("UdfOilWeight", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("UdfWaterWeight", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("UdfProdGasWeight", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("UdfLiftGasWeight", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("WellUptime", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("ProdModel", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("DeclineFitMethod", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("AutoFitFailed", Nothing, FutureDataType.ftBoolean)
        SharedSqlInsertion.AddField("ProduceAtTableRates", Nothing, FutureDataType.ftBoolean)
        SharedSqlInsertion.AddField("TableRun", Nothing, FutureDataType.ftString)   'Table fields written by ProductionModel.TableFromProfile.WritePropertiesToSqlInsertion(SharedSqlInsertion)
        SharedSqlInsertion.AddField("TableEntity", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("Drawdown", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("TableIsAdjustable", Nothing, FutureDataType.ftBoolean)
        SharedSqlInsertion.AddField("HonourTableShutInPeriods", Nothing, FutureDataType.ftBoolean)
        SharedSqlInsertion.AddField("TableIndexVariable", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("TableJoinOption", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("JoinTableCumulative", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("JoinHistoricalCumulative", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("TableStartOption", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("TableStartValue", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("UR_cut", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("PlateauFraction_cut", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("CumOilAtPlateauStart_cut", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("OilCutOnPlateau", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("OilcutDeclineEquation", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("ac_cut", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("bc_cut", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("OilCutPredictionStartOption", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("LiquidRate_Initial", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("LiquidRate_Terminal", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("LiquidRateStartOption", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("Gor_Initial", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("Gor_Terminal", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("GorStartOption", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("DeclineLiquidCalculationType", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("UR_rate", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("PlateauFraction_rate", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("CumOilAtPlateauStart_rate", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("OilRateOnPlateau", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("OilrateDeclineEquation", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("ac_rate", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("bc_rate", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("OilRatePredictionStartOption", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("InitialFreeGLR", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("WellEquilibriumFGLR", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("GasBreakThroughHalfLife", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("GasBreakThroughStart", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("GasOptionWithDecline", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("UR_Gasrate", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("PlateauFraction_Gasrate", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("CumGasAtPlateauStart_rate", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("GasRateOnPlateau", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("GasrateDeclineEquation", "C-curve", FutureDataType.ftString)
        SharedSqlInsertion.AddField("ac_Gasrate", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("bc_Gasrate", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("GasRatePredictionStartOption", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("CgrConstant", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("WgrConstant", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("Cgr_Terminal", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("Wgr_Terminal", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("CgrWgrStartOption", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("RateMultiplier", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("ReservesMultiplier", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("ValueMultiplier", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("AbandonmentBSW", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("AbandonmentGOR", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("AbandonmentOilRate", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("AbandonmentGasRate", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("TubingName", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("BhpLimit", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("ThpLimit", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("CalculateThp", Nothing, FutureDataType.ftBoolean)
        SharedSqlInsertion.AddField("Enabled", Nothing, FutureDataType.ftString)
        SharedSqlInsertion.AddField("APIatZeroCumOil", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("delAPI_delCumOil", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("Cost", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("WellCountContribution", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("OilUR_Limit", Nothing, FutureDataType.ftDouble)
        SharedSqlInsertion.AddField("ProducedGasUR_Limit", Nothing, FutureDataType.ftDouble)

        Return SharedSqlInsertion
    End Function

    Friend Overrides Sub WritePropertiesToDatabase(ByVal Database As FUTUREDatabase, ByVal RunID As String)
        MyBase.WritePropertiesToDatabase(Database, RunID)
        With ProductionModel
            ' An adjustable table is stored outside GUIWells. This write pairs with the read in
            ' ReadPropertiesFromRecordSet.
            If .ProductionModelType = ProductionModel.ProductionModelTypes.Table AndAlso .TableIsAdjustable Then
                .AdjTable.WritePropertiesToDatabaseIfAdjustable(Database, RunID)
            End If
        End With
    End Sub

    Friend Overrides Sub Delete()
        ' The production model is released before the base deletion, and the reference is cleared
        ' so that a second Delete skips it.
        If m_ProductionModel IsNot Nothing Then
            m_ProductionModel.Delete()
            m_ProductionModel = Nothing
        End If
        MyBase.Delete()
    End Sub

#End Region 'external package methods, overloads and overrides

#Region " OVERRIDES OF PROJECTVIEW METHODS, OVERLOADS AND OVERRIDES"

    Public Overrides Property Status As NodeStates
        Get
            Return MyBase.Status
        End Get
        Set(Value As NodeStates)
            ' Status decides whether the model's upper bounds are used, so the UR limits are reset
            ' after every change.
            MyBase.Status = Value
            Well.NotifyPropertyChanged("")
            RequireReCalculationOfOilAndGasUrLimits()
        End Set
    End Property
    Public Overrides ReadOnly Property IsAssignableToWorkSequence As Boolean
        Get
            ' Only enabled wells without historical production can be scheduled in a work
            ' sequence.
            If MyBase.IsAssignableToWorkSequence Then
                If Not Well.HistoricalProductionExistsAtRunStart AndAlso Status >= NodeStates.Enabled Then Return True
            End If
            Return False
        End Get
    End Property
#End Region 'overrides projectview methods, overloads and overrides

    Private m_UdfOilWeight As Double
    Private m_UdfWaterWeight As Double
    Private m_UdfProdGasWeight As Double
    Private m_UdfLiftGasWeight As Double

End Class
