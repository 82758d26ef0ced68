''' <summary>
''' A reservoir (tank): its well segments, its field, its per-scenario ReservoirProperties
''' (production model and material balance) and its own results profile, the sum of its wells'
''' flows. Stored in GUIReservoirs, the model row holding the field, remarks and pictogram.
''' </summary>
Public Class Reservoir
    Inherits EntityInModelWithForecastProfile
    Implements IReservoir, IEntityWithGUI, IEntityWithPrimaryDiagram

    ''' <summary>
    ''' Well segments of this reservoir, in list order. Its sum of flows, the weighted nodes, the
    ''' map counts and deletion all read it. The reference never changes. It is still Nothing while
    ''' the base constructor runs, because field initialisers run after that call.
    ''' </summary>
    Private ReadOnly m_WellSegments As New List(Of Well)
    ''' <summary>
    ''' Set directly or chosen lazily by the getter. The getter does not check that the stored well
    ''' is still in m_WellSegments.
    ''' </summary>
    Private m_ActiveWellSegment As Well
    ''' <summary>
    ''' The field's Reservoirs list holds this reservoir only because the HCField setter adds and
    ''' removes it, so assign through the property and not this field.
    ''' </summary>
    Private m_HCField As HCField
    ''' <summary>
    ''' Declared WithEvents so that m_PictogramProps_PictogramPropertyChanged relays pictogram
    ''' changes. Only the two-argument constructor creates it, so after the parameterless
    ''' constructor it stays Nothing until set elsewhere.
    ''' </summary>
    Private WithEvents m_PictogramProps As PictogramModel
    ''' <summary>
    ''' Oil, produced gas and water fractions of the total rate, set by UpdatePotential. They keep
    ''' their previous values when a step's total is zero.
    ''' </summary>
    Private m_OFR, m_PGFR, m_WFR As Double

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Parent_Model As Model, ByVal NameOfReservoir As String)
        MyBase.New(Parent_Model, NameOfReservoir)
        ' The pictogram is tied to this reservoir, whose name and model the base constructor has
        ' already set.
        m_PictogramProps = New PictogramModel(Me)
    End Sub

    Friend Overrides ReadOnly Property CollectionOfParentModel As IList
        Get
            ' The model's Reservoirs list is the collection this reservoir is counted in.
            Return ParentModel.Reservoirs
        End Get
    End Property

    Friend Overrides Function DatabaseTableName() As String
        ' Must match the table named in GetSqlInsertion.
        Return "GUIReservoirs"
    End Function

    Friend Overrides Function DatabaseFieldHoldingName() As String
        ' Column holding the name; WritePropertiesToSqlInsertion writes Name into the same column.
        Return "Reservoir"
    End Function

    Friend Overrides Function AddNewScenarioEntity(ByVal ParentScenario As Scenario) As EntityInScenario
        ' Each scenario gets a ReservoirProperties, which is what lets ForecastProperties and
        ' Properties cast the scenario entity without failing.
        Return New ReservoirProperties(ParentScenario, Me)
    End Function

    Friend Overrides ReadOnly Property UsesSumOfWellsForProfiles As Boolean
        Get
            Return False
        End Get
    End Property

#Region " Wells, field, properties "
    Public ReadOnly Property WellSegments As List(Of Well)
        Get
            Return m_WellSegments
        End Get
    End Property

    ''' <summary>
    ''' The well segment last worked on in this reservoir.
    ''' </summary>
    Public Property ActiveWellSegment As Well
        Get
            ' Falls back to the first segment when none is set. With no segments the result is
            ' Nothing.
            If m_ActiveWellSegment Is Nothing AndAlso m_WellSegments.Count > 0 Then m_ActiveWellSegment = m_WellSegments(0)
            Return m_ActiveWellSegment
        End Get
        Set(ByVal value As Well)
            m_ActiveWellSegment = value
        End Set
    End Property

    ''' <summary>
    ''' The field holding the reservoir; setting it moves the reservoir between the fields'
    ''' Reservoirs lists.
    ''' </summary>
    Public Property HCField As HCField
        Get
            Return m_HCField
        End Get
        Set(ByVal value As HCField)
            ' Re-assigning the same field would otherwise remove and re-add the reservoir, refresh
            ' the field twice and raise a change notification for nothing.
            If value Is m_HCField Then Exit Property
            If m_HCField IsNot Nothing Then
                ' The old field's reservoir set shrinks, so its historical profile and weighted
                ' nodes must be rebuilt.
                m_HCField.Reservoirs.Remove(Me)
                m_HCField.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
            End If
            m_HCField = value
            If value IsNot Nothing Then
                ' Both fields refresh, so each one's totals follow its new reservoir list.
                value.Reservoirs.Add(Me)
                value.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
            End If
            NotifyPropertyChanged("HCField")
        End Set
    End Property

    ''' <summary>
    ''' The reservoir's properties in the run's (first) scenario, as used in forecasts.
    ''' </summary>
    Friend ReadOnly Property ForecastProperties As ReservoirProperties
        Get
            ' Index 0 is the first scenario entity, the one the forecast calculation,
            ' UpdatePotential and WithdrawHistoricalProduction read and change.
            Return CType(ScenarioEntities(0), ReservoirProperties)
        End Get
    End Property

    Public ReadOnly Property Properties(ByVal InScenario As Scenario) As ReservoirProperties
        Get
            Return CType(EntityInSpecifiedScenario(InScenario), ReservoirProperties)
        End Get
    End Property

    Public ReadOnly Property TotalWellCountForMapDisplay As Double
        Get
            ' Returned as Double only for the map display; the value is always a whole count.
            Return m_WellSegments.Count
        End Get
    End Property

    Public ReadOnly Property ActiveWellCountForMapDisplay As Double
        Get
            ' Counts wells whose status in the active scenario comes after
            ' ShutInForCurrentTimestep in NodeStates order.
            Return m_WellSegments.Where(Function(w) CType(w.EntityInActiveScenario, WellProperties).Status > NodeStates.ShutInForCurrentTimestep).Count
        End Get
    End Property

    Public ReadOnly Property HistoricalProductionExistsAtRunStart As Boolean
        Get
            ' True when the first historical date is on or before the model's start date.
            Return DateOfFirstHistoricals <= ParentModel.StartDate
        End Get
    End Property

    Protected Overrides Function GetWeightedNodes() As WeightedSet(Of Node)
        ' One pair per well segment, built with the pair's single-argument constructor, so the
        ' reservoir's node set is exactly its wells.
        Dim Result As New WeightedSet(Of Node)
        For Each ReservoirWell As Well In m_WellSegments
            Result.Add(New ItemWeightPair(Of Node)(ReservoirWell))
        Next
        Return Result
    End Function

    Protected Overrides Sub Delete_EntitySpecific()
        MyBase.Delete_EntitySpecific()
        ' Loops over a copy, so a well's Delete may change m_WellSegments without breaking the
        ' loop.
        For Each ReservoirWell As Well In m_WellSegments.ToList
            ReservoirWell.Delete(m_UserEditSpecificallyForDeletingThisEntity)
        Next
        ' Flows with this reservoir at either end are deleted. A copy is taken because deleting a
        ' flow may change the model's list.
        For Each Flow As InterTankFlow In ParentModel.InterTankFlows.ToList
            If Flow.SourceReservoir Is Me OrElse Flow.EndReservoir Is Me Then Flow.Delete(m_UserEditSpecificallyForDeletingThisEntity)
        Next
        ' Goes through the property so the field drops the reservoir and refreshes its profile.
        HCField = Nothing
        If m_PictogramProps IsNot Nothing Then m_PictogramProps.Delete()
    End Sub

    Public Overrides Sub CopySettingsTo(ByVal AnotherEntity As Entity)
        MyBase.CopySettingsTo(AnotherEntity)
        With CType(AnotherEntity, Reservoir)
            If HCField Is Nothing Then
                .HCField = Nothing
            Else
                ' The target may be in another model, so its field is looked up by name in the
                ' target's own model rather than shared.
                .HCField = .ParentModel.HCFieldFoundFromName(HCField.Name, False)
            End If
            If m_PictogramProps IsNot Nothing AndAlso .PictogramProps IsNot Nothing Then m_PictogramProps.CopySettingsTo(.PictogramProps)
        End With
    End Sub
#End Region

#Region " Calculation "
    ''' <summary>
    ''' The reservoir's flow in the step is the sum of its wells' flows.
    ''' </summary>
    Protected Overrides Sub UpdateCumulatives_EntitySpecificPortion(ByVal TimeIndex As Integer)
        ' A fresh set each step, so the previous step's sum is not carried over. The wells'
        ' RatesCD must already hold this step's rates.
        RatesCD = New DoubleFluidSet
        For Each ReservoirWell As Well In m_WellSegments
            RatesCD = RatesCD + ReservoirWell.RatesCD
        Next
        If ParentModel.MeAsForecastRun.Forecast.IsVariantForecast Then
            ' A variant keeps the step's rates, as Node does, and no cumulatives.
            For f As Integer = 0 To FluidSet(Of Double).UpperBound
                ' Rate arrays are indexed from 0 per step, so step TimeIndex stores at TimeIndex -
                ' 1. The return skips the cumulatives and the pressure.
                ResultsProfile.RateAndCumulativeArrays(f).Array(TimeIndex - 1) = RatesCD(f)
            Next
            Exit Sub
        End If
        Dim DaysIn As Double = ParentModel.TotalDaysInCurrentTimeStep
        With ResultsProfile
            If TimeIndex = 1 Then
                ' The wells have read their cumulatives at prediction start by the end of the first
                ' step; the reservoir's start from their sum.
                SetStartCumulative(.Oil, CumOilAtPredStart)
                ' Only these seven fluids get start values. Condensate, solution gas and liquid
                ' start from whatever Cumulative(0) holds.
                SetStartCumulative(.TotalGas, CumTotalGasAtPredStart)
                SetStartCumulative(.ProdGas, CumProdGasAtPredStart)
                SetStartCumulative(.Water, CumWaterAtPredStart)
                SetStartCumulative(.LiftGas, CumLiftGasAtPredStart)
                SetStartCumulative(.InjectionGas, CumGasInjAtPredStart)
                SetStartCumulative(.InjectionWater, CumWaterInjAtPredStart)
            End If
            ' Adds rate times days to the value already there; for example, 100 a day over 30 days
            ' adds 3000 to Cumulative(TimeIndex).
            .Oil.Cumulative(TimeIndex) += RatesCD.Oil * DaysIn
            .Condensate.Cumulative(TimeIndex) += RatesCD.Condensate * DaysIn
            .TotalGas.Cumulative(TimeIndex) += RatesCD.TotalGas * DaysIn
            .ProdGas.Cumulative(TimeIndex) += RatesCD.ProducedGas * DaysIn
            .SolutionGas.Cumulative(TimeIndex) += RatesCD.SolutionGas * DaysIn
            .Water.Cumulative(TimeIndex) += RatesCD.Water * DaysIn
            ' Liquid is not accumulated. It is rebuilt each step from the oil and water
            ' cumulatives.
            .Liquid.Cumulative(TimeIndex) = .Oil.Cumulative(TimeIndex) + .Water.Cumulative(TimeIndex)
            .LiftGas.Cumulative(TimeIndex) += RatesCD.LiftGas * DaysIn
            .InjectionGas.Cumulative(TimeIndex) += RatesCD.InjectionGas * DaysIn
            .InjectionWater.Cumulative(TimeIndex) += RatesCD.InjectionWater * DaysIn
            ' Pressure uses the same step offset as the rates.
            .ReservoirOrInPressure(TimeIndex - 1) = ForecastProperties.Pressure
        End With
    End Sub

    Private Shared Sub SetStartCumulative(ByVal Fluid As DatabaseProductionProfile.RateAndCumulativeArray, ByVal StartValue As Double)
        ' Moves Cumulative(1) by the change in the start value, so the step's increment survives.
        ' With Cumulative(0)=0, Cumulative(1)=500 and a start of 1000, the result is 1500 and
        ' 1000. This must run before the step's += at index 1.
        Fluid.Cumulative(1) += StartValue - Fluid.Cumulative(0)
        Fluid.Cumulative(0) = StartValue
    End Sub

    ''' <summary>
    ''' The reservoir's fluid rate (per operating day) and fluid fractions for the step, taken by
    ''' wells whose production model is the reservoir's. A table model gives them from its
    ''' current look-up; otherwise they follow the reservoir's current production.
    ''' </summary>
    Friend Sub UpdatePotential()
        Dim OilRate, ProdGasRate, WaterRate As Double
        Dim PM As ProductionModel = ForecastProperties.ProductionModel
        ' The table path needs data and a positive operating-days derivative; otherwise the
        ' divisions below would be by zero. Any other case falls back to the current rates.
        If PM.ProductionModelType = ProductionModel.ProductionModelTypes.Table AndAlso Not PM.Table.NoDataAvailable AndAlso PM.Table.dOpDays_dx() > 0 Then
            ' Per operating day: for example, dOil_dx=50 with dOpDays_dx=0.5 gives 100.
            OilRate = PM.Table.dOil_dx / PM.Table.dOpDays_dx()
            ProdGasRate = PM.Table.dProdGas_dx / PM.Table.dOpDays_dx()
            WaterRate = PM.Table.dWater_dx / PM.Table.dOpDays_dx()
        Else
            OilRate = RatesCD.Oil
            ProdGasRate = RatesCD.ProducedGas
            WaterRate = RatesCD.Water
        End If
        ' Absolute values, so negative rates add to the total while their fractions stay negative.
        ' Oil 60, gas 30 and water 10 give 0.6, 0.3 and 0.1.
        Dim Total As Double = Math.Abs(OilRate) + Math.Abs(ProdGasRate) + Math.Abs(WaterRate)
        ' Set even when zero, whereas the fractions below are then left unchanged.
        m_FluidProductionRateInForecast = Total
        If Total > 0 Then
            m_OFR = OilRate / Total
            m_PGFR = ProdGasRate / Total
            m_WFR = WaterRate / Total
        End If
    End Sub

    Private m_FluidProductionRateInForecast As Double

    Friend ReadOnly Property FluidProductionRateInForecast As Double
        Get
            Return m_FluidProductionRateInForecast
        End Get
    End Property

    Friend ReadOnly Property OFR As Double
        Get
            Return m_OFR
        End Get
    End Property
    Friend ReadOnly Property PGFR As Double
        Get
            Return m_PGFR
        End Get
    End Property
    Friend ReadOnly Property WFR As Double
        Get
            Return m_WFR
        End Get
    End Property

    ''' <summary>
    ''' After pressures have been worked out through history, the reporting profile is rebuilt
    ''' from the results.
    ''' </summary>
    Friend Sub MergeCalculatedHistoryAndReportProfiles()
        ' Only rebuilds the reporting profile; the history pressures must be worked out first by
        ' CalculatePressuresDuringHistory.
        UpdateReportingProfile()
    End Sub

    ''' <summary>
    ''' Reservoirs joined by inter-tank flows, whose material balances are worked out together.
    ''' </summary>
    Public Class SetOfConnectedReservoirs
        ''' <summary>
        ''' Filled only by TakeGroupOfConnectedReservoirs.
        ''' </summary>
        Public ReadOnly Reservoirs As New List(Of Reservoir)

        ''' <summary>
        ''' Moves StartReservoir and every reservoir of Pool connected to it, directly or not, from
        ''' Pool into this set.
        ''' </summary>
        Friend Sub TakeGroupOfConnectedReservoirs(ByVal StartReservoir As Reservoir, ByVal Pool As HashSet(Of Reservoir))
            ' Depth-first walk with an explicit stack. A reservoir is pushed only when Pool.Remove
            ' succeeds, so each one enters Reservoirs once even in a cycle of flows.
            Dim ToVisit As New Stack(Of Reservoir)
            ToVisit.Push(StartReservoir)
            ' StartReservoir is added even when it is not in Pool.
            Pool.Remove(StartReservoir)
            Do While ToVisit.Count > 0
                Dim Current As Reservoir = ToVisit.Pop
                Reservoirs.Add(Current)
                ' Every flow of the model is scanned for each reservoir visited, in either
                ' direction.
                For Each Flow As InterTankFlow In Current.ParentModel.InterTankFlows
                    Dim Other As Reservoir = Nothing
                    If Flow.SourceReservoir Is Current Then Other = Flow.EndReservoir
                    If Flow.EndReservoir Is Current Then Other = Flow.SourceReservoir
                    If Other IsNot Nothing AndAlso Pool.Remove(Other) Then ToVisit.Push(Other)
                Next
            Loop
        End Sub

        ''' <summary>
        ''' Steps the connected tanks through the historical production, with the inter-tank
        ''' flows between them, up to the prediction start.
        ''' </summary>
        Friend Sub CalculatePressuresDuringHistory()
            ' An empty set does nothing. The model is taken from the first reservoir, so all
            ' reservoirs are expected to share it.
            If Reservoirs.Count = 0 Then Exit Sub
            Dim Model As Model = Reservoirs(0).ParentModel
            ' The sorted union of every tank's historical dates up to the model start, with
            ' duplicates dropped, gives common steps for all tanks.
            Dim AllDates As New SortedSet(Of Date)
            For Each Tank As Reservoir In Reservoirs
                Dim Historicals As DatabaseProductionProfile = Tank.HistoricalProductionProfile
                If Historicals Is Nothing OrElse Historicals.NoDataFound Then Continue For
                For i As Integer = 0 To Historicals.UpperBound
                    If Historicals.Dates(i) <= Model.StartDate Then AllDates.Add(Historicals.Dates(i))
                Next
            Next
            Dim PreviousDate As Date = Date.MinValue
            For Each StepDate As Date In AllDates
                ' Date.MinValue marks the first date, which only starts the first interval; no
                ' withdrawal happens at it.
                If PreviousDate <> Date.MinValue Then
                    For Each Tank As Reservoir In Reservoirs
                        ' All tanks withdraw their production before any flow is worked out, so
                        ' every flow sees the same state.
                        Tank.WithdrawHistoricalProduction(PreviousDate, StepDate)
                    Next
                    For Each Flow As InterTankFlow In Model.InterTankFlows
                        If Reservoirs.Contains(Flow.SourceReservoir) AndAlso Reservoirs.Contains(Flow.EndReservoir) Then
                            ' Flows between a tank in this set and one outside it are skipped. The
                            ' step length is the whole days between the dates; two dates 31 days
                            ' apart pass 31.
                            Flow.CalculateFlowInCurrentStep((StepDate - PreviousDate).TotalDays)
                        End If
                    Next
                    For Each Flow As InterTankFlow In Model.InterTankFlows
                        ' Flows are applied in a second pass, after all of them have been
                        ' calculated from the pre-flow state.
                        If Reservoirs.Contains(Flow.SourceReservoir) AndAlso Reservoirs.Contains(Flow.EndReservoir) Then Flow.UpdateTanksWithFlow()
                    Next
                End If
                PreviousDate = StepDate
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Takes the historical production between two dates out of the material balance.
    ''' </summary>
    Private Sub WithdrawHistoricalProduction(ByVal FromDate As Date, ByVal ToDate As Date)
        Dim Historicals As DatabaseProductionProfile = HistoricalProductionProfile
        If Historicals Is Nothing OrElse Historicals.NoDataFound Then Exit Sub
        Dim FromIndex As Integer = -1, ToIndex As Integer = -1
        ' Picks the last index whose date is on or before each bound. An index stays -1 when no
        ' date qualifies.
        For i As Integer = 0 To Historicals.UpperBound
            If Historicals.Dates(i) <= FromDate Then FromIndex = i
            If Historicals.Dates(i) <= ToDate Then ToIndex = i
        Next
        ' Nothing to take out when all history is after ToDate. A FromIndex of -1 counts from
        ' zero.
        If ToIndex < 0 Then Exit Sub
        Dim OilOut, GasOut, WaterOut As Double
        With Historicals
            OilOut = .Oil.Cumulative(ToIndex) - If(FromIndex >= 0, .Oil.Cumulative(FromIndex), 0)
            ' Net withdrawal is production less injection: produced gas rising 500 to 800 and
            ' injected gas 100 to 150 gives 250. Oil has no injection term.
            GasOut = .ProdGas.Cumulative(ToIndex) - If(FromIndex >= 0, .ProdGas.Cumulative(FromIndex), 0) - (.InjectionGas.Cumulative(ToIndex) - If(FromIndex >= 0, .InjectionGas.Cumulative(FromIndex), 0))
            WaterOut = .Water.Cumulative(ToIndex) - If(FromIndex >= 0, .Water.Cumulative(FromIndex), 0) - (.InjectionWater.Cumulative(ToIndex) - If(FromIndex >= 0, .InjectionWater.Cumulative(FromIndex), 0))
        End With
        With ForecastProperties.MaterialBalance
            .OIP -= OilOut
            .GIP -= GasOut
            .WIP -= WaterOut
            ' The material balance recalculates after the in-place volumes change.
            .Update()
        End With
    End Sub
