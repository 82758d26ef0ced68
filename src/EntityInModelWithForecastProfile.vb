''' <summary>
''' Base of every model entity that carries a forecast profile (nodes, wells, reservoirs, fields,
''' categories, projects, connectors, modifications ...): its calendar-day rates and their solver
''' expressions, its results and reporting profiles, its historical profile, the cumulatives at
''' prediction start and its category memberships.
''' </summary>
Public MustInherit Class EntityInModelWithForecastProfile
    Inherits EntityInModel

    ''' <summary>
    ''' Fluid indices, matching the FluidSet indices. The slots of flows with no node constraint
    ''' (solution gas 8, power used 12 and generated 13, voidage 16, replacement 17) carry the
    ''' names that Node.MaxRateInCalculations treats as unconstrained.
    ''' </summary>
    Public Enum ORate
        Oil = 0
        TotGas = 1
        Lift = 2
        ProdGas = 3
        Water = 4
        Injection_Gas = 5
        Injection_Water = 6
        Condensate = 7
        HeatLossed = 8
        UDF = 9
        Liquid = 10
        PowerSupplied = 11
        HotFluid = 12
        CooledFluid = 13
        GHG = 14
        LiftUsed = 15
        FlowingTemperature = 16
        LiftGasInjectionTemperature = 17
    End Enum

    ' Rates per calendar day in the current calculation step.
    Friend RatesCD As New DoubleFluidSet
    Friend RateExpressions As RateExpressionsSet
    Friend RateCompositionExpressions As CompositionExpressionsSet
    Friend CO2CD, H2SCD, OtherCD, N2CDRate, GasMassCDRate, OilMassCDRate, SumOfGasComponentsCD As Double
    ' Index 1 to 7 hold C1 to C7.
    Friend CiCDRate(7) As Double

    Protected m_ResultsProfile As DatabaseProductionProfile
    Protected m_ReportingProfile As DatabaseProductionProfile
    Protected m_HistoricalProductionProfile As DatabaseProductionProfile
    Private m_WeightedNodes As WeightedSet(Of Node)
    Private m_DateOfFirstHistoricals As Date = Date.MinValue
    Private m_Categories As New Dictionary(Of Categorisation, Category)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The results profile is made at once: the node accessors of the cumulatives use it directly.
    ''' </summary>
    Public Sub New(ByVal Parent_Model As Model, ByVal EntityName As String)
        MyBase.New(Parent_Model, EntityName)
        m_ResultsProfile = ResultsProfile
    End Sub

#Region " Kind of entity "
    ''' <summary>
    ''' True when the profiles are the sum of the member wells' profiles, so none is stored.
    ''' </summary>
    Friend Overridable ReadOnly Property UsesSumOfWellsForProfiles As Boolean
        Get
            Return True
        End Get
    End Property

    Friend Overridable ReadOnly Property IsWellBased As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overridable ReadOnly Property IsAssignableToReportingGroup As Boolean
        Get
            Return False
        End Get
    End Property

    Friend Overridable ReadOnly Property ActiveWellCount As Double
        Get
            Dim Count As Double = 0
            For Each NodeAndWeight As KeyValuePair(Of Node, DoubleFluidSet) In WeightedNodes.InternalDictionary
                If TypeOf NodeAndWeight.Key Is Well Then Count += NodeAndWeight.Key.ActiveWellCount
            Next
            Return Count
        End Get
    End Property
#End Region

#Region " Weighted nodes "
    ''' <summary>
    ''' The nodes (mostly wells) whose flow makes up this entity, each with its share per fluid.
    ''' Built on first use and kept until RequireRefreshOfHistoricalProfileAndWeightedNodesList.
    ''' </summary>
    Friend ReadOnly Property WeightedNodes As WeightedSet(Of Node)
        Get
            If m_WeightedNodes Is Nothing Then m_WeightedNodes = GetWeightedNodes()
            Return m_WeightedNodes
        End Get
    End Property

    Protected Overridable Function GetWeightedNodes() As WeightedSet(Of Node)
        Return New WeightedSet(Of Node)
    End Function

    Friend Overridable ReadOnly Property WeightedNodesForHistoricals As WeightedSet(Of Node)
        Get
            Return WeightedNodes
        End Get
    End Property

    Friend Overridable Sub RequireRefreshOfHistoricalProfileAndWeightedNodesList(ByVal AlsoRefreshDependentProfiles As Boolean)
        m_HistoricalProductionProfile = Nothing
        m_DateOfFirstHistoricals = Date.MinValue
        If m_WeightedNodes IsNot Nothing Then
            m_WeightedNodes.Delete()
            m_WeightedNodes = Nothing
        End If
        If AlsoRefreshDependentProfiles Then RequireRefreshOfDependentHistoricalProfilesAndWeightedNodesLists()
    End Sub

    ''' <summary>
    ''' The categories and reporting groups holding this entity sum it, so they are refreshed too.
    ''' </summary>
    Protected Overridable Sub RequireRefreshOfDependentHistoricalProfilesAndWeightedNodesLists()
        For Each MyCategory As Category In m_Categories.Values
            MyCategory.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
        Next
        If ParentModel Is Nothing Then Exit Sub
        For Each Group As ReportingGroup In GetReportingGroupsContainingMeInDefinition()
            Group.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
        Next
    End Sub

    Friend Overridable Sub RequireRefreshOfHistoricalDataUsedForCorrelations()
        m_HistoricalAutofitEURs = Nothing
        m_HistoricalLiquidRatesPerWell = Nothing
        RequireRefreshOfHistoricalProfileAndWeightedNodesList(False)
    End Sub

    Private m_HistoricalAutofitEURs As Double()
    Private m_HistoricalLiquidRatesPerWell As Double()

    ''' <summary>
    ''' For each date of the historical profile, the oil EUR from an exponential decline fitted to
    ''' that step and the one before: cumulative plus rate over the decline rate. NaN where the
    ''' rate does not decline.
    ''' </summary>
    Public ReadOnly Property HistoricalAutofitEURs As Double()
        Get
            If m_HistoricalAutofitEURs Is Nothing Then
                With HistoricalProductionProfile
                    Dim Values(.UpperBound) As Double
                    For i As Integer = 0 To .UpperBound
                        Values(i) = Double.NaN
                        If i > 0 AndAlso .Oil(i) > 0 AndAlso .Oil(i - 1) > .Oil(i) Then
                            Dim DeclinePerDay As Double = Math.Log(.Oil(i - 1) / .Oil(i)) / Math.Max(1.0, (.Dates(i) - .Dates(i - 1)).TotalDays)
                            Values(i) = .Oil.Cumulative(i) + .Oil(i) / DeclinePerDay
                        End If
                    Next
                    m_HistoricalAutofitEURs = Values
                End With
            End If
            Return m_HistoricalAutofitEURs
        End Get
    End Property

    ''' <summary>
    ''' For each date of the historical profile, the liquid rate divided by the number of member
    ''' wells.
    ''' </summary>
    Public ReadOnly Property HistoricalLiquidRatesPerWell As Double()
        Get
            If m_HistoricalLiquidRatesPerWell Is Nothing Then
                Dim WellCount As Integer = Math.Max(1, WeightedNodes.InternalDictionary.Keys.OfType(Of Well).Count)
                With HistoricalProductionProfile
                    Dim Values(.UpperBound) As Double
                    For i As Integer = 0 To .UpperBound
                        Values(i) = (.Oil(i) + .Water(i)) / WellCount
                    Next
                    m_HistoricalLiquidRatesPerWell = Values
                End With
            End If
            Return m_HistoricalLiquidRatesPerWell
        End Get
    End Property

    ''' <summary>
    ''' Field names match the WellsFlowingToNodeOrGroup columns read by DatabaseRun.WellMembership.
    ''' </summary>
    Friend Shared Function GetSqlInsertionForWellMembership(ByVal ForDatabase As FUTUREDatabase) As SqlInsertion
        Dim Insertion As New SqlInsertion(ForDatabase) With {.TableName = "WellsFlowingToNodeOrGroup"}
        Insertion.AddField("Run", Nothing, FutureDataType.ftString)
        Insertion.AddField("NodeOrGroup", Nothing, FutureDataType.ftString)
        Insertion.AddField("Well", Nothing, FutureDataType.ftString)
        Insertion.AddField("ShareOfProduction", Nothing, FutureDataType.ftdouble)
        Insertion.AddField("ShareOfOil", Nothing, FutureDataType.ftdouble)
        Insertion.AddField("ShareOfGas", Nothing, FutureDataType.ftdouble)
        Insertion.AddField("ShareOfWater", Nothing, FutureDataType.ftdouble)
        Insertion.AddField("ShareOfTotalGas", Nothing, FutureDataType.ftdouble)
        Insertion.AddField("ShareOfLiftGas", Nothing, FutureDataType.ftdouble)
        Return Insertion
    End Function

    ''' <summary>
    ''' Writes the entity's row(s) and one WellsFlowingToNodeOrGroup row per member well.
    ''' </summary>
    Friend Overrides Sub WritePropertiesToDatabase(ByVal Database As FUTUREDatabase, RunID As String)
        MyBase.WritePropertiesToDatabase(Database, RunID)
        WriteWellMembershipToDatabase(Database, RunID)
    End Sub

    Protected Sub WriteWellMembershipToDatabase(ByVal Database As FUTUREDatabase, ByVal RunID As String)
        If Database.SqlInsertionForWellMembership Is Nothing Then Exit Sub
        With Database.SqlInsertionForWellMembership
            .ChangeValue("Run", RunID)
            .ChangeValue("NodeOrGroup", Name)
            For Each NodeAndWeight As KeyValuePair(Of Node, DoubleFluidSet) In WeightedNodes.InternalDictionary
                If TypeOf NodeAndWeight.Key Is Well Then
                    Dim Share As DoubleFluidSet = NodeAndWeight.Value
                    .ChangeValue("Well", NodeAndWeight.Key.Name)
                    .ChangeValue("ShareOfProduction", (Share.Oil + Share.ProducedGas + Share.Water) / 3)
                    .ChangeValue("ShareOfOil", Share.Oil)
                    .ChangeValue("ShareOfGas", Share.ProducedGas)
                    .ChangeValue("ShareOfWater", Share.Water)
                    .ChangeValue("ShareOfTotalGas", Share.TotalGas)
                    .ChangeValue("ShareOfLiftGas", Share.LiftGas)
                    .SubmitCurrentValuesToGroup()
                End If
            Next
        End With
    End Sub
#End Region

#Region " Categories, curbs and reporting groups "
    Public Function GetCategory(ByVal ForCategorisation As Categorisation) As Category
        Dim Result As Category = Nothing
        If ForCategorisation IsNot Nothing Then m_Categories.TryGetValue(ForCategorisation, Result)
        Return Result
    End Function

    ''' <summary>
    ''' Replaces any category this entity had in the same categorisation.
    ''' </summary>
    Public Sub SetCategory(ByVal NewCategory As Category)
        If NewCategory Is Nothing Then Exit Sub
        Dim Categorisation As Categorisation = NewCategory.ParentCategorisation
        If GetCategory(Categorisation) Is NewCategory Then Exit Sub
        SetCategoryToNothing(Categorisation)
        m_Categories(Categorisation) = NewCategory
        NewCategory.EntitiesWithMyValue.Add(Me)
        NewCategory.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
        NotifyPropertyChanged("Category")
    End Sub

    Public Sub SetCategoryToNothing(ByVal ForCategorisation As Categorisation)
        Dim OldCategory As Category = GetCategory(ForCategorisation)
        If OldCategory Is Nothing Then Exit Sub
        m_Categories.Remove(ForCategorisation)
        OldCategory.EntitiesWithMyValue.Remove(Me)
        OldCategory.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
        NotifyPropertyChanged("Category")
    End Sub

    Friend Function GetCurbsActingOnMe() As List(Of Curb)
        Dim Curbs As New List(Of Curb)
        For Each ACurb As Curb In ParentModel.Curbs
            If ACurb.EntityForModification Is Me Then Curbs.Add(ACurb)
        Next
        Return Curbs
    End Function

    Friend Function GetReportingGroupsContainingMeInDefinition() As List(Of ReportingGroup)
        Dim Groups As New List(Of ReportingGroup)
        For Each Group As ReportingGroup In ParentModel.ReportingGroups
            If Group.Contains(Me) Then Groups.Add(Group)
        Next
        Return Groups
    End Function

    ''' <summary>
    ''' The entity's properties in the given scenario.
    ''' </summary>
    Friend ReadOnly Property Entities(ByVal InScenario As Scenario) As EntityInScenario
        Get
            Return EntityInSpecifiedScenario(InScenario)
        End Get
    End Property

    Protected Overrides Sub Delete_EntitySpecific()
        For Each Categorisation As Categorisation In m_Categories.Keys.ToList
            SetCategoryToNothing(Categorisation)
        Next
        For Each Group As ReportingGroup In GetReportingGroupsContainingMeInDefinition()
            Group.RemoveEntity(Me)
        Next
        DeleteUnneededProfiles()
    End Sub
#End Region

#Region " Profiles "
    ''' <summary>
    ''' Created on first use: in a forecast run with one slot per calculation step, in a model with
    ''' the prediction-start slot only.
    ''' </summary>
    Public ReadOnly Property ResultsProfile As DatabaseProductionProfile
        Get
            If m_ResultsProfile Is Nothing Then
                m_ResultsProfile = New DatabaseProductionProfile
                m_ResultsProfile.Entity = Me
                m_ResultsProfile.SetParentRunName(ParentModel.Name)
                If ParentModel.MeAsForecastRun IsNot Nothing Then
                    m_ResultsProfile.ReDimArrays(ParentModel.MeAsForecastRun.NumberOfCalculationSteps, False)
                    m_ResultsProfile.DatesTakenFromParentForecastRunTimeStepArray = True
                Else
                    ' In a model only slot 0, the prediction start, is used.
                    m_ResultsProfile.ReDimArrays(0, False)
                End If
            End If
            Return m_ResultsProfile
        End Get
    End Property

    Public Overridable ReadOnly Property ResultsProfileForReporting As DatabaseProductionProfile
        Get
            Return ResultsProfile
        End Get
    End Property

    ''' <summary>
    ''' The results at the report (primary) steps of a forecast run. For entities summing their
    ''' wells it is the weighted sum of the wells' reporting profiles; otherwise UpdateReportingProfile
    ''' fills it from the results profile at each report step.
    ''' </summary>
    Public ReadOnly Property ReportingProfile As DatabaseProductionProfile
        Get
            If m_ReportingProfile Is Nothing Then
                If UsesSumOfWellsForProfiles Then
                    m_ReportingProfile = GetReportingProfileFromSumOfWells()
                Else
                    m_ReportingProfile = NewProfileAtReportSteps()
                    ' Every report step starts at the cumulatives at prediction start.
                    If ParentModel.MeAsForecastRun IsNot Nothing Then CarryCumulativesForward(ResultsProfileForReporting, 0, 0)
                End If
            End If
            Return m_ReportingProfile
        End Get
    End Property

    Private Function NewProfileAtReportSteps() As DatabaseProductionProfile
        Dim Profile As New DatabaseProductionProfile
        Profile.Entity = Me
        Profile.EntityName = Name
        Profile.SetParentRunName(ParentModel.Name)
        Dim Run As ForecastRun = ParentModel.MeAsForecastRun
        If Run IsNot Nothing AndAlso Run.ReportStepArray IsNot Nothing Then
            Profile.ReDimArrays(Run.NumberOfReportingSteps, False)
            Profile.DatesArray = CType(Run.ReportStepArray.Clone, Date())
        Else
            Profile.ReDimArrays(0, False)
        End If
        Profile.RatesCalculatedFromCumulatives = True
        Return Profile
    End Function

    ''' <summary>
    ''' The report step ending at or last before the given calculation step; -1 before the first.
    ''' </summary>
    Private Shared Function ReportIndexOfTimeStep(ByVal Run As ForecastRun, ByVal TimeIndex As Integer) As Integer
        Dim StepDate As Date = Run.TimeStepArray(Math.Min(TimeIndex, Run.TimeStepArray.GetUpperBound(0)))
        Dim ReportIndex As Integer = -1
        For r As Integer = 0 To Run.ReportStepArray.GetUpperBound(0)
            If Run.ReportStepArray(r) <= StepDate Then ReportIndex = r Else Exit For
        Next
        Return ReportIndex
    End Function

    ''' <summary>
    ''' Takes the cumulatives (and the pressure and uptime of the step just ended) of the current
    ''' calculation step into the reporting profile at its report step. Entities summing their
    ''' wells build theirs again when next asked.
    ''' </summary>
    Friend Overridable Sub UpdateReportingProfile()
        If UsesSumOfWellsForProfiles Then
            m_ReportingProfile = Nothing
            Exit Sub
        End If
        Dim Run As ForecastRun = ParentModel.MeAsForecastRun
        If Run Is Nothing Then Exit Sub
        Dim Source As DatabaseProductionProfile = ResultsProfileForReporting
        Dim t As Integer = Math.Min(Run.CurrentTimeStepIndex, Source.UpperBound)
        Dim r As Integer = ReportIndexOfTimeStep(Run, t)
        If r < 0 OrElse r > ReportingProfile.UpperBound Then Exit Sub
        ' A variant's results hold the rates of each step only: its cumulatives are their sum,
        ' carried on over the steps calculated since the last report step.
        If Not Run.IsRatesCalculatedFromCumulatives Then
            For k As Integer = Run.PreviousReportStepIndex + 1 To t
                Dim Days As Double = (Run.TimeStepArray(k) - Run.TimeStepArray(k - 1)).TotalDays
                For Each Fluid As DatabaseProductionProfile.RateAndCumulativeArray In Source.RateAndCumulativeArrays
                    Fluid.Cumulative(k) = Fluid.Cumulative(k - 1) + Fluid.Array(k - 1) * Days
                Next
                Source.CumulativeOperatingDays(k) = Source.CumulativeOperatingDays(k - 1) + Source.UptimeFraction(k - 1) * Days
            Next
        End If
        CarryCumulativesForward(Source, t, r)
        With ReportingProfile
            If r > 0 AndAlso t > 0 Then
                .ReservoirOrInPressure(r - 1) = Source.ReservoirOrInPressure(t - 1)
                .UptimeFraction(r - 1) = Source.UptimeFraction(t - 1)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Puts the cumulatives of calculation step t into report step r and every later one, so the
    ''' report steps an entity no longer reports (once abandoned) keep its last cumulatives.
    ''' </summary>
    Private Sub CarryCumulativesForward(ByVal Source As DatabaseProductionProfile, ByVal t As Integer, ByVal r As Integer)
        With ReportingProfile
            For k As Integer = r To .UpperBound
                For i As Integer = 0 To FluidSet(Of Double).UpperBound
                    .RateAndCumulativeArrays(i).Cumulative(k) = Source.RateAndCumulativeArrays(i).Cumulative(t)
                Next
                .CumulativeOperatingDays(k) = Source.CumulativeOperatingDays(t)
            Next
        End With
    End Sub

    Friend Function GetReportingProfileFromSumOfWells() As DatabaseProductionProfile
        Dim SumProfile As DatabaseProductionProfile = NewProfileAtReportSteps()
        For Each NodeAndWeight As KeyValuePair(Of Node, DoubleFluidSet) In WeightedNodes.InternalDictionary
            ' The oil share stands for the member's share of its whole profile.
            SumProfile.AddAnotherProfileToMe(NodeAndWeight.Key.ReportingProfile, NodeAndWeight.Value.Oil)
        Next
        Return SumProfile
    End Function

    ''' <summary>
    ''' Cuts the reporting profile back to the report steps calculated so far.
    ''' </summary>
    Friend Sub TrimReportingProfile()
        Dim Run As ForecastRun = ParentModel.MeAsForecastRun
        If m_ReportingProfile Is Nothing OrElse Run Is Nothing Then Exit Sub
        Dim LastReportIndex As Integer = Math.Max(0, ReportIndexOfTimeStep(Run, Run.LastCompletedTimeStepIndex))
        If LastReportIndex < m_ReportingProfile.UpperBound Then m_ReportingProfile.ReDimArrays(LastReportIndex, True)
    End Sub

    ''' <summary>
    ''' Frees the results profile once reported, keeping its prediction-start slot.
    ''' </summary>
    Friend Overridable Sub DeleteUnneededProfiles()
        If m_ResultsProfile IsNot Nothing AndAlso m_ResultsProfile IsNot m_ReportingProfile Then
            m_ResultsProfile.ReDimArrays(0, True)
        End If
    End Sub

    Private m_ReportStepsWritten As Integer

    ''' <summary>
    ''' Adds a row to the run's cumulatives and pressures for each report step reported since the
    ''' last call, with the cumulatives and the mean calendar-day rates over the step.
    ''' </summary>
    Friend Overridable Sub WriteResultsToDatabase_Uncompressed()
        Dim Run As ForecastRun = ParentModel.MeAsForecastRun
        Dim Profile As DatabaseProductionProfile = ReportingProfile
        Dim LastReportIndex As Integer = Math.Min(ReportIndexOfTimeStep(Run, Run.CurrentTimeStepIndex), Profile.UpperBound)
        With Run.SqlInsertStringForProdProfile
            For r As Integer = m_ReportStepsWritten To LastReportIndex
                Dim Days As Double = If(r > 0, (Profile.Dates(r) - Profile.Dates(r - 1)).TotalDays, 0)
                Dim PerDay = Function(Fluid As DatabaseProductionProfile.RateAndCumulativeArray) As Object
                                 If r = 0 OrElse Days <= 0 Then Return Nothing
                                 Return (Fluid.Cumulative(r) - Fluid.Cumulative(r - 1)) / Days
                             End Function
                .ChangeValue("Run", Run.ID)
                .ChangeValue("Name", Name)
                .ChangeValue("EntityId", Id)
                .ChangeValue("DatePoint", Profile.Dates(r))
                .ChangeValue("CalendarDaysInPeriod", Days)
                .ChangeValue("Oil", Profile.Oil.Cumulative(r))
                .ChangeValue("OilPerCalendarDay", PerDay(Profile.Oil))
                .ChangeValue("Condensate", Profile.Condensate.Cumulative(r))
                .ChangeValue("CondensatePerCalendarDay", PerDay(Profile.Condensate))
                .ChangeValue("Gas", Profile.TotalGas.Cumulative(r))
                .ChangeValue("GasPerCalendarDay", PerDay(Profile.TotalGas))
                .ChangeValue("ProducedGas", Profile.ProdGas.Cumulative(r))
                .ChangeValue("ProducedGasPerCalendarDay", PerDay(Profile.ProdGas))
                .ChangeValue("SolutionGas", Profile.SolutionGas.Cumulative(r))
                .ChangeValue("SolutionGasPerCalendarDay", PerDay(Profile.SolutionGas))
                .ChangeValue("Water", Profile.Water.Cumulative(r))
                .ChangeValue("WaterPerCalendarDay", PerDay(Profile.Water))
                .ChangeValue("LiftGas", Profile.LiftGas.Cumulative(r))
                .ChangeValue("LiftGasPerCalendarDay", PerDay(Profile.LiftGas))
                .ChangeValue("LiftGasUsed", Profile.LiftGasUsed.Cumulative(r))
                .ChangeValue("LiftGasUsedPerCalendarDay", PerDay(Profile.LiftGasUsed))
                .ChangeValue("Voidage", Profile.Voidage.Cumulative(r))
                .ChangeValue("VoidagePerCalendarDay", PerDay(Profile.Voidage))
                .ChangeValue("Replacement", Profile.Replacement.Cumulative(r))
                .ChangeValue("ReplacementPerCalendarDay", PerDay(Profile.Replacement))
                .ChangeValue("InjectionGas", Profile.InjectionGas.Cumulative(r))
                .ChangeValue("InjectionGasPerCalendarDay", PerDay(Profile.InjectionGas))
                .ChangeValue("InjectionWater", Profile.InjectionWater.Cumulative(r))
                .ChangeValue("InjectionWaterPerCalendarDay", PerDay(Profile.InjectionWater))
                .ChangeValue("UserFluid", Profile.UserDefinedFluid.Cumulative(r))
                .ChangeValue("UserFluidPerCalendarDay", PerDay(Profile.UserDefinedFluid))
                .ChangeValue("PowerSupplied", Profile.PowerSupplied.Cumulative(r))
                .ChangeValue("PowerSuppliedPerCalendarDay", PerDay(Profile.PowerSupplied))
                .ChangeValue("PowerUsed", Profile.PowerUsed.Cumulative(r))
                .ChangeValue("PowerUsedPerCalendarDay", PerDay(Profile.PowerUsed))
                .ChangeValue("PowerGenerated", Profile.PowerGenerated.Cumulative(r))
                .ChangeValue("PowerGeneratedPerCalendarDay", PerDay(Profile.PowerGenerated))
                .ChangeValue("GHG", Profile.GHG.Cumulative(r))
                .ChangeValue("GHGPerCalendarDay", PerDay(Profile.GHG))
                .ChangeValue("OperatingDays", Profile.CumulativeOperatingDays(r))
                .ChangeValue("ReservoirOrInPressure", If(r > 0, CObj(Profile.ReservoirOrInPressure(r - 1)), Nothing))
                .ChangeValue("UptimeFraction", If(r > 0, CObj(Profile.UptimeFraction(r - 1)), Nothing))
                .SubmitCurrentValuesToGroup()
            Next
        End With
        m_ReportStepsWritten = Math.Max(m_ReportStepsWritten, LastReportIndex + 1)
    End Sub

    ''' <summary>
    ''' The reporting profile's arrays, added to the forecast run's group of profile-array rows,
    ''' which the run submits.
    ''' </summary>
    Friend Overridable Sub WriteResultsToDatabase_Compressed()
        ReportingProfile.WriteArraysToDatabase(ParentModel.ID, ParentModel.MeAsForecastRun.SqlInsertStringForProfileArrays)
    End Sub

    Public ReadOnly Property HistoricalProductionProfile As DatabaseProductionProfile
        Get
            If m_HistoricalProductionProfile Is Nothing Then ReadHistoricalProductionProfile()
            Return m_HistoricalProductionProfile
        End Get
    End Property

    ''' <summary>
    ''' The weighted sum of the historical profiles of the wells making up this entity.
    ''' </summary>
    Protected Overridable Sub ReadHistoricalProductionProfile()
        Dim Members As New List(Of ItemWeightPair(Of String))
        For Each NodeAndWeight As KeyValuePair(Of Node, DoubleFluidSet) In WeightedNodesForHistoricals.InternalDictionary
            Members.Add(New ItemWeightPair(Of String)(NodeAndWeight.Key.Name, NodeAndWeight.Value))
        Next
        m_HistoricalProductionProfile = New DatabaseProductionProfile(ParentModel.HistoricalSpectre, Members) With {.EntityName = Name}
        If m_HistoricalProductionProfile.NoDataFound Then SetDateOfFirstHistoricals(Date.MaxValue)
    End Sub

    Public ReadOnly Property DateOfFirstHistoricals As Date
        Get
            If m_DateOfFirstHistoricals = Date.MinValue Then
                Dim Historicals As DatabaseProductionProfile = HistoricalProductionProfile
                If m_DateOfFirstHistoricals = Date.MinValue Then
                    If Historicals Is Nothing OrElse Historicals.NoDataFound Then
                        m_DateOfFirstHistoricals = Date.MaxValue
                    Else
                        m_DateOfFirstHistoricals = Historicals.DateOfFirstProductionOrInjectionData
                    End If
                End If
            End If
            Return m_DateOfFirstHistoricals
        End Get
    End Property

    Protected Sub SetDateOfFirstHistoricals(ByVal FirstDate As Date)
        m_DateOfFirstHistoricals = FirstDate
    End Sub
#End Region

#Region " Cumulatives at prediction start "
    ''' <summary>
    ''' Takes the historical cumulatives at the last history date not after the model start into
    ''' slot 0 of the results profile. Without history they stay as they are.
    ''' </summary>
    Public Overridable Sub ReadCumsAtPredStartFromHist()
        Dim Historicals As DatabaseProductionProfile = HistoricalProductionProfile
        If Historicals Is Nothing OrElse Historicals.NoDataFound Then Exit Sub
        Dim Index As Integer = -1
        For i As Integer = 0 To Historicals.UpperBound
            If Historicals.Dates(i) <= ParentModel.StartDate Then Index = i Else Exit For
        Next
        If Index < 0 Then Exit Sub
        With ResultsProfile
            .Oil.Cumulative(0) = Historicals.Oil.Cumulative(Index)
            .Condensate.Cumulative(0) = Historicals.Condensate.Cumulative(Index)
            .TotalGas.Cumulative(0) = Historicals.TotalGas.Cumulative(Index)
            .ProdGas.Cumulative(0) = Historicals.ProdGas.Cumulative(Index)
            .SolutionGas.Cumulative(0) = Historicals.SolutionGas.Cumulative(Index)
            .Water.Cumulative(0) = Historicals.Water.Cumulative(Index)
            .Liquid.Cumulative(0) = Historicals.Liquid.Cumulative(Index)
            .LiftGas.Cumulative(0) = Historicals.LiftGas.Cumulative(Index)
            .InjectionGas.Cumulative(0) = Historicals.InjectionGas.Cumulative(Index)
            .InjectionWater.Cumulative(0) = Historicals.InjectionWater.Cumulative(Index)
            .CumulativeOperatingDays(0) = Historicals.CumulativeOperatingDays(Index)
        End With
    End Sub

    Protected Sub CopyCumulativesAtStartTo(ByVal Destination As EntityInModelWithForecastProfile)
        With Destination.ResultsProfile
            .Oil.Cumulative(0) = ResultsProfile.Oil.Cumulative(0)
            .Condensate.Cumulative(0) = ResultsProfile.Condensate.Cumulative(0)
            .TotalGas.Cumulative(0) = ResultsProfile.TotalGas.Cumulative(0)
            .ProdGas.Cumulative(0) = ResultsProfile.ProdGas.Cumulative(0)
            .SolutionGas.Cumulative(0) = ResultsProfile.SolutionGas.Cumulative(0)
            .Water.Cumulative(0) = ResultsProfile.Water.Cumulative(0)
            .Liquid.Cumulative(0) = ResultsProfile.Liquid.Cumulative(0)
            .LiftGas.Cumulative(0) = ResultsProfile.LiftGas.Cumulative(0)
            .InjectionGas.Cumulative(0) = ResultsProfile.InjectionGas.Cumulative(0)
            .InjectionWater.Cumulative(0) = ResultsProfile.InjectionWater.Cumulative(0)
        End With
    End Sub

    ''' <summary>
    ''' Nodes and wells hold their own cumulatives at prediction start; any other entity sums its
    ''' member wells, each by its share of the fluid.
    ''' </summary>
    Private Function CumAtPredStart(ByVal OwnValue As Func(Of EntityInModelWithForecastProfile, Double), ByVal Share As Func(Of DoubleFluidSet, Double)) As Double
        If TypeOf Me Is Node Then Return OwnValue(Me)
        Dim Sum As Double = 0
        For Each NodeAndWeight As KeyValuePair(Of Node, DoubleFluidSet) In WeightedNodes.InternalDictionary
            Sum += Share(NodeAndWeight.Value) * OwnValue(NodeAndWeight.Key)
        Next
        Return Sum
    End Function

    Public Function CumOilAtPredStart() As Double
        Return CumAtPredStart(Function(e) e.ResultsProfile.Oil.Cumulative(0), Function(w) w.Oil)
    End Function
    Public Function CumWaterAtPredStart() As Double
        Return CumAtPredStart(Function(e) e.ResultsProfile.Water.Cumulative(0), Function(w) w.Water)
    End Function
    Public Function CumLiquidAtPredStart() As Double
        Return CumOilAtPredStart() + CumWaterAtPredStart()
    End Function
    Public Function CumTotalGasAtPredStart() As Double
        Return CumAtPredStart(Function(e) e.ResultsProfile.TotalGas.Cumulative(0), Function(w) w.TotalGas)
    End Function
    Public Function CumProdGasAtPredStart() As Double
        Return CumAtPredStart(Function(e) e.ResultsProfile.ProdGas.Cumulative(0), Function(w) w.ProducedGas)
    End Function
    Public Function CumLiftGasAtPredStart() As Double
        Return CumAtPredStart(Function(e) e.ResultsProfile.LiftGas.Cumulative(0), Function(w) w.LiftGas)
    End Function
    Public Function CumWaterInjAtPredStart() As Double
        Return CumAtPredStart(Function(e) e.ResultsProfile.InjectionWater.Cumulative(0), Function(w) w.InjectionWater)
    End Function
    Public Function CumGasInjAtPredStart() As Double
        Return CumAtPredStart(Function(e) e.ResultsProfile.InjectionGas.Cumulative(0), Function(w) w.InjectionGas)
    End Function
    Public Function CumOpDaysAtPredStart() As Double
        Return CumAtPredStart(Function(e) e.ResultsProfile.CumulativeOperatingDays(0), Function(w) w.Oil)
    End Function
#End Region

#Region " Calculation steps "
    ''' <summary>
    ''' Start of a forecast: fresh rates, and the reporting profile to be built again. The results
    ''' profile keeps the cumulatives at prediction start already set in it.
    ''' </summary>
    Friend Overridable Sub Initialise()
        ' A results profile made while the entity was copied into the run is stretched to the
        ' run's calculation steps, keeping its prediction-start slot.
        Dim Run As ForecastRun = ParentModel.MeAsForecastRun
        If Run IsNot Nothing AndAlso ResultsProfile.UpperBound < Run.NumberOfCalculationSteps Then ResultsProfile.ReDimArrays(Run.NumberOfCalculationSteps, True)
        RatesCD = New DoubleFluidSet
        m_ReportingProfile = Nothing
        m_ReportStepsWritten = 0
    End Sub

    Friend Overridable Sub SetUpRateExpressions()
        RateExpressions = New RateExpressionsSet
        RateCompositionExpressions = New CompositionExpressionsSet
    End Sub

    ''' <summary>
    ''' Drops the terms of the last solution. Empty sets are left, because Node and Well build
    ''' theirs again by clearing and adding to them.
    ''' </summary>
    Friend Overridable Sub SetAllRateTermsToNothing()
        If RateExpressions IsNot Nothing Then RateExpressions.Delete()
        RateExpressions = New RateExpressionsSet
        RateCompositionExpressions = New CompositionExpressionsSet
    End Sub

    Public Overridable Sub ReadSolutionValuesFromVariablesAndExpressions()
        If RateExpressions Is Nothing Then Exit Sub
        RatesCD.Oil = RateExpressions.Oil.CurrentValue
        RatesCD.TotalGas = RateExpressions.TotalGas.CurrentValue
        RatesCD.ProducedGas = RateExpressions.ProdGas.CurrentValue
        RatesCD.Water = RateExpressions.Water.CurrentValue
        RatesCD.Liquid = RatesCD.Oil + RatesCD.Water
        RatesCD.LiftGas = RateExpressions.LiftGas.CurrentValue
        RatesCD.InjectionGas = RateExpressions.InjectionGas.CurrentValue
        RatesCD.InjectionWater = RateExpressions.InjectionWater.CurrentValue
    End Sub

    ''' <summary>
    ''' Takes the rates of the step starting at IndexOfStartOfInterval from a stored profile, in
    ''' place of solving for them.
    ''' </summary>
    Friend Overridable Sub ReadSolutionValuesFromDatabaseProfile(ByVal DbProfile As DatabaseProductionProfile, ByVal IndexOfStartOfInterval As Integer)
        RatesCD = New DoubleFluidSet
        If DbProfile Is Nothing OrElse DbProfile.NoDataFound Then Exit Sub
        With DbProfile
            RatesCD.Oil = .Oil(IndexOfStartOfInterval)
            RatesCD.Condensate = .Condensate(IndexOfStartOfInterval)
            RatesCD.TotalGas = .TotalGas(IndexOfStartOfInterval)
            RatesCD.ProducedGas = .ProdGas(IndexOfStartOfInterval)
            RatesCD.SolutionGas = .SolutionGas(IndexOfStartOfInterval)
            RatesCD.Water = .Water(IndexOfStartOfInterval)
            RatesCD.Liquid = RatesCD.Oil + RatesCD.Water
            RatesCD.LiftGas = .LiftGas(IndexOfStartOfInterval)
            RatesCD.InjectionGas = .InjectionGas(IndexOfStartOfInterval)
            RatesCD.InjectionWater = .InjectionWater(IndexOfStartOfInterval)
        End With
    End Sub

    ''' <summary>
    ''' Carries the cumulatives of the previous step forward to the step just completed, then adds
    ''' the entity's own flow over it.
    ''' </summary>
    Friend Sub UpdateCumulatives()
        Dim TimeIndex As Integer = ParentModel.MeAsForecastRun.CurrentTimeStepIndex
        If TimeIndex < 1 Then Exit Sub
        If Not ParentModel.MeAsForecastRun.Forecast.IsVariantForecast Then
            With ResultsProfile
                .Oil.Cumulative(TimeIndex) = .Oil.Cumulative(TimeIndex - 1)
                .Condensate.Cumulative(TimeIndex) = .Condensate.Cumulative(TimeIndex - 1)
                .TotalGas.Cumulative(TimeIndex) = .TotalGas.Cumulative(TimeIndex - 1)
                .ProdGas.Cumulative(TimeIndex) = .ProdGas.Cumulative(TimeIndex - 1)
                .SolutionGas.Cumulative(TimeIndex) = .SolutionGas.Cumulative(TimeIndex - 1)
                .Water.Cumulative(TimeIndex) = .Water.Cumulative(TimeIndex - 1)
                .Liquid.Cumulative(TimeIndex) = .Liquid.Cumulative(TimeIndex - 1)
                .LiftGas.Cumulative(TimeIndex) = .LiftGas.Cumulative(TimeIndex - 1)
                .LiftGasUsed.Cumulative(TimeIndex) = .LiftGasUsed.Cumulative(TimeIndex - 1)
                .InjectionGas.Cumulative(TimeIndex) = .InjectionGas.Cumulative(TimeIndex - 1)
                .InjectionWater.Cumulative(TimeIndex) = .InjectionWater.Cumulative(TimeIndex - 1)
                .UserDefinedFluid.Cumulative(TimeIndex) = .UserDefinedFluid.Cumulative(TimeIndex - 1)
                .PowerSupplied.Cumulative(TimeIndex) = .PowerSupplied.Cumulative(TimeIndex - 1)
                .PowerUsed.Cumulative(TimeIndex) = .PowerUsed.Cumulative(TimeIndex - 1)
                .PowerGenerated.Cumulative(TimeIndex) = .PowerGenerated.Cumulative(TimeIndex - 1)
                .GHG.Cumulative(TimeIndex) = .GHG.Cumulative(TimeIndex - 1)
                .Voidage.Cumulative(TimeIndex) = .Voidage.Cumulative(TimeIndex - 1)
                .Replacement.Cumulative(TimeIndex) = .Replacement.Cumulative(TimeIndex - 1)
                .CumulativeOperatingDays(TimeIndex) = .CumulativeOperatingDays(TimeIndex - 1)
            End With
        End If
        UpdateCumulatives_EntitySpecificPortion(TimeIndex)
    End Sub

    Protected Overridable Sub UpdateCumulatives_EntitySpecificPortion(ByVal TimeIndex As Integer)
    End Sub

    Friend Overridable Sub UpdateOilAndGasComposition()
    End Sub

    Friend Overridable Sub UpdateRelevantNodeUptimesAndWellPotentialsDuringImpactCalculations()
        For Each NodeAndWeight As KeyValuePair(Of Node, DoubleFluidSet) In WeightedNodes.InternalDictionary
            NodeAndWeight.Key.UpdateRelevantNodeUptimesAndWellPotentialsDuringImpactCalculations()
        Next
    End Sub

    ''' <summary>
    ''' Shuts in the member nodes when this entity is found to cause an infeasible step.
    ''' </summary>
    Friend Overridable Sub ShutInAsCauseOfNoFeasibleSolution()
        For Each NodeAndWeight As KeyValuePair(Of Node, DoubleFluidSet) In WeightedNodes.InternalDictionary
            NodeAndWeight.Key.ShutInAsCauseOfNoFeasibleSolution()
        Next
    End Sub

    ''' <summary>
    ''' Returns True when wells had to be shut in to respect the count. The base entity has no wells
    ''' of its own to limit.
    ''' </summary>
    Friend Overridable Function ApplyMaxWellCount(ByVal MaximumWellCount As Double) As Boolean
        Return False
    End Function
#End Region

End Class
