''' <summary>
''' How a well or reservoir produces: by decline curves (oil and water, or gas), by a production
''' table (from a database profile or adjustable), at constant PI, from the reservoir, or gas only.
''' Rates are per operating day; chart rates are per calendar day when the model says so.
''' </summary>
Public Class ProductionModel

    Public Enum ProductionModelTypes As Integer
        None = 0
        Decline = 1
        Table = 2
        ConstantPI = 3
        Reservoir = 4
        GasOnly = 5
        TableBased = 6
    End Enum
    Public Enum DeclineFitOptions As Integer
        ManualFit = 0
        UserSpecified = 0
        AutoFitHistoricalData = 1
        AutoFitWellTestData = 2
        ' The names the interactive charts test: their lines drag only when the declines are fitted by hand.
        Automatic = 0
        ftAllParameters = 0
    End Enum
    ''' <summary>
    ''' Older names of the fit options: no fit is a manual fit.
    ''' </summary>
    Public Enum FitOptions As Integer
        ftNoFit = 0
        ftHistoricalData = 1
        ftWellTestData = 2
    End Enum
    Public Enum GasOptionsWithDecline As Integer
        GorTrend = 0
        FglrTrend = 1
        DeclineModel = 2
    End Enum
    ''' <summary>
    ''' Older names of the gas options.
    ''' </summary>
    Public Enum DeclineOptions As Integer
        GorTrend = 0
        FglrTrend = 1
        Decline = 2
    End Enum

    Private m_Parent As EntityInScenario
    Public ProductionModelType As ProductionModelTypes = ProductionModelTypes.Decline
    Public DeclineFitOption As DeclineFitOptions = DeclineFitOptions.ManualFit
    Public GasOptionWithDecline As GasOptionsWithDecline = GasOptionsWithDecline.GorTrend
    Public AutoFitWouldNeedRefreshing As Boolean
    Private m_AutoFitFailed As Boolean
    Private m_TableIsAdjustable As Boolean
    Private m_OilWaterDeclineModel As DeclineModel_OilWater
    Private m_GasDeclineModel As DeclineModel_Gas
    Private m_TableFromProfile As TableFromDbProfile
    Private m_AdjTable As AdjustableTable
    Private ReadOnly m_FGLRmodel As FreeGasLiquidRatioModel

    Public Sub New(ByVal Parent As EntityInScenario)
        m_Parent = Parent
        m_OilWaterDeclineModel = New DeclineModel_OilWater(Me)
        m_GasDeclineModel = New DeclineModel_Gas(Me)
        m_TableFromProfile = New TableFromDbProfile(Me)
        m_AdjTable = New AdjustableTable(Me)
        m_FGLRmodel = New FreeGasLiquidRatioModel(Me)
    End Sub

#Region "Parent"
    Public ReadOnly Property ParentAsScenarioEntity As EntityInScenario
        Get
            Return m_Parent
        End Get
    End Property
    Public ReadOnly Property ParentAsSource As IProductionSource
        Get
            Return TryCast(m_Parent, IProductionSource)
        End Get
    End Property
    Public ReadOnly Property ParentMsEntity As EntityInModelWithForecastProfile
        Get
            Return TryCast(m_Parent.ModelEntity, EntityInModelWithForecastProfile)
        End Get
    End Property
    ''' <summary>
    ''' The record a start option honours (the well's last historical or well-test record before
    ''' the start), or Nothing.
    ''' </summary>
    Friend Function RecordHonouredBy(ByVal StartOption As ParameterSpecification) As DatabaseProductionProfile
        Dim TheWell As Well = TryCast(ParentMsEntity, Well)
        If TheWell Is Nothing Then Return Nothing
        Select Case StartOption
            Case ParameterSpecification.HonorLastPriorHistorical : Return TheWell.LastHistoricalPriorToStart
            Case ParameterSpecification.HonorLastPriorWellTest : Return TheWell.LastWellTestPriorToStart
            Case Else : Return Nothing
        End Select
    End Function
    Public ReadOnly Property Uptime As Double
        Get
            Dim WellProps As WellProperties = TryCast(m_Parent, WellProperties)
            If WellProps IsNot Nothing Then Return WellProps.Uptime
            Return 1
        End Get
    End Property
    Public ReadOnly Property NetworkType As Network.NetworkTypeList
        Get
            Dim TheWell As Well = TryCast(ParentMsEntity, Well)
            If TheWell IsNot Nothing AndAlso TheWell.ParentNetwork IsNot Nothing Then Return TheWell.ParentNetwork.NetworkType
            Return Network.NetworkTypeList.ftProduction
        End Get
    End Property
    ''' <summary>
    ''' The model start date, or a well's termination date if later.
    ''' </summary>
    Public ReadOnly Property PredictionStartDate As Date
        Get
            Dim StartDate As Date = ParentMsEntity.ParentModel.StartDate
            Dim WellProps As WellProperties = TryCast(m_Parent, WellProperties)
            If WellProps IsNot Nothing AndAlso WellProps.TerminationDate > StartDate Then StartDate = WellProps.TerminationDate
            Return StartDate
        End Get
    End Property
    Public Function OperatingDaysSincePredictionStart(ByVal ForecastOADate As Double) As Double
        Return (ForecastOADate - PredictionStartDate.ToOADate) * Uptime
    End Function
    ''' <summary>
    ''' Rates are per operating day; charts show them per calendar day when the model asks for it.
    ''' </summary>
    Public ReadOnly Property FactorToConvertFromOperatingDayRateToChartRate As Double
        Get
            If ParentMsEntity.ParentModel.UseProdPerCalDayInDeclineChart Then Return Uptime
            Return 1
        End Get
    End Property
    ''' <summary>
    ''' The earliest date a decline may start: the first date of the entity's history.
    ''' </summary>
    Public ReadOnly Property EarliestDateForDeclineStart As Date
        Get
            Dim History As DatabaseProductionProfile = ParentMsEntity.HistoricalProductionProfile
            If History Is Nothing OrElse History.NoDataFound Then Return PredictionStartDate
            Return History.Dates(0)
        End Get
    End Property