#End Region

#Region " Map "
    Public ReadOnly Property LeftCoordinate As Single Implements IEntityWithGUI.LeftCoordinate
        Get
            ' 0 when there is no pictogram.
            Return If(PictogramProps Is Nothing, 0, PictogramProps.PictureBoxLeft)
        End Get
    End Property

    Public ReadOnly Property TopCoordinate As Single Implements IEntityWithGUI.TopCoordinate
        Get
            Return If(PictogramProps Is Nothing, 0, PictogramProps.PictureBoxTop)
        End Get
    End Property

    ''' <summary>
    ''' The map the entity is drawn on: the model's reservoirs map.
    ''' </summary>
    Public ReadOnly Property parentEntity As IEntityWithMapGUI Implements IEntityWithGUI.parentEntity
        Get
            ' The model's reservoirs map hosts every reservoir.
            Return ParentModel.MyReservoirsContainer
        End Get
    End Property

    Public ReadOnly Property PictogramProps As PictogramModel Implements IEntityWithPrimaryDiagram.PictogramProps
        Get
            Return m_PictogramProps
        End Get
    End Property

    ''' <summary>A change of shape, colour, rotation or place is the reservoir's change, so its map redraws it.</summary>
    Private Sub m_PictogramProps_PictogramPropertyChanged(propertyName As String) Handles m_PictogramProps.PictogramPropertyChanged
        ' The pictogram's property name is passed on unchanged.
        NotifyPropertyChanged(propertyName)
    End Sub

    Private ReadOnly Property IEntityWithPrimaryDiagram_Name As String Implements IEntityWithPrimaryDiagram.Name
        Get
            Return Name
        End Get
    End Property

    Private ReadOnly Property IEntityWithGUI_Name As String Implements IEntityWithGUI.Name
        Get
            Return Name
        End Get
    End Property

    Public ReadOnly Property ParentContainer As MapContainerLabel Implements IEntityWithGUI.ParentContainer
        Get
            Return PictogramProps.ParentContainer
        End Get
    End Property

    Public ReadOnly Property ToolTipForGUI As String Implements IEntityWithGUI.ToolTipForGUI
        Get
            Dim Text As String = Name
            If HCField IsNot Nothing Then Text &= vbLf & "Field: " & HCField.Name
            ' The model announces a new reservoir from the base constructor, before this list exists.
            Text &= vbLf & If(m_WellSegments Is Nothing, 0, m_WellSegments.Count) & " Well Elements"
            Return Text
        End Get
    End Property

    Public ReadOnly Property DetailsTextForGUI As String Implements IEntityWithGUI.DetailsTextForGUI
        Get
            ' Same text as the tooltip.
            Return ToolTipForGUI
        End Get
    End Property

    Public Property RotationAngle As Single Implements IEntityWithGUI.RotationAngle
        Get
            ' 0 when there is no pictogram. The setter below then does nothing.
            If PictogramProps IsNot Nothing Then Return PictogramProps.RotationAngle Else Return 0
        End Get
        Set(ByVal value As Single)
            If PictogramProps IsNot Nothing Then PictogramProps.RotationAngle = value
        End Set
    End Property

    Public Sub updateBoundsFromGUI(ByVal newBounds As RectangleF, ByVal newAngleDegree As Single) Implements IEntityWithGUI.updateBoundsFromGUI
        PictogramProps.UpdateCoordinates(newBounds.Left, newBounds.Top, False)
    End Sub

    Public Sub updateContainerFromGUI(ByVal newContainer As MapContainerLabel) Implements IEntityWithGUI.updateContainerFromGUI
        PictogramProps.UpdateParentContainer(newContainer, False)
    End Sub
