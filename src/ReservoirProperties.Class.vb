Option Explicit On
''' <summary>
''' Per-scenario settings for one reservoir: material balance, gas and oil composition, production
''' model and unit values. As an IProductionSource, it hands cumulative figures through to the
''' underlying Reservoir model entity. It also aggregates limits over the properties of the
''' reservoir's well segments for the same scenario.
''' </summary>
Public Class ReservoirProperties : Inherits EntityInScenario
    Implements IProductionSource

    ''' <summary>
    ''' Calls only the base constructor and leaves m_ProductionModel unassigned. Any member that
    ''' reads ProductionModel (Initialise, Pressure, the UR properties, CopySettingsTo and the SQL
    ''' methods) needs an instance built through the scenario constructor further down.
    ''' </summary>
    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Hands index-variable setup to the production model, so ProductionModel must already exist
    ''' when this is called.
    ''' </summary>
    Friend Sub Initialise()
        ProductionModel.InitialiseIndexVariables()
    End Sub

    ''' <summary>
    ''' Created as a field initialiser with this object as owner, so it exists whichever constructor
    ''' runs. Delete releases it and sets it to Nothing.
    ''' </summary>
    Private m_MaterialBalance As New MatBal(Me)
    Public ReadOnly Property MaterialBalance() As MatBal
        Get
            Return (m_MaterialBalance)
        End Get
    End Property

    ''' <summary>
    ''' Defaults to 1. The setter stores the value as given, sign included, unlike the injection and
    ''' lift-gas setters below. ReadPropertiesFromRecordSet also falls back to 1 when the column is
    ''' null.
    ''' </summary>
    Private m_OilValue As Double = 1

    Public Property OilValue() As Double
        Get
            Return (m_OilValue)
        End Get
        Set(ByVal value As Double)
            m_OilValue = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 0, and the setter keeps the sign of the value it is given.
    ''' </summary>
    Private m_WaterValue As Double = 0

    Public Property WaterValue() As Double
        Get
            Return (m_WaterValue)
        End Get
        Set(ByVal value As Double)
            m_WaterValue = value
        End Set
    End Property

    ''' <summary>
    ''' The initialiser gives 0.1, but a null GasValue column read from the database gives 0
    ''' instead.
    ''' </summary>
    Private m_GasValue As Double = 0.1

    Public Property GasValue() As Double
        Get
            Return (m_GasValue)
        End Get
        Set(ByVal value As Double)
            m_GasValue = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 0.1. ReadPropertiesFromRecordSet uses 0 for a null column.
    ''' </summary>
    Private m_WaterInjectionValue As Double = 0.1

    Public Property WaterInjectionValue() As Double
        Get
            Return (m_WaterInjectionValue)
        End Get
        Set(ByVal value As Double)
            ' Stores the magnitude, so the getter is never negative for a numeric input. For
            ' example, setting -0.25 stores 0.25.
            If value >= 0 Then
                m_WaterInjectionValue = value
            Else
                m_WaterInjectionValue = -value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts at 0.1. The setter below keeps only the magnitude, like WaterInjectionValue.
    ''' </summary>
    Private m_GasInjectionValue As Double = 0.1

    Public Property GasInjectionValue() As Double
        Get
            Return (m_GasInjectionValue)
        End Get
        Set(ByVal value As Double)
            If value >= 0 Then
                m_GasInjectionValue = value
            Else
                m_GasInjectionValue = -value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Written to and read from the LiftGasValue column. The initialiser is 0.01 but a null column
    ''' gives 0.
    ''' </summary>
    Private m_LiftGasCost As Double = 0.01

    Public Property LiftGasCost() As Double
        Get
            Return (m_LiftGasCost)
        End Get
        Set(ByVal value As Double)
            ' Same rule as the injection values: -0.02 is stored as 0.02.
            If value >= 0 Then
                m_LiftGasCost = value
            Else
                m_LiftGasCost = -value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True here, but ReadPropertiesFromRecordSet sets False when the stored column is
    ''' null.
    ''' </summary>
    Public GasCompBasedOnCorrelation As Boolean = True

    ''' <summary>
    ''' Owned composition object whose slot 0 (Fraction(i, 0), CO2(0) and so on) is the part copied,
    ''' saved and loaded by this class.
    ''' </summary>
    Private m_GasComposition As New GasComposition(Me)
    Public ReadOnly Property GasComposition() As GasComposition
        Get
            Return (m_GasComposition)
        End Get
    End Property

    ''' <summary>
    ''' Only index 0 of this composition is persisted, as the OilDensity_API column.
    ''' </summary>
    Private m_OilComposition As New OilComposition(Me)
    Public ReadOnly Property OilComposition() As OilComposition
        Get
            Return (m_OilComposition)
        End Get
    End Property

    ''' <summary>
    ''' Assigned only in the scenario constructor, which also sets its type to None.
    ''' </summary>
    Private m_ProductionModel As ProductionModel

    Public ReadOnly Property ProductionModel() As ProductionModel Implements IProductionSource.ProductionModel
        Get
            Return (m_ProductionModel)
        End Get
    End Property

    ''' <summary>
    ''' NaN is the starting value, and it is also the value read back when the database column is
    ''' null. It is copied and saved as is.
    ''' </summary>
    Public ReservesPressureDependency As Double = Double.NaN

    ''' <summary>
    ''' Taken from the material balance, not from the production model.
    ''' </summary>
    Public ReadOnly Property CurrentSolutionGOR() As Double Implements IProductionSource.CurrentSolutionGOR
        Get
            Return (MaterialBalance.CurrentSolutionGOR)
        End Get
    End Property

    ''' <summary>
    ''' The AtPredStart cumulatives all come from the underlying Reservoir entity returned by the
    ''' Reservoir property.
    ''' </summary>
    Public Function CumOilAtPredStart() As Double Implements IProductionSource.CumOilAtPredStart
        Return (Reservoir.CumOilAtPredStart)
    End Function

    Public Function CumWaterAtPredStart() As Double Implements IProductionSource.CumWaterAtPredStart
        Return (Reservoir.CumWaterAtPredStart)
    End Function

    Public Function CumLiquidAtPredStart() As Double Implements IProductionSource.CumLiquidAtPredStart
        ' Liquid is water plus oil. For example, 2,000,000 oil and 500,000 water give 2,500,000.
        Return (CumWaterAtPredStart() + CumOilAtPredStart())
    End Function

    Public Function CumTotalGasAtPredStart() As Double Implements IProductionSource.CumTotalGasAtPredStart
        Return (Reservoir.CumTotalGasAtPredStart)
    End Function
    Public Function CumProdGasAtPredStart() As Double Implements IProductionSource.CumProdGasAtPredStart
        Return (Reservoir.CumProdGasAtPredStart)
    End Function

    Public Function CumLiftGasAtPredStart() As Double Implements IProductionSource.CumLiftGasAtPredStart
        Return (Reservoir.CumLiftGasAtPredStart)
    End Function

    Public Function CumWaterInjAtPredStart() As Double Implements IProductionSource.CumWaterInjAtPredStart
        Return (Reservoir.CumWaterInjAtPredStart)
    End Function

    Public Function CumGasInjAtPredStart() As Double Implements IProductionSource.CumGasInjAtPredStart
        Return (Reservoir.CumGasInjAtPredStart)
    End Function

    Public Function CumOpDaysAtPredStart() As Double Implements IProductionSource.CumOpDaysAtPredStart
        ' Reads element 0 of the reservoir results profile's operating-day cumulative.
        Return (Reservoir.ResultsProfile.CumulativeOperatingDays(0))
    End Function

    ''' <summary>
    ''' The source of the oil technical UR depends on the model type. Decline uses the cut model's
    ''' TechnicalUR. None uses the production model's cumulative-oil upper bound. Any other type,
    ''' such as Table, raises error 7000 with a message naming the reservoir and the model type.
    ''' </summary>
    Public ReadOnly Property OilTechnicalUR_FromReservoirProductionModel() As Double
        Get
            Select Case ProductionModel.ProductionModelType
                Case FUTURE.ProductionModel.ProductionModelTypes.Decline
                    Return (ProductionModel.OilWaterDeclineModel.CutModel.TechnicalUR)
                Case FUTURE.ProductionModel.ProductionModelTypes.None
                    Return (ProductionModel.ModelCumOilUpperBound)
                Case Else
                    Err.Raise(7000, "Future.Reservoir.OilTechnicalUR_FromReservoirProductionModel", "Reservoir production model for " & Reservoir.Name & " set to " & ProductionModel.ProductionModelType.ToString & ". Please contact Jordan on +44 20 7946 0000")
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Decline reports 0 produced-gas UR. None uses the model's cumulative produced-gas upper
    ''' bound. Other types raise error 7000, as the oil version does.
    ''' </summary>
    Public ReadOnly Property ProducedGasTechnicalUR_FromReservoirProductionModel() As Double
        Get
            Select Case ProductionModel.ProductionModelType
                Case FUTURE.ProductionModel.ProductionModelTypes.Decline
                    Return (0)
                Case FUTURE.ProductionModel.ProductionModelTypes.None
                    Return (ProductionModel.ModelCumProdGasUpperBound)
                Case Else
                    Err.Raise(7000, "Future.Reservoir.GasTechnicalUR_FromReservoirProductionModel", "Reservoir production model for " & Reservoir.Name & " set to " & ProductionModel.ProductionModelType.ToString & ". Please contact Jordan on +44 20 7946 0000")
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Builds a new list on each call by indexing every well segment of the reservoir with this
    ''' object's ParentScenario, so the result is that scenario's well properties. Changes to the
    ''' list itself are not kept.
    ''' </summary>
    Public ReadOnly Property WellsProperties() As List(Of WellProperties)
        Get
            Dim WellPropsList As New List(Of WellProperties)
            For Each Well As Well In Reservoir.WellSegments
                WellPropsList.Add(Well(ParentScenario))
            Next
            Return (WellPropsList)
        End Get
    End Property

    ''' <summary>
    ''' Returns a Double because each well adds its WellCountContribution instead of 1. Only wells
    ''' in production networks whose Status is above ShutInForCurrentTimestep are counted. For
    ''' example, active producers contributing 1 and 0.5 give 1.5.
    ''' </summary>
    Public ReadOnly Property NumberOfProductionWells() As Double
        Get
            Dim CumulativeNumber As Double
            For Each WellProps As WellProperties In GetWellsProperties
                ' With And, both conditions are always evaluated, so every well's ParentNetwork is
                ' read even when the status test alone would exclude it.
                If WellProps.Well.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction And WellProps.Status > NodeStates.ShutInForCurrentTimestep Then
                    CumulativeNumber = CumulativeNumber + WellProps.WellCountContribution
                End If
            Next
            Return (CumulativeNumber)
        End Get
    End Property

    ''' <summary>
    ''' Built the same way as WellsProperties: a new list per call, one entry per well segment for
    ''' ParentScenario.
    ''' </summary>
    Public ReadOnly Property GetWellsProperties() As List(Of WellProperties)

        Get
            Dim WellsProperties As New List(Of WellProperties)
            For Each Well As Well In Reservoir.WellSegments
                WellsProperties.Add(Well(ParentScenario))
            Next
            Return WellsProperties
        End Get
    End Property

    ''' <summary>
    ''' A linear function of reservoir Pressure. At 1000 it gives 0.00223 + 0.013 = 0.01523. At the
    ''' fallback pressure of 1 it gives about 0.013.
    ''' </summary>
    Friend ReadOnly Property GasViscosity() As Double
        Get
            Return (0.00000223 * Pressure + 0.013)
        End Get
    End Property

    ''' <summary>
    ''' Default property that sums the oil UR over the wells, starting from 0, so a reservoir with
    ''' no wells gives 0. A well that is active, or any well when IncludeDisabledWells is True, adds
    ''' its UR limit, with or without the reserve multiplier. A shut-in well that is excluded still
    ''' adds the oil it had produced at prediction start. For example, an active well with limit 100
    ''' plus a shut-in well with cumulative 40 gives 140.
    ''' </summary>
    Default Public ReadOnly Property OilUR_Limit(ByVal IncludeDisabledWells As Boolean, Optional ByVal ApplyReserveMultipliers As Boolean = True) As Double
        Get
            For Each WellProps As WellProperties In WellsProperties
                If IncludeDisabledWells = True OrElse WellProps.Status > NodeStates.ShutInForCurrentTimestep Then
                    If ApplyReserveMultipliers = True Then
                        OilUR_Limit = OilUR_Limit + WellProps.OilUR_Limit
                    Else
                        OilUR_Limit = OilUR_Limit + WellProps.OilUR_LimitIgnoringReserveMultiplier
                    End If
                Else
                    OilUR_Limit = OilUR_Limit + WellProps.CumOilAtPredStart
                End If
            Next
        End Get
    End Property

    ''' <summary>
    ''' The oil (stock-tank liquid) recovery limit, as OilUR_Limit.
    ''' </summary>
    Public ReadOnly Property LiquidUR_Limit(ByVal IncludeDisabledWells As Boolean, Optional ByVal ApplyReserveMultipliers As Boolean = True) As Double
        Get
            ' Passes both arguments through unchanged, so the result is the same number as the
            ' default property.
            Return OilUR_Limit(IncludeDisabledWells, ApplyReserveMultipliers)
        End Get
    End Property

    ''' <summary>
    ''' Uses the same per-well rule as OilUR_Limit, applied to produced gas. Excluded shut-in wells
    ''' add CumProdGasAtPredStart. With Or instead of OrElse, Status is read even when
    ''' IncludeDisabledWells is True.
    ''' </summary>
    Public ReadOnly Property ProducedGasUR_Limit(ByVal IncludeDisabledWells As Boolean, Optional ByVal ApplyReserveMultipliers As Boolean = True) As Double
        Get
            For Each WellProps As WellProperties In WellsProperties
                If IncludeDisabledWells = True Or WellProps.Status > NodeStates.ShutInForCurrentTimestep Then
                    If ApplyReserveMultipliers = True Then
                        ProducedGasUR_Limit = ProducedGasUR_Limit + WellProps.ProducedGasUR_Limit
                    Else
                        ProducedGasUR_Limit = ProducedGasUR_Limit + WellProps.ProducedGasUR_LimitIgnoringReserveMultiplier()
                    End If
                Else
                    ProducedGasUR_Limit = ProducedGasUR_Limit + WellProps.CumProdGasAtPredStart
                End If
            Next
        End Get
    End Property

    ''' <summary>
    ''' Comes from the material balance only when that balance drives reservoir pressure. Otherwise
    ''' a fixed 0.9 is used.
    ''' </summary>
    Friend ReadOnly Property Zfact() As Double
        Get
            Dim ZFactor As Double
            If MaterialBalance.UseForReservoirPressure = True Then
                ZFactor = MaterialBalance.Zfact
            Else
                ZFactor = 0.9
            End If
            Return (ZFactor)
        End Get
    End Property

    ''' <summary>
    ''' Pressure comes from one of three sources, in this order. The first is the material balance,
    ''' when it is used for reservoir pressure. The second applies to a non-adjustable Table model
    ''' that has data: the table-from-profile pressure is looked up at the table's current
    ''' index-variable value. In every other case the result is 1.
    ''' </summary>
    Friend ReadOnly Property Pressure() As Double
        Get
            If MaterialBalance.UseForReservoirPressure = True Then 'if the material balance is to be used as a reservoir pressure model
                Pressure = MaterialBalance.Pressure
            ElseIf ProductionModel.ProductionModelType = FUTURE.ProductionModel.ProductionModelTypes.Table And ProductionModel.TableIsAdjustable = False And ProductionModel.Table.NoDataAvailable = False Then
                Return (ProductionModel.TableFromProfile.ReservoirOrInPressure(ProductionModel.Table.ValueOfIndexVariable))
            Else
                Return (1)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Deletes the owned children first and then the base entity. The composition and
    ''' production-model objects are checked for Nothing before Delete is called. Each child
    ''' reference is set to Nothing after its Delete.
    ''' </summary>
    Friend Overrides Sub Delete()
        m_MaterialBalance.Delete()
        m_MaterialBalance = Nothing
        If Not m_GasComposition Is Nothing Then
            m_GasComposition.Delete()
            m_GasComposition = Nothing
        End If
        If Not m_OilComposition Is Nothing Then
            m_OilComposition.Delete()
            m_OilComposition = Nothing
        End If
        If Not m_ProductionModel Is Nothing Then
            m_ProductionModel.Delete()
            m_ProductionModel = Nothing
        End If
        MyBase.Delete()
    End Sub

    ''' <summary>
    ''' Copies this reservoir's settings onto another one, which must convert to
    ''' ReservoirProperties. The copy covers the production model, the slot-0 gas and oil
    ''' composition, and the material balance, which is rebuilt through SetupOilGasWaterModel. The
    ''' unit values and the pressure dependency are copied last.
    ''' </summary>
    Public Overrides Sub CopySettingsTo(ByVal AnotherEntity As Entity)

        Dim AnotherReservoirProps As ReservoirProperties = AnotherEntity

        'copy reservoir model settings
        ProductionModel.CopySettingsTo(AnotherReservoirProps.ProductionModel)

        'copy gas composition settings
        With AnotherReservoirProps.GasComposition
            Dim iPhase As Integer
            ' Components 1 to 7 match the Gas_C1 to Gas_C7 columns written and read below.
            For iPhase = 1 To 7
                .Fraction(iPhase, 0) = Me.GasComposition.Fraction(iPhase, 0)
            Next
            .CO2(0) = Me.GasComposition.CO2(0)
            .N2(0) = Me.GasComposition.N2(0)
            .H2S(0) = Me.GasComposition.H2S(0)
            .SpecificGravity(0) = Me.GasComposition.SpecificGravity(0)
        End With
        AnotherReservoirProps.GasCompBasedOnCorrelation = GasCompBasedOnCorrelation
        AnotherReservoirProps.OilComposition(0) = Me.OilComposition(0)

        'copy material balance settings
        Dim EquilibriumFreeGasLiquidRatio As Double
        ' NaN is passed when the ratio is not fixed. ReadPropertiesFromRecordSet passes the same
        ' NaN when the EquilibriumFreeGLR column is null, and WritePropertiesToSqlInsertion writes
        ' null in that case.
        If MaterialBalance.FixedFGLR = True Then
            EquilibriumFreeGasLiquidRatio = MaterialBalance.EquilibriumFreeGasLiquidRatio
        Else
            EquilibriumFreeGasLiquidRatio = Double.NaN
        End If
        AnotherReservoirProps.MaterialBalance.SetupOilGasWaterModel(MaterialBalance.STOIIP, MaterialBalance.GIIP, MaterialBalance.WIIP, MaterialBalance.ResTemp, MaterialBalance.InitResPress, MaterialBalance.OilFVF, MaterialBalance.InitialSolutionGOR, MaterialBalance.InitialCGR, MaterialBalance.BubblePointPressure, MaterialBalance.OilCompressibilityAboveBubblePt, MaterialBalance.PoreCompressibility, EquilibriumFreeGasLiquidRatio)
        ' SetupOilGasWaterModel takes no pressure-mode argument, so this flag is copied separately
        ' after the rebuild.
        AnotherReservoirProps.MaterialBalance.UseForReservoirPressure = MaterialBalance.UseForReservoirPressure

        AnotherReservoirProps.OilValue = OilValue
        AnotherReservoirProps.WaterValue = WaterValue
        AnotherReservoirProps.GasValue = GasValue
        ' Going through the setters again applies the magnitude rule, which leaves values copied
        ' from this object unchanged.
        AnotherReservoirProps.WaterInjectionValue = WaterInjectionValue
        AnotherReservoirProps.GasInjectionValue = GasInjectionValue
        AnotherReservoirProps.LiftGasCost = LiftGasCost
        AnotherReservoirProps.ReservesPressureDependency = ReservesPressureDependency

    End Sub
    ''' <summary>
    ''' Declares every GUIReservoirs column, with its type and no value.
    ''' WritePropertiesToSqlInsertion fills the columns through ChangeValue by the same names, so a
    ''' column added here needs a matching ChangeValue there, and a matching field read in
    ''' ReadPropertiesFromRecordSet.
    ''' </summary>
    Friend Overrides Function GetSqlInsertion(ByVal Database As FUTUREDatabase) As SqlInsertion
        Dim SqlInsert As New SqlInsertion(Database)
        SqlInsert.TableName = "GUIReservoirs"
        SqlInsert.AddField("Run", Nothing, FutureDataType.ftString)
        SqlInsert.AddField("Reservoir", Nothing, FutureDataType.ftString)
        SqlInsert.AddField("ProductionModel", Nothing, FutureDataType.ftString)
        SqlInsert.AddField("FractionOfReserves", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("InitialBSW", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("a", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("b", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("c", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("Area", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("DeclineEquation", Nothing, FutureDataType.ftString)
        SqlInsert.AddField("TechReserves", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("HonourTableShutInPeriods", Nothing, FutureDataType.ftBoolean)
        SqlInsert.AddField("TableIndexVariable", Nothing, FutureDataType.ftString)
        SqlInsert.AddField("TableJoinOption", Nothing, FutureDataType.ftString)
        SqlInsert.AddField("JoinTableCumulative", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("JoinHistoricalCumulative", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("TableStartOption", Nothing, FutureDataType.ftString)
        SqlInsert.AddField("TableStartValue", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("TableRun", Nothing, FutureDataType.ftString)
        SqlInsert.AddField("TableEntity", Nothing, FutureDataType.ftString)
        SqlInsert.AddField("Drawdown", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("OilValue", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("WaterValue", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("LiftGasValue", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("GasValue", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("WaterInjectionValue", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("GasInjectionValue", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("MatBal", Nothing, FutureDataType.ftString)
        SqlInsert.AddField("CurrentOil", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("CurrentGas", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("CurrentWater", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("ResTemperature", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("InitialResPressure", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("InitialOilFVF", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("InitialSolGOR", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("InitialCGR", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("InitialBubblePtPressure", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("OilCompressAboveBubblePt", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("PoreCompressibility", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("EquilibriumFreeGLR", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("ReservesPressureDependency", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("Gas_C1", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("Gas_C2", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("Gas_C3", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("Gas_C4", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("Gas_C5", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("Gas_C6", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("Gas_C7", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("Gas_CO2", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("Gas_N2", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("Gas_H2S", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("Gas_SpecificGravity", Nothing, FutureDataType.ftDouble)
        SqlInsert.AddField("GasCompBasedOnCorrelation", Nothing, FutureDataType.ftBoolean)
        SqlInsert.AddField("OilDensity_API", Nothing, FutureDataType.ftDouble)
        Return SqlInsert
    End Function
    ''' <summary>
    ''' Fills the shared insertion created by GetSqlInsertion with this reservoir's values. Unit
    ''' scaling and encodings are chosen so that ReadPropertiesFromRecordSet can reverse them.
    ''' </summary>
    Protected Overrides Sub WritePropertiesToSqlInsertion(ByVal SharedSqlInsertion As SqlInsertion)

        With SharedSqlInsertion
            .ChangeValue("Reservoir", Reservoir.Name)
            .ChangeValue("ProductionModel", ProductionModel.ProductionModelType.ToString)
            ' Decline-model columns are written only for the Decline type. For other types they
            ' keep whatever value the insertion already holds.
            If ProductionModel.ProductionModelType = FUTURE.ProductionModel.ProductionModelTypes.Decline Then
                .ChangeValue("FractionOfReserves", ProductionModel.OilWaterDeclineModel.CutModel.PlateauFraction)
                ' Stored as water cut, the complement of the hydrocarbon cut. For example, a cut
                ' of 0.8 is saved as 0.2, and reading back computes 1 - 0.2.
                .ChangeValue("InitialBSW", 1 - ProductionModel.OilWaterDeclineModel.CutModel.HydrocarbonCutOnPlateau)
                .ChangeValue("a", ProductionModel.OilWaterDeclineModel.CutModel.ac)
                .ChangeValue("b", ProductionModel.OilWaterDeclineModel.CutModel.bc)
                .ChangeValue("c", ProductionModel.OilWaterDeclineModel.CutModel.cc)
                .ChangeValue("Area", ProductionModel.OilWaterDeclineModel.CutModel.Area)
                ' Exponential, hyperbolic and harmonic each save TechnicalUR under TechReserves.
                ' Any other equation is saved as C-curve, with MovableHCIIP in the same column.
                If ProductionModel.OilWaterDeclineModel.CutModel.Equation = DeclineModel.DeclineEquation.ftExponential Then
                    .ChangeValue("DeclineEquation", "Exponential")
                    .ChangeValue("TechReserves", ProductionModel.OilWaterDeclineModel.CutModel.TechnicalUR)
                ElseIf ProductionModel.OilWaterDeclineModel.CutModel.Equation = DeclineModel.DeclineEquation.ftHyperbolic Then
                    .ChangeValue("DeclineEquation", "Hyperbolic")
                    .ChangeValue("TechReserves", ProductionModel.OilWaterDeclineModel.CutModel.TechnicalUR)
                ElseIf ProductionModel.OilWaterDeclineModel.CutModel.Equation = DeclineModel.DeclineEquation.ftHarmonic Then
                    .ChangeValue("DeclineEquation", "Harmonic")
                    .ChangeValue("TechReserves", ProductionModel.OilWaterDeclineModel.CutModel.TechnicalUR)
                Else
                    .ChangeValue("DeclineEquation", "C-curve")
                    .ChangeValue("TechReserves", ProductionModel.OilWaterDeclineModel.CutModel.MovableHCIIP)
                End If
            End If

            'we have tables and decline here which relate to reservoir predictions only
            ProductionModel.TableFromProfile.WritePropertiesToSqlInsertion(SharedSqlInsertion)

            .ChangeValue("OilValue", OilValue)
            .ChangeValue("WaterValue", WaterValue)
            ' LiftGasCost goes to the LiftGasValue column, and that is the column it is read back
            ' from.
            .ChangeValue("LiftGasValue", LiftGasCost)
            .ChangeValue("GasValue", GasValue)
            .ChangeValue("WaterInjectionValue", WaterInjectionValue)
            .ChangeValue("GasInjectionValue", GasInjectionValue)

            ' Stored as the text "True" or "False". Reading compares the text with "True" exactly.
            If MaterialBalance.UseForReservoirPressure = True Then
                .ChangeValue("MatBal", "True")
            Else
                .ChangeValue("MatBal", "False")
            End If
            ' Volumes are stored in millions. For example, a STOIIP of 25,000,000 is saved as 25,
            ' and reading multiplies by 1,000,000.
            .ChangeValue("CurrentOil", MaterialBalance.STOIIP / 1000000)
            .ChangeValue("CurrentGas", MaterialBalance.GIIP / 1000000)
            .ChangeValue("CurrentWater", MaterialBalance.WIIP / 1000000)
            .ChangeValue("ResTemperature", MaterialBalance.ResTemp)
            .ChangeValue("InitialResPressure", MaterialBalance.InitResPress)
            .ChangeValue("InitialOilFVF", MaterialBalance.OilFVF)
            .ChangeValue("InitialSolGOR", MaterialBalance.InitialSolutionGOR)
            .ChangeValue("InitialCGR", MaterialBalance.InitialCGR)
            .ChangeValue("InitialBubblePtPressure", MaterialBalance.BubblePointPressure)
            .ChangeValue("OilCompressAboveBubblePt", MaterialBalance.OilCompressibilityAboveBubblePt)
            .ChangeValue("PoreCompressibility", MaterialBalance.PoreCompressibility)

            ' Null marks an unfixed ratio, which is read back as NaN.
            If MaterialBalance.FixedFGLR = True Then
                .ChangeValue("EquilibriumFreeGLR", MaterialBalance.EquilibriumFreeGasLiquidRatio)
            Else
                .ChangeValue("EquilibriumFreeGLR", Nothing)
            End If

            .ChangeValue("ReservesPressureDependency", ReservesPressureDependency)

            ' Only slot 0 of each composition value is saved.
            .ChangeValue("Gas_C1", GasComposition.Fraction(1, 0))
            .ChangeValue("Gas_C2", GasComposition.Fraction(2, 0))
            .ChangeValue("Gas_C3", GasComposition.Fraction(3, 0))
            .ChangeValue("Gas_C4", GasComposition.Fraction(4, 0))
            .ChangeValue("Gas_C5", GasComposition.Fraction(5, 0))
            .ChangeValue("Gas_C6", GasComposition.Fraction(6, 0))
            .ChangeValue("Gas_C7", GasComposition.Fraction(7, 0))
            .ChangeValue("Gas_CO2", GasComposition.CO2(0))
            .ChangeValue("Gas_N2", GasComposition.N2(0))
            .ChangeValue("Gas_H2S", GasComposition.H2S(0))
            .ChangeValue("Gas_SpecificGravity", GasComposition.SpecificGravity(0))
            .ChangeValue("GasCompBasedOnCorrelation", GasCompBasedOnCorrelation)

            ' OilComposition(0) is saved as the API density column.
            .ChangeValue("OilDensity_API", OilComposition(0))

        End With
    End Sub

    ''' <summary>
    ''' Restores settings from one GUIReservoirs record. The production model type and its decline
    ''' or table settings come first, then composition, then material balance and unit values. Null
    ''' columns are replaced by the defaults given in each call.
    ''' </summary>
    Friend Overrides Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet, ByVal RunID As String, ByVal DatabaseToRead As FUTUREDatabase)

        'read data that corresponds to reservoir-development predictions only
        If Utilities.RemoveDBNullsFromString(RS.Fields("ProductionModel").Value, "") = "Table" Then
            ProductionModel.ProductionModelType = FUTURE.ProductionModel.ProductionModelTypes.Table
            ProductionModel.TableFromProfile.ReadPropertiesFromRecordSet(RS)
        ElseIf Utilities.RemoveDBNullsFromString(RS.Fields("ProductionModel").Value, "") = "Decline" Then
            ProductionModel.ProductionModelType = FUTURE.ProductionModel.ProductionModelTypes.Decline
            With ProductionModel.OilWaterDeclineModel.CutModel
                .HydrocarbonCutOnPlateau = 1 - Utilities.RemoveDBNulls(RS.Fields("InitialBSW").Value, 0)
                ' A null DeclineEquation is treated as Exponential. Unknown names fall through to
                ' C-curve.
                Select Case Utilities.RemoveDBNullsFromString(RS.Fields("DeclineEquation").Value, "Exponential")
                    Case "Exponential"
                        .Equation = DeclineModel.DeclineEquation.ftExponential
                        ' A null TechReserves becomes 100000000 for every decline equation.
                        .TechnicalUR = Utilities.RemoveDBNulls(RS.Fields("TechReserves").Value, 100000000)
                    Case "Hyperbolic"
                        .Equation = DeclineModel.DeclineEquation.ftHyperbolic
                        .TechnicalUR = Utilities.RemoveDBNulls(RS.Fields("TechReserves").Value, 100000000)
                        ' The hyperbolic case resets ac to 0 and reads bc from column b.
                        ' Exponential and harmonic leave ac, bc, cc and Area unchanged.
                        .ac = 0
                        .bc = Utilities.RemoveDBNulls(RS.Fields("b").Value, 0)
                    Case "Harmonic"
                        .Equation = DeclineModel.DeclineEquation.ftHarmonic
                        .TechnicalUR = Utilities.RemoveDBNulls(RS.Fields("TechReserves").Value, 100000000)
                    Case Else
                        .Equation = DeclineModel.DeclineEquation.ftCcurve
                        ' For a C-curve, TechReserves holds MovableHCIIP rather than TechnicalUR,
                        ' matching how it is written.
                        .MovableHCIIP = Utilities.RemoveDBNulls(RS.Fields("TechReserves").Value, 100000000)
                        .ac = Utilities.RemoveDBNulls(RS.Fields("a").Value, 0)
                        .bc = Utilities.RemoveDBNulls(RS.Fields("b").Value, 0)
                        .cc = Utilities.RemoveDBNulls(RS.Fields("c").Value, 0)
                        .Area = Utilities.RemoveDBNulls(RS.Fields("Area").Value, 0)
                End Select
                ' PlateauFraction is read for every decline equation, with 0 when the column is
                ' null.
                .PlateauFraction = Utilities.RemoveDBNulls(RS.Fields("FractionOfReserves").Value, 0)
            End With
        Else
            ProductionModel.ProductionModelType = FUTURE.ProductionModel.ProductionModelTypes.None
        End If

        'read other data that can be associate with all types of predictions
        Dim iPhase As Integer
        For iPhase = 1 To 7
            ' Builds the column names Gas_C1 to Gas_C7 from the loop index, matching
            ' GetSqlInsertion.
            GasComposition.Fraction(iPhase, 0) = Utilities.RemoveDBNulls(RS.Fields("Gas_C" & iPhase).Value, 0)
        Next
        GasComposition.CO2(0) = Utilities.RemoveDBNulls(RS.Fields("Gas_CO2").Value, 0)
        GasComposition.N2(0) = Utilities.RemoveDBNulls(RS.Fields("Gas_N2").Value, 0)
        GasComposition.H2S(0) = Utilities.RemoveDBNulls(RS.Fields("Gas_H2S").Value, 0)
        GasComposition.SpecificGravity(0) = Utilities.RemoveDBNulls(RS.Fields("Gas_SpecificGravity").Value, 0)

        ' Null gives False, not the field's initial True.
        GasCompBasedOnCorrelation = Utilities.RemoveDBNullsFromBoolean(RS.Fields("GasCompBasedOnCorrelation").Value, False)
        OilComposition(0) = Utilities.RemoveDBNulls(RS.Fields("OilDensity_API").Value, 0)

        ' material balance settings
        If Utilities.RemoveDBNullsFromString(RS.Fields("MatBal").Value, "") = "True" Then
            MaterialBalance.UseForReservoirPressure = True
        Else
            MaterialBalance.UseForReservoirPressure = False
        End If
        ' Null volumes become 0 before being scaled back from millions. A null EquilibriumFreeGLR
        ' becomes NaN, the same value CopySettingsTo passes for an unfixed ratio.
        MaterialBalance.SetupOilGasWaterModel(Utilities.RemoveDBNulls(RS.Fields("CurrentOil").Value, 0) * 1000000, Utilities.RemoveDBNulls(RS.Fields("CurrentGas").Value, 0) * 1000000, Utilities.RemoveDBNulls(RS.Fields("CurrentWater").Value, 0) * 1000000, Utilities.RemoveDBNulls(RS.Fields("ResTemperature").Value, 0), Utilities.RemoveDBNulls(RS.Fields("InitialResPressure").Value, 0), Utilities.RemoveDBNulls(RS.Fields("InitialOilFVF").Value, 0), Utilities.RemoveDBNulls(RS.Fields("InitialSolGOR").Value, 0), Utilities.RemoveDBNulls(RS.Fields("InitialCGR").Value, 0), Utilities.RemoveDBNulls(RS.Fields("InitialBubblePtPressure").Value, 0), Utilities.RemoveDBNulls(RS.Fields("OilCompressAboveBubblePt").Value, 0), Utilities.RemoveDBNulls(RS.Fields("PoreCompressibility").Value, 0), Utilities.RemoveDBNulls(RS.Fields("EquilibriumFreeGLR").Value, Double.NaN))

        ' Null defaults here are 1 for oil and 0 for everything else, which differs from the field
        ' initialisers for gas, injection and lift gas.
        OilValue = Utilities.RemoveDBNulls(RS.Fields("OilValue").Value, 1)
        WaterValue = Utilities.RemoveDBNulls(RS.Fields("WaterValue").Value, 0)
        GasValue = Utilities.RemoveDBNulls(RS.Fields("GasValue").Value, 0)
        WaterInjectionValue = Utilities.RemoveDBNulls(RS.Fields("WaterInjectionValue").Value, 0)
        GasInjectionValue = Utilities.RemoveDBNulls(RS.Fields("GasInjectionValue").Value, 0)
        LiftGasCost = Utilities.RemoveDBNulls(RS.Fields("LiftGasValue").Value, 0)
        ' A null column restores the NaN starting value.
        ReservesPressureDependency = Utilities.RemoveDBNulls(RS.Fields("ReservesPressureDependency").Value, Double.NaN)

    End Sub

    ''' <summary>
    ''' Returns the base ModelEntity as a Reservoir. The cumulative and well members all reach model
    ''' data through this property.
    ''' </summary>
    Public ReadOnly Property Reservoir() As Reservoir
        Get
            Return (ModelEntity)
        End Get
    End Property

    ''' <summary>
    ''' The scenario constructor creates the owned production model with this object as its owner.
    ''' It then sets the model type to None, so the UR properties use the model's upper bounds until
    ''' a Decline or Table setting is loaded.
    ''' </summary>
    Friend Sub New(ByVal Parent_Scenario As Scenario, ByVal ParentMsEntity As EntityInModel)
        MyBase.New(Parent_Scenario, ParentMsEntity)
        Me.m_ProductionModel = New ProductionModel(Me)
        ProductionModel.ProductionModelType = FUTURE.ProductionModel.ProductionModelTypes.None

    End Sub

End Class