#End Region

#Region "Sub-models"
    Public ReadOnly Property OilWaterDeclineModel As DeclineModel_OilWater
        Get
            Return m_OilWaterDeclineModel
        End Get
    End Property
    Public ReadOnly Property GasDeclineModel As DeclineModel_Gas
        Get
            Return m_GasDeclineModel
        End Get
    End Property
    ''' <summary>
    ''' Start option of the gas model's CGR and WGR trends.
    ''' </summary>
    Public Property GasDeclineModel(ByVal MaintainOption As DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption) As ParameterSpecification
        Get
            Return m_GasDeclineModel.CgrWgrStartOption(MaintainOption)
        End Get
        Set(value As ParameterSpecification)
            m_GasDeclineModel.CgrWgrStartOption(MaintainOption) = value
        End Set
    End Property
    Public ReadOnly Property TableFromProfile As TableFromDbProfile
        Get
            Return m_TableFromProfile
        End Get
    End Property
    Public ReadOnly Property AdjTable As AdjustableTable
        Get
            Return m_AdjTable
        End Get
    End Property
    Public ReadOnly Property TableIsAdjustable As Boolean
        Get
            Return m_TableIsAdjustable
        End Get
    End Property
    ''' <summary>
    ''' The table in use: the adjustable table if the table is adjustable, otherwise the table from
    ''' a database profile.
    ''' </summary>
    Public ReadOnly Property Table As TableModel
        Get
            If m_TableIsAdjustable Then Return m_AdjTable
            Return m_TableFromProfile
        End Get
    End Property
    ''' <summary>
    ''' Makes the table adjustable or not; a new adjustable table starts from the default when
    ''' CreateDefault is True.
    ''' </summary>
    Public Sub SetIsAdjustable(ByVal IsAdjustable As Boolean, Optional ByVal CreateDefault As Boolean = False)
        m_TableIsAdjustable = IsAdjustable
        If IsAdjustable AndAlso CreateDefault Then m_AdjTable.CreateDefaultAdjustableTable()
    End Sub
    Public ReadOnly Property FGLRmodel As FreeGasLiquidRatioModel
        Get
            Return m_FGLRmodel
        End Get
    End Property
    Public ReadOnly Property UsingDecline As Boolean
        Get
            Return ProductionModelType = ProductionModelTypes.Decline
        End Get
    End Property
    Public ReadOnly Property UsingGasDecline As Boolean
        Get
            Return ProductionModelType = ProductionModelTypes.GasOnly OrElse (UsingDecline AndAlso GasOptionWithDecline = GasOptionsWithDecline.DeclineModel)
        End Get
    End Property
    ''' <summary>
    ''' The fluid whose cumulative drives the model: produced gas for gas models, otherwise oil
    ''' (or the table's index variable).
    ''' </summary>
    Friend ReadOnly Property PrimaryFluid As TableIndexVariables
        Get
            If UsingGasDecline Then Return TableIndexVariables.ftProdGas
            If ProductionModelType = ProductionModelTypes.Table Then Return Table.IndexVariable
            Return TableIndexVariables.ftOil
        End Get
    End Property
#End Region

#Region "Auto fit"
    Public ReadOnly Property UsesAutoFit As Boolean
        Get
            Return UsingDecline AndAlso DeclineFitOption <> DeclineFitOptions.ManualFit
        End Get
    End Property
    Public ReadOnly Property AutoFitFailed As Boolean
        Get
            Return m_AutoFitFailed
        End Get
    End Property
    Public Sub AutoFitFailed_ReadFromDatabase(ByVal Value As Boolean)
        m_AutoFitFailed = Value
    End Sub
    Public ReadOnly Property AutoFitStatusString As String
        Get
            If Not UsesAutoFit Then Return ""
            If m_AutoFitFailed Then Return "AUTO FIT FAILED - USING PREVIOUS PARAMETERS" & vbLf
            Return "AUTO FIT TO " & If(DeclineFitOption = DeclineFitOptions.AutoFitWellTestData, "WELL TESTS", "HISTORY") & vbLf
        End Get
    End Property
    ''' <summary>
    ''' Refits the declines to the measured data when auto fit is chosen and the fit is out of date.
    ''' </summary>
    Public Sub AutoFitDeclinesNowIfNecessary()
        If Not UsesAutoFit OrElse Not AutoFitWouldNeedRefreshing Then Exit Sub
        Dim Success As Boolean
        If UsingGasDecline Then
            Success = m_GasDeclineModel.AutoFit()
            If Success Then m_GasDeclineModel.AutoFitCgrWgrTrends()
        Else
            Success = m_OilWaterDeclineModel.RateModel.AutoFit() And m_OilWaterDeclineModel.CutModel.AutoFit()
        End If
        m_AutoFitFailed = Not Success
        AutoFitWouldNeedRefreshing = False
    End Sub
    Public Sub RefreshDataFromUpdatedSpectreIfNecessary(ByVal IdOfUpdatedSpectre As String)
        If m_TableFromProfile.RunID = IdOfUpdatedSpectre Then m_TableFromProfile.SpecifyRunFromLongName(m_TableFromProfile.Run.LongName)
        AutoFitWouldNeedRefreshing = True
    End Sub
#End Region

#Region "Rates and ratios for charts"
    Private Function ChartRate(ByVal OpDayRate As Double) As Double
        Return OpDayRate * FactorToConvertFromOperatingDayRateToChartRate
    End Function
    Public Function ChartOilRateFromCumulative(ByVal CumulativeOil As Double) As Double
        Select Case ProductionModelType
            Case ProductionModelTypes.Table, ProductionModelTypes.TableBased
                Return ChartRate(Table.OilRateFromOilCumulative(CumulativeOil))
            Case Else
                m_OilWaterDeclineModel.MoveToPointOnCurves_CumHC(CumulativeOil)
                Return ChartRate(m_OilWaterDeclineModel.HydrocarbonRate)
        End Select
    End Function
    Public Function ChartLiquidRateFromCumulativeOil(ByVal CumulativeOil As Double) As Double
        Select Case ProductionModelType
            Case ProductionModelTypes.Table, ProductionModelTypes.TableBased
                Return ChartRate(Table.LiquidRateFromCumulativeOil(CumulativeOil))
            Case Else
                m_OilWaterDeclineModel.MoveToPointOnCurves_CumHC(CumulativeOil)
                Return ChartRate(m_OilWaterDeclineModel.LiquidRate)
        End Select
    End Function
    Public Function ChartGasRateFromCumulative(ByVal CumulativeProdGas As Double) As Double
        If ProductionModelType = ProductionModelTypes.Table OrElse ProductionModelType = ProductionModelTypes.TableBased Then Return ChartRate(Table.ProdGasRateFromProdGasCumulative(CumulativeProdGas))
        m_GasDeclineModel.MoveToPointOnCurves_CumHC(CumulativeProdGas)
        Return ChartRate(m_GasDeclineModel.HydrocarbonRate)
    End Function
    Public Function ChartInjectionGasRateFromCumulative(ByVal CumulativeInjectionGas As Double) As Double
        Return ChartRate(Table.InjGasRateFromInjGasCumulative(CumulativeInjectionGas))
    End Function
    Public Function ChartInjectionWaterRateFromCumulative(ByVal CumulativeInjectionWater As Double) As Double
        Return ChartRate(Table.InjWaterRateFromInjWaterCumulative(CumulativeInjectionWater))
    End Function
    Private ReadOnly Property IsTable As Boolean
        Get
            Return ProductionModelType = ProductionModelTypes.Table OrElse ProductionModelType = ProductionModelTypes.TableBased
        End Get
    End Property
    Public Function ChartOilRateFromOADate(ByVal OADate As Double) As Double
        If IsTable Then Return ChartRate(Table.OilRateFromOADate(OADate))
        ' A gas well's oil is its condensate: the gas rate times the CGR, as the forecast takes it.
        If ProductionModelType = ProductionModelTypes.GasOnly Then
            m_GasDeclineModel.MoveToPointOnCurves_Date(Date.FromOADate(OADate))
            Return ChartRate(m_GasDeclineModel.HydrocarbonRate * m_GasDeclineModel.Cgr)
        End If
        m_OilWaterDeclineModel.MoveToPointOnCurves_Date(Date.FromOADate(OADate))
        Return ChartRate(m_OilWaterDeclineModel.HydrocarbonRate)
    End Function
    Public Function ChartWaterRateFromOADate(ByVal OADate As Double) As Double
        If IsTable Then Return ChartRate(Table.WaterRateFromOADate(OADate))
        ' Only a gas well takes its water from the WGR; an oil decline with a gas decline takes it
        ' from the oil and water declines, as the forecast does.
        If ProductionModelType = ProductionModelTypes.GasOnly Then
            m_GasDeclineModel.MoveToPointOnCurves_Date(Date.FromOADate(OADate))
            Return ChartRate(m_GasDeclineModel.HydrocarbonRate * m_GasDeclineModel.Wgr)
        End If
        m_OilWaterDeclineModel.MoveToPointOnCurves_Date(Date.FromOADate(OADate))
        Return ChartRate(m_OilWaterDeclineModel.WaterRate)
    End Function
    Public Function ChartLiquidRateFromOADate(ByVal OADate As Double) As Double
        If IsTable Then Return ChartRate(Table.LiquidRateFromOADate(OADate))
        If ProductionModelType = ProductionModelTypes.GasOnly Then
            m_GasDeclineModel.MoveToPointOnCurves_Date(Date.FromOADate(OADate))
            Return ChartRate(m_GasDeclineModel.HydrocarbonRate * (m_GasDeclineModel.Cgr + m_GasDeclineModel.Wgr))
        End If
        m_OilWaterDeclineModel.MoveToPointOnCurves_Date(Date.FromOADate(OADate))
        Return ChartRate(m_OilWaterDeclineModel.LiquidRate)
    End Function
    ''' <summary>
    ''' Produced gas rate: from the gas decline, or from the oil decline with the GOR (or free
    ''' gas:liquid) trend.
    ''' </summary>
    Public Function ChartGasRateFromOADate(ByVal OADate As Double) As Double
        Return ChartRate(GasRateFromOADate(OADate))
    End Function
    Private Function GasRateFromOADate(ByVal OADate As Double) As Double
        If IsTable Then Return Table.GasRateFromOADate(OADate)
        If UsingGasDecline Then
            m_GasDeclineModel.MoveToPointOnCurves_Date(Date.FromOADate(OADate))
            Return m_GasDeclineModel.HydrocarbonRate
        End If
        m_OilWaterDeclineModel.MoveToPointOnCurves_Date(Date.FromOADate(OADate))
        Dim OilRate As Double = m_OilWaterDeclineModel.HydrocarbonRate
        If GasOptionWithDecline = GasOptionsWithDecline.GorTrend Then Return m_OilWaterDeclineModel.Gor * OilRate
        Return m_FGLRmodel.FGLR * m_OilWaterDeclineModel.LiquidRate + ParentAsSource.CurrentSolutionGOR * OilRate
    End Function
    Public Function ChartInjectionGasRateFromOADate(ByVal OADate As Double) As Double
        Return ChartRate(Table.InjectionGasRateFromOADate(OADate))
    End Function
    Public Function ChartInjectionWaterRateFromOADate(ByVal OADate As Double) As Double
        Return ChartRate(Table.InjectionWaterRateFromOADate(OADate))
    End Function
    Public Function WaterCutFromCumulative(ByVal CumulativeOil As Double) As Double
        If IsTable Then Return Table.WaterCutFromCumulative(CumulativeOil)
        m_OilWaterDeclineModel.MoveToPointOnCurves_CumHC(CumulativeOil)
        Return 1 - m_OilWaterDeclineModel.HydrocarbonCut
    End Function
    Public Function OilCutFromCumulative(ByVal CumulativeOil As Double) As Double
        Return 1 - WaterCutFromCumulative(CumulativeOil)
    End Function
    Public Function WaterOilRatioFromCumulative(ByVal CumulativeOil As Double) As Double
        Dim OilCut As Double = OilCutFromCumulative(CumulativeOil)
        If OilCut <= 0 Then Return Double.PositiveInfinity
        Return (1 - OilCut) / OilCut
    End Function
    Public Function PGORFromCumulativeOil(ByVal CumulativeOil As Double) As Double
        If IsTable Then Return Table.PGORFromCumulativeOil(CumulativeOil)
        m_OilWaterDeclineModel.MoveToPointOnCurves_CumHC(CumulativeOil)
        If GasOptionWithDecline = GasOptionsWithDecline.GorTrend Then Return m_OilWaterDeclineModel.Gor
        Dim OilCut As Double = m_OilWaterDeclineModel.HydrocarbonCut
        If OilCut <= 0 Then Return 0
        Return ParentAsSource.CurrentSolutionGOR + m_FGLRmodel.FGLRfromCumLiquid(m_OilWaterDeclineModel.CumLiquid) / OilCut
    End Function
    Public Function FGLRfromCumLiquid(ByVal CumulativeLiquid As Double) As Double
        If IsTable Then Return Table.FGLRfromCumLiquid(CumulativeLiquid)
        Return m_FGLRmodel.FGLRfromCumLiquid(CumulativeLiquid)
    End Function
    Public Function CGRFromCumulativeProdGas(ByVal CumulativeProdGas As Double) As Double
        If IsTable Then Return Table.CgrFromCumulativeProdGas(CumulativeProdGas)
        m_GasDeclineModel.MoveToPointOnCurves_CumHC(CumulativeProdGas)
        Return m_GasDeclineModel.Cgr
    End Function
    Public Function WGRFromCumulativeProdGas(ByVal CumulativeProdGas As Double) As Double
        If IsTable Then Return Table.WgrFromCumulativeProdGas(CumulativeProdGas)
        m_GasDeclineModel.MoveToPointOnCurves_CumHC(CumulativeProdGas)
        Return m_GasDeclineModel.Wgr
    End Function
    ''' <summary>
    ''' Sets the free-gas:liquid trend from three dragged points: breakthrough start (x of point 0),
    ''' initial ratio (y of point 0), equilibrium ratio (y of point 2) and half-life (x of point 1
    ''' from the start).
    ''' </summary>
    Public Sub AdjustFGLR(ByVal FunctionX() As Double, ByVal FunctionY() As Double, ByVal IndexOfPointBeingDragged As Integer)
        With m_FGLRmodel
            .GasBreakThroughStart = Math.Max(0, FunctionX(0))
            .InitialFGLR = Math.Max(0, FunctionY(0))
            If FunctionY.Length > 2 Then .EquilibriumFGLR = Math.Max(0, FunctionY(2))
            If FunctionX.Length > 1 Then
                Dim Initial As Double = .InitialFGLR, Equilibrium As Double = If(Double.IsNaN(.EquilibriumFGLR), 0, .EquilibriumFGLR)
                Dim Fraction As Double = If(Equilibrium <> Initial, (FunctionY(1) - Equilibrium) / (Initial - Equilibrium), 0.5)
                Dim Span As Double = FunctionX(1) - .GasBreakThroughStart
                If Fraction > 0 AndAlso Fraction < 1 AndAlso Span > 0 Then .GasBreakThroughHalfLife = Span * Math.Log(2) / -Math.Log(Fraction)
            End If
        End With
    End Sub
#End Region

#Region "Values at prediction start and end"
    Public ReadOnly Property PotentialOilRateAtPredictionStart As Double
        Get
            If IsTable Then Return Table.OilRateFromOADate(PredictionStartDate.ToOADate)
            If UsingGasDecline Then
                m_GasDeclineModel.MoveToPointOnCurves_CumHC(m_GasDeclineModel.CumHydrocarbonAtPredictionStart)
                Return m_GasDeclineModel.HydrocarbonRate * m_GasDeclineModel.Cgr
            End If
            m_OilWaterDeclineModel.MoveToPointOnCurves_CumHC(m_OilWaterDeclineModel.PrimaryDeclineModel.CumHydrocarbonAtPredictionStart)
            Return m_OilWaterDeclineModel.HydrocarbonRate
        End Get
    End Property
    Public ReadOnly Property PotentialWaterRateAtPredictionStart As Double
        Get
            If IsTable Then Return Table.WaterRateFromOADate(PredictionStartDate.ToOADate)
            If UsingGasDecline Then
                m_GasDeclineModel.MoveToPointOnCurves_CumHC(m_GasDeclineModel.CumHydrocarbonAtPredictionStart)
                Return m_GasDeclineModel.HydrocarbonRate * m_GasDeclineModel.Wgr
            End If
            m_OilWaterDeclineModel.MoveToPointOnCurves_CumHC(m_OilWaterDeclineModel.PrimaryDeclineModel.CumHydrocarbonAtPredictionStart)
            Return m_OilWaterDeclineModel.WaterRate
        End Get
    End Property
    Public ReadOnly Property PotentialGasRateAtPredictionStart As Double
        Get
            Return GasRateFromOADate(PredictionStartDate.ToOADate)
        End Get
    End Property
    Public ReadOnly Property PotentialInjectionWaterRateAtPredictionStart As Double
        Get
            If NetworkType <> Network.NetworkTypeList.ftWaterInjection Then Return 0
            Return Table.InjectionWaterRateFromOADate(PredictionStartDate.ToOADate)
        End Get
    End Property
    Public ReadOnly Property PotentialInjectionGasRateAtPredictionStart As Double
        Get
            If NetworkType <> Network.NetworkTypeList.ftGasInjection Then Return 0
            Return Table.InjectionGasRateFromOADate(PredictionStartDate.ToOADate)
        End Get
    End Property
    ''' <summary>
    ''' Oil plus produced gas as barrels of oil equivalent.
    ''' </summary>
    Public ReadOnly Property BoePotentialRateAtPredictionStart As Double
        Get
            Return PotentialOilRateAtPredictionStart + ParentMsEntity.ParentModel.BoePerKscfProdGas * PotentialGasRateAtPredictionStart
        End Get
    End Property
    ''' <summary>
    ''' Operating days from prediction start to the model's end date.
    ''' </summary>
    Private ReadOnly Property OperatingDaysToPredictionEnd As Double
        Get
            Return Math.Max(0, OperatingDaysSincePredictionStart(ParentMsEntity.ParentModel.EndDate.ToOADate))
        End Get
    End Property
    Public Function CumulativeOilAtPredictionEnd() As Double
        If IsTable Then Return Table.CumulativeOil(Table.IndexVariableFromOperatingDaysSincePredStart(OperatingDaysToPredictionEnd))
        If UsingGasDecline Then
            m_GasDeclineModel.MoveToPointOnCurves_OperatingDaysSincePredictionStart(OperatingDaysToPredictionEnd)
            Return m_GasDeclineModel.CumOil
        End If
        m_OilWaterDeclineModel.MoveToPointOnCurves_OperatingDaysSincePredictionStart(OperatingDaysToPredictionEnd)
        Return m_OilWaterDeclineModel.CumOil
    End Function
    Public Function CumulativeLiquidAtPredictionEnd() As Double
        If IsTable Then Return Table.CumulativeLiquid(Table.IndexVariableFromOperatingDaysSincePredStart(OperatingDaysToPredictionEnd))
        m_OilWaterDeclineModel.MoveToPointOnCurves_OperatingDaysSincePredictionStart(OperatingDaysToPredictionEnd)
        Return m_OilWaterDeclineModel.CumLiquid
    End Function
    Public Function CumulativeProdGasAtPredictionEnd() As Double
        If IsTable Then Return Table.CumulativeProdGas(Table.IndexVariableFromOperatingDaysSincePredStart(OperatingDaysToPredictionEnd))
        If UsingGasDecline Then
            m_GasDeclineModel.MoveToPointOnCurves_OperatingDaysSincePredictionStart(OperatingDaysToPredictionEnd)
            Return m_GasDeclineModel.CumHydrocarbon
        End If
        Dim CumOilEnd As Double = CumulativeOilAtPredictionEnd()
        Return ParentAsSource.CumProdGasAtPredStart + (CumOilEnd - ParentAsSource.CumOilAtPredStart) * PGORFromCumulativeOil(CumOilEnd)
    End Function
    Public Function CumulativeOilForCurrentValueOfIndexVariable() As Double
        If IsTable Then Return Table.CumulativeOil()
        Return m_OilWaterDeclineModel.CumOil
    End Function
    Public Function CumulativeProdGasForCurrentValueOfIndexVariable() As Double
        If IsTable Then Return Table.CumulativeProdGas()
        Return m_GasDeclineModel.CumHydrocarbon
    End Function
    Public ReadOnly Property ModelCumOilLowerBound As Double
        Get
            If IsTable Then Return Table.CumOilLowerBound
            Return Math.Min(m_OilWaterDeclineModel.PrimaryDeclineModel.CumHydrocarbonAtPlateauStart, ParentAsSource.CumOilAtPredStart)
        End Get
    End Property
    Public ReadOnly Property ModelCumOilUpperBound As Double
        Get
            If IsTable Then Return Table.CumOilUpperBound
            With m_OilWaterDeclineModel.PrimaryDeclineModel
                Return .URwithCutOff(.CutOff)
            End With
        End Get
    End Property
    Public ReadOnly Property ModelCumProdGasLowerBound As Double
        Get
            If IsTable Then Return Table.CumProdGasLowerBound
            Return Math.Min(m_GasDeclineModel.CumHydrocarbonAtPlateauStart, ParentAsSource.CumProdGasAtPredStart)
        End Get
    End Property
    Public ReadOnly Property ModelCumProdGasUpperBound As Double
        Get
            If IsTable Then Return Table.CumProdGasUpperBound
            Return m_GasDeclineModel.URwithCutOff(m_GasDeclineModel.CutOff)
        End Get
    End Property
#End Region

#Region "Settings"
    ''' <summary>
    ''' Sets each model's current point back to the prediction start (tables to their start value).
    ''' </summary>
    Public Sub InitialiseIndexVariables()
        If IsTable Then
            Table.ValueOfIndexVariable = Table.StartValue
            Exit Sub
        End If
        ' An oil decline with its gas from a gas decline uses both.
        If UsingGasDecline Then m_GasDeclineModel.MoveToPointOnCurves_CumHC(m_GasDeclineModel.CumHydrocarbonAtPredictionStart)
        If Not UsingGasDecline OrElse UsingDecline Then m_OilWaterDeclineModel.MoveToPointOnCurves_CumHC(m_OilWaterDeclineModel.PrimaryDeclineModel.CumHydrocarbonAtPredictionStart)
    End Sub
    ''' <summary>
    ''' Moves the current point on by the volumes of a calculation step, in the model's own volumes
    ''' (without the reserves multiplier): a table along its index variable (a date-indexed table
    ''' follows the run's dates by itself), the declines along their cumulatives.
    ''' </summary>
    Public Sub MoveOnByStepVolumes(ByVal Oil As Double, ByVal ProdGas As Double, ByVal Water As Double, ByVal OperatingDays As Double, ByVal InjectionGas As Double, ByVal InjectionWater As Double)
        If IsTable Then
            With Table
                Select Case .IndexVariable
                    Case TableIndexVariables.ftOil : .ValueOfIndexVariable += Oil
                    Case TableIndexVariables.ftProdGas : .ValueOfIndexVariable += ProdGas
                    Case TableIndexVariables.ftWater : .ValueOfIndexVariable += Water
                    Case TableIndexVariables.ftLiquid : .ValueOfIndexVariable += Oil + Water
                    Case TableIndexVariables.ftOperatingDays : .ValueOfIndexVariable += OperatingDays
                    Case TableIndexVariables.ftInjectionGas : .ValueOfIndexVariable += InjectionGas
                    Case TableIndexVariables.ftInjectionWater : .ValueOfIndexVariable += InjectionWater
                End Select
            End With
            Exit Sub
        End If
        If UsingGasDecline Then m_GasDeclineModel.MoveToPointOnCurves_CumHC(m_GasDeclineModel.CumHydrocarbon + ProdGas)
        If Not UsingGasDecline OrElse UsingDecline Then m_OilWaterDeclineModel.MoveToPointOnCurves_CumHC(m_OilWaterDeclineModel.CumOil + Oil)
    End Sub
    ''' <summary>
    ''' Injectors in a network need a table: a decline model of a well in an injection network is
    ''' turned into an adjustable table.
    ''' </summary>
    Public Sub EnsureSuitableForNetwork()
        If NetworkType <> Network.NetworkTypeList.ftProduction AndAlso Not IsTable Then
            ProductionModelType = ProductionModelTypes.Table
            SetIsAdjustable(True, True)
        End If
    End Sub
    Public Sub CopySettingsTo(ByVal Other As ProductionModel)
        Other.ProductionModelType = ProductionModelType
        Other.DeclineFitOption = DeclineFitOption
        Other.GasOptionWithDecline = GasOptionWithDecline
        Other.m_AutoFitFailed = m_AutoFitFailed
        Other.AutoFitWouldNeedRefreshing = AutoFitWouldNeedRefreshing
        Other.m_TableIsAdjustable = m_TableIsAdjustable
        Other.m_OilWaterDeclineModel.CopyAllValuesFromAnotherModel(m_OilWaterDeclineModel)
        Other.m_GasDeclineModel.CopyAllValuesFromAnotherModel(m_GasDeclineModel)
        m_TableFromProfile.CopySettingsTo(Other.m_TableFromProfile)
        m_AdjTable.CopySettingsTo(Other.m_AdjTable)
        m_FGLRmodel.CopyTo(Other.m_FGLRmodel)
    End Sub
    ''' <summary>
    ''' Scales every volume of the model by Multiplier, so the data no longer shows real values.
    ''' </summary>
    Public Sub Annonymize(ByVal Multiplier As Double)
        m_OilWaterDeclineModel.ScaleVolumes(Multiplier)
        m_GasDeclineModel.ScaleVolumes(Multiplier)
        m_AdjTable.Annonymize(Multiplier)
        m_FGLRmodel.GasBreakThroughStart *= Multiplier
        m_FGLRmodel.GasBreakThroughHalfLife *= Multiplier
    End Sub
    ''' <summary>
    ''' Text that changes whenever a setting of the model that shapes its curves changes.
    ''' </summary>
    Public ReadOnly Property ProductionModelSettingsSummary As String
        Get
            Dim sb As New System.Text.StringBuilder
            sb.Append(ProductionModelType.ToString).Append("|").Append(DeclineFitOption.ToString).Append("|").Append(GasOptionWithDecline.ToString).Append("|").Append(m_TableIsAdjustable)
            If IsTable Then
                sb.Append("|").Append(Table.IndexVariable.ToString).Append("|").Append(Table.StartValue)
            ElseIf UsingGasDecline Then
                sb.Append("|").Append(m_GasDeclineModel.ParameterValuesString)
            Else
                sb.Append("|").Append(m_OilWaterDeclineModel.LiquidCalculationType.ToString).Append("|").Append(m_OilWaterDeclineModel.RateModel.ParameterValuesString).Append("|").Append(m_OilWaterDeclineModel.CutModel.ParameterValuesString)
            End If
            Return sb.ToString
        End Get
    End Property
    Public ReadOnly Property OilParameterSummaryDisplayString As String
        Get
            If IsTable Then Return Table.OilParameterValuesString
            Return m_OilWaterDeclineModel.ParameterSummaryDisplayString
        End Get
    End Property
    Public ReadOnly Property GasParameterSummaryDisplayString As String
        Get
            If IsTable Then Return Table.GasParameterValuesString
            Return m_GasDeclineModel.ParameterSummaryDisplayString
        End Get
    End Property
    Public Sub Delete()
        m_TableFromProfile.Delete()
        m_AdjTable.Delete()
        m_OilWaterDeclineModel = Nothing
        m_GasDeclineModel = Nothing
        m_Parent = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Free gas produced per unit of liquid: the initial ratio until gas breakthrough, then moving
    ''' towards the equilibrium ratio (the reservoir's if none is given), halving the difference
    ''' every GasBreakThroughHalfLife of cumulative liquid.
    ''' </summary>
    Public Class FreeGasLiquidRatioModel

        Private ReadOnly m_Parent As ProductionModel
        Public InitialFGLR As Double
        Public EquilibriumFGLR As Double = Double.NaN
        Public GasBreakThroughHalfLife As Double = 1000000.0
        Public GasBreakThroughStart As Double

        Friend Sub New(ByVal Parent As ProductionModel)
            m_Parent = Parent
        End Sub

        Private ReadOnly Property EquilibriumInUse As Double
            Get
                If Not Double.IsNaN(EquilibriumFGLR) Then Return EquilibriumFGLR
                Dim WellProps As WellProperties = TryCast(m_Parent.ParentAsScenarioEntity, WellProperties)
                If WellProps IsNot Nothing AndAlso WellProps.ParentReservoirProperties IsNot Nothing Then Return WellProps.ParentReservoirProperties.MaterialBalance.EquilibriumFreeGasLiquidRatio
                Return InitialFGLR
            End Get
        End Property
        Public Function FGLRfromCumLiquid(ByVal CumulativeLiquid As Double) As Double
            If CumulativeLiquid <= GasBreakThroughStart OrElse GasBreakThroughHalfLife <= 0 Then Return InitialFGLR
            Dim Eq As Double = EquilibriumInUse
            Return Eq + (InitialFGLR - Eq) * 0.5 ^ ((CumulativeLiquid - GasBreakThroughStart) / GasBreakThroughHalfLife)
        End Function
        ''' <summary>
        ''' The ratio at the current point of the oil and water decline.
        ''' </summary>
        Public ReadOnly Property FGLR As Double
            Get
                Return FGLRfromCumLiquid(m_Parent.OilWaterDeclineModel.CumLiquid)
            End Get
        End Property
        Friend Sub CopyTo(ByVal Other As FreeGasLiquidRatioModel)
            Other.InitialFGLR = InitialFGLR
            Other.EquilibriumFGLR = EquilibriumFGLR
            Other.GasBreakThroughHalfLife = GasBreakThroughHalfLife
            Other.GasBreakThroughStart = GasBreakThroughStart
        End Sub

    End Class

End Class