#End Region

#Region " Database "
    Friend Overrides Function GetSqlInsertion(ByVal Database As FUTUREDatabase) As SqlInsertion
        ' The fields get Nothing here; WritePropertiesToSqlInsertion fills them per reservoir with
        ' ChangeValue. Run is not filled in this class.
        Dim Insertion As New SqlInsertion(Database) With {.TableName = "GUIReservoirs"}
        Insertion.AddField("Run", Nothing, FutureDataType.ftString)
        Insertion.AddField("Id", Nothing, FutureDataType.ftString)
        Insertion.AddField("Reservoir", Nothing, FutureDataType.ftString)
        Insertion.AddField("HCField", Nothing, FutureDataType.ftString)
        Insertion.AddField("Remarks", Nothing, FutureDataType.ftMemo)
        PictogramModel.AddPictogramPropertiesToSQLInsertion(Insertion, False)
        Return Insertion
    End Function

    Protected Overrides Sub WritePropertiesToSqlInsertion(ByVal SharedSqlInsertion As SqlInsertion)
        With SharedSqlInsertion
            .ChangeValue("Id", Id)
            .ChangeValue("Reservoir", Name)
            ' The field is stored by name, with an empty string when there is none; reading treats
            ' an empty name as no field.
            .ChangeValue("HCField", If(HCField Is Nothing, "", HCField.Name))
            .ChangeValue("Remarks", Remarks.ToString)
        End With
        PictogramProps.WritePictogramPropertiesToSqlInsertion(SharedSqlInsertion)
    End Sub

    ''' <summary>
    ''' Fields are read before reservoirs, so the field is found by name.
    ''' </summary>
    Friend Overrides Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet, ByVal RunID As String, ByVal DatabaseToRead As FUTUREDatabase)
        ' The base class reads its columns first.
        MyBase.ReadPropertiesFromRecordSet(RS, RunID, DatabaseToRead)
        Dim FieldName As String = RemoveDBNullsFromString(RS.Fields("HCField").Value, "")
        ' An empty name leaves the field unchanged. Otherwise the property setter adds the
        ' reservoir to the field found.
        If FieldName <> "" Then HCField = ParentModel.HCFieldFoundFromName(FieldName, False)
        PictogramProps.ReadPictogramPropertiesFromRecordSet(RS)
    End Sub
#End Region

End Class
