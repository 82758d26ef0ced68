Partial Public Class Well
    Inherits Node
    Implements IEntityWithProbabilityDistribution

    ''' <summary>
    ''' Caches HistoricalProductionExistsAtRunStart, but only inside forecast runs.
    ''' </summary>
    Private m_HistoricalProductionExistsAtWellStart_ForecastRunCache As TriState = TriState.UseDefault

    Private WithEvents m_ParentReservoir As Reservoir

    Private m_WellTestProfile As DatabaseProductionProfile
    Private m_LockOnWellTestProfile As New Object

    Private m_ReadCumsAtPredStartFromHistFlag As Boolean = True

    Private m_ProductionDateSetFromHistorical As Boolean

    Private m_ResultsProfileWithIncrementsSeparated As DatabaseProductionProfile
    Private m_ProfileIncrements As List(Of ProfileIncrement)
    Public InfillAccelerationAllocated As Boolean ' true if acceleration is allocated - used by incremental profiles

    Public DateHistCumsHaveBeenReadFor As Date
    Public DateHistCumsHaveBeenReadOn As Date
    Public DateHistCumsActuallyAvailable As Date
    Public IdOfSpectrefromWhichHistCumsRead As String = ""
    Public NameForWhichHistCumsRead As String = ""

    Private m_SingleWellForIncAcc As Well
    Private m_NameOfSingleWellForIncAcc As String = ""

    'Input properties

    Private m_ShutInDuringPreviousCalculationStep As Boolean = False ' Input

    Private m_WarningAlreadyGivenAboutNegativeTableRates As Boolean = False
    Private m_WarningAlreadyGivenAboutShutInBecauseOfLowRates As Boolean = False

    ''' <summary>
    ''' Increment rates per calendar day: on an incremental profile its own increments, on a
    ''' recipient the increments it receives.
    ''' </summary>
    Friend RateCdFromIncrementExpressions As RateExpressionsSet
    Friend UptimeForIncrementalWell_Expression As LinearExpression

    Public InStochasticReserves As Boolean = True
    Public InStochasticRates As Boolean = True

    Private m_LastHistoricalPriorToStart As DatabaseProductionProfile
    Private m_LastWellTestPriorToStart As DatabaseProductionProfile
    Private m_LockOnLastHistoricalPriorToStart As New Object
    Private m_LockOnLastWellTestPriorToStart As New Object

    Public MaximumDrawdown As Double
    Private m_OFR As Double
    Private m_PGFR As Double
    Private m_WFR As Double
    Private m_CFR As Double
    Private m_SGFR As Double
    Private m_VorRFR As Double
    Private m_OFR_AI As Double
    Private m_PGFR_AI As Double
    Private m_WFR_AI As Double
    Private m_UsingExternalCalcOfFluidFractions As Boolean = False
    Private m_UsingExternalCalcOfLocalReservoirPressure As Boolean = False
    ''' <summary>
    ''' Fractions within this of zero are snapped to zero. It is also the tolerance of the FLO
    ''' secant search.
    ''' </summary>
    Private Const FLUIDFRACTIONROUNDOFF As Double = 0.00001
    Private m_PGFR_ResVol As Double
    ''' <summary>
    ''' NaN until the first UpdateWellPotential of the run sets the reference for the relative flow
    ''' factors.
    ''' </summary>
    Private m_PGFR_ResVol_AtPredictionStart As Double = Double.NaN  ' Does not used externally-set values of reservoir pressure
    ''' <summary>
    ''' NaN means no constraint limits the fluid rate, and the solver sets it.
    ''' </summary>
    Private m_MaxFluidRateCD As Double = Double.NaN ' Not including user-defined multiplier


    Friend BhpLinearisation_m As Double ' linearisation of current relationship BHP = m * FluidRateWithoutMultiplier + c
    Friend BhpLinearisation_c As Double

    Private m_ReservoirWellDatumShiftFactor As Double = 1.0

    Private m_CurrencyUnit As String
    Private m_CashFlowName As String

    'Variables for Infill and incremental profiles
    Private m_ProfileType As ProfileTypes = ProfileTypes.Simple

    Private m_IncrementalProfileReceived As DatabaseProductionProfile

    Private m_FluidRateVariable As Variable
    Private m_FluidRateVariableIsFluidShutIn As Boolean
    Private m_FluidRateExpressionBeforeIncrements As LinearExpression
    Private m_FluidRateExpressionAfterIncrements As LinearExpression
    Private m_ForecastProperties As WellProperties
    Private m_CurrentLocalReservoirPressure As Double = Double.NaN


    ''' <summary>
    ''' Stored in the database by member name, so renaming a member breaks the reading of saved
    ''' models. The descriptions are display text only.
    ''' </summary>
    Public Enum IncrementRecipients
        <System.ComponentModel.Description("Reservoir")> Reservoir
        <System.ComponentModel.Description("Node (all wells)")> NodeAllLowerWells
        <System.ComponentModel.Description("Node (direct descendent wells)")> NodeDirectDescendentWells
        <System.ComponentModel.Description("Node (all wells) With Same Reservoir")> NodeAllLowerWellsWithSameReservoir
        <System.ComponentModel.Description("Node (direct descendent wells) With Same Reservoir")>
        NodeDirectDescendentWellsWithSameReservoir
        <System.ComponentModel.Description("Individual well")> IndividualWell
    End Enum

    ''' <summary>
    ''' Also stored by member name.
    ''' </summary>
    Public Enum ProfileTypes
        Simple
        Infill ' Using infill profiles instead of decline curve
        Increment
    End Enum

    Public Property IncrementRecipient As IncrementRecipients

    ''' <summary>
    ''' An Increment well with history at or before run start is reported as Simple. The stored
    ''' value is kept for when that no longer holds.
    ''' </summary>
    Public Property ProfileType As ProfileTypes
        Get
            If m_ProfileType = ProfileTypes.Increment AndAlso HistoricalProductionExistsAtRunStart Then
                Return ProfileTypes.Simple
            Else
                Return m_ProfileType
            End If
        End Get
        Set(value As ProfileTypes)
            m_ProfileType = value
        End Set
    End Property

    Friend Sub EnsureProductionModelsAreSuitableForNetwork()
        For Each WellProperties As WellProperties In ScenarioEntities
            WellProperties.ProductionModel.EnsureSuitableForNetwork()
        Next
    End Sub

    Friend Overrides ReadOnly Property CollectionOfParentModel As IList
        Get
            Return ParentModel.WellElements
        End Get
    End Property

    ''' <summary>
    ''' Resolves a category by the level its categorisation applies to: field, reservoir, parent
    ''' node or the well itself. Node-level categories come from the parent node, not this well. A
    ''' field categorisation returns Nothing when the well has no field.
    ''' </summary>
    Friend Function GetDirectOrInheritedCategory(ForCategorisation As Categorisation) As Category
        If Not ForCategorisation.AppliesToType Is GetType(HCField) Then
            If Not ForCategorisation.AppliesToType Is GetType(Reservoir) Then
                If Not ForCategorisation.AppliesToType Is GetType(Node) Then
                    Return GetCategory(ForCategorisation)
                Else
                    Return ParentNode.GetCategory(ForCategorisation)
                End If
            Else
                Return ParentReservoir.GetCategory(ForCategorisation)
            End If
        Else
            If Not ParentHCField Is Nothing Then Return ParentHCField.GetCategory(ForCategorisation)
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' Wells with history before run start cannot join an activity group.
    ''' </summary>
    Public Overrides ReadOnly Property IsAssignableToAnActivityGroup As Boolean
        Get
            Return MyBase.IsAssignableToAnActivityGroup And Not HistoricalProductionExistsAtRunStart
        End Get
    End Property


    ''' <summary>
    ''' Pressure residual used for convergence. Near-zero rates, or no manifold expression yet,
    ''' defer to the base residual.
    ''' </summary>
    Public Overrides Function PressureResidual() As Double
        Dim BaseResidual As Double = MyBase.PressureResidual

        ' 10/5/2016
        If IsWithinTolerance(RatesCD.Oil + RatesCD.ProducedGas + RatesCD.Water, 0, 0.000001) _
            Or ManifoldPressureLinearExpression Is Nothing Then Return BaseResidual

        Dim ManifoldPressureChangeInSolution As Double = Math.Abs(OutletPressure - OutletPressureBeyondChoke)
        Dim ManifoldPressureChangeSinceLastSimplexIteration As Double = Math.Abs(ManifoldPressure - ManifoldPressureLinearExpression(False))
        ' After the first simplex iteration, when the gap across the choke exceeds both the drift
        ' since the last iteration and the base residual, the residual is reported as 0.
        If ParentModel.MeAsForecastRun.SimplexIteration > 1 And
            ManifoldPressureChangeInSolution > ManifoldPressureChangeSinceLastSimplexIteration And
            ManifoldPressureChangeInSolution > BaseResidual _
            Then Return 0
        ' Otherwise the drift since the last simplex iteration counts as well.
        Return Max(BaseResidual, Math.Abs(ManifoldPressureChangeSinceLastSimplexIteration))
    End Function

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Any change to a level other than Working is blocked if autofit failed in any scenario. Going
    ''' to Working is always allowed.
    ''' </summary>
    Public Overrides Sub SetApprovalStatusWithChecks(NewStatus As EntityInModel.ApprovalStates)
        If NewStatus = ApprovalStatus Then Exit Sub 'No change required

        If NewStatus <> ApprovalStates.Working Then
            Dim DeclineFit As Boolean = False
            For Each WellProperties As WellProperties In ScenarioEntities
                If WellProperties.ProductionModel.AutoFitFailed = True Then
                    DeclineFit = True
                    Exit For
                End If
            Next

            If DeclineFit Then
                Throw New ApplicationException("Because of a failure of decline curve autofit, it is not possible to change the Approval level for '" & Name & "' to " & NewStatus.ToString & ".")
            End If
        End If

        MyBase.SetApprovalStatusWithChecks(NewStatus)
    End Sub


    ''' <summary>
    ''' True when the well's termination date, which is its start, falls within the current step.
    ''' </summary>
    Friend Overrides ReadOnly Property WouldStartInThisCalculationStep As Boolean
        Get
            ' Wells shut in until further notice never start.
            If ForecastProperties.Status <= NodeStates.ShutInUntilFurtherNotice Then Return False

            Dim WillStart As Boolean = False
            Dim TerminationDate As Date = ForecastProperties.TerminationDate
            Dim CurrentDate As Date = ParentModel.MeAsForecastRun.Date_StartOfCurrentTimeStep
            Dim CurrentTimeStepIndex As Integer = ParentModel.MeAsForecastRun.CurrentTimeStepIndex
            If CurrentTimeStepIndex > 1 Then
                Dim DateAtStartOfPreviousCalculationStep As Date = ParentModel.MeAsForecastRun.TimeStepArray(CurrentTimeStepIndex - 2)
                ' A start is counted in the window (previous step start + minimum step, current
                ' step start + minimum step], so each date falls in exactly one step. Example:
                ' steps starting on days 0 and 31 with a 1-day minimum count a start on day 10 in
                ' the step at day 31.
                If TerminationDate <= CurrentDate + ParentModel.MeAsForecastRun.MinimumTimeStep And TerminationDate > DateAtStartOfPreviousCalculationStep + ParentModel.MeAsForecastRun.MinimumTimeStep Then WillStart = True
            Else
                ' The first step starts only wells whose date equals its own start.
                If TerminationDate = CurrentDate Then WillStart = True
            End If
            Return WillStart
        End Get
    End Property

    Public ReadOnly Property UptimeAchievedForIncrementalWell As Double
        Get
            If UptimeForIncrementalWell_Expression Is Nothing Then Return 0 Else Return UptimeForIncrementalWell_Expression(True)
        End Get
    End Property

    Public ReadOnly Property OilRateCdFromIncrement As Double
        Get
            If RateCdFromIncrementExpressions Is Nothing Then
                Return 0.0
            Else
                Return RateCdFromIncrementExpressions.Oil(True)
            End If
        End Get
    End Property

    Public ReadOnly Property UdfInTimeStepFromIncrement As Double
        Get
            If RateCdFromIncrementExpressions Is Nothing Then
                Return 0.0
            Else
                Return RateCdFromIncrementExpressions.UserDefinedFluid(True)
            End If
        End Get
    End Property

    Public ReadOnly Property ProdGasRateCdFromIncrement As Double
        Get
            ' Produced-phase increments are reported only in production networks, and injection
            ' increments only in their own network type.
            If ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction And Not RateCdFromIncrementExpressions Is Nothing Then
                Return RateCdFromIncrementExpressions.ProdGas(True)
            Else
                Return 0.0
            End If
        End Get
    End Property

    Public ReadOnly Property InjectionGasRateCdFromIncrement As Double
        Get
            If ParentNetwork.NetworkType = Network.NetworkTypeList.ftGasInjection And Not RateCdFromIncrementExpressions Is Nothing Then
                Return RateCdFromIncrementExpressions.InjectionGas(True)
            Else
                Return 0.0
            End If
        End Get
    End Property

    Public ReadOnly Property VoidageRateCdFromIncrement As Double
        Get
            If RateCdFromIncrementExpressions Is Nothing Then
                Return 0.0
            Else
                Return RateCdFromIncrementExpressions.Voidage(True)
            End If
        End Get
    End Property

    Public ReadOnly Property ReplacementRateCdFromIncrement As Double
        Get
            If RateCdFromIncrementExpressions Is Nothing Then
                Return 0.0
            Else
                Return RateCdFromIncrementExpressions.Replacement(True)
            End If
        End Get
    End Property

    Public ReadOnly Property SolGasRateCdFromIncrement As Double
        Get
            If ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction And Not RateCdFromIncrementExpressions Is Nothing Then
                Return RateCdFromIncrementExpressions.SolutionGas(True)
            Else
                Return 0.0
            End If
        End Get
    End Property

    Public ReadOnly Property CondensateRateCdFromIncrement As Double
        Get
            If ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction And Not RateCdFromIncrementExpressions Is Nothing Then
                Return RateCdFromIncrementExpressions.Condensate(True)
            Else
                Return 0.0
            End If
        End Get
    End Property


    Public ReadOnly Property WaterRateCdFromIncrement As Double
        Get
            If ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction And Not RateCdFromIncrementExpressions Is Nothing Then
                Return RateCdFromIncrementExpressions.Water(True)
            Else
                Return 0.0
            End If
        End Get
    End Property

    Public ReadOnly Property InjectionWaterRateCdFromIncrement As Double
        Get
            If ParentNetwork.NetworkType = Network.NetworkTypeList.ftWaterInjection And Not RateCdFromIncrementExpressions Is Nothing Then
                Return RateCdFromIncrementExpressions.InjectionWater(True)
            Else
                Return 0.0
            End If
        End Get
    End Property

    Public ReadOnly Property ShutInDuringPreviousCalculationStep As Boolean
        Get
            Return m_ShutInDuringPreviousCalculationStep
        End Get
    End Property

    ''' <summary>
    ''' Also rereads the cums, the cached last-prior profiles and the decline fits, since all of
    ''' them depend on history.
    ''' </summary>
    Friend Overrides Sub RequireRefreshOfHistoricalProfileAndWeightedNodesList(AlsoRefreshDependentProfiles As Boolean)
        MyBase.RequireRefreshOfHistoricalProfileAndWeightedNodesList(AlsoRefreshDependentProfiles)

        RereadDataDeducedFromMeasuredProfilesAndStartDate()
    End Sub

    Protected Overrides Sub RequireRefreshOfDependentHistoricalProfilesAndWeightedNodesLists()
        ' Also calculate profiles sensitive to weightings
        MyBase.RequireRefreshOfDependentHistoricalProfilesAndWeightedNodesLists()
        ParentReservoir.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
        If Not Project Is Nothing Then Project.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
        If Not ProjectGroupOverriding Is Nothing Then ProjectGroupOverriding.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
    End Sub

    Friend Sub RequireRefreshOfWellTestProfile()
        m_WellTestProfile = Nothing
        RereadDataDeducedFromMeasuredProfilesAndStartDate()
    End Sub

    Public Overrides Property Name As String
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            Dim OldName = Name
            MyBase.Name = value
            ' Well-test data and history are keyed by name, so a rename reloads them, and the sums of
            ' history that hold the well (its reservoir's).
            If Name <> OldName Then
                RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
                RequireRefreshOfWellTestProfile()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Drops the cached last-prior profiles and refreshes everything derived from history and the
    ''' start date in every scenario. An error in one scenario is reported and the remaining
    ''' scenarios still run.
    ''' </summary>
    Friend Sub RereadDataDeducedFromMeasuredProfilesAndStartDate()
        m_LastWellTestPriorToStart = Nothing
        m_LastHistoricalPriorToStart = Nothing
        If ReadCumsAtPredStartFromHistFlag Then ReadCumsAtPredStartFromHist()
        For Each WellProperties As WellProperties In ScenarioEntities
            WellProperties.RequireReCalculationOfOilAndGasUrLimits()
            WellProperties.ProductionModel.AutoFitWouldNeedRefreshing = True ' 10/3/2022
            Try
                ' added here 10/4/2022
                WellProperties.ProductionModel.AutoFitDeclinesNowIfNecessary()
                ' added 14/10/2015/ - ensures starting point of apparent user edits is properly honored
                If WellProperties.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Decline Then WellProperties.ProductionModel.OilWaterDeclineModel.SetAllValuesToHonorPredictionStartOptions()
                If WellProperties.ProductionModel.UsingGasDecline Then
                    With WellProperties.ProductionModel.GasDeclineModel
                        .Set_dQ_dX_ToHonorPredictionStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR)
                        .SetWgrToHonorPredictionStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR)
                        .SetCgrToHonorPredictionStartOption(DeclineModel.OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR)
                    End With
                End If
            Catch ex As Exception
                ErrorsFromGUI(True, ex, "", Nothing)
            End Try
        Next

    End Sub

    ''' <summary>
    ''' History is read by name. A match that differs only in case still works, but it is logged and
    ''' flagged on the model.
    ''' </summary>
    Protected Overrides Sub ReadHistoricalProductionProfile()
        m_HistoricalProductionProfile = Module1.FutureApp.GetDatabaseProfile(ParentModel.HistoricalSpectre, Name, False)
        If m_HistoricalProductionProfile.EntityNameCaseMismatch Then
            With New LogEntry
                .AboutEntity = Me
                .EntryType = LogEntry.EntryTypes.Calculation_Warning
                .TextOfEntry = "Well '" & Name & "' is using historical data stored under a name that differs in case (upper or lower). This may give problems if the Model is moved later on to a case-sensitive database (ORACLE or SQLite (.ftrs)). It is suggested that you ensure the names match exactly."
                .WriteAndClear()
            End With
            ParentModel.GiveWarningAboutWellCaseMismatch = True
        End If

        ' With no history, the first-history date is pushed to Date.MaxValue, so
        ' HistoricalProductionExistsAtRunStart is False.
        If m_HistoricalProductionProfile.NoDataFound Then
            SetDateOfFirstHistoricals(Date.MaxValue)
        End If
    End Sub


    ''' <summary>
    ''' Once the recipient is resolved, its current name is returned, so a rename of the recipient
    ''' is followed.
    ''' </summary>
    Friend Property NameOfSingleWellForIncAcc As String
        Get
            If Not m_SingleWellForIncAcc Is Nothing Then
                Return m_SingleWellForIncAcc.Name
            Else
                Return m_NameOfSingleWellForIncAcc
            End If
        End Get
        Set(value As String)
            m_NameOfSingleWellForIncAcc = value
            ' Before resolution only the name is stored. Resolution happens on demand in
            ' SingleWellForIncAcc.
            If m_SingleWellForIncAcc Is Nothing Then Exit Property
            If m_SingleWellForIncAcc.Name <> value Then SetUpSingleWellForIncAccFromNameIfNecessary()
        End Set
    End Property

    ''' <summary>
    ''' Resolves the single recipient by name, for non-simple profiles with an individual-well
    ''' recipient only. Throws if no well has that name.
    ''' </summary>
    Friend Sub SetUpSingleWellForIncAccFromNameIfNecessary()
        If ProfileType = ProfileTypes.Simple Then Exit Sub
        If IncrementRecipient <> IncrementRecipients.IndividualWell Then Exit Sub

        m_SingleWellForIncAcc = ParentModel.WellSegmentFoundFromName(m_NameOfSingleWellForIncAcc, False)
        If m_SingleWellForIncAcc Is Nothing Then Throw New ApplicationException("Well '" & Name & "' - cannot find the single well recipient of its incremental profile. Check the name of the recipient (currently '" & m_NameOfSingleWellForIncAcc & "').")

    End Sub

    Public Property SingleWellForIncAcc As Well
        Get
            If IncrementRecipient = IncrementRecipients.IndividualWell Then
                ' Resolves lazily. For other recipient kinds Nothing is returned, even when a well
                ' is stored.
                If m_SingleWellForIncAcc Is Nothing And Not String.IsNullOrWhiteSpace(NameOfSingleWellForIncAcc) Then SetUpSingleWellForIncAccFromNameIfNecessary()
                Return m_SingleWellForIncAcc
            Else
                Return Nothing
            End If
        End Get
        Set(value As Well)
            m_SingleWellForIncAcc = value
        End Set
    End Property

    ''' <summary>
    ''' Moves part of the remaining UR of nearby wells to this infill well, so that this well and
    ''' its recipient pool end with one shared ratio of rate to remaining UR. The pooled remaining
    ''' UR is conserved: whatever this well gains, the recipients lose.
    ''' </summary>
    Public Sub AllocateInfillAcceleratedUR()
        ' A second call would multiply the reserves multipliers again, so the flag has to be
        ' cleared before any reallocation.
        If InfillAccelerationAllocated Or ProfileType <> ProfileTypes.Infill Then Throw New ApplicationException(Name & " - erroneoous attempt to allocate acceleration UR. Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ")

        Dim PrimaryFluid As TableIndexVariables = ForecastProperties.ProductionModel.PrimaryFluid
        ' Wells whose primary fluid is water return here with every multiplier unchanged.
        If PrimaryFluid <> TableIndexVariables.ftOil And PrimaryFluid <> TableIndexVariables.ftProdGas Then Exit Sub ' This method doesn't apply to water

        ' Works through possible recipient wells - those which later become incremental profiles
        Dim PossibleRecipientWells As New List(Of Well)
        ' Candidates must be producible, share this well's primary fluid and not be this well. The
        ' node cases only accept base-type nodes, which is what makes the casts to Well below
        ' hold.
        Select Case IncrementRecipient
            Case IncrementRecipients.Reservoir
                For Each Well1 As Well In ParentReservoir.WellSegments
                    If (Well1.IsProducible And Not (Well1 Is Me)) Then
                        If Well1.ForecastProperties.ProductionModel.PrimaryFluid = PrimaryFluid Then
                            PossibleRecipientWells.Add(Well1)
                        End If
                    End If
                Next

            Case IncrementRecipients.NodeAllLowerWells
                For Each Node1 As Node In ParentNode.AllLowerNodes
                    If Node1.IsProducible And Node1.NodeTypeIsBase And Not (Node1 Is Me) Then
                        If CType(Node1, Well).ForecastProperties.ProductionModel.PrimaryFluid = PrimaryFluid Then
                            PossibleRecipientWells.Add(CType(Node1, Well))
                        End If
                    End If
                Next

            Case IncrementRecipients.NodeDirectDescendentWells
                For Each Node1 As Node In ParentNode.ChildNodes
                    If Node1.IsProducible And Node1.NodeTypeIsBase And Not (Node1 Is Me) Then
                        If CType(Node1, Well).ForecastProperties.ProductionModel.PrimaryFluid = PrimaryFluid Then
                            PossibleRecipientWells.Add(CType(Node1, Well))
                        End If
                    End If
                Next

            Case IncrementRecipients.NodeAllLowerWellsWithSameReservoir
                For Each Node1 As Node In ParentNode.AllLowerNodes
                    If Node1.IsProducible And Node1.NodeTypeIsBase And Not (Node1 Is Me) Then
                        If CType(Node1, Well).ParentReservoir Is ParentReservoir Then
                            If CType(Node1, Well).ForecastProperties.ProductionModel.PrimaryFluid = PrimaryFluid Then
                                PossibleRecipientWells.Add(CType(Node1, Well))
                            End If
                        End If
                    End If
                Next

            Case IncrementRecipients.NodeDirectDescendentWellsWithSameReservoir
                For Each Node1 As Node In ParentNode.ChildNodes
                    If Node1.IsProducible And Node1.NodeTypeIsBase And Not (Node1 Is Me) Then
                        If CType(Node1, Well).ParentReservoir Is ParentReservoir Then
                            If CType(Node1, Well).ForecastProperties.ProductionModel.PrimaryFluid = PrimaryFluid Then
                                PossibleRecipientWells.Add(CType(Node1, Well))
                            End If
                        End If
                    End If
                Next
        End Select

        Dim CurrentTimeStepIndex As Integer = ParentModel.MeAsForecastRun.LastCompletedTimeStepIndex
        Dim IncrementDenominator As Double
        Dim IncrementNumerator As Double
        Dim AccelerationUR As Double
        Dim AccelerationRate As Double
        ' AccelerationUR is this well's remaining UR after reserves multipliers: the limit less
        ' cums at start, with lift gas excluded for gas. AccelerationRate is its potential rate of
        ' the primary fluid.
        If PrimaryFluid = TableIndexVariables.ftProdGas Then
            AccelerationUR = ReservesMultiplierAfterPlannedChangesAndInfillWellsAndReservoirEffects * (ForecastProperties.ProducedGasUR_LimitIgnoringReserveMultiplier(True) - (CumTotalGasAtPredStart - CumLiftGasAtPredStart))
            AccelerationRate = MaxFluidRateCD * PGFR

        ElseIf PrimaryFluid = TableIndexVariables.ftOil Then
            AccelerationUR = ReservesMultiplierAfterPlannedChangesAndInfillWellsAndReservoirEffects * (ForecastProperties.OilUR_LimitIgnoringReserveMultiplier - CumOilAtPredStart)
            AccelerationRate = MaxFluidRateCD * OFR
        End If

        ' The numerator sums the recipients' potential rates of the primary fluid. The denominator
        ' sums their remaining UR, measured from the current cumulative on their production
        ' models.
        For Each Well1 As Well In PossibleRecipientWells
            If PrimaryFluid = TableIndexVariables.ftProdGas Then
                IncrementNumerator += Well1.MaxFluidRateCD * Well1.PGFR
                IncrementDenominator += Well1.ReservesMultiplierAfterPlannedChangesAndInfillWellsAndReservoirEffects * (Well1.ForecastProperties.ProducedGasUR_LimitIgnoringReserveMultiplier(True) - Well1.ForecastProperties.ProductionModel.CumulativeProdGasForCurrentValueOfIndexVariable)
            ElseIf PrimaryFluid = TableIndexVariables.ftOil Then
                IncrementNumerator += Well1.MaxFluidRateCD * Well1.OFR
                IncrementDenominator += Well1.ReservesMultiplierAfterPlannedChangesAndInfillWellsAndReservoirEffects * (Well1.ForecastProperties.OilUR_LimitIgnoringReserveMultiplier - Well1.ForecastProperties.ProductionModel.CumulativeOilForCurrentValueOfIndexVariable)
            End If
        Next

        Dim ThereisAcceleration As Boolean = True
        Dim IncrementRate As Double
        ' A zero pooled remaining UR, or non-positive pooled totals, leave no ratio to form, so
        ' nothing is moved.
        If IncrementDenominator <> 0 And IncrementDenominator + AccelerationUR > 0 And IncrementNumerator + AccelerationRate > 0 Then
            ' FluidIncrementDecline is the pooled rate per unit of remaining UR. Example:
            ' recipients with rate 900 and UR 90000, and this well with rate 100 and UR 5000, give
            ' 1000 / 95000 = 0.010526.
            Dim FluidIncrementDecline As Double = (IncrementNumerator + AccelerationRate) / (IncrementDenominator + AccelerationUR)
            ' IncrementRate holds a UR, not a rate: the UR this well needs to match the pooled
            ' ratio. In the example, 100 / 0.010526 = 9500.
            IncrementRate = AccelerationRate / FluidIncrementDecline

            ' Only a gain in UR counts. If this well already holds at least its pooled share, no
            ' UR moves.
            If IncrementRate <= AccelerationUR Then ThereisAcceleration = False ' No acceleration
        Else
            ThereisAcceleration = False
        End If

        If Not ThereisAcceleration Then
            ' No acceleration
            InfillAccelerationAllocated = True
            Exit Sub
        End If

        ' Example: AddedUR = 9500 - 5000 = 4500, and this well's multiplier is scaled by 9500 /
        ' 5000 = 1.9.
        Dim AddedUR As Double = IncrementRate - AccelerationUR
        ReservesMultiplierAfterPlannedChangesAndInfillWells = ReservesMultiplierAfterPlannedChangesAndInfillWells * (IncrementRate / AccelerationUR)
        ' Every recipient loses the same share of its remaining UR. Example: 1 - 4500 / 90000 =
        ' 0.95 leaves 85500, and 85500 + 9500 = 95000, the same total as before.
        Dim FractionRemaining As Double = 1 - AddedUR / IncrementDenominator

        For Each Well1 As Well In PossibleRecipientWells
            With Well1
                .ReservesMultiplierAfterPlannedChangesAndInfillWells = .ReservesMultiplierAfterPlannedChangesAndInfillWells * FractionRemaining
            End With
        Next

        InfillAccelerationAllocated = True
    End Sub

    ''' <summary>
    ''' Created lazily as a copy of ResultsProfile at that moment. Later writes to ResultsProfile do
    ''' not reach it.
    ''' </summary>
    Public ReadOnly Property ResultsProfileWithIncrementsSeparated As DatabaseProductionProfile
        Get
            If m_ResultsProfileWithIncrementsSeparated Is Nothing Then
                m_ResultsProfileWithIncrementsSeparated = New DatabaseProductionProfile
                m_ResultsProfileWithIncrementsSeparated.Entity = Me
                m_ResultsProfileWithIncrementsSeparated.SetParentRunName(ParentModel.Name)
                m_ResultsProfileWithIncrementsSeparated.ReDimArrays(ParentModel.MeAsForecastRun.NumberOfCalculationSteps, False)
                m_ResultsProfileWithIncrementsSeparated.DatesTakenFromParentForecastRunTimeStepArray = True
                Me.ResultsProfile.CopyArraysTo(m_ResultsProfileWithIncrementsSeparated, 0, 0, 1, False)
            End If
            Return m_ResultsProfileWithIncrementsSeparated
        End Get
    End Property

    Public Overrides ReadOnly Property ResultsProfileForReporting As DatabaseProductionProfile
        Get
            If ParentModel.MeAsForecastRun.Forecast.IncrementalProfilesOutput Then
                Return ResultsProfileWithIncrementsSeparated
            Else
                Return ResultsProfile
            End If
        End Get
    End Property

    ''' <summary>
    ''' Writes per-operating-day rate capacities for the step that ends at TimeIndex into slot
    ''' TimeIndex - 1. TimeIndex 0 has no preceding step, so nothing is written.
    ''' </summary>
    Protected Overrides Sub UpdateResultsProfileCapacities(TimeIndex As Integer)
        If TimeIndex = 0 Then Exit Sub
        Dim RateCapacity As Double 'At current standard conditions

        If ForecastProperties.PrimaryControlIsProdModelRates Then
            If ForecastProperties.Uptime = 0 Then
                RateCapacity = 0
            Else
                ' Example: potential 900 at uptime 0.9 gives a capacity of 1000 per operating day.
                ' Zero uptime gives zero capacity.
                RateCapacity = MaxFluidRateCD / ForecastProperties.Uptime
            End If
        Else
            ' Wells not controlled by production model rates report no capacity.
            RateCapacity = 0
        End If

        If ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
            With ResultsProfileForReporting
                Dim OilCapacity As Double = RateCapacity * OFR
                Dim WaterCapacity As Double = RateCapacity * WFR
                Dim GasCapacity As Double = RateCapacity * PGFR
                .Oil.RateCapacity(TimeIndex - 1) = OilCapacity
                .ProdGas.RateCapacity(TimeIndex - 1) = GasCapacity
                .Water.RateCapacity(TimeIndex - 1) = WaterCapacity
                .Liquid.RateCapacity(TimeIndex - 1) = OilCapacity + WaterCapacity

                ' Lift gas capacity is what brings formation gas up to the minimum TGLR. It is
                ' never negative, and it stays within the lift gas constraint when TGLR applies
                ' only below maximum lift gas.
                Dim LiftGasCapacity As Double = GasLiftMinimumTGLR(True) * (OilCapacity + WaterCapacity) - GasCapacity
                If LiftGasCapacity < 0 Then LiftGasCapacity = 0
                If ForecastProperties.TGLRonlyBelowMaxLiftGas Then
                    If Not Double.IsNaN(ForecastProperties.LiftGasConstraint) Then
                        If LiftGasCapacity > ForecastProperties.LiftGasConstraint * RateMultiplierInCurrentTimeStep Then
                            LiftGasCapacity = ForecastProperties.LiftGasConstraint * RateMultiplierInCurrentTimeStep
                        End If
                    End If
                End If
                .LiftGas.RateCapacity(TimeIndex - 1) = LiftGasCapacity
                .TotalGas.RateCapacity(TimeIndex - 1) = LiftGasCapacity + GasCapacity

                Dim SolutionGas, Condensate As Double
                Dim GasOilRatio As Double = ParentReservoir.ForecastProperties.MaterialBalance.CurrentSolutionGOR
                Dim CGR As Double = ParentReservoir.ForecastProperties.MaterialBalance.CurrentCGR
                ' Same split as in CalculateOtherFractionsFromOilGasWaterFractions. Example: oil
                ' 100, gas 80000, GOR 500 and CGR 0.0001 give solution gas 48421 and condensate
                ' 3.16.
                SolutionGas = (OilCapacity * GasOilRatio - GasCapacity * CGR * GasOilRatio) / (1 - CGR * GasOilRatio)
                If SolutionGas > GasCapacity Then SolutionGas = GasCapacity
                If SolutionGas < 0 Then SolutionGas = 0
                Condensate = (GasCapacity - SolutionGas) * CGR
                If Condensate > OilCapacity Then Condensate = OilCapacity

                .SolutionGas.RateCapacity(TimeIndex - 1) = SolutionGas
                .Condensate.RateCapacity(TimeIndex - 1) = Condensate

                .InjectionGas.RateCapacity(TimeIndex - 1) = Double.NaN
                .InjectionWater.RateCapacity(TimeIndex - 1) = Double.NaN
            End With
        ElseIf ParentNetwork.NetworkType = Network.NetworkTypeList.ftGasInjection Then
            With ResultsProfileForReporting
                .Oil.RateCapacity(TimeIndex - 1) = Double.NaN
                .TotalGas.RateCapacity(TimeIndex - 1) = Double.NaN
                .ProdGas.RateCapacity(TimeIndex - 1) = Double.NaN
                .LiftGas.RateCapacity(TimeIndex - 1) = Double.NaN
                .InjectionGas.RateCapacity(TimeIndex - 1) = RateCapacity
                .Water.RateCapacity(TimeIndex - 1) = Double.NaN
                .InjectionWater.RateCapacity(TimeIndex - 1) = Double.NaN
                .Liquid.RateCapacity(TimeIndex - 1) = Double.NaN
            End With
        Else 'Water injection
            With ResultsProfileForReporting
                .Oil.RateCapacity(TimeIndex - 1) = Double.NaN
                .TotalGas.RateCapacity(TimeIndex - 1) = Double.NaN
                .ProdGas.RateCapacity(TimeIndex - 1) = Double.NaN
                .LiftGas.RateCapacity(TimeIndex - 1) = Double.NaN
                .InjectionGas.RateCapacity(TimeIndex - 1) = Double.NaN
                .Water.RateCapacity(TimeIndex - 1) = Double.NaN
                .InjectionWater.RateCapacity(TimeIndex - 1) = RateCapacity
                .Liquid.RateCapacity(TimeIndex - 1) = Double.NaN
            End With
        End If
    End Sub

    ''' <summary>
    ''' Freezes increment rates read from a base run as constants at the interval start. The base
    ''' run must hold a well of the same name.
    ''' </summary>
    Friend Sub ReadResultsWithIncrementsSeparatedFromMeInBase(BaseForecastRun As ForecastRun, IndexOfStartOfInterval As Integer)
        Dim WellRecipient As Well = BaseForecastRun.WellSegmentFoundFromName(Name, False)
        RateCdFromIncrementExpressions = New RateExpressionsSet
        ' An incremental profile takes its own separated rates, while a recipient takes the
        ' difference between its total and its separated rates.
        If IsIncrementalProfile Then
            UptimeForIncrementalWell_Expression = New LinearExpression(Name & " - uptime (for incremental well)")

            With WellRecipient.ResultsProfileWithIncrementsSeparated
                RateCdFromIncrementExpressions.Oil.Constant_Set(.Oil(IndexOfStartOfInterval))
                RateCdFromIncrementExpressions.ProdGas.Constant_Set(.ProdGas(IndexOfStartOfInterval))
                RateCdFromIncrementExpressions.Water.Constant_Set(.Water(IndexOfStartOfInterval))
                RateCdFromIncrementExpressions.Condensate.Constant_Set(.Condensate(IndexOfStartOfInterval))
                RateCdFromIncrementExpressions.SolutionGas.Constant_Set(.SolutionGas(IndexOfStartOfInterval))
                RateCdFromIncrementExpressions.Voidage.Constant_Set(.Voidage(IndexOfStartOfInterval))
                RateCdFromIncrementExpressions.Replacement.Constant_Set(.Replacement(IndexOfStartOfInterval))
                RateCdFromIncrementExpressions.UserDefinedFluid.Constant_Set(.UserDefinedFluid(IndexOfStartOfInterval))
                RateCdFromIncrementExpressions.InjectionGas.Constant_Set(.InjectionGas(IndexOfStartOfInterval))
                RateCdFromIncrementExpressions.InjectionWater.Constant_Set(.InjectionWater(IndexOfStartOfInterval))
                UptimeForIncrementalWell_Expression.Constant_Set(.UptimeFraction(IndexOfStartOfInterval))
            End With
        Else
            ' Calculate incremental values directly
            RateCdFromIncrementExpressions.Oil.Constant_Set(WellRecipient.ResultsProfile.Oil(IndexOfStartOfInterval) -
                WellRecipient.ResultsProfileWithIncrementsSeparated.Oil(IndexOfStartOfInterval))
            RateCdFromIncrementExpressions.ProdGas.Constant_Set(WellRecipient.ResultsProfile.ProdGas(IndexOfStartOfInterval) -
                WellRecipient.ResultsProfileWithIncrementsSeparated.ProdGas(IndexOfStartOfInterval))
            RateCdFromIncrementExpressions.Water.Constant_Set(WellRecipient.ResultsProfile.Water(IndexOfStartOfInterval) -
                WellRecipient.ResultsProfileWithIncrementsSeparated.Water(IndexOfStartOfInterval))
            RateCdFromIncrementExpressions.Condensate.Constant_Set(WellRecipient.ResultsProfile.Condensate(IndexOfStartOfInterval) -
                WellRecipient.ResultsProfileWithIncrementsSeparated.Condensate(IndexOfStartOfInterval))
            RateCdFromIncrementExpressions.SolutionGas.Constant_Set(WellRecipient.ResultsProfile.SolutionGas(IndexOfStartOfInterval) -
                WellRecipient.ResultsProfileWithIncrementsSeparated.SolutionGas(IndexOfStartOfInterval))
            RateCdFromIncrementExpressions.Voidage.Constant_Set(WellRecipient.ResultsProfile.Voidage(IndexOfStartOfInterval) -
                WellRecipient.ResultsProfileWithIncrementsSeparated.Voidage(IndexOfStartOfInterval))
            RateCdFromIncrementExpressions.Replacement.Constant_Set(WellRecipient.ResultsProfile.Replacement(IndexOfStartOfInterval) -
                WellRecipient.ResultsProfileWithIncrementsSeparated.Replacement(IndexOfStartOfInterval))
            RateCdFromIncrementExpressions.UserDefinedFluid.Constant_Set(WellRecipient.ResultsProfile.UserDefinedFluid(IndexOfStartOfInterval) -
                WellRecipient.ResultsProfileWithIncrementsSeparated.UserDefinedFluid(IndexOfStartOfInterval))
            RateCdFromIncrementExpressions.InjectionGas.Constant_Set(WellRecipient.ResultsProfile.InjectionGas(IndexOfStartOfInterval) -
                WellRecipient.ResultsProfileWithIncrementsSeparated.InjectionGas(IndexOfStartOfInterval))
            RateCdFromIncrementExpressions.InjectionWater.Constant_Set(WellRecipient.ResultsProfile.InjectionWater(IndexOfStartOfInterval) -
                WellRecipient.ResultsProfileWithIncrementsSeparated.InjectionWater(IndexOfStartOfInterval))
        End If

    End Sub


    Public ReadOnly Property ProfileIncrements As List(Of ProfileIncrement)
        Get
            If m_ProfileIncrements Is Nothing Then
                m_ProfileIncrements = New List(Of ProfileIncrement)
            End If
            Return m_ProfileIncrements
        End Get
    End Property


    Friend ReadOnly Property IsRecipientOfIncrementalProfile As Boolean
        Get
            Return m_IsRecipientOfIncrementalProfile
        End Get
    End Property

    ''' <summary>
    ''' Incremental, enabled and already started.
    ''' </summary>
    Public ReadOnly Property IsActiveIncrementalProfile As Boolean
        Get
            If IsIncrementalProfile And ForecastProperties.Status = NodeStates.Enabled _
                And ForecastProperties.TerminationDate <= ParentModel.MeAsForecastRun.Date_StartOfCurrentTimeStep Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property IsIncrementalProfile As Boolean
        Get
            If ProfileType = ProfileTypes.Increment Then Return True Else Return False
        End Get
    End Property

    Private m_UnconstrainedProfileCalculatedPriorToIncrements As Boolean = False

    Private m_IsRecipientOfIncrementalProfile As Boolean = False

    Public ReadOnly Property CurrentOilDensityAtSurface_Metric As Double
        Get
            Return ConvertUnit(CurrentOilDensityAtSurface_API, PhysicalQuantityList.ftOilDensity, UnitsSystem.ftField, UnitsSystem.ftMetric)
        End Get
    End Property

    Public ReadOnly Property CurrentOilSpecificGravity As Double
        Get
            ' Specific gravity is taken as the metric density times 0.001.
            Return 0.001 * ConvertUnit(CurrentOilDensityAtSurface_API, PhysicalQuantityList.ftOilDensity, UnitsSystem.ftField, UnitsSystem.ftMetric)
        End Get
    End Property

    ''' <summary>
    ''' API falls back to the reservoir's oil composition when it is not given. Otherwise it moves
    ''' linearly with cum oil and is floored at 0. Example: 35 with -0.00001 per unit and a cum of
    ''' 500000 gives 30.
    ''' </summary>
    Public ReadOnly Property CurrentOilDensityAtSurface_API As Double
        Get
            If Double.IsNaN(ForecastProperties.APIatZeroCumOil) Then
                Return ParentReservoir.ForecastProperties.OilComposition(0)
            Else
                Dim CumOilDependency As Double
                If Double.IsNaN(ForecastProperties.delAPI_delCumOil) Then
                    CumOilDependency = 0
                Else
                    CumOilDependency = CumulativeOil(ParentModel.MeAsForecastRun.LastCompletedTimeStepIndex) * ForecastProperties.delAPI_delCumOil
                End If
                Dim ApiGravity As Double = ForecastProperties.APIatZeroCumOil + CumOilDependency
                If ApiGravity > 0 Then
                    Return ApiGravity
                Else
                    Return 0
                End If
            End If
        End Get
    End Property

#Region "Pressures calculations"

    Public ReadOnly Property FluidRateExpressionBeforeIncrements As LinearExpression
        Get
            Return m_FluidRateExpressionBeforeIncrements
        End Get
    End Property

    Public ReadOnly Property FluidRateExpressionAfterIncrements As LinearExpression
        Get
            Return m_FluidRateExpressionAfterIncrements
        End Get
    End Property

    Friend ReadOnly Property FluidRateVariable As Variable
        Get
            Return m_FluidRateVariable
        End Get
    End Property

    Public ReadOnly Property FluidRateVariableIsFluidShutIn As Boolean
        Get
            Return m_FluidRateVariableIsFluidShutIn
        End Get
    End Property


    Friend ReadOnly Property ReservoirWellDatumShiftFactor As Double
        Get
            Return m_ReservoirWellDatumShiftFactor
        End Get
    End Property

    Friend ReadOnly Property CurrentLocalReservoirPressure As Double
        Get
            ' NaN means the value has not yet been set in this run, and reservoir pressure times
            ' the datum shift factor stands in for it.
            If Double.IsNaN(m_CurrentLocalReservoirPressure) Then
                Return ParentReservoir.ForecastProperties.Pressure * ReservoirWellDatumShiftFactor
            Else
                Return m_CurrentLocalReservoirPressure
            End If
        End Get
    End Property

    Friend ReadOnly Property CurrentLocalBubblePointPressure As Double
        Get
            Dim ReservoirBubblePoint As Double = ParentReservoir.ForecastProperties.MaterialBalance.BubblePointPressure
            Dim CurrentPressure As Double = CurrentLocalReservoirPressure
            ' Bubble point is capped at local pressure, so the Vogel terms never see a bubble
            ' point above reservoir pressure.
            If ReservoirBubblePoint < CurrentPressure Then
                Return ReservoirBubblePoint
            Else
                Return CurrentPressure
            End If
        End Get
    End Property

    ''' <summary>
    ''' Sets the pressure that every inflow calculation uses. With the current-reservoir option it
    ''' is reservoir pressure times the datum shift factor. Otherwise it is back-calculated from the
    ''' well table at the table's current index value.
    ''' </summary>
    Private Sub SetCurrentLocalReservoirPressure()
        If ForecastProperties.LocalReservoirPressureOption = WellProperties.LocalReservoirPressureOptions.FromReservoir Then
            m_CurrentLocalReservoirPressure = ParentReservoir.ForecastProperties.Pressure * ReservoirWellDatumShiftFactor
        Else
            With ForecastProperties.ProductionModel.TableFromProfile
                If .ValueOfIndexVariable >= .IndexVariableUpperBound Then
                    m_CurrentLocalReservoirPressure = 1.0 ' Useless pressure value, but fixes a problem with an unexpectedly low value
                Else
                    Dim FluidRate As Double = .FluidProductionRate

                    If ForecastProperties.LocalReservoirPressureOption = WellProperties.LocalReservoirPressureOptions.FromWellTableBhp Then
                        Dim Bhp As Double = .ReservoirOrInPressure(.ValueOfIndexVariable)
                        m_CurrentLocalReservoirPressure = ReservoirPressureFromBhpAndFluidRateWithoutMultiplier(Bhp, FluidRate)
                    Else
                        Dim VariableX As Double = .ValueOfIndexVariable
                        Dim ThpFromTable As Double = .OutPressure(VariableX)
                        ' Lift gas per operating day comes from the table's derivatives with
                        ' respect to its index variable.
                        Dim LiftGasPerOpDay As Double = .dLiftGas_dx(VariableX) / .dOpDays_dx(VariableX)
                        m_CurrentLocalReservoirPressure = ReservoirPressureFromThpAndRatesWithoutMultiplier(ThpFromTable, FluidRate, LiftGasPerOpDay)
                    End If
                End If
            End With
        End If
    End Sub


    ''' <summary>
    ''' THP is first turned into BHP through the outflow relation, at the phase rates the current
    ''' fractions imply, and the inflow is then inverted.
    ''' </summary>
    Private Function ReservoirPressureFromThpAndRatesWithoutMultiplier(Thp As Double, FluidRate As Double, LiftGasRate As Double) As Double
        Dim OilRate As Double = FluidRate * OFR
        Dim GasRate As Double = FluidRate * PGFR
        Dim WaterRate As Double = FluidRate * WFR

        Dim Bhp As Double = BhpFromThpAndRatesWithoutMultiplier(Thp, OilRate, GasRate, WaterRate, LiftGasRate, True)
        Return ReservoirPressureFromBhpAndFluidRateWithoutMultiplier(Bhp, FluidRate)
    End Function


#Region "Inflow performance"
    ''' <summary>
    ''' Reservoir pressure implied by a BHP and a fluid rate, found by inverting the inflow
    ''' equations. With no flow the two pressures are equal.
    ''' </summary>
    Private Function ReservoirPressureFromBhpAndFluidRateWithoutMultiplier(Bhp As Double, FluidRateWithoutMultiplier As Double) As Double
        If FluidRateWithoutMultiplier <= 0 Then Return Bhp

        ' Injectors use a straight-line PI on InitialLiquidPI with no relative flow scaling, and
        ' for them reservoir pressure lies below BHP.
        If ParentNetwork.NetworkType <> Network.NetworkTypeList.ftProduction Then Return Bhp - FluidRateWithoutMultiplier / ForecastProperties.InitialLiquidPI


        ' This section refers to production wells
        Dim GasRate As Double = FluidRateWithoutMultiplier * PGFR

        If ForecastProperties.InflowEquation = WellProperties.InflowEquationTypes.Linear Then
            If ForecastProperties.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly Then
                Return Bhp + GasRate / GasPI_InForecast
            Else

                Dim LiquidRateWithoutMultiplier As Double = FluidRateWithoutMultiplier * (OFR + WFR)
                ' Only the liquid phases enter Vogel, so the fluid rate is reduced to its oil and
                ' water part.
                Return Vogel_ReservoirPressureFromBhpAndLiquidRate(Bhp, LiquidRateWithoutMultiplier)
            End If

            ' will be using gas pseudo-pressure inflow
        Else
            With ParentReservoir.ForecastProperties.MaterialBalance
                ' m(Pr) = m(Pwf) + (A + F*q)*q, where q is the produced gas rate.
                Dim GasPPressure As Double = .PseudoPressure(Bhp) + (GPP_A_InForecast + GPP_F_InForecast * GasRate) * GasRate
                Return .PressureFromPseudoPressure(GasPPressure)
            End With
        End If
    End Function

    Private m_ReservesMultiplierAfterPlannedChangesAndInfillWells As Double = 1
    Private m_ValueMultiplierAfterPlannedChanges As Double = 1
    Private m_RateMultiplierAfterPlannedChanges As Double = 1
    Friend Property ReservesMultiplierAfterPlannedChangesAndInfillWells As Double
        Get
            Return m_ReservesMultiplierAfterPlannedChangesAndInfillWells
        End Get
        Set(value As Double)
            m_ReservesMultiplierAfterPlannedChangesAndInfillWells = value
        End Set
    End Property

    Friend Property RateMultiplierAfterPlannedChanges As Double
        Get
            Return m_RateMultiplierAfterPlannedChanges
        End Get
        Set(value As Double)
            m_RateMultiplierAfterPlannedChanges = value
        End Set
    End Property

    ''' <summary>
    ''' Planned multiplier times every directly attached curb and every indirectly specified curb
    ''' that is active in this solution, with ramping applied.
    ''' </summary>
    Friend Overrides ReadOnly Property RateMultiplierInCurrentTimeStep As Double
        Get
            Dim RateMultiplier As Double = RateMultiplierAfterPlannedChanges

            For Each Curb1 As Curb In CurbsActiveThisCalculation
                RateMultiplier *= Curb1.ForecastProperties.ApplyRampingIfAppropriate(Curb1.ForecastProperties.RateMultiplier, 1)
            Next

            For Each Curb1 As Curb In CurbsIndirectlySpecified
                If Curb1.IsActiveInCurrentForecastSolution Then
                    RateMultiplier *= Curb1.ForecastProperties.ApplyRampingIfAppropriate(Curb1.ForecastProperties.RateMultiplier, 1)
                End If
            Next

            Return RateMultiplier
        End Get
    End Property

    ''' <summary>
    ''' Recipients of incremental profiles skip the constraint checks.
    ''' </summary>
    Friend Overrides Sub CheckIfConstraintsHit()
        If IsRecipientOfIncrementalProfile Then Exit Sub
        MyBase.CheckIfConstraintsHit()
    End Sub

    Friend Property ValueMultiplierAfterPlannedChanges As Double
        Get
            Return m_ValueMultiplierAfterPlannedChanges
        End Get
        Set(value As Double)
            m_ValueMultiplierAfterPlannedChanges = value
        End Set
    End Property

    ''' <summary>
    ''' Reserves multiplier times 1 + dependency * (current - initial reservoir pressure). Example:
    ''' a dependency of 0.0002 and a 500 drop give 0.9. A NaN or zero dependency gives 1.
    ''' </summary>
    Public ReadOnly Property ReservesMultiplierAfterPlannedChangesAndInfillWellsAndReservoirEffects As Double
        Get
            Dim ReservesDependencyMultiplier As Double
            With ParentReservoir
                If Double.IsNaN(.ForecastProperties.ReservesPressureDependency) Or .ForecastProperties.ReservesPressureDependency = 0 Then
                    ReservesDependencyMultiplier = 1
                Else
                    ReservesDependencyMultiplier = 1 + ftCDbl(.ForecastProperties.ReservesPressureDependency) * (.ForecastProperties.Pressure - .ResultsProfile.ReservoirOrInPressure(0))
                End If
            End With
            Return ReservesMultiplierAfterPlannedChangesAndInfillWells * ReservesDependencyMultiplier
        End Get
    End Property

    ''' <summary>
    ''' The first scenario entity holds the properties in use.
    ''' </summary>
    Public ReadOnly Property ForecastProperties As WellProperties
        Get
            Return CType(ScenarioEntities(0), WellProperties)
        End Get
    End Property

    ''' <summary>
    ''' Value per unit of fluid: phase values weighted by the fractions for producers, and the
    ''' injection value for injectors.
    ''' </summary>
    Public ReadOnly Property ValueOfFluidAtCurrentInstant As Double
        Get
            Dim ReservoirProperties As ReservoirProperties = ForecastProperties.ParentReservoirProperties
            Dim ValueAtPredictionStart As Double
            Select Case ParentNetwork.NetworkType
                Case Network.NetworkTypeList.ftProduction
                    ValueAtPredictionStart = ReservoirProperties.OilValue * OFR +
                        ReservoirProperties.WaterValue * WFR + ReservoirProperties.GasValue * PGFR
                Case Network.NetworkTypeList.ftWaterInjection
                    ValueAtPredictionStart = ReservoirProperties.WaterInjectionValue
                Case Network.NetworkTypeList.ftGasInjection
                    ValueAtPredictionStart = ReservoirProperties.GasInjectionValue
            End Select
            Return ValueAtPredictionStart * ValueMultiplierAfterPlannedChanges
        End Get
    End Property

    Public Overrides ReadOnly Property ProducibleWellSegments As List(Of Well)
        Get
            ' Built once. The well is its own only segment, and only when it is producible.
            If m_ProducibleWellSegments Is Nothing Then
                m_ProducibleWellSegments = New List(Of Well)
                If IsProducible Then
                    m_ProducibleWellSegments.Add(Me)
                End If
            End If

            Return m_ProducibleWellSegments
        End Get
    End Property

    ''' <summary>
    ''' Recipients are wells not shut in until further notice that are not themselves incremental.
    ''' The network type is checked only for reservoir and individual-well recipients.
    ''' </summary>
    Friend Function GetIncrementRecipientWells() As List(Of Well)
        Dim RecipientWells As New List(Of Well)
        Select Case IncrementRecipient
            Case IncrementRecipients.Reservoir
                For Each Well1 As Well In ParentReservoir.WellSegments
                    If (Well1.ForecastProperties.Status > NodeStates.ShutInUntilFurtherNotice) And
                        Not Well1.IsIncrementalProfile And Well1.ParentNetwork.NetworkType = ParentNetwork.NetworkType Then
                        RecipientWells.Add(Well1)
                    End If
                Next
            Case IncrementRecipients.NodeAllLowerWells
                For Each Node1 As Node In ParentNode.AllLowerNodes
                    If TypeOf Node1 Is Well Then
                        Dim Well1 = CType(Node1, Well)
                        If (Well1.ForecastProperties.Status > NodeStates.ShutInUntilFurtherNotice) And
                            Not Well1.IsIncrementalProfile Then
                            RecipientWells.Add(Well1)
                        End If
                    End If
                Next
            Case IncrementRecipients.NodeAllLowerWellsWithSameReservoir
                For Each Node1 As Node In ParentNode.AllLowerNodes
                    If TypeOf Node1 Is Well Then
                        Dim Well1 = CType(Node1, Well)
                        If (Well1.ForecastProperties.Status > NodeStates.ShutInUntilFurtherNotice) And
                            Not Well1.IsIncrementalProfile And Well1.ParentReservoir Is ParentReservoir Then
                            RecipientWells.Add(Well1)
                        End If
                    End If
                Next
            Case IncrementRecipients.NodeDirectDescendentWells
                For Each Node1 As Node In ParentNode.ChildNodes
                    If TypeOf Node1 Is Well Then
                        Dim Well1 = CType(Node1, Well)
                        If (Well1.ForecastProperties.Status > NodeStates.ShutInUntilFurtherNotice) And
                            Not Well1.IsIncrementalProfile Then
                            RecipientWells.Add(Well1)
                        End If
                    End If
                Next
            Case IncrementRecipients.NodeDirectDescendentWellsWithSameReservoir
                For Each Node1 As Node In ParentNode.ChildNodes
                    If TypeOf Node1 Is Well Then
                        Dim Well1 = CType(Node1, Well)
                        If (Well1.ForecastProperties.Status > NodeStates.ShutInUntilFurtherNotice) And
                            Not Well1.IsIncrementalProfile And Well1.ParentReservoir Is ParentReservoir Then
                            RecipientWells.Add(Well1)
                        End If
                    End If
                Next
            Case IncrementRecipients.IndividualWell
                ' Individual-well recipients need SingleWellForIncAcc to resolve.
                If SingleWellForIncAcc.ParentNetwork.NetworkType = ParentNetwork.NetworkType Then RecipientWells.Add(SingleWellForIncAcc)
        End Select
        Return RecipientWells
    End Function


    ''' <summary>
    ''' Reads SingleWellForIncAcc on every non-simple well with an individual-well recipient, which
    ''' can resolve names and throw.
    ''' </summary>
    Friend Function GetWellsThatIncrementDirectlyToMe() As List(Of Well)
        ' Works through all wells across all reservoirs and all networks
        Dim DirectlyIncrementingWells As New List(Of Well)
        For Each Reservoir1 As Reservoir In ParentModel.Reservoirs
            For Each Well1 As Well In Reservoir1.WellSegments
                If Well1.ProfileType <> ProfileTypes.Simple Then
                    If Well1.IncrementRecipient = IncrementRecipients.IndividualWell And Well1.SingleWellForIncAcc Is Me Then
                        DirectlyIncrementingWells.Add(Well1)
                    End If
                End If
            Next Well1
        Next Reservoir1
        Return DirectlyIncrementingWells
    End Function


    Public Property ReadCumsAtPredStartFromHistFlag As Boolean
        Get
            Return m_ReadCumsAtPredStartFromHistFlag
        End Get
        Set(value As Boolean)
            m_ReadCumsAtPredStartFromHistFlag = value
            ' Turning history reading off resets the read stamps and zeroes the lift gas and
            ' operating-day cums at start.
            If Not value Then
                ResetCumsDate()
                CumulativeLiftGas(0) = 0
                ResultsProfile.CumulativeOperatingDays(0) = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' The 1/1/1900 stamp marks the cums as never read from history.
    ''' </summary>
    Private Sub ResetCumsDate()
        DateHistCumsHaveBeenReadFor = #1/1/1900#
        DateHistCumsHaveBeenReadOn = DateHistCumsHaveBeenReadFor
        DateHistCumsActuallyAvailable = DateHistCumsHaveBeenReadFor
    End Sub


    Public ReadOnly Property LastHistoricalPriorToStart As DatabaseProductionProfile
        Get
            ' In a forecast run the model's entity holds the cache. The lock guards only the lazy
            ' creation.
            If ParentModel.MeAsForecastRun Is Nothing Then
                SyncLock m_LockOnLastHistoricalPriorToStart
                    If m_LastHistoricalPriorToStart Is Nothing Then
                        m_LastHistoricalPriorToStart = New DatabaseProductionProfile
                        m_LastHistoricalPriorToStart.ReadLastDatePointBeforeGivenDate(HistoricalProductionProfile,
                                                                                      ParentModel.StartDate, True)
                    End If
                End SyncLock
                Return m_LastHistoricalPriorToStart
            Else
                Return MeInParentModel_ForEntityInForecastRun.AsWellSegment.LastHistoricalPriorToStart
            End If
        End Get
    End Property

    Public ReadOnly Property LastWellTestPriorToStart As DatabaseProductionProfile
        Get
            If ParentModel.MeAsForecastRun Is Nothing Then
                SyncLock m_LockOnLastWellTestPriorToStart
                    If m_LastWellTestPriorToStart Is Nothing Then
                        m_LastWellTestPriorToStart = New DatabaseProductionProfile
                        m_LastWellTestPriorToStart.ReadLastDatePointBeforeGivenDate(WellTestProfile,
                                                                                    ParentModel.StartDate, True)
                    End If
                End SyncLock
                Return m_LastWellTestPriorToStart
            Else
                Return MeInParentModel_ForEntityInForecastRun.AsWellSegment.LastWellTestPriorToStart
            End If
        End Get
    End Property

    Public ReadOnly Property WellTestProfile As DatabaseProductionProfile
        Get
            ' Forecast runs use the profile held by the model entity.
            If Not ParentModel.MeAsForecastRun Is Nothing Then Return MeInParentModel_ForEntityInForecastRun.AsWellSegment.WellTestProfile
            SyncLock m_LockOnWellTestProfile
                If m_WellTestProfile Is Nothing Then
                    m_WellTestProfile = New DatabaseProductionProfile(ParentModel.WellTestSpectre, False, True)
                    m_WellTestProfile.PopulateFromEntityName(Name)
                    If m_WellTestProfile.EntityNameCaseMismatch Then
                        With New LogEntry
                            .AboutEntity = Me
                            .EntryType = LogEntry.EntryTypes.Calculation_Warning
                            .TextOfEntry = "Well '" & Name & "' is using well-test data stored under a name that differs in case (upper or lower). This may give problems if the Model is moved later on to a case-sensitive database (ORACLE or SQLite (.ftrs)). It is suggested that you ensure the names match exactly."
                            .WriteAndClear()
                        End With
                        ParentModel.GiveWarningAboutWellCaseMismatch = True
                    End If

                End If
            End SyncLock
            Return m_WellTestProfile
        End Get
    End Property

    Public ReadOnly Property HistoricalProductionExistsAtRunStart As Boolean
        Get
            Select Case m_HistoricalProductionExistsAtWellStart_ForecastRunCache

                Case TriState.UseDefault

                    Dim Result As Boolean
                    If DateOfFirstHistoricals <= ParentModel.StartDate Then Result = True Else Result = False
                    ' Cached only in forecast runs. In the model the answer is recomputed on every
                    ' call.
                    If Not ParentModel.MeAsForecastRun Is Nothing Then
                        If Result Then
                            m_HistoricalProductionExistsAtWellStart_ForecastRunCache = TriState.True
                        Else
                            m_HistoricalProductionExistsAtWellStart_ForecastRunCache = TriState.False
                        End If

                    End If
                    Return Result
                Case TriState.True
                    Return True
                Case TriState.False
                    Return False
            End Select
            Return False
        End Get
    End Property



    Public ReadOnly Property CumulativesAtStartAreNonZero As Boolean
        Get
            If CumOilAtPredStart > 0 Or CumTotalGasAtPredStart > 0 Or CumulativeGasInj(0) > 0 _
                Or CumWaterAtPredStart > 0 Or CumulativeWaterInj(0) > 0 Then Return True Else Return False
        End Get
    End Property

    ''' <summary>
    ''' Rereading is skipped when the stamps show the same start date, source ID and well name, read
    ''' no earlier than the source's last change.
    ''' </summary>
    Public Sub ReadCumsAtPredStartFromHistIfNecessary()
        If ParentModel.HistoricalSpectre Is Nothing Then Exit Sub
        If DateHistCumsHaveBeenReadFor = ParentModel.StartDate And
            DateHistCumsHaveBeenReadOn >= ParentModel.HistoricalSpectre.DateLastModified _
        And IdOfSpectrefromWhichHistCumsRead = ParentModel.HistoricalSpectre.ID And
            NameForWhichHistCumsRead = Name Then Exit Sub

        ReadCumsAtPredStartFromHist()
    End Sub

    Public Overrides Sub ReadCumsAtPredStartFromHist()
        ' In a forecast run the cums are read even when the flag is off.
        If Not ReadCumsAtPredStartFromHistFlag Then
            If ParentModel.MeAsForecastRun Is Nothing Then
                Exit Sub
            End If
        End If

        ' The stamps are written before the base read.
        DateHistCumsHaveBeenReadFor = ParentModel.StartDate
        DateHistCumsHaveBeenReadOn = Now()
        IdOfSpectrefromWhichHistCumsRead = ParentModel.HistoricalSpectreID
        NameForWhichHistCumsRead = Name
        MyBase.ReadCumsAtPredStartFromHist()
        If HistoricalProductionProfile Is Nothing OrElse HistoricalProductionProfile.NoDataFound Then
            DateHistCumsActuallyAvailable = #1/1/1900#
        Else
            Dim DateLastValueAvailable As Date = HistoricalProductionProfile.Dates(HistoricalProductionProfile.UpperBound)
            ' Availability is capped at the start date. No history gives the 1/1/1900 marker.
            If DateLastValueAvailable > ParentModel.StartDate Then
                DateHistCumsActuallyAvailable = ParentModel.StartDate
            Else
                DateHistCumsActuallyAvailable = DateLastValueAvailable
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copying settings into a forecast-run well turns history reading off there and copies the
    ''' cums across instead.
    ''' </summary>
    Public Overrides Sub CopySettingsTo(AnotherEntity As Entity)
        ' Note - changing the following properties of a well in a forecastrun may cause a problem.

        MyBase.CopySettingsTo(AnotherEntity)
        Dim DestinationWell As Well = CType(AnotherEntity, Well)
        With DestinationWell
            If ReadCumsAtPredStartFromHistFlag And DestinationWell.ParentModel.MeAsForecastRun Is Nothing Then
                .ReadCumsAtPredStartFromHistFlag = True
                .ReadCumsAtPredStartFromHist()
            Else
                ' The flag has to be cleared before the cums are copied, because its setter zeroes
                ' lift gas and operating days at start.
                .ReadCumsAtPredStartFromHistFlag = False
                CopyCumulativesAtStartTo(DestinationWell)
                ' Operating days are copied only after the setter has zeroed them.
                .ResultsProfile.CumulativeOperatingDays(0) = ResultsProfile.CumulativeOperatingDays(0)

            End If
            .ProfileType = ProfileType ' Added 19/7/2019 - otherwise reverts to well original value on opening product of autofit in a Forecastrun

            .IncrementRecipient = IncrementRecipient ' Added 19/7/2019 - otherwise reverts to well original value on opening product of autofit in a Forecastrun
            ' Corrected 3/8/2018
            If IncrementRecipient = Well.IncrementRecipients.IndividualWell Then
                ' Only individual-well recipients carry a recipient name.
                .NameOfSingleWellForIncAcc = NameOfSingleWellForIncAcc
            End If
            .InStochasticReserves = InStochasticReserves
            .InStochasticRates = InStochasticRates
        End With
    End Sub

    Friend ReadOnly Property PGFR_ResVol As Double
        Get
            Return m_PGFR_ResVol
        End Get
    End Property

    Friend ReadOnly Property PGFR_ResVol_AtPredictionStart As Double
        Get
            Return m_PGFR_ResVol_AtPredictionStart
        End Get
    End Property

    Friend ReadOnly Property VorRFR As Double
        Get
            Return m_VorRFR
        End Get
    End Property

    Friend ReadOnly Property SGFR As Double
        Get
            Return m_SGFR
        End Get
    End Property

    Friend ReadOnly Property CFR As Double
        Get
            Return m_CFR
        End Get
    End Property

    Friend ReadOnly Property PGFR As Double
        Get
            Return m_PGFR
        End Get
    End Property

    Friend ReadOnly Property OFR As Double
        Get
            Return m_OFR
        End Get
    End Property

    Friend ReadOnly Property WFR As Double
        Get
            Return m_WFR
        End Get
    End Property

    Friend ReadOnly Property PGFR_AI As Double
        Get
            Return m_PGFR_AI
        End Get
    End Property

    Friend ReadOnly Property OFR_AI As Double
        Get
            Return m_OFR_AI
        End Get
    End Property

    Friend ReadOnly Property WFR_AI As Double
        Get
            Return m_WFR_AI
        End Get
    End Property

    Public Property ParentReservoir As Reservoir
        Get
            Return m_ParentReservoir
        End Get
        Set(value As Reservoir)
            m_SetReservoir(value)
        End Set
    End Property

    Public ReadOnly Property ParentHCField As HCField
        Get
            If Not ParentReservoir Is Nothing Then Return ParentReservoir.HCField Else Return Nothing
        End Get
    End Property

    Public ReadOnly Property ParentHCField_AsString As String
        Get
            If Not ParentHCField Is Nothing Then Return ParentHCField.Name Else Return String.Empty
        End Get
    End Property


    ''' <summary>
    ''' The old reservoir is detached and refreshed before the new one is attached.
    ''' </summary>
    Private Sub m_SetReservoir(NewReservoir As Reservoir)
        ' Adds the well to the new reservoir and removes it from the previous reservoir
        Dim OldReservoir As Reservoir = m_ParentReservoir
        If OldReservoir Is NewReservoir Then Exit Sub
        If Not OldReservoir Is Nothing Then
            OldReservoir.WellSegments.Remove(Me)
            OldReservoir.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
            OldReservoir.NotifyPropertyChanged("WellNumber")
        End If

        m_ParentReservoir = NewReservoir

        If Not m_ParentReservoir Is Nothing Then
            ParentReservoir.WellSegments.Add(Me)
            ParentReservoir.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
            ParentReservoir.NotifyPropertyChanged("WellNumber")
        End If
    End Sub


    ''' <summary>
    ''' Abandoned wells carry all-water fractions and zero potential.
    ''' </summary>
    Public Overrides Sub Abandon(Reason As String)
        MyBase.Abandon(Reason)
        m_OFR = 0
        m_PGFR = 0
        m_WFR = 1
        m_MaxFluidRateCD = 0
    End Sub

#Region "Inflow performance"

    ''' <summary>
    ''' Inverts the linearised BHP = m*q + c. A flat line (m = 0) gives 0 rather than a division by
    ''' zero.
    ''' </summary>
    Friend Function FluidFlowRate_Linearisation(BHP As Double) As Double
        If BhpLinearisation_m <> 0 Then
            Return (BHP - BhpLinearisation_c) / BhpLinearisation_m
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns the total fluid rate (oil + produced gas + water in the fractions OFR, PGFR and WFR)
    ''' per operating day without multipliers, taken from the inflow equation at the given BHP. The
    ''' rate is 0 when the BHP gives no flow in the network's direction.
    ''' </summary>
    Friend Function FluidFlowRate(BHP As Double) As Double
        ' Returns the current fluid rate at a given BHP. Calculation of fractional flows takes account of decline curves and other factors that
        ' don't influence this calculation, but it is difficult to perform iterations to convergence.
        Dim ReservoirPressure As Double = CurrentLocalReservoirPressure
        Dim LocalRate As Double

        Dim ReverseFlow As Double

        ' ReverseFlow turns the drawdown positive for injectors, whose BHP must lie above
        ' reservoir pressure to flow.
        If ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
            ReverseFlow = 1
            If BHP >= ReservoirPressure Then Return 0
        Else
            ReverseFlow = -1
            If BHP <= ReservoirPressure Then Return 0
        End If

        ' Local rates worker section - does not depend on network type
        If ForecastProperties.InflowEquation = WellProperties.InflowEquationTypes.Linear Then
            If ForecastProperties.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly _
                Or ParentNetwork.NetworkType = Network.NetworkTypeList.ftGasInjection Then
                ' The gas PI gives a gas rate, and dividing by PGFR turns it into a fluid rate. A
                ' PGFR of 0 yields 0 instead of a division by zero.
                Dim GasRateWithoutMultiplier = ReverseFlow * (ReservoirPressure - BHP) * GasPI_InForecast
                If PGFR > 0 Then
                    LocalRate = GasRateWithoutMultiplier / PGFR
                Else
                    LocalRate = 0
                End If
            Else
                Dim LiquidRateWithoutMultiplier As Double
                If ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                    ' Producers use Vogel, while injectors use the straight-line liquid PI.
                    LiquidRateWithoutMultiplier = Vogel_LiquidRateFromBhp(BHP)
                Else
                    LiquidRateWithoutMultiplier = (BHP - ReservoirPressure) * LiquidPI_InForecast
                End If


                ' Example: a liquid rate of 800 with OFR + WFR = 0.4 gives a fluid rate of 2000.
                If (OFR + WFR) > 0 Then
                    LocalRate = LiquidRateWithoutMultiplier / (OFR + WFR)
                Else
                    LocalRate = 0
                End If
            End If
            ' will be using gas pseudo-pressure inflow
        Else
            If PGFR > 0 Then
                Dim GasPPressureDifferenceWithoutMultiplier As Double = ReverseFlow * (ParentReservoir.ForecastProperties.MaterialBalance.PseudoPressure(ReservoirPressure) - ParentReservoir.ForecastProperties.MaterialBalance.PseudoPressure(BHP))
                ' These zero tests use the input A and F. The forecast values differ from them
                ' only by a positive factor, so the same branch is chosen either way.
                If ForecastProperties.GPP_F = 0 Then
                    If ForecastProperties.GPP_A <> 0 Then
                        LocalRate = GasPPressureDifferenceWithoutMultiplier / GPP_A_InForecast / PGFR
                    Else
                        LocalRate = 0
                    End If
                ElseIf ForecastProperties.GPP_A = 0 Then
                    ' With A = 0 the inflow is pure F*q^2.
                    LocalRate = Math.Sqrt(GasPPressureDifferenceWithoutMultiplier / GPP_F_InForecast) / PGFR
                Else
                    Dim A As Double = GPP_F_InForecast
                    Dim B As Double = GPP_A_InForecast
                    Dim C As Double = -GasPPressureDifferenceWithoutMultiplier
                    ' Positive root of F*q^2 + A*q - delta-m = 0. Example: F = 0.001, A = 1 and
                    ' delta-m = 2000 give (3 - 1) / 0.002 = 1000 gas, which is then divided by
                    ' PGFR.
                    LocalRate = (Math.Sqrt(B * B - 4 * A * C) - B) / (2 * A) / PGFR
                End If
            Else
                LocalRate = 0
            End If

        End If

        Return LocalRate
    End Function

    Friend Function BhpFromFluidRate_Linearisation(FluidRateWithoutMultiplier As Double) As Double
        Return BhpLinearisation_m * FluidRateWithoutMultiplier + BhpLinearisation_c
    End Function

    ''' <summary>
    ''' Inverse of FluidFlowRate: the BHP for a fluid rate per operating day without multipliers. A
    ''' zero or negative rate gives the local reservoir pressure.
    ''' </summary>
    Friend Function BhpFromFluidRate(FluidRateWithoutMultiplier As Double) As Double
        Dim ReservoirPressure As Double = CurrentLocalReservoirPressure
        If FluidRateWithoutMultiplier <= 0 Then Return ReservoirPressure
        Dim ReverseFlow As Double
        If ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
            ReverseFlow = 1
        Else
            ReverseFlow = -1
        End If

        Dim GasRateWithoutMultiplier As Double = FluidRateWithoutMultiplier * PGFR
        If ForecastProperties.InflowEquation = WellProperties.InflowEquationTypes.Linear Then
            If ForecastProperties.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly _
                Or ParentNetwork.NetworkType = Network.NetworkTypeList.ftGasInjection Then
                Return ReservoirPressure - ReverseFlow * GasRateWithoutMultiplier / GasPI_InForecast
            Else
                Dim LiquidRateWithoutMultiplier As Double = FluidRateWithoutMultiplier * (OFR + WFR)
                If ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                    Return Vogel_BhpFromLiquidRate(LiquidRateWithoutMultiplier)
                Else
                    Return ReservoirPressure + LiquidRateWithoutMultiplier / LiquidPI_InForecast
                End If

            End If
            ' will be using gas pseudo-pressure inflow
        Else
            With ParentReservoir.ForecastProperties.MaterialBalance
                ' Pseudo-pressure form: m(Pwf) = m(Pr) - (A + F*q)*q for producers, with the sign
                ' reversed for injectors, mapped back to a pressure afterwards.
                Dim GasPPressure As Double = .PseudoPressure(ReservoirPressure) - ReverseFlow * (GPP_A_InForecast + GPP_F_InForecast * GasRateWithoutMultiplier) * GasRateWithoutMultiplier

                Return .PressureFromPseudoPressure(GasPPressure)
            End With
        End If
    End Function

    ''' <summary>
    ''' A of the pseudo-pressure inflow delta-m = (A + F*q)*q, divided by the gas relative flow
    ''' factor. Example: a factor of 0.8 gives 1.25*A.
    ''' </summary>
    Friend ReadOnly Property GPP_A_InForecast As Double
        Get
            Return ForecastProperties.GPP_A / GasRelativeFlowFraction_InForecast
        End Get
    End Property

    ''' <summary>
    ''' F multiplies q^2, so it scales with the square of the factor. Example: a factor of 0.8 gives
    ''' F / 0.64 = 1.5625*F.
    ''' </summary>
    Friend ReadOnly Property GPP_F_InForecast As Double
        Get
            Dim GasRelativeFraction As Double = GasRelativeFlowFraction_InForecast
            Return ForecastProperties.GPP_F / (GasRelativeFraction * GasRelativeFraction)
        End Get
    End Property

    ''' <summary>
    ''' Gas PI comes from the same InitialLiquidPI input, scaled by the gas factor. It is valid only
    ''' for gas-only models and gas injectors, and the guard throws for anything else.
    ''' </summary>
    Friend ReadOnly Property GasPI_InForecast As Double
        Get
            If ForecastProperties.ProductionModel.ProductionModelType <> ProductionModel.ProductionModelTypes.GasOnly _
                And ParentNetwork.NetworkType <> Network.NetworkTypeList.ftGasInjection Then _
                Throw New ApplicationException(Name & " - is using gas PI instead of liquid PI. Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ")

            Return GasRelativeFlowFraction_InForecast * ForecastProperties.InitialLiquidPI
        End Get
    End Property

    ''' <summary>
    ''' Mirror of GasPI_InForecast: it throws for gas-only models and gas injectors.
    ''' </summary>
    Friend ReadOnly Property LiquidPI_InForecast As Double
        Get
            If ForecastProperties.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly _
                Or ParentNetwork.NetworkType = Network.NetworkTypeList.ftGasInjection Then _
                Throw New ApplicationException(Name & " - is using liquid PI instead of gas PI. Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ")

            Return LiquidRelativeFlowFraction_InForecast * ForecastProperties.InitialLiquidPI
        End Get
    End Property

    ''' <summary>
    ''' Constant term of the Vogel composite inflow below bubble point, written as q = c + b*Pwf +
    ''' a*Pwf^2. Expanding J(Pr - Pb) + J*Pb/1.8*(1 - 0.2x - 0.8x^2), with x = Pwf/Pb, gives c =
    ''' J(Pr - 4Pb/9).
    ''' </summary>
    Private ReadOnly Property Vogel_c(LocalReservoirPressure As Double, CurrentBubblePointPressure As Double) As Double
        Get
            Return LiquidPI_InForecast * (LocalReservoirPressure - 4 * CurrentBubblePointPressure / 9)
        End Get
    End Property

    ''' <summary>
    ''' Linear coefficient of the same expansion: b = -J/9.
    ''' </summary>
    Private ReadOnly Property Vogel_b As Double
        Get
            Return -LiquidPI_InForecast / 9
        End Get
    End Property

    ''' <summary>
    ''' Quadratic coefficient: a = -4J/(9Pb). A bubble point of zero makes this a division by zero.
    ''' </summary>
    Private ReadOnly Property Vogel_a(CurrentBubblePointPressure As Double) As Double
        Get
            Return -(4 * LiquidPI_InForecast) / (9 * CurrentBubblePointPressure)
        End Get
    End Property

    ''' <summary>
    ''' Liquid rate at a given BHP on the production Vogel curve. Example: J = 2, Pr = 3000, Pb =
    ''' 2000 and Pwf = 1000 give 4222.2 - 222.2 - 444.4 = 3555.6.
    ''' </summary>
    Private Function Vogel_LiquidRateFromBhp(Bhp As Double) As Double
        Dim BubblePointPressure As Double = CurrentLocalBubblePointPressure
        Dim ReservoirPressure As Double = CurrentLocalReservoirPressure
        ' Above bubble point the inflow is single-phase and straight-line in drawdown.
        If Bhp > BubblePointPressure Then
            Return LiquidPI_InForecast * (ReservoirPressure - Bhp)
        Else
            Return Vogel_c(ReservoirPressure, BubblePointPressure) + Bhp * (Vogel_b + Bhp * Vogel_a(BubblePointPressure))
        End If
    End Function

    ''' <summary>
    ''' Inverse of Vogel_LiquidRateFromBhp: the BHP that gives a liquid rate without multipliers.
    ''' </summary>
    Private Function Vogel_BhpFromLiquidRate(LiquidRateWithoutMultipliers As Double) As Double
        Dim ReservoirPressure As Double = CurrentLocalReservoirPressure
        Dim BubblePointPressure As Double = CurrentLocalBubblePointPressure
        Dim Bhp As Double = ReservoirPressure - LiquidRateWithoutMultipliers / LiquidPI_InForecast
        ' The straight-line answer stands only while BHP stays at or above bubble point.
        If Bhp >= BubblePointPressure Then Return Bhp

        Dim A As Double = Vogel_a(BubblePointPressure)
        Dim B As Double = Vogel_b
        Dim C As Double = Vogel_c(CurrentLocalReservoirPressure, BubblePointPressure) - LiquidRateWithoutMultipliers
        ' A C of zero or below means the rate meets or exceeds the curve's value at zero BHP, so 0
        ' is returned.
        If C <= 0 Then Return 0

        ' Find smallest root
        Dim SqV As Double = Math.Sqrt(B * B - 4 * A * C)
        ' With a < 0 and C > 0 the two roots have opposite signs, and this one is the positive
        ' BHP. Example: rate 3555.6 with the figures above gives C = 666.7 and a root of 1000.
        Dim Root1 As Double = (-B - SqV) / (2 * A)

        Return Root1
    End Function

    ''' <summary>
    ''' Backs out reservoir pressure from a BHP and liquid rate on the Vogel curve. It serves the
    ''' options that derive local pressure from well-table BHP or THP.
    ''' </summary>
    Private Function Vogel_ReservoirPressureFromBhpAndLiquidRate(Bhp As Double, LiquidRateWithoutMultiplier As Double) As Double
        Dim LiquidPI As Double = LiquidPI_InForecast
        Dim LiquidRate As Double = LiquidRateWithoutMultiplier
        ' Above bubble point the straight line gives Pr = q/J + Pwf. This step and the next use
        ' the reservoir's bubble point, not the local one capped at local pressure.
        If Bhp > ParentReservoir.ForecastProperties.MaterialBalance.BubblePointPressure Then
            Return LiquidRate / LiquidPI + Bhp
        End If

        Dim BubblePointPressure As Double = ParentReservoir.ForecastProperties.MaterialBalance.BubblePointPressure
        Dim A As Double, B As Double, C As Double

        ' Calculate RRP assuming Bhp < bubble point pressure
        A = Vogel_a(BubblePointPressure)
        B = Vogel_b
        ' Pr appears only in c, so assuming Pr lies above bubble point, q = c + b*Pwf + a*Pwf^2
        ' solves linearly for Pr.
        Dim ReservoirPressure As Double = (LiquidRate - Bhp * (Bhp * A + B)) / LiquidPI_InForecast + 4 * BubblePointPressure / 9
        ' That assumption is consistent only if the answer itself lies above bubble point.
        If ReservoirPressure > BubblePointPressure Then Return ReservoirPressure

        ' Otherwise bubble point is taken equal to Pr. Multiplying through by Pr then gives
        ' 5J/9*Pr^2 - (J*Pwf/9 + q)*Pr - 4J*Pwf^2/9 = 0.
        A = 5 * LiquidPI / 9
        B = Vogel_b * Bhp - LiquidRate
        C = -4 * LiquidPI * Bhp * Bhp / 9

        Dim SqV As Double = Math.Sqrt(B * B - 4 * A * C)

        ' Here A > 0 and C < 0, so exactly one root is positive, and this is it.
        Dim Root2 As Double = (-B + SqV) / (2 * A)
        Return Root2
    End Function

    ''' <summary>
    ''' Inverts the Vogel rate for J by dividing the rate by the rate the curve gives per unit PI.
    ''' Example: 3555.6 / 1777.8 = 2 with the figures above.
    ''' </summary>
    Friend Shared Function Vogel_ProductivityIndex(ReservoirPressure As Double, BubblePointPressure As Double, Bhp As Double, LiquidRateWithoutMultiplier As Double) As Double
        If Bhp > BubblePointPressure Then
            Return LiquidRateWithoutMultiplier / (ReservoirPressure - Bhp)
        Else
            ' ThroughputFraction is q/J = Pr - 4Pb/9 - Pwf/9 - 4Pwf^2/(9Pb), the same expansion
            ' used by Vogel_c, Vogel_b and Vogel_a.
            Dim ThroughputFraction As Double = (-4 * Bhp * Bhp / BubblePointPressure - Bhp + (9 * ReservoirPressure - 4 * BubblePointPressure)) / 9
            Return LiquidRateWithoutMultiplier / ThroughputFraction
        End If
    End Function


    ''' <summary>
    ''' Scales gas inflow by how the gas share of reservoir volume has changed since prediction
    ''' start. Example: 0.2 at start and 0.4 now give 2.
    ''' </summary>
    Private ReadOnly Property GasRelativeFlowFraction_InForecast As Double
        Get
            Dim Rfac As Double = PGFR_ResVol / PGFR_ResVol_AtPredictionStart

            ' NaN (a start value not yet set, or 0/0) and non-positive ratios fall back to 1,
            ' which leaves the inflow unchanged.
            If Not Rfac > 0 Then Rfac = 1
            Return Rfac
        End Get
    End Property

    ''' <summary>
    ''' Same scaling for liquid, using the liquid share 1 - PGFR_ResVol. Example: a gas share of 0.2
    ''' at start and 0.4 now gives 0.6 / 0.8 = 0.75.
    ''' </summary>
    Private ReadOnly Property LiquidRelativeFlowFraction_InForecast As Double
        Get
            ' Using actual pressure instead of average pressure at running start
            Dim LiquidVol As Double = (1 - PGFR_ResVol)
            Dim LiquidVolYS As Double = (1 - PGFR_ResVol_AtPredictionStart)
            Dim Rfac As Double = LiquidVol / LiquidVolYS
            If Not Rfac > 0 Then Rfac = 1
            Return Rfac
        End Get
    End Property
#End Region


    ''' <summary>
    ''' Root function that matches inflow to lift-table outflow at a given FLO value of the table.
    ''' For producers a positive value means the reservoir can deliver more than the tubing
    ''' requires, so the match lies at a higher FLO.
    ''' </summary>
    Private Function InflowBhpMinusOutflowsBhp(FloVal As Double) As Double
        With PipelineTableCalculation
            ' Outflow volumes per day
            Dim OutflowFluidRate As Double

            ' The table parameters are turned back into phase rates, and their sum is the fluid
            ' rate the inflow has to supply.
            Dim RatesAndDerivs As Double() = .Pipeline_Table.RatesFromTableParameters(FloVal, .GFR_lm, .WFR_lm, .ALQ_lm)
            OutflowFluidRate = RatesAndDerivs(0) + RatesAndDerivs(1) + RatesAndDerivs(2)
            Dim InflowBhp As Double = BhpFromFluidRate(OutflowFluidRate)
            Dim OutflowBhp As Double = .Pipeline_Table.ManifoldPressureAndDerivsFromTableParams(FloVal, .GFR_lm, .WFR_lm, .THP_lm, .ALQ_lm)(5)
            If ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                ' With pseudo-pressure inflow, an inflow BHP at or below 100 is made to give -1,
                ' so such points read as lying beyond the match.
                If ForecastProperties.InflowEquation = WellProperties.InflowEquationTypes.GasPseudoPressure And InflowBhp <= 100 And OutflowBhp <= InflowBhp Then OutflowBhp = InflowBhp + 1

                Return InflowBhp - OutflowBhp
            Else
                ' Injectors flip the sign, so a positive value still means the match lies at a
                ' higher FLO.
                Return OutflowBhp - InflowBhp
            End If
        End With
    End Function

    ''' <summary>
    ''' Returns the FLO at which inflow and outflow BHPs match, or NaN if no crossing is found. The
    ''' search brackets a root between a point where the function is positive and one taken as
    ''' negative, then refines it by secant.
    ''' </summary>
    Friend Function FindLocalSolutionForFloVal(StartFloVal As Double) As Double

        ' Positive values - indicate flos between start flo val and end of table
        ' negative values - indicate flos in the breakthrough phase where one face to one disappears.

        ' Possible pathways in the breakthrough phase are :
        ' 1a) Decreasing bhp, decreasing flo - most likely during sgbreakthrough
        ' 1b) Increasing bhp, increasing flo - 
        '
        ' 2a) Increasing bhp, decreasing flo - most likely during swbreakthrough
        ' 2b) Decreasing bhp, increasing flo - incorrect solution

        ' Outside the breakthrough phase - when there is stable flow, the situation can exhibit a "wobble". 
        ' 3a) Bhp increases initially with flo, flo increases with bhp, goes to lm_max
        ' 3b) Bhp decreases initially with flo, flo increases with bhp, goes to lm_max

        Dim FlowValueIsGreaterThanIn As Double = Double.NaN
        Dim LocalSolutionIn As Double = Double.NaN
        Dim LocalSolutionOut As Double
        Dim LowestFloVal As Double
        Dim HighestFloVal As Double
        Dim RangeOfFloVal As Double
        With PipelineTableCalculation
            LowestFloVal = .Pipeline_Table(0)
            HighestFloVal = .Pipeline_Table(.Pipeline_Table.NFLO - 1)
            RangeOfFloVal = HighestFloVal - LowestFloVal

        End With
        ' The start point is held inside the middle 80% of the table's FLO range. Example: a FLO
        ' range of 0 to 1000 clamps the start to 100..900.
        StartFloVal = ApplyLowerAndUpperBounds(StartFloVal, LowestFloVal + 0.1 * RangeOfFloVal, HighestFloVal - 0.1 * RangeOfFloVal)
        Dim StartValOfFunctionF As Double = InflowBhpMinusOutflowsBhp(StartFloVal)
        ' A mismatch smaller than 0.1 is accepted as it stands.
        If Math.Abs(StartValOfFunctionF) < 0.1 Then
            Return StartFloVal
        ElseIf InflowBhpMinusOutflowsBhp(HighestFloVal) >= 0 Then
            Return HighestFloVal
        ElseIf StartValOfFunctionF > 0 Then
            FlowValueIsGreaterThanIn = StartFloVal
            LocalSolutionIn = HighestFloVal
        ElseIf InflowBhpMinusOutflowsBhp(LowestFloVal) > 0 Then
            FlowValueIsGreaterThanIn = LowestFloVal
            LocalSolutionIn = StartFloVal
        Else
            ' Negative at the start and at both ends: narrow the range a third at a time towards
            ' the side with the larger value, until a positive point turns up or the range is no
            ' wider than 0.1.
            Do

                RangeOfFloVal = HighestFloVal - LowestFloVal
                Dim Flo1 As Double = LowestFloVal + RangeOfFloVal / 3
                Dim Flo2 As Double = HighestFloVal - RangeOfFloVal / 3
                Dim Val1 As Double = InflowBhpMinusOutflowsBhp(Flo1)
                Dim Val2 As Double = InflowBhpMinusOutflowsBhp(Flo2)

                If Val1 > 0 Then
                    FlowValueIsGreaterThanIn = Flo1
                    LocalSolutionIn = HighestFloVal
                End If
                If Val2 > 0 Then
                    FlowValueIsGreaterThanIn = Flo2
                    LocalSolutionIn = HighestFloVal
                End If
                If Val1 > Val2 Then
                    HighestFloVal = Flo2
                Else
                    LowestFloVal = Flo1
                End If

            Loop Until Not Double.IsNaN(FlowValueIsGreaterThanIn) Or RangeOfFloVal <= 0.1

            ' Fallback coarse scan in 100 equal steps, from the table's lowest FLO up to the
            ' narrowed upper end.
            If Double.IsNaN(FlowValueIsGreaterThanIn) Then
                ' no solution identified
                LowestFloVal = PipelineTableCalculation.Pipeline_Table(0)
                RangeOfFloVal = HighestFloVal - LowestFloVal
                Dim StepForSearch As Double = RangeOfFloVal / 100.0
                For N As Integer = 1 To 100
                    Dim FloVal As Double = LowestFloVal + N * StepForSearch

                    Dim FuncFlo As Double = InflowBhpMinusOutflowsBhp(FloVal)

                    If FuncFlo > 0 Then
                        FlowValueIsGreaterThanIn = FloVal
                        LocalSolutionIn = HighestFloVal
                        Exit For
                    End If

                Next
            End If

            ' NaN tells the caller that no inflow-outflow match exists within the table.
            If Double.IsNaN(FlowValueIsGreaterThanIn) Then
                Return Double.NaN
            End If
        End If

        ' Run from present flo to highest flo
        LocalSolutionOut = FindXsuchThatfxEqualsC_Secant(AddressOf InflowBhpMinusOutflowsBhp, 0, FlowValueIsGreaterThanIn, LocalSolutionIn, FLUIDFRACTIONROUNDOFF)


        ' The matched FLO may not exceed the FLO of the well's maximum fluid rate, converted to
        ' operating-day rates without multiplier.
        If Not Double.IsNaN(MaxFluidRateCD) Then
            Dim UpperBoundOnFluidRate As Double = FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier * MaxFluidRateCD
            Dim MaxPermittedFloVal As Double = PipelineTableCalculation.Pipeline_Table.TableParametersFromRates(UpperBoundOnFluidRate * OFR, UpperBoundOnFluidRate * PGFR, UpperBoundOnFluidRate * WFR, 0)(0)
            If LocalSolutionOut > MaxPermittedFloVal Then LocalSolutionOut = MaxPermittedFloVal
        End If

        Return LocalSolutionOut

    End Function

    Public ReadOnly Property UsingExternalCalcOfFluidFractions As Boolean
        Get
            Return m_UsingExternalCalcOfFluidFractions
        End Get
    End Property

    Public ReadOnly Property UsingExternalCalcOfLocalReservoirPressure As Boolean
        Get
            Return m_UsingExternalCalcOfLocalReservoirPressure
        End Get
    End Property

    ''' <summary>
    ''' External override of the fluid fractions. The rates are normalised to sum to 1, so 100, 300
    ''' and 600 give 0.1, 0.3 and 0.6. A zero total gives NaN fractions, and UpdateWellPotential
    ''' then abandons the well.
    ''' </summary>
    Public Sub API_SetFluidFractions(OilRate As Double, ProdGasRate As Double, WaterRate As Double)
        Dim TotalRate As Double = OilRate + ProdGasRate + WaterRate
        m_OFR = OilRate / TotalRate
        m_PGFR = ProdGasRate / TotalRate
        m_WFR = WaterRate / TotalRate
        m_UsingExternalCalcOfFluidFractions = True
    End Sub

    ''' <summary>
    ''' Holds until API_ResumeInternalCalculationsOfLocalReservoirPressure is called. Until then
    ''' UpdateWellPotential does not recompute the local pressure.
    ''' </summary>
    Public Sub API_SetLocalReservoirPressure(LocalResPressure As Double)
        m_CurrentLocalReservoirPressure = LocalResPressure
        m_UsingExternalCalcOfLocalReservoirPressure = True
    End Sub

    ''' <summary>
    ''' Only clears the flag. The next UpdateWellPotential recomputes the fractions from the
    ''' production model.
    ''' </summary>
    Public Sub API_ResumeInternalCalculationsOfFluidFractions()
        m_UsingExternalCalcOfFluidFractions = False
    End Sub
    Public Sub API_ResumeInternalCalculationsOfLocalReservoirPressure()
        m_UsingExternalCalcOfLocalReservoirPressure = False
    End Sub


    ''' <summary>
    ''' Sets the fluid fractions, the local reservoir pressure and MaxFluidRateCD for the current
    ''' time step, abandoning the well wherever a limit is reached. MaxFluidRateCD ends as NaN when
    ''' no constraint applies.
    ''' </summary>
    Friend Sub UpdateWellPotential()

        ' Wells that have not yet started, or are not enabled, carry all-water fractions and zero
        ' potential.
        If ForecastProperties.TerminationDate > ParentModel.MeAsForecastRun.Date_StartOfCurrentTimeStep _
            Or ForecastProperties.Status <> NodeStates.Enabled Then
            m_OFR = 0
            m_PGFR = 0
            m_WFR = 1
            m_MaxFluidRateCD = 0
            Exit Sub
        End If

        If Not UsingExternalCalcOfFluidFractions Then
            ' A False return means the production model has already abandoned the well.
            If Not UpdateWellPotential_ProductionModelSpecific() Then Exit Sub
            CalculateOtherFractionsFromOilGasWaterFractions()
        End If

        ' Abandon does not leave this method, so the checks below still run on the values it sets.
        If Double.IsNaN(OFR) Or Double.IsNaN(WFR) Or Double.IsNaN(PGFR) Then
            Abandon("Error in calculating fractional flows.")
        End If

        ' Fractions within 1e-5 of zero are snapped to zero, together with the derived condensate
        ' and solution gas fractions, so tiny leftovers trigger neither ratio checks nor
        ' divisions.
        If Math.Abs(OFR) <= FLUIDFRACTIONROUNDOFF Then
            m_OFR = 0
            m_CFR = 0
        End If
        If Math.Abs(PGFR) <= FLUIDFRACTIONROUNDOFF Then
            m_PGFR = 0
            m_SGFR = 0
        End If
        If Math.Abs(WFR) <= FLUIDFRACTIONROUNDOFF Then
            m_WFR = 0
        End If

        ' Ensure that the following only applies to active wells - ie it is after well expiry
        If Not UsingExternalCalcOfLocalReservoirPressure Then
            ' Local pressure depends on PGFR_ResVol through the relative flow factors, and
            ' PGFR_ResVol depends on pressure through the gas FVF. The two are therefore iterated
            ' to a relative change of 1e-6, with at most 10 passes.
            Dim PreviousPressure As Double
            Dim Count As Integer = 0
            Do
                ' Updated 2/10/2013 to give more accurate estimate of PGFR_ResVol
                PreviousPressure = CurrentLocalReservoirPressure
                Dim GasLocalResVol, TotalLiquidResVol As Double
                Dim GasFVF As Double = ParentReservoir.ForecastProperties.MaterialBalance.GasFVFAtGivenPressure(CurrentLocalReservoirPressure)
                ' A non-positive or NaN FVF is replaced so the gas reservoir volume stays
                ' positive.
                If Not GasFVF > 0 Then GasFVF = MINIMUM_DBHP_DTHP
                GasLocalResVol = GasFVF * PGFR
                TotalLiquidResVol = WFR + OFR

                ' Gas share of reservoir volume, counting liquids at one reservoir volume per
                ' surface volume. Example: FVF 0.005, PGFR 0.6 and OFR + WFR = 0.4 give 0.003 /
                ' 0.403 = 0.0074.
                m_PGFR_ResVol = GasLocalResVol / (GasLocalResVol + TotalLiquidResVol)

                SetCurrentLocalReservoirPressure()
                Count += 1
            Loop Until IsWithinTolerance(PreviousPressure, CurrentLocalReservoirPressure, 0.000001) Or Count >= 10
            ' The first value set in the run becomes the reference for the relative flow factors
            ' and is not overwritten later.
            If Double.IsNaN(m_PGFR_ResVol_AtPredictionStart) Then m_PGFR_ResVol_AtPredictionStart = PGFR_ResVol
        End If

        ' Section to assess producibility
        If ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
            ' Incremental profiles are exempt, since they may carry pure water increments.
            If Not ProfileType = ProfileTypes.Increment And WFR = 1 Then Abandon("100% water production")
            If Not Double.IsNaN(ForecastProperties.TopChoke.AbandonmentPGOR) Then
                If OFR > 0 Then
                    ' The abandonment GOR is compared with PGFR / OFR, produced gas per unit of
                    ' oil.
                    If PGFR / OFR > ForecastProperties.TopChoke.AbandonmentPGOR Then
                        Abandon("Abandonment GOR reached")
                        Exit Sub
                    End If
                ElseIf PGFR > 0 Then
                    ' Gas with no oil is treated as having reached the abandonment GOR.
                    Abandon("Abandonment GOR reached")
                    Exit Sub
                End If
            End If
            If Not Double.IsNaN(ForecastProperties.TopChoke.AbandonmentWaterCut) Then
                If WFR + OFR > 0 Then
                    ' Watercut here is water over liquid.
                    If WFR / (WFR + OFR) > ForecastProperties.TopChoke.AbandonmentWaterCut Then
                        Abandon("Abandonment watercut reached")
                        Exit Sub

                    End If
                End If
            End If
        End If

        ' Potential is the smallest of all applicable limits, each converted to a fluid rate.
        ' Double.MaxValue marks that no limit applied.
        Dim WellPotential As Double = Double.MaxValue ' arbitrary startoff value prior to assessing potential
        Dim WellPotentialByMaxLiqudRate As Double
        If Not Double.IsNaN(MaxLiquidRateInCalculations) Then
            If (WFR + OFR) > 0 Then
                ' Example: a maximum liquid rate of 500 with OFR + WFR = 0.25 gives a fluid rate
                ' of 2000.
                WellPotentialByMaxLiqudRate = MaxLiquidRateInCalculations / (WFR + OFR)
                If WellPotentialByMaxLiqudRate < WellPotential Then WellPotential = WellPotentialByMaxLiqudRate
            End If
        End If

        Dim WellPotentialByMaxRateInCalcs As Double
        If Not Double.IsNaN(MaxOilRateInCalculations) Then
            If OFR > 0 Then
                WellPotentialByMaxRateInCalcs = MaxOilRateInCalculations / OFR
                If WellPotentialByMaxRateInCalcs < WellPotential Then WellPotential = WellPotentialByMaxRateInCalcs
            End If
        End If

        If Not Double.IsNaN(MaxWaterRateInCalculations) Then
            If WFR > 0 Then
                WellPotentialByMaxRateInCalcs = MaxWaterRateInCalculations / WFR
                If WellPotentialByMaxRateInCalcs < WellPotential Then WellPotential = WellPotentialByMaxRateInCalcs
            End If
        End If

        If Not Double.IsNaN(MaxProdGasRateInCalculations) Then
            If PGFR > 0 Then
                WellPotentialByMaxRateInCalcs = MaxProdGasRateInCalculations / PGFR
                If WellPotentialByMaxRateInCalcs < WellPotential Then WellPotential = WellPotentialByMaxRateInCalcs
            End If
        End If

        Dim WellPotentialByTable As Double
        If ForecastProperties.PrimaryControlIsProdModelRates Then
            With ForecastProperties.ProductionModel
                Select Case .ProductionModelType
                    Case ProductionModel.ProductionModelTypes.Table
                        ' Table rates are per operating day without multiplier, so uptime and the
                        ' rate multiplier turn them into calendar-day rates.
                        WellPotentialByTable = .Table.FluidProductionRate * ForecastProperties.Uptime * RateMultiplierInCurrentTimeStep
                        If Not .TableIsAdjustable Then
                            If .TableFromProfile.HonourShutInPeriods Then
                                ' Shut-in periods are honoured only for tables that are not
                                ' adjustable.
                                If .TableFromProfile.IsShutInOnThisForecastDate(ParentModel.MeAsForecastRun.Date_StartOfCurrentTimeStep) Then WellPotentialByTable = 0
                            End If
                        End If

                        If WellPotentialByTable < WellPotential Then WellPotential = WellPotentialByTable

                    Case ProductionModel.ProductionModelTypes.Reservoir
                        If ForecastProperties.PrimaryControlIsProdModelRates Then
                            ' Reservoir-model wells take their share of the reservoir's fluid
                            ' rate.
                            WellPotentialByTable = ParentReservoir.FluidProductionRateInForecast * ForecastProperties.ShareOfReservoirProductionInCalculations * ForecastProperties.Uptime * RateMultiplierInCurrentTimeStep
                            If WellPotentialByTable < WellPotential Then WellPotential = WellPotentialByTable

                        End If
                    Case Else

                        If .UsingGasDecline AndAlso PGFR > 0 Then
                            ' Decline rates are hydrocarbon rates, and dividing by the fraction
                            ' turns them into fluid. Example: gas 1000 with PGFR 0.8 gives 1250,
                            ' before uptime and multiplier.
                            WellPotentialByTable = .GasDeclineModel.HydrocarbonRate * ForecastProperties.Uptime * RateMultiplierInCurrentTimeStep / PGFR
                            If WellPotentialByTable < WellPotential Then WellPotential = WellPotentialByTable
                        End If
                        If .ProductionModelType = ProductionModel.ProductionModelTypes.Decline Then
                            If OFR > 0 Then
                                WellPotentialByTable = .OilWaterDeclineModel.HydrocarbonRate * ForecastProperties.Uptime * RateMultiplierInCurrentTimeStep / OFR
                                If WellPotentialByTable < WellPotential Then WellPotential = WellPotentialByTable
                            Else
                                ' An oil decline with a zero oil fraction cannot give a potential,
                                ' and it ends the well.
                                Abandon("At abandonment oil rate")
                            End If
                        End If
                End Select

            End With
        End If

        ' Sets well potential by constraint if well is calculating pressures
        ' or if it is a production well and is on GIR or fixed rate control.
        If Not Double.IsNaN(ForecastProperties.ManifoldPressureLimit) _
            Or ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction _
            And (ForecastProperties.IsCalculatingPressures Or Not ForecastProperties.PrimaryControlIsProdModelRates) Then
            ' The manifold limit, or 100 when there is none or it lies below 100, serves as the
            ' lowest BHP the inflow can draw against.
            Dim ManifoldPressure As Double = ForecastProperties.ManifoldPressureLimit
            If Not ManifoldPressure >= 100 Then ManifoldPressure = 100
            Dim WellPotentialByBHP As Double = FluidFlowRate(ManifoldPressure) * ForecastProperties.Uptime * RateMultiplierInCurrentTimeStep
            If WellPotentialByBHP < WellPotential Then WellPotential = WellPotentialByBHP
        End If 'IsCalculatingPressures


        If WellPotential < Double.MaxValue Then ' i.e. value assigned during the above checks
            ' Potentials are capped at 1e9.
            If WellPotential > 1000000000.0 Then WellPotential = 1000000000.0
            ' Section to assess producibility
            If ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                If WellPotential > 0 Then
                    If ForecastProperties.TopChoke.AbandonmentOilRate > 0 Then
                        ' Abandonment rates are per operating day, so uptime is divided out.
                        ' Example: potential 900, OFR 0.5 and uptime 0.9 give 500 oil per
                        ' operating day.
                        If WellPotential * OFR / ForecastProperties.Uptime < ForecastProperties.TopChoke.AbandonmentOilRate Then
                            Abandon("Below abandonment oil rate")
                        End If
                    End If

                    If ForecastProperties.TopChoke.AbandonmentGasRate > 0 Then
                        If WellPotential * PGFR / ForecastProperties.Uptime < ForecastProperties.TopChoke.AbandonmentGasRate Then
                            Abandon("Below abandonment produced gas rate")
                        End If
                    End If
                End If
            End If

            ' Potentials below 0.001, other than exactly 0, are set to zero, and the warning is
            ' logged once per well.
            If Not ProfileType = ProfileTypes.Increment And WellPotential < 0.001 And WellPotential <> 0 Then
                If Not m_WarningAlreadyGivenAboutShutInBecauseOfLowRates Then
                    With New LogEntry
                        .AboutEntity = Me
                        If WellPotential > -0.001 Then
                            .TextOfEntry = "Shut-in because of extremely low potential rates."
                        Else
                            .EntryType = LogEntry.EntryTypes.Calculation_Problem
                            .TextOfEntry = "Shut-in because of negative potential rates (max fluid rate <= " & WellPotential.ToString("G4") & "). Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. "
                        End If
                        .WriteAndClear()
                    End With
                    m_WarningAlreadyGivenAboutShutInBecauseOfLowRates = True
                End If
                WellPotential = 0
            End If
            m_MaxFluidRateCD = WellPotential
        Else
            ' NaN means unconstrained: the solver sets the rate, and abandonment can only be
            ' judged from zero fractions.
            m_MaxFluidRateCD = Double.NaN
            ' Section to assess producibility
            If ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                If ForecastProperties.TopChoke.AbandonmentOilRate > 0 Then
                    If OFR <= 0 Then Abandon("Below abandonment oil rate (Oil:Fluid Ratio = 0)")
                End If

                If ForecastProperties.TopChoke.AbandonmentGasRate > 0 Then
                    If PGFR <= 0 Then Abandon("Below abandonment produced gas rate (Gas:Fluid Ratio = 0)")
                End If
            End If

        End If
        ' End of section setting well potentials

        ' Check that the fluid fractions remain within the limits of the lift table
        If ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction _
            And ForecastProperties.IsCalculatingPressures _
            And Not PipelineTableCalculation Is Nothing Then
            With PipelineTableCalculation.Pipeline_Table
                ' Only tables with more than one water-fraction value are checked. The last
                ' boundary on that axis is the table's maximum, compared in the table's own ratio
                ' form.
                If .NWFR > 1 Then
                    Select Case .WFR
                        Case PipelineTable.WFR_Setting.WOR
                            If WFR > OFR * .ManifoldPressureFn.Boundaries(2)(.NWFR - 1) Then
                                Abandon("Beyond limits of lift table water fraction")
                            End If
                        Case PipelineTable.WFR_Setting.WGR
                            If WFR > PGFR * .ManifoldPressureFn.Boundaries(2)(.NWFR - 1) Then
                                Abandon("Beyond limits of lift table water fraction")
                            End If
                        Case PipelineTable.WFR_Setting.WCT
                            If WFR > (OFR + WFR) * .ManifoldPressureFn.Boundaries(2)(.NWFR - 1) Then
                                Abandon("Beyond limits of lift table water fraction")
                            End If
                        Case Else
                            Throw New ApplicationException("Unexpected water fraction variable, '" & WFR & "' in the pipeline table of " & Name & ". Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ")
                    End Select
                End If

                ' The same check on the gas-fraction axis.
                If .NGFR > 1 Then
                    Select Case .GFR
                        Case PipelineTable.GFR_Setting.GLR
                            If PGFR > (OFR + WFR) * .ManifoldPressureFn.Boundaries(3)(.NGFR - 1) Then
                                Abandon("Beyond limits of lift table gas fraction")
                            End If
                        Case PipelineTable.GFR_Setting.OGR
                            If OFR > PGFR * .ManifoldPressureFn.Boundaries(3)(.NGFR - 1) Then
                                Abandon("Beyond limits of lift table gas fraction")
                            End If
                        Case PipelineTable.GFR_Setting.GOR
                            If PGFR > OFR * .ManifoldPressureFn.Boundaries(3)(.NGFR - 1) Then
                                Abandon("Beyond limits of lift table gas fraction")
                            End If
                        Case PipelineTable.GFR_Setting.LGR
                            If (OFR + WFR) > PGFR * .ManifoldPressureFn.Boundaries(3)(.NGFR - 1) Then
                                Abandon("Beyond limits of lift table gas fraction")
                            End If
                        Case Else
                            Throw New ApplicationException("Unexpected gas fraction variable, '" & .GFR & "' in the pipeline table of " & Name & ". Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ")
                    End Select
                End If

            End With
        End If

    End Sub

    ''' <summary>
    ''' Resets the per-run multipliers from their inputs, and abandons wells on non-adjustable
    ''' tables that hold no data.
    ''' </summary>
    Friend Overrides Sub Initialise()
        MyBase.Initialise()

        If ForecastProperties.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Table Then
            If Not ForecastProperties.ProductionModel.TableIsAdjustable Then
                If ForecastProperties.ProductionModel.Table.NoDataAvailable Then
                    Abandon("PROBLEM - Table not properly specified")
                End If
            End If

        End If

        With ForecastProperties
            ' Shut-in wells keep their earlier multipliers and index variables.
            If .Status <= NodeStates.ShutInForCurrentTimestep Then Exit Sub

            If Not Double.IsNaN(.LiquidConstraint) And ForecastProperties.InitialLiquidPI > 0 Then
                ' Example: a liquid constraint of 1000 and a PI of 2 give a drawdown of 500, which
                ' is also the constructor default.
                MaximumDrawdown = .LiquidConstraint / ForecastProperties.InitialLiquidPI
            End If
            ReservesMultiplierAfterPlannedChangesAndInfillWells = ForecastProperties.ReservesMultiplier
            RateMultiplierAfterPlannedChanges = ForecastProperties.RateMultiplier
            ValueMultiplierAfterPlannedChanges = ForecastProperties.ValueMultiplier
            ForecastProperties.ProductionModel.InitialiseIndexVariables()


        End With

    End Sub

    ''' <summary>
    ''' Local pressure is reservoir pressure times this factor. Example: 3000 with a shift of 150
    ''' gives 3150 / 3000 = 1.05.
    ''' </summary>
    Friend Sub SetReservoirWellDatumShiftFactor()
        If ForecastProperties.ResWellDatumShiftOption <> ParameterSpecification.UserSpecified Then _
           Throw New NotImplementedException(Name & " - Reservoir-Well Datum Shift honoring last prior is work in progress. Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ")

        Dim ReservoirPressure As Double = ParentReservoir.ForecastProperties.Pressure
        Dim WellPressureAtDatum As Double = ReservoirPressure + ForecastProperties.ReservoirWellDatumShift
        ' A reservoir pressure of 1 or less, or a non-positive shifted pressure, falls back to a
        ' factor of 1.
        If ReservoirPressure > 1 And WellPressureAtDatum > 0 Then
            m_ReservoirWellDatumShiftFactor = WellPressureAtDatum / ReservoirPressure
        Else
            m_ReservoirWellDatumShiftFactor = 1
        End If
    End Sub
#End Region

    ''' <summary>
    ''' The separated profile is kept when it is the reporting profile.
    ''' </summary>
    Friend Overrides Sub DeleteUnneededProfiles()
        MyBase.DeleteUnneededProfiles()
        If Not m_ResultsProfileWithIncrementsSeparated Is ReportingProfile And Not m_ResultsProfileWithIncrementsSeparated Is Nothing Then
            m_ResultsProfileWithIncrementsSeparated.Delete()
            m_ResultsProfileWithIncrementsSeparated = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Incremental wells that name this well as their sole recipient are deleted first.
    ''' </summary>
    Protected Overrides Sub Delete_EntitySpecific()
        MyBase.Delete_EntitySpecific()

        For Each IncrementalProfileWell As Well In GetWellsThatIncrementDirectlyToMe()
            IncrementalProfileWell.Delete(m_UserEditSpecificallyForDeletingThisEntity)
        Next IncrementalProfileWell

        Dim ParentReservoirBeforeDeletion As Reservoir = ParentReservoir
        m_ParentReservoir.WellSegments.Remove(Me)
        ' The reservoir's active segment moves to its first remaining well, or to Nothing if none
        ' remain.
        If m_ParentReservoir.ActiveWellSegment Is Me Then
            If m_ParentReservoir.WellSegments.Any Then
                m_ParentReservoir.ActiveWellSegment = m_ParentReservoir.WellSegments(0)
            Else
                m_ParentReservoir.ActiveWellSegment = Nothing
            End If
        End If

        m_ParentReservoir = Nothing

        ' The reference was captured before m_ParentReservoir was cleared.
        ParentReservoirBeforeDeletion.NotifyPropertyChanged("WellNumber")

        If Not m_WellTestProfile Is Nothing Then
            m_WellTestProfile.Delete()
            m_WellTestProfile = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Adds this well's phase rates, weighted by the reservoir's unit values and the planned value
    ''' multiplier.
    ''' </summary>
    Public Overrides Function GetObjectiveFunctionTerm() As LinearExpression
        Dim ObjFun As LinearExpression = MyBase.GetObjectiveFunctionTerm
        Dim ValueMultiplier As Double = ValueMultiplierAfterPlannedChanges
        With ParentReservoir.ForecastProperties

            Select Case ParentNetwork.NetworkType
                Case Network.NetworkTypeList.ftProduction
                    ObjFun.AddLinearExpression(.OilValue * ValueMultiplier, RateExpressions.Oil)
                    ObjFun.AddLinearExpression(.GasValue * ValueMultiplier, RateExpressions.ProdGas)
                    ObjFun.AddLinearExpression(.WaterValue * ValueMultiplier, RateExpressions.Water)
                Case Network.NetworkTypeList.ftGasInjection

                    ObjFun.AddLinearExpression(.GasInjectionValue * ValueMultiplier, RateExpressions.InjectionGas)
                Case Network.NetworkTypeList.ftWaterInjection
                    ObjFun.AddLinearExpression(.WaterInjectionValue * ValueMultiplier, RateExpressions.InjectionWater)
            End Select
        End With

        Return ObjFun
    End Function

    Friend Overrides ReadOnly Property LiftGasCost As Double
        Get
            Return ParentReservoir.ForecastProperties.LiftGasCost

        End Get
    End Property

#Region "Group A - Functions related to physical Properties of Entity"

    ''' <summary>
    ''' Creates the fluid rate variable that the solver adjusts. Incremental profiles get none,
    ''' because their rates are expressions on their recipients' variables.
    ''' </summary>
    Protected Overrides Sub SetupVariables_EntitySpecfic()

        'Following setups of fluid rates - relevant to incremental profiles to encapsulate conversion of increases in fraction into a static contribution and a dynamic contribution. 
        'They should only be set for the current timestep

        If IsIncrementalProfile Then Exit Sub

        m_FluidRateVariable = New Variable(Name & " fluid")
        m_FluidRateVariable.Tag = Me

        ' When the rate comes from pressure calculations, is unconstrained, was shut in last step,
        ' or gas lift allocation applies, the variable is the fluid rate itself.
        If ForecastProperties.IsCalculatingPressures Or Double.IsNaN(MaxFluidRateCD) Or ShutInDuringPreviousCalculationStep _
            Or ForecastProperties.NumberOfGasLiftAllocationVariables > 0 Then
            FluidRateVariable.Name = Name & " fluid"
            m_FluidRateVariableIsFluidShutIn = False

            m_FluidRateExpressionBeforeIncrements = New LinearExpression(Name & " fluid rate expression", 1, FluidRateVariable)
        Else
            ' Otherwise the variable is the curtailment below potential, fluid = MaxFluidRateCD -
            ' x. Example: potential 1000 and x = 200 give 800, and x = 0 means full potential.
            FluidRateVariable.Name = Name & " fluid shut-in"
            m_FluidRateVariableIsFluidShutIn = True
            m_FluidRateExpressionBeforeIncrements = New LinearExpression(Name & " fluid rate expression", -1, FluidRateVariable)
            m_FluidRateExpressionBeforeIncrements.Constant_Set(MaxFluidRateCD)
        End If

    End Sub

    ''' <summary>
    ''' With incremental output on, an incremental well reports only its increments, and a recipient
    ''' reports its total less the increments it received, so the two add back up to the solved
    ''' total.
    ''' </summary>
    Protected Overrides Sub GetRatesCdByWell()
        m_RatesCdByWell = New Dictionary(Of Well, DoubleFluidSet)
        If Not ParentModel.MeAsForecastRun.Forecast.IncrementalProfilesOutput Then
            RatesCdByWell.Add(Me, RatesCD)
        Else
            Dim Rates As New DoubleFluidSet
            With Rates
                If IsIncrementalProfile Then
                    .Oil = OilRateCdFromIncrement
                    .Condensate = CondensateRateCdFromIncrement
                    .ProducedGas = ProdGasRateCdFromIncrement
                    ' Incremental wells carry no lift gas, so their total gas equals their
                    ' produced gas.
                    .TotalGas = ProdGasRateCdFromIncrement

                    .SolutionGas = SolGasRateCdFromIncrement
                    .UserDefinedFluid = UdfInTimeStepFromIncrement
                    .Water = WaterRateCdFromIncrement
                    .Voidage = VoidageRateCdFromIncrement
                    .Replacement = ReplacementRateCdFromIncrement
                    .InjectionGas = InjectionGasRateCdFromIncrement
                    .InjectionWater = InjectionWaterRateCdFromIncrement
                Else
                    .Oil = RatesCD.Oil - OilRateCdFromIncrement
                    .Condensate = RatesCD.Condensate - CondensateRateCdFromIncrement
                    .TotalGas = RatesCD.TotalGas - ProdGasRateCdFromIncrement
                    .ProducedGas = RatesCD.ProducedGas - ProdGasRateCdFromIncrement

                    .SolutionGas = RatesCD.SolutionGas - SolGasRateCdFromIncrement
                    .UserDefinedFluid = RatesCD.UserDefinedFluid - UdfInTimeStepFromIncrement
                    .Water = RatesCD.Water - WaterRateCdFromIncrement
                    .Voidage = RatesCD.Voidage - VoidageRateCdFromIncrement
                    .Replacement = RatesCD.Replacement - ReplacementRateCdFromIncrement
                    ' Lift gas stays wholly with the recipient.
                    .LiftGas = RatesCD.LiftGas
                    .InjectionGas = RatesCD.InjectionGas - InjectionGasRateCdFromIncrement
                    .InjectionWater = RatesCD.InjectionWater - InjectionWaterRateCdFromIncrement
                End If
                ' Liquid is rebuilt from the split oil and water rather than copied.
                .Liquid = .Oil + .Water

            End With

            RatesCdByWell.Add(Me, Rates)
        End If
    End Sub

    ''' <summary>
    ''' Builds the phase rate expressions as fractions of the pre-increment fluid expression, so it
    ''' reads the fractions and the fluid expression set up earlier in the step.
    ''' </summary>
    Friend Overrides Sub SetUpRateExpressions()
        RateExpressions.Clear()
        RateToFromParentExpressions = RateExpressions

        If ParentModel.TrackOilAndGasComposition Then
            RateCompositionExpressions.Clear()
            RateToFromParentCompositionExpressions = RateCompositionExpressions
        End If


        ' The increment set is recreated on every call. Incremental profiles get an empty uptime
        ' expression, which SetUpIncrementalProfileTerms fills.
        RateCdFromIncrementExpressions = New RateExpressionsSet
        If IsIncrementalProfile Then
            UptimeForIncrementalWell_Expression = New LinearExpression(Name & " - uptime (for incremental well)")
        Else

            Select Case ParentNetwork.NetworkType
                Case Network.NetworkTypeList.ftProduction
                    RateExpressions.Voidage.AddLinearExpression(VorRFR, FluidRateExpressionBeforeIncrements)
                    RateExpressions.Oil.AddLinearExpression(OFR, FluidRateExpressionBeforeIncrements)
                    RateExpressions.ProdGas.AddLinearExpression(PGFR, FluidRateExpressionBeforeIncrements)
                    RateExpressions.Water.AddLinearExpression(WFR, FluidRateExpressionBeforeIncrements)
                    RateExpressions.Condensate.AddLinearExpression(CFR, FluidRateExpressionBeforeIncrements)
                    RateExpressions.SolutionGas.AddLinearExpression(SGFR, FluidRateExpressionBeforeIncrements)
                    If ParentModel.TrackOilAndGasComposition Then
                        ' Begin with totals - for a zero time step from history.
                        RateCompositionExpressions.CO2.AddLinearExpression(PGFR * ParentReservoir.ForecastProperties.GasComposition.CO2(0), FluidRateExpressionBeforeIncrements)
                        RateCompositionExpressions.H2S.AddLinearExpression(PGFR * ParentReservoir.ForecastProperties.GasComposition.H2S(0), FluidRateExpressionBeforeIncrements)
                        RateCompositionExpressions.Other.AddLinearExpression(PGFR * ParentReservoir.ForecastProperties.GasComposition.Other(0), FluidRateExpressionBeforeIncrements)
                        RateCompositionExpressions.C1.AddLinearExpression(PGFR * ParentReservoir.ForecastProperties.GasComposition(1, 0), FluidRateExpressionBeforeIncrements)
                        RateCompositionExpressions.C2.AddLinearExpression(PGFR * ParentReservoir.ForecastProperties.GasComposition(2, 0), FluidRateExpressionBeforeIncrements)
                        RateCompositionExpressions.C3.AddLinearExpression(PGFR * ParentReservoir.ForecastProperties.GasComposition(3, 0), FluidRateExpressionBeforeIncrements)
                        RateCompositionExpressions.C4.AddLinearExpression(PGFR * ParentReservoir.ForecastProperties.GasComposition(4, 0), FluidRateExpressionBeforeIncrements)
                        RateCompositionExpressions.C5.AddLinearExpression(PGFR * ParentReservoir.ForecastProperties.GasComposition(5, 0), FluidRateExpressionBeforeIncrements)
                        RateCompositionExpressions.C6.AddLinearExpression(PGFR * ParentReservoir.ForecastProperties.GasComposition(6, 0), FluidRateExpressionBeforeIncrements)
                        RateCompositionExpressions.C7.AddLinearExpression(PGFR * ParentReservoir.ForecastProperties.GasComposition(7, 0), FluidRateExpressionBeforeIncrements)
                        RateCompositionExpressions.N2.AddLinearExpression(PGFR * ParentReservoir.ForecastProperties.GasComposition.N2(0), FluidRateExpressionBeforeIncrements)

                        RateCompositionExpressions.GasMass.AddLinearExpression(PGFR * ParentReservoir.ForecastProperties.GasComposition.SpecificGravity(0), FluidRateExpressionBeforeIncrements)
                        RateCompositionExpressions.OilMass.AddLinearExpression(OFR * CurrentOilSpecificGravity, FluidRateExpressionBeforeIncrements)

                    End If

                    For Each AllocVar As Variable In GasLiftAllocationVariables
                        RateExpressions.LiftGas.AddVariable(1, AllocVar)
                    Next
                    ' Total gas is produced gas plus the lift gas allocation variables added just
                    ' above.
                    RateExpressions.TotalGas.AddLinearExpression(1, RateExpressions.ProdGas)
                    RateExpressions.TotalGas.AddLinearExpression(1, RateExpressions.LiftGas)

                    With ForecastProperties
                        ' UDF weights the formation phases through their fractions and counts lift
                        ' gas directly.
                        RateExpressions.UserDefinedFluid.AddLinearExpression(OFR * .UdfOilWeight + PGFR * .UdfProdGasWeight + WFR * .UdfWaterWeight, FluidRateExpressionBeforeIncrements)
                        RateExpressions.UserDefinedFluid.AddLinearExpression(.UdfLiftGasWeight, RateExpressions.LiftGas)
                    End With

                Case Network.NetworkTypeList.ftGasInjection
                    RateExpressions.Replacement.AddLinearExpression(VorRFR, FluidRateExpressionBeforeIncrements)

                    RateExpressions.InjectionGas.AddLinearExpression(1, FluidRateExpressionBeforeIncrements)
                    RateExpressions.UserDefinedFluid.AddLinearExpression(ForecastProperties.UdfProdGasWeight, FluidRateExpressionBeforeIncrements)

                Case Network.NetworkTypeList.ftWaterInjection
                    RateExpressions.Replacement.AddLinearExpression(VorRFR, FluidRateExpressionBeforeIncrements)
                    RateExpressions.InjectionWater.AddLinearExpression(1, FluidRateExpressionBeforeIncrements)
                    RateExpressions.UserDefinedFluid.AddLinearExpression(ForecastProperties.UdfWaterWeight, FluidRateExpressionBeforeIncrements)
            End Select
        End If

        SetUpPowerUsedExpression()

    End Sub

    ''' <summary>
    ''' Derives the solution gas, condensate and reservoir-voidage fractions from OFR, PGFR and WFR.
    ''' A reservoir pressure below 100, or NaN, zeros all three.
    ''' </summary>
    Private Sub CalculateOtherFractionsFromOilGasWaterFractions()
        Dim ReservoirPressure As Double = ParentReservoir.ForecastProperties.Pressure ' Reservoir pressure
        If Not ReservoirPressure >= 100 Then
            m_SGFR = 0
            m_CFR = 0
            m_VorRFR = 0
            Exit Sub
        End If
        Dim GasOilRatio As Double
        Dim CurrentGasCondensateRatio As Double
        With ParentReservoir.ForecastProperties.MaterialBalance  ' Reservoir
            GasOilRatio = .CurrentSolutionGOR
            CurrentGasCondensateRatio = .CurrentCGR

            m_VorRFR = .ReservoirFluidVolumeFromSurfaceVolumesAndPressure(OFR, PGFR, WFR, ReservoirPressure, True)
        End With

        If ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
            ' Splits produced gas into solution gas and free gas, with the free gas's condensate
            ' counted in the oil. From SG = GOR*(OFR - CGR*(PGFR - SG)) it follows that SG =
            ' (OFR*GOR - PGFR*CGR*GOR) / (1 - CGR*GOR). Example in rate terms: oil 100, gas 80000,
            ' GOR 500 and CGR 0.0001 give 46000 / 0.95 = 48421.
            m_SGFR = (OFR * GasOilRatio - PGFR * CurrentGasCondensateRatio * GasOilRatio) / (1 - CurrentGasCondensateRatio * GasOilRatio)
            ' Solution gas may not exceed produced gas in size.
            If Not Math.Abs(m_SGFR) <= Math.Abs(PGFR) Then m_SGFR = PGFR
            ' Incremental profiles may carry negative solution gas, because their increments can
            ' be negative.
            If Not IsIncrementalProfile Then
                If m_SGFR < 0 Then m_SGFR = 0
            End If
            ' Condensate is the CGR share of free gas, capped at the oil fraction. Continuing the
            ' example: (80000 - 48421) * 0.0001 = 3.16.
            m_CFR = (PGFR - SGFR) * CurrentGasCondensateRatio
            If Not Math.Abs(m_CFR) <= Math.Abs(OFR) Then m_CFR = OFR
        Else
            m_SGFR = 0
            m_CFR = 0
        End If


    End Sub

    ''' <summary>
    ''' Zero before the well starts. Example: a 30-day step at uptime 0.95 gives 28.5.
    ''' </summary>
    Friend ReadOnly Property OperatingDaysInCurrentTimeStep As Double
        Get
            If ForecastProperties.TerminationDate <= ParentModel.MeAsForecastRun.Date_StartOfCurrentTimeStep Then
                Return ParentModel.MeAsForecastRun.LengthOfCurrentTimeStep.TotalDays * ForecastProperties.Uptime
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Marks the well producible for this step only if it is enabled, its parent is producible, it
    ''' has potential, it operates during the step and it is not an incremental profile.
    ''' </summary>
    Friend Overrides Sub CheckProducibility()
        If ForecastProperties.Status = NodeStates.Enabled _
                And ParentNode.IsProducible And MaxFluidRateIsNonZero _
                And OperatingDaysInCurrentTimeStep > 0 And Not IsIncrementalProfile Then
            If ForecastProperties.IsCalculatingPressures And Not PipelineTableCalculation Is Nothing Then PipelineTableCalculation.UpdateLinearConstants()
            If ForecastProperties.Status = NodeStates.Enabled Then
                m_IsProducible = True
                ' Lift gas cannot flow in when the parent forbids it or the well's maximum lift
                ' gas is zero.
                If ParentNode.HasZeroLiftGasConstraint Or MaxLiftGasRateInCalculations(False) = 0 Then
                    m_IsCapableOfReceivingFlow.LiftGas = False
                Else
                    m_IsCapableOfReceivingFlow.LiftGas = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' After the step's cumulatives, the production model moves on by the step's volumes, taken
    ''' back to its own volumes by the reserves multiplier.
    ''' </summary>
    Protected Overrides Sub UpdateCumulatives_EntitySpecificPortion(ByVal TimeIndex As Integer)
        MyBase.UpdateCumulatives_EntitySpecificPortion(TimeIndex)
        Dim Days As Double = ParentModel.TotalDaysInCurrentTimeStep
        Dim Multiplier As Double = ReservesMultiplierAfterPlannedChangesAndInfillWellsAndReservoirEffects
        If Not Multiplier > 0 Then Multiplier = 1
        Dim OpDays As Double = If(RatesCD.IsAllZero(0.000001), 0, Days * ForecastProperties.Uptime)
        With RatesCD
            ForecastProperties.ProductionModel.MoveOnByStepVolumes(.Oil * Days / Multiplier, .ProducedGas * Days / Multiplier, .Water * Days / Multiplier, OpDays, .InjectionGas * Days / Multiplier, .InjectionWater * Days / Multiplier)
        End With
    End Sub

    ''' <summary>
    ''' Sets OFR, PGFR and WFR from the production model, and for tables also the fluid rate per
    ''' operating day. It returns False after abandoning the well, and rewraps any exception with
    ''' the well name.
    ''' </summary>
    Private Function UpdateWellPotential_ProductionModelSpecific() As Boolean
        Try
            With ForecastProperties
                Dim PM As ProductionModel = .ProductionModel
                ' Reset here, so a path that sets no rate leaves zero rather than last step's
                ' value.
                PM.Table.FluidProductionRate = 0

                Dim OilRatex As Double ' per unit of lift table avariable
                Dim TgRate As Double
                Dim PgRate As Double
                Dim WaterRate As Double
                Dim OpDaysPerUnitX As Double
                ' deal with injectors
                Select Case ParentNetwork.NetworkType

                    Case Network.NetworkTypeList.ftGasInjection

                        m_OFR = 0
                        m_WFR = 0
                        m_PGFR = 1

                        If PM.ProductionModelType = ProductionModel.ProductionModelTypes.Table Then

                            If PM.Table.IsAtEndOfTable Then
                                Abandon("End of gas injection table")
                                Return False
                            Else
                                TgRate = PM.Table.dTotalGas_dx()
                                OpDaysPerUnitX = PM.Table.dOpDays_dx()
                                If OpDaysPerUnitX <> 0 Then
                                    ' Table rates are derivatives with respect to the index
                                    ' variable, and dividing by operating days per unit gives a
                                    ' rate per operating day.
                                    PM.Table.FluidProductionRate = TgRate / OpDaysPerUnitX
                                Else
                                    Throw New ApplicationException("Table.dOpDays_dx should not be zero. Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ")
                                End If
                            End If
                        End If
                    Case Network.NetworkTypeList.ftWaterInjection
                        m_OFR = 0
                        m_PGFR = 0
                        m_WFR = 1

                        If PM.ProductionModelType = ProductionModel.ProductionModelTypes.Table Then
                            If PM.Table.IsAtEndOfTable Then
                                Abandon("End of water injection table")
                                Return False
                            Else
                                WaterRate = PM.Table.dWater_dx(PM.Table.ValueOfIndexVariable)
                                OpDaysPerUnitX = PM.Table.dOpDays_dx(PM.Table.ValueOfIndexVariable)
                                If OpDaysPerUnitX <> 0 Then
                                    PM.Table.FluidProductionRate = WaterRate / OpDaysPerUnitX
                                Else
                                    Throw New ApplicationException("Table.dOpDays_dx should not be zero. Please contact Evvezo - tel +44 20 7946 0000 or email support@vendor.example. ")
                                End If

                            End If
                        End If

                    Case Else ' Production wells
                        If PM.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly Then
                            With PM.GasDeclineModel
                                Dim DenominatorGasRateFraction As Double = .Cgr + .Wgr + 1
                                ' Gas-only fractions per unit of gas. Example: CGR 0.0001 and WGR
                                ' 0.00005 give OFR = 0.0001 / 1.00015 and WFR = 0.00005 / 1.00015.
                                m_OFR = .Cgr / DenominatorGasRateFraction
                                m_WFR = .Wgr / DenominatorGasRateFraction
                                m_PGFR = 1 - OFR - WFR
                            End With

                            Return True
                        ElseIf PM.ProductionModelType = ProductionModel.ProductionModelTypes.Decline Then
                            Dim LiquidRate As Double
                            With ForecastProperties.ProductionModel.OilWaterDeclineModel

                                LiquidRate = .LiquidRate
                                Dim OilRate As Double
                                ' The oil rate comes from the cut for fractional-flow models, and
                                ' from the rate decline otherwise.
                                If .LiquidCalculationType = DeclineModel_OilWater.LiquidCalculationTypes.GorDeclineFractionalFlow Then
                                    OilRate = LiquidRate * .CutModel.HydrocarbonCut
                                Else
                                    OilRate = .RateModel.HydrocarbonRate
                                End If

                                With PM

                                    Dim GasRate As Double
                                    Select Case .GasOptionWithDecline
                                        Case ProductionModel.GasOptionsWithDecline.DeclineModel

                                            GasRate = .GasDeclineModel.HydrocarbonRate
                                        Case ProductionModel.GasOptionsWithDecline.FglrTrend
                                            GasRate = .FGLRmodel.FGLR * LiquidRate + ParentReservoir.ForecastProperties.MaterialBalance.CurrentSolutionGOR * OilRate
                                        Case ProductionModel.GasOptionsWithDecline.GorTrend

                                            GasRate = OilRate * .OilWaterDeclineModel.Gor
                                    End Select


                                    Dim TotalFluidRate As Double = LiquidRate + GasRate
                                    If ForecastProperties.PrimaryControlIsProdModelRates Then
                                        ' A zero fluid rate ends the well only when the model's
                                        ' rates control it.
                                        If TotalFluidRate <= 0 Then
                                            Abandon("Fluid-rate from decline curve is zero. ")
                                            Return False
                                        End If
                                    End If
                                    m_OFR = OilRate / TotalFluidRate
                                    m_PGFR = GasRate / TotalFluidRate
                                    m_WFR = 1 - OFR - PGFR
                                End With
                                Return True
                            End With
                        ElseIf PM.ProductionModelType = ProductionModel.ProductionModelTypes.Table Then

                            ' The end of the table abandons the well only if the table controls
                            ' rates or holds no data.
                            If PM.Table.IsAtEndOfTable And (ForecastProperties.PrimaryControlIsProdModelRates Or PM.Table.NoDataAvailable) Then
                                Abandon("End of production table")
                                Return False
                            End If

                            OilRatex = PM.Table.dOil_dx
                            TgRate = PM.Table.dTotalGas_dx
                            PgRate = PM.Table.dProdGas_dx
                            WaterRate = PM.Table.dWater_dx
                            OpDaysPerUnitX = PM.Table.dOpDays_dx()

                            Dim SumOfRates As Double = Math.Abs(OilRatex) + Math.Abs(PgRate) + Math.Abs(WaterRate)
                            ' Incremental profiles may have zero or negative table rates, so these
                            ' checks apply to ordinary wells only.
                            If Not IsIncrementalProfile Then
                                If SumOfRates = 0 Then
                                    Abandon("Table look up calculations give zero oil, gas, water flow rates. Please check the Table data")
                                    Return False
                                End If

                                Dim ProblemInTableLookup As Boolean = False
                                ' Negative rates are clamped to zero, with a single warning per
                                ' well.
                                If OilRatex < 0 Then OilRatex = 0 : ProblemInTableLookup = True
                                If TgRate < 0 Then TgRate = 0 : ProblemInTableLookup = True
                                If PgRate < 0 Then PgRate = 0 : ProblemInTableLookup = True
                                If WaterRate < 0 Then WaterRate = 0 : ProblemInTableLookup = True
                                If ProblemInTableLookup And Not m_WarningAlreadyGivenAboutNegativeTableRates Then
                                    With New LogEntry
                                        .AboutEntity = Me
                                        .EntryType = LogEntry.EntryTypes.Calculation_Warning
                                        .TextOfEntry = "Encountered negative rates in its Table look-up calculations. Please check the Table data"
                                        .WriteAndClear()
                                    End With
                                    m_WarningAlreadyGivenAboutNegativeTableRates = True
                                End If

                                If OpDaysPerUnitX <= 0 Then
                                    Abandon("Table look up calculations give non-positive rates for the look-up variable. Please check the Table data")
                                    Return False
                                End If

                            End If
                            ' should be making proper allowance for negative rates in the following
                            If SumOfRates <> 0 Then
                                m_OFR = OilRatex / SumOfRates
                                m_PGFR = PgRate / SumOfRates
                                m_WFR = WaterRate / SumOfRates
                            Else
                                ' A zero total gives a placeholder all-oil split.
                                m_OFR = 1
                                m_PGFR = 0
                                m_WFR = 0
                            End If
                            ' Total gas above produced gas implies lift gas in the table, and the
                            ' resulting TGLR becomes a floor in GasLiftMinimumTGLR. Example: total
                            ' gas 1200 over liquid 400 gives 3.
                            If TgRate > PgRate And (WaterRate + OilRatex) > 0 Then
                                PM.Table.TableTGLR = TgRate / (WaterRate + OilRatex)
                            Else
                                PM.Table.TableTGLR = 0
                            End If
                            ' Fluid rate per operating day, without multipliers.
                            PM.Table.FluidProductionRate = SumOfRates / OpDaysPerUnitX
                            Return True
                        ElseIf PM.ProductionModelType = ProductionModel.ProductionModelTypes.Reservoir Then
                            m_OFR = ParentReservoir.OFR
                            m_PGFR = ParentReservoir.PGFR
                            m_WFR = ParentReservoir.WFR
                            Return True
                        Else
                            Throw New ApplicationException(Name & " - unexpected production model type = " & PM.ProductionModelType.ToString)
                        End If
                End Select
            End With
            Return True
        Catch ex As Exception
            Throw New ApplicationException("Error in UpdateWellPotential for well '" & Name & "'", ex)
        End Try
    End Function

#End Region

#Region "Manifold pressures"


    ''' <summary>
    ''' Wells shut in only for the current step still count towards the active well count.
    ''' </summary>
    Friend Overrides ReadOnly Property ActiveWellCount As Double
        Get
            Dim Count As Double = 0
            With ForecastProperties
                If .TerminationDate <= ParentModel.MeAsForecastRun.Date_StartOfCurrentTimeStep AndAlso
                    (.Status = NodeStates.Enabled Or .Status = NodeStates.ShutInForCurrentTimestep) Then Count += .WellCountContribution
            End With
            Return Count
        End Get
    End Property
#End Region

#End Region

    Friend Overrides Function AddNewScenarioEntity(ParentScenario As Scenario) As EntityInScenario
        Return New WellProperties(ParentScenario, Me)
    End Function


#Region "New Sub and variables added below"

#Region "Add new subroutine here if needed to perform basic New setup for object of the class that is called from more than one subroutine"
    ''' <summary>
    ''' A new well starts with a 500 drawdown, the model's currency and first cash flow, and becomes
    ''' its reservoir's active segment.
    ''' </summary>
    Public Sub New(Parent_Node As Node, Parent_Reservoir As Reservoir, NameOfWell As String)
        MyBase.New(Parent_Node.ParentModel, NameOfWell, False)
        ParentNode = Parent_Node
        ParentReservoir = Parent_Reservoir
        MaximumDrawdown = 500
        CurrencyUnit = ParentModel.CurrencyString
        CashFlowName = ParentModel.CashFlows(0)
        ParentReservoir.ActiveWellSegment = Me
        SetUpPropertyValuesForAllScenarios()

    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Lowest total gas-liquid ratio the well must run at: the larger of the TGLR constraint and
    ''' any table TGLR, optionally capped at the TGLR that maximum lift gas can reach.
    ''' </summary>
    Friend ReadOnly Property GasLiftMinimumTGLR(IsAfterIncrement As Boolean) As Double
        Get
            Dim MinimumTGLR As Double
            If Double.IsNaN(ForecastProperties.TGLRConstraint) Then
                MinimumTGLR = 0
            Else
                MinimumTGLR = ForecastProperties.TGLRConstraint
            End If

            ' Table TGLR applies only when the production model controls rates. It comes from the
            ' well's own table, or from the reservoir's table for reservoir-model wells.
            If ForecastProperties.PrimaryControlIsProdModelRates Then
                With ForecastProperties.ProductionModel
                    If .ProductionModelType = ProductionModel.ProductionModelTypes.Table Then
                        If MinimumTGLR < .Table.TableTGLR Then MinimumTGLR = .Table.TableTGLR
                    ElseIf .ProductionModelType = ProductionModel.ProductionModelTypes.Reservoir And
                        ParentReservoir.ForecastProperties.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Table Then
                        If MinimumTGLR < ParentReservoir.ForecastProperties.ProductionModel.Table.TableTGLR Then
                            MinimumTGLR = ParentReservoir.ForecastProperties.ProductionModel.Table.TableTGLR
                        End If
                    End If
                End With
            End If

            ' When TGLR applies only below maximum lift gas, the floor may not exceed the TGLR
            ' reached with full lift gas. Example: gas fraction 0.3, liquid fraction 0.7, fluid
            ' 1000 and maximum lift gas 400 give (0.3 + 0.4) / 0.7 = 1.0.
            If ForecastProperties.TGLRonlyBelowMaxLiftGas And Not Double.IsNaN(MaxFluidRateCD) Then
                Dim TGLRAtMaxLiftGas, LiquidFraction, FluidRate, GasFraction, MaxLiftGas As Double
                If IsAfterIncrement And Not FluidRateVariable Is Nothing And Not FluidRateExpressionAfterIncrements Is Nothing Then
                    LiquidFraction = OFR_AI + WFR_AI
                    GasFraction = PGFR_AI
                    Dim SavedVariableValue As Double = FluidRateVariable(False)
                    ' The variable is set to stand for full potential, 0 in the curtailment form
                    ' and MaxFluidRateCD in the direct form, allowing for any switch of the
                    ' variable. Its value is restored afterwards.
                    If FluidRateVariableIsFluidShutIn <> FluidRateVariable.IsSwitched Then
                        FluidRateVariable.SetValue(0)
                    Else
                        FluidRateVariable.SetValue(MaxFluidRateCD)
                    End If
                    ' Evaluated after increments, so a recipient's received fluids are included.
                    FluidRate = FluidRateExpressionAfterIncrements(True)
                    FluidRateVariable.SetValue(SavedVariableValue)
                Else
                    LiquidFraction = OFR + WFR
                    GasFraction = PGFR
                    FluidRate = MaxFluidRateCD
                End If
                MaxLiftGas = MaxLiftGasRateInCalculations(True)
                If FluidRate > 0 And Not Double.IsNaN(MaxLiftGas) And LiquidFraction > 0 Then
                    TGLRAtMaxLiftGas = (GasFraction + MaxLiftGas / FluidRate) / LiquidFraction
                    If MinimumTGLR > TGLRAtMaxLiftGas Then MinimumTGLR = TGLRAtMaxLiftGas
                End If
            End If

            Return MinimumTGLR
        End Get
    End Property

    ''' <summary>
    ''' Fits a straight line BHP = m*q + c to the inflow curve near the expected operating point,
    ''' then builds the manifold (BHP) and THP expressions from it. Wells that do not calculate
    ''' pressures get neither.
    ''' </summary>
    Friend Sub SetUpPressureExpressions()
        If Not ForecastProperties.IsCalculatingPressures Then
            m_ManifoldPressureLinearExpression = Nothing
            PipelineEndPressureExpression = Nothing
            Exit Sub
        End If

        Dim Rate1, Rate2, Bhp1, Bhp2 As Double
        Dim ReservoirPressure As Double = CurrentLocalReservoirPressure
        Dim TableCalculation As Node.PipelineTable_Calculation
        ' Multi-completion wells linearise around their parent's table.
        If ParentNode.ForecastProperties.IsMultiCompletionWell Then
            TableCalculation = ParentNode.PipelineTableCalculation
        Else
            TableCalculation = PipelineTableCalculation
        End If

        If Not TableCalculation Is Nothing Then
            Bhp1 = TableCalculation.BHP_lm
            Dim BhpStep As Double
            If ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                ' Producers need BHP below reservoir pressure to flow, so 1% below it is used when
                ' the table point lies above.
                If Bhp1 > ReservoirPressure Then Bhp1 = 0.99 * ReservoirPressure
                ' The second point lies 0.1% of reservoir pressure away, in the direction of more
                ' flow.
                BhpStep = -0.001 * ReservoirPressure
            Else
                If Bhp1 < ReservoirPressure Then Bhp1 = 1.01 * ReservoirPressure
                BhpStep = 0.001 * ReservoirPressure
            End If
            ' BHP of 100 or less is raised to 101, so both points stay above 100.
            If Not Bhp1 > 100 Then Bhp1 = 101
            Bhp2 = Bhp1 + BhpStep
            Rate1 = FluidFlowRate(Bhp1)
            Rate2 = FluidFlowRate(Bhp2)
        Else
            ' Without a table, the current solved rate is converted to operating-day,
            ' no-multiplier units. The table linearisation point, then the potential, then 10000
            ' serve as fallbacks.
            Rate2 = (RatesCD.Oil + RatesCD.Water + RatesCD.ProducedGas) * FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier
            If Not PipelineTableCalculation Is Nothing Then
                Dim RateAtLinearisationPoint As Double
                With PipelineTableCalculation
                    RateAtLinearisationPoint = .Oil_lm + .Gas_lm + .Water_lm
                End With
                If RateAtLinearisationPoint > 0 Then Rate2 = RateAtLinearisationPoint
            End If
            If Rate2 <= 0 Then Rate2 = MaxFluidRateCD * FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier
            If Double.IsNaN(Rate2) Then Rate2 = 10000
            Bhp2 = BhpFromFluidRate(Rate2)
            Dim Count As Integer = 0
            ' Halves the rate, at most seven times, until BHP rises above 101. Example: 10000
            ' passes through 5000, 2500 and so on, down to 78.1 at most.
            Do
                If Bhp2 > 101 Then Exit Do
                Rate2 *= 0.5
                Bhp2 = BhpFromFluidRate(Rate2)
                Count += 1
            Loop While Count <= 6
            ' The first point sits at 99% of the second rate, so the slope is a local secant.
            Rate1 = 0.99 * Rate2
            Bhp1 = BhpFromFluidRate(Rate1)
        End If

        ' Example: BHP 2510 at rate 990 and 2500 at rate 1000 give m = -1 and c = 3500.
        BhpLinearisation_m = (Bhp2 - Bhp1) / (Rate2 - Rate1)
        BhpLinearisation_c = Bhp2 - BhpLinearisation_m * Rate2

        If ForecastProperties.IsCalculatingPressures Then
            Dim FlowDirection As Double
            If ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                FlowDirection = 1
            Else
                FlowDirection = -1
            End If

            Dim NodeWithTable As Node
            If ParentNode.ForecastProperties.IsMultiCompletionWell Then
                NodeWithTable = ParentNode
            Else
                NodeWithTable = Me
            End If

            Dim ManifoldPressureBound As Double
            ' The zero-rate BHP (the intercept) is kept no lower than a limiting BHP, taken 50
            ' beyond the manifold bound through the table's THP-to-BHP relation.
            If NodeWithTable.ParentNode.ForecastProperties.IsCalculatingPressures Then
                ManifoldPressureBound = NodeWithTable.ParentNode.MostRecentManifoldPressureForNonZeroRates
                Dim BoundaryPressure As Double = ParentNetwork.ForecastProperties.BoundaryPressure
                ' The bound never lies on the flowing side of the network boundary pressure.
                ' Producers whose parent does not calculate pressures keep a bound of 0.
                If FlowDirection * ManifoldPressureBound < FlowDirection * BoundaryPressure Then ManifoldPressureBound = BoundaryPressure
            ElseIf ParentNetwork.NetworkType <> Network.NetworkTypeList.ftProduction Then
                ' Injectors whose parent does not calculate pressures take an unbounded limit,
                ' which never binds.
                ManifoldPressureBound = Double.MaxValue
            End If

            Dim LimitingBhp As Double
            If Not NodeWithTable.PipelineTableCalculation Is Nothing Then
                With NodeWithTable.PipelineTableCalculation
                    Dim Thp As Double = .THP_lm
                    If FlowDirection * Thp < FlowDirection * ManifoldPressureBound Then Thp = ManifoldPressureBound
                    Dim ShiftedThp As Double = Thp + FlowDirection * 50
                    LimitingBhp = .BhpConstant + .dBhp_dThp * ShiftedThp
                End With
            Else
                LimitingBhp = ManifoldPressureBound + FlowDirection * 50
            End If

            If FlowDirection * BhpLinearisation_c < FlowDirection * LimitingBhp Then
                BhpLinearisation_c = LimitingBhp
                ' The line is re-pivoted through the second point to meet the new intercept.
                ' Example: BHP 2500 at rate 1000 with a limit of 2800 gives m = -0.3.
                BhpLinearisation_m = (Bhp2 - BhpLinearisation_c) / Rate2
            End If
        End If

        m_ManifoldPressureLinearExpression = New LinearExpression(Name & " pressure at manifold (BHP)")
        With m_ManifoldPressureLinearExpression
            .Constant_Set(BhpLinearisation_c)
            ' The linearisation works in operating-day, no-multiplier units, and this factor
            ' converts the calendar-day fluid expression into them.
            .AddLinearExpression(BhpLinearisation_m * FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier, FluidRateExpressionAfterIncrements)
        End With

        ' THP comes from inverting BHP = BhpConstant + dBhp_dThp*THP + phase and lift gas terms,
        ' giving THP = (BHP - terms - BhpConstant) / dBhp_dThp.
        PipelineEndPressureExpression = New LinearExpression(Name & " THP")
        With PipelineEndPressureExpression
            .AddLinearExpression(1, ManifoldPressureLinearExpression)
            .AddLinearExpression(-1, OilTermForManifoldExpression)
            .AddLinearExpression(-1, WaterTermForManifoldExpression)
            .AddLinearExpression(-1, GasTermForManifoldExpression)
            If Not PipelineTableCalculation Is Nothing Then
                For N As Integer = 0 To ForecastProperties.NumberOfGasLiftAllocationVariables - 1
                    .AddVariable(-PipelineTableCalculation(N) * FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier, GasLiftAllocationVariables(N))
                Next
            End If
            .Constant_NeumaierDouble += -BhpConstant
            Dim Multiplier As Double = 1 / dBhp_dThp
            .ApplyMultiplierToCoefficients(NeumaierDouble.FromDouble(Multiplier))
            .Constant_NeumaierDouble *= Multiplier
        End With
    End Sub

    Protected Overrides Sub SetUpPressureConstraints_EntitySpecific()
    End Sub

    ''' <summary>
    ''' Manifold pressure is read back from the exact inflow curve at the solved rate, not from the
    ''' linearisation.
    ''' </summary>
    Public Overrides Sub ReadSolutionValuesFromVariablesAndExpressions()
        MyBase.ReadSolutionValuesFromVariablesAndExpressions()
        If ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
            RatesCD.Voidage = RateExpressions.Voidage(True)
            RatesCD.Condensate = RateExpressions.Condensate(True)
            RatesCD.SolutionGas = RateExpressions.SolutionGas(True)
        Else
            RatesCD.Replacement = RateExpressions.Replacement(True)
        End If

        Dim FluidRate As Double = 0
        If Not FluidRateExpressionAfterIncrements Is Nothing Then
            FluidRate = FluidRateExpressionAfterIncrements(False)
        End If
        ManifoldPressure = BhpFromFluidRate(FluidRate * FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier)
    End Sub

    Protected Overrides ReadOnly Property GasTermForManifoldExpression As LinearExpression
        Get
            Return New LinearExpression(Name & " gas term for manifold", dBhp_dGas * PGFR_AI * FactorToConvertRatesFromCalDayWithMultiplierToOpDayWithoutMultiplier, FluidRateExpressionAfterIncrements)
        End Get
    End Property

    Friend Overrides Sub SetAllRateTermsToNothing()
        MyBase.SetAllRateTermsToNothing()
        ProfileIncrements.Clear()
        If Not RateCdFromIncrementExpressions Is Nothing Then
            RateCdFromIncrementExpressions.Delete()
            RateCdFromIncrementExpressions = Nothing
        End If
        UptimeForIncrementalWell_Expression = Nothing
        m_FluidRateExpressionBeforeIncrements = Nothing
        m_FluidRateExpressionAfterIncrements = Nothing
        m_FluidRateVariable = Nothing
    End Sub

    ''' <summary>
    ''' Builds the post-increment fluid expression and fractions. A recipient's fluids include the
    ''' increments it receives, so its fractions are measured again, while other wells reuse the
    ''' pre-increment ones.
    ''' </summary>
    Friend Sub SetupFluidRateExpressionsAndFluidFractionsAfterIncrements()
        If IsRecipientOfIncrementalProfile Then
            m_FluidRateExpressionAfterIncrements = New LinearExpression(Name & " fluid rate after increments")
            m_FluidRateExpressionAfterIncrements.AddLinearExpression(1, RateExpressions.Oil)
            m_FluidRateExpressionAfterIncrements.AddLinearExpression(1, RateExpressions.ProdGas)
            m_FluidRateExpressionAfterIncrements.AddLinearExpression(1, RateExpressions.Water)

            ' The fractions are sampled with the variable at half of potential, or at 1 when
            ' unconstrained, and the variable is restored afterwards.
            Dim SavedVariableValue As Double = FluidRateVariable(False)
            If Not Double.IsNaN(MaxFluidRateCD) Then
                FluidRateVariable.SetValue(0.5 * MaxFluidRateCD)
            Else
                FluidRateVariable.SetValue(1)
            End If
            Dim OilRate As Double = RateExpressions.Oil(False)
            Dim WaterRate As Double = RateExpressions.Water(False)
            Dim GasRate As Double = RateExpressions.ProdGas(False)
            FluidRateVariable.SetValue(SavedVariableValue)

            Dim TotalRate As Double = OilRate + WaterRate + GasRate
            If TotalRate > 0 Then
                m_OFR_AI = OilRate / TotalRate
                m_WFR_AI = WaterRate / TotalRate
                m_PGFR_AI = GasRate / TotalRate
                Exit Sub
            End If
            ' A non-positive sampled total falls back to a fixed 0.5 / 0.25 / 0.25 split.
            m_OFR_AI = 0.5
            m_WFR_AI = 0.25
            m_PGFR_AI = 0.25
            Exit Sub
        End If

        ' Non-recipients share the same expression object for both stages.
        m_FluidRateExpressionAfterIncrements = m_FluidRateExpressionBeforeIncrements
        m_OFR_AI = m_OFR
        m_PGFR_AI = m_PGFR
        m_WFR_AI = m_WFR
    End Sub

    ''' <summary>
    ''' Spreads this incremental profile's rates over its recipient wells, as terms proportional to
    ''' each recipient's fluid rate. It needs a finite MaxFluidRateCD on this well and on every
    ''' producible recipient.
    ''' </summary>
    Friend Sub SetUpIncrementalProfileTerms()
        If Double.IsNaN(MaxFluidRateCD) Then Throw New ApplicationException(Name & " - Incremental wells need to have a constraint on their production/injection.")

        ' Rate expressions are rebuilt before the status check, so a disabled profile still starts
        ' each step with empty increment sets.
        SetUpRateExpressions()

        If ForecastProperties.Status <> NodeStates.Enabled Then Exit Sub

        Dim OilIncrement As Double = MaxFluidRateCD * OFR
        Dim ProdGasIncrement As Double = MaxFluidRateCD * PGFR
        Dim WaterIncrement As Double = MaxFluidRateCD * WFR
        Dim CondensateIncrement As Double = MaxFluidRateCD * CFR
        Dim SolGasIncrement As Double = MaxFluidRateCD * SGFR
        Dim VoidageIncrement As Double = MaxFluidRateCD * VorRFR
        Dim RecipientWells As List(Of Well) = GetIncrementRecipientWells()

        ' Recipients are weighted by their potential in the phases this profile carries. With no
        ' usable fractions, all phases weigh the same.
        Dim OilWeight, GasWeight, WaterWeight As Double
        If OFR + WFR + PGFR = 0 Or Double.IsNaN(OFR + WFR + PGFR) Then
            OilWeight = 1
            GasWeight = 1
            WaterWeight = 1
        Else
            OilWeight = Math.Abs(OFR)
            GasWeight = Math.Abs(PGFR)
            WaterWeight = Math.Abs(WFR)
        End If

        Dim TotalWeightedRate As Double = 0
        For Each RecipientWell As Well In RecipientWells
            If RecipientWell.IsProducible Then
                If Double.IsNaN(RecipientWell.MaxFluidRateCD) Then Throw New ApplicationException(RecipientWell.Name & " - recipients of incremental profiles need to have a constraint on their production/injection.")
                If RecipientWell.MaxFluidRateCD > 0 Then
                    Dim NewIncrement As New ProfileIncrement(Me, RecipientWell)
                    ' Example: a profile with OFR 0.5, PGFR 0.5 and WFR 0. Recipient A at 1000
                    ' with OFR 0.4 and PGFR 0.4 scores 400, recipient B at 500 with OFR 0.2 and
                    ' PGFR 0.6 scores 200, so A takes 2/3 and B takes 1/3.
                    NewIncrement.WeightedPreIncrementPhysicalFluidProductionRate = RecipientWell.MaxFluidRateCD * (OilWeight * RecipientWell.OFR + GasWeight * RecipientWell.PGFR + WaterWeight * RecipientWell.WFR)
                    TotalWeightedRate += NewIncrement.WeightedPreIncrementPhysicalFluidProductionRate
                End If
            End If
        Next

        ' When no recipient carries any weight, no increment is applied this step.
        If Not TotalWeightedRate > 0 Then Exit Sub

        Dim ExcessFraction As Double = 0
        Dim SpareFraction As Double = 0
        For Each Increment As ProfileIncrement In ProfileIncrements
            Increment.FractionOfSource = Increment.WeightedPreIncrementPhysicalFluidProductionRate / TotalWeightedRate
            Increment.FractionLimit = 1
            With Increment.ReceivingPhysicalWell
                ' Negative increments are limited so that, on each recipient, all negative
                ' increments together take no more than 90% of that phase's rate.
                If OilIncrement < 0 Then
                    Dim RecipientRate As Double = .OFR * .MaxFluidRateCD
                    Dim OtherIncrements As Double = 0
                    For Each OtherIncrement As ProfileIncrement In .ProfileIncrements
                        If Not OtherIncrement Is Increment Then OtherIncrements += OtherIncrement.OilRateIncrementBound
                    Next
                    ' Example: recipient oil 1000, other increments totalling -200 and this
                    ' increment -1000 give -(900 - 200) / -1000 = 0.7.
                    Dim FractionLimit As Double = -(0.9 * RecipientRate + OtherIncrements) / OilIncrement
                    If Increment.FractionLimit > FractionLimit Then Increment.FractionLimit = FractionLimit
                End If
                If ProdGasIncrement < 0 Then
                    Dim RecipientRate As Double = .PGFR * .MaxFluidRateCD
                    Dim OtherIncrements As Double = 0
                    For Each OtherIncrement As ProfileIncrement In .ProfileIncrements
                        If Not OtherIncrement Is Increment Then OtherIncrements += OtherIncrement.ProdGasRateIncrementBound
                    Next
                    Dim FractionLimit As Double = -(0.9 * RecipientRate + OtherIncrements) / ProdGasIncrement
                    If Increment.FractionLimit > FractionLimit Then Increment.FractionLimit = FractionLimit
                End If
                If WaterIncrement < 0 Then
                    Dim RecipientRate As Double = .WFR * .MaxFluidRateCD
                    Dim OtherIncrements As Double = 0
                    For Each OtherIncrement As ProfileIncrement In .ProfileIncrements
                        If Not OtherIncrement Is Increment Then OtherIncrements += OtherIncrement.WaterRateIncrementBound
                    Next
                    Dim FractionLimit As Double = -(0.9 * RecipientRate + OtherIncrements) / WaterIncrement
                    If Increment.FractionLimit > FractionLimit Then Increment.FractionLimit = FractionLimit
                End If
            End With

            ' NaN or negative limits become 0.
            If Not Increment.FractionLimit >= 0 Then Increment.FractionLimit = 0
            If Increment.FractionLimit < Increment.FractionOfSource Then
                ExcessFraction += Increment.FractionOfSource - Increment.FractionLimit
                Increment.FractionOfSource = Increment.FractionLimit
            Else
                SpareFraction += Increment.FractionLimit - Increment.FractionOfSource
            End If
        Next

        If ExcessFraction > 0 And SpareFraction > 0 Then
            ' Share cut from limited recipients is spread over the others in proportion to their
            ' headroom, never more than filling it. Example: an excess of 0.1 over a headroom of
            ' 0.4 gives each one 25% of its own headroom.
            Dim Redistribution As Double = ExcessFraction / SpareFraction
            If Redistribution > 1 Then Redistribution = 1
            For Each Increment As ProfileIncrement In ProfileIncrements
                If Increment.FractionOfSource < Increment.FractionLimit Then
                    Increment.FractionOfSource += Redistribution * (Increment.FractionLimit - Increment.FractionOfSource)
                End If
            Next
        End If

        For Each Increment As ProfileIncrement In ProfileIncrements
            Increment.OilRateIncrementBound = Increment.FractionOfSource * OilIncrement
            Increment.ProdGasRateIncrementBound = Increment.FractionOfSource * ProdGasIncrement
            Increment.WaterRateIncrementBound = Increment.FractionOfSource * WaterIncrement
            Increment.CondensateRateIncrementBound = Increment.FractionOfSource * CondensateIncrement
            Increment.SolGasRateIncrementBound = Increment.FractionOfSource * SolGasIncrement
            Increment.VoidageRateIncrementBound = Increment.FractionOfSource * VoidageIncrement

            Dim Coefficient As Double
            Dim IncrementExpression As LinearExpression
            With Increment.ReceivingPhysicalWell
                Dim RecipientMaxRate As Double = .MaxFluidRateCD
                If RecipientMaxRate > 0 Then
                    .m_IsRecipientOfIncrementalProfile = True
                    Select Case ParentNetwork.NetworkType
                        Case Network.NetworkTypeList.ftProduction
                            ' Each coefficient is the bound per unit of recipient potential, so
                            ' the increment scales with the recipient's actual fluid rate.
                            ' Example: a bound of 200 on a potential of 1000 adds 0.2 times the
                            ' recipient's fluid.
                            Coefficient = Increment.OilRateIncrementBound / RecipientMaxRate
                            .RateExpressions.Oil.AddLinearExpression(Coefficient, .FluidRateExpressionBeforeIncrements)
                            IncrementExpression = New LinearExpression(Name & " oil incremental", Coefficient, .FluidRateExpressionBeforeIncrements)
                            ' The same expression goes into the recipient's increment set and into
                            ' this profile's, so both report the same increment.
                            .RateCdFromIncrementExpressions.Oil.AddLinearExpression(1, IncrementExpression)
                            RateCdFromIncrementExpressions.Oil.AddLinearExpression(1, IncrementExpression)

                            Coefficient = Increment.CondensateRateIncrementBound / RecipientMaxRate
                            .RateExpressions.Condensate.AddLinearExpression(Coefficient, .FluidRateExpressionBeforeIncrements)
                            IncrementExpression = New LinearExpression(Name & " condensate incremental", Coefficient, .FluidRateExpressionBeforeIncrements)
                            .RateCdFromIncrementExpressions.Condensate.AddLinearExpression(1, IncrementExpression)
                            RateCdFromIncrementExpressions.Condensate.AddLinearExpression(1, IncrementExpression)

                            Coefficient = Increment.ProdGasRateIncrementBound / RecipientMaxRate
                            .RateExpressions.ProdGas.AddLinearExpression(Coefficient, .FluidRateExpressionBeforeIncrements)
                            .RateExpressions.TotalGas.AddLinearExpression(Coefficient, .FluidRateExpressionBeforeIncrements)
                            IncrementExpression = New LinearExpression(Name & " prod gas incremental", Coefficient, .FluidRateExpressionBeforeIncrements)
                            .RateCdFromIncrementExpressions.ProdGas.AddLinearExpression(1, IncrementExpression)
                            RateCdFromIncrementExpressions.ProdGas.AddLinearExpression(1, IncrementExpression)

                            Coefficient = Increment.SolGasRateIncrementBound / RecipientMaxRate
                            .RateExpressions.SolutionGas.AddLinearExpression(Coefficient, .FluidRateExpressionBeforeIncrements)
                            IncrementExpression = New LinearExpression(Name & " solution gas incremental", Coefficient, .FluidRateExpressionBeforeIncrements)
                            .RateCdFromIncrementExpressions.SolutionGas.AddLinearExpression(1, IncrementExpression)
                            RateCdFromIncrementExpressions.SolutionGas.AddLinearExpression(1, IncrementExpression)

                            Coefficient = Increment.VoidageRateIncrementBound / RecipientMaxRate
                            .RateExpressions.Voidage.AddLinearExpression(Coefficient, .FluidRateExpressionBeforeIncrements)
                            IncrementExpression = New LinearExpression(Name & " voidage incremental", Coefficient, .FluidRateExpressionBeforeIncrements)
                            .RateCdFromIncrementExpressions.Voidage.AddLinearExpression(1, IncrementExpression)
                            RateCdFromIncrementExpressions.Voidage.AddLinearExpression(1, IncrementExpression)

                            Coefficient = Increment.WaterRateIncrementBound / RecipientMaxRate
                            .RateExpressions.Water.AddLinearExpression(Coefficient, .FluidRateExpressionBeforeIncrements)
                            IncrementExpression = New LinearExpression(Name & " water incremental", Coefficient, .FluidRateExpressionBeforeIncrements)
                            .RateCdFromIncrementExpressions.Water.AddLinearExpression(1, IncrementExpression)
                            RateCdFromIncrementExpressions.Water.AddLinearExpression(1, IncrementExpression)

                            Dim UdfIncrement As Double
                            With ForecastProperties
                                ' The increment's UDF uses this profile's UDF weights, not the
                                ' recipient's.
                                UdfIncrement = .UdfOilWeight * Increment.OilRateIncrementBound + .UdfProdGasWeight * Increment.ProdGasRateIncrementBound + .UdfWaterWeight * Increment.WaterRateIncrementBound
                            End With
                            Coefficient = UdfIncrement / RecipientMaxRate
                            .RateExpressions.UserDefinedFluid.AddLinearExpression(Coefficient, .FluidRateExpressionBeforeIncrements)
                            IncrementExpression = New LinearExpression(Name & " udf incremental", Coefficient, .FluidRateExpressionBeforeIncrements)
                            .RateCdFromIncrementExpressions.UserDefinedFluid.AddLinearExpression(1, IncrementExpression)
                            RateCdFromIncrementExpressions.UserDefinedFluid.AddLinearExpression(1, IncrementExpression)

                        Case Network.NetworkTypeList.ftWaterInjection
                            Coefficient = Increment.WaterRateIncrementBound / RecipientMaxRate
                            .RateExpressions.InjectionWater.AddLinearExpression(Coefficient, .FluidRateExpressionBeforeIncrements)
                            IncrementExpression = New LinearExpression(Name & "injection water incremental", Coefficient, .FluidRateExpressionBeforeIncrements)
                            .RateCdFromIncrementExpressions.InjectionWater.AddLinearExpression(1, IncrementExpression)
                            RateCdFromIncrementExpressions.InjectionWater.AddLinearExpression(1, IncrementExpression)

                        Case Network.NetworkTypeList.ftGasInjection
                            Coefficient = Increment.ProdGasRateIncrementBound / RecipientMaxRate
                            .RateExpressions.InjectionGas.AddLinearExpression(Coefficient, .FluidRateExpressionBeforeIncrements)
                            IncrementExpression = New LinearExpression(Name & " injection gas incremental", Coefficient, .FluidRateExpressionBeforeIncrements)
                            .RateCdFromIncrementExpressions.InjectionGas.AddLinearExpression(1, IncrementExpression)
                            RateCdFromIncrementExpressions.InjectionGas.AddLinearExpression(1, IncrementExpression)
                    End Select
                    ' At full recipient potential these terms add up to this profile's uptime
                    ' times the total of the shares.
                    UptimeForIncrementalWell_Expression.AddLinearExpression(ForecastProperties.Uptime * Increment.FractionOfSource / RecipientMaxRate, .FluidRateExpressionBeforeIncrements)
                End If
            End With
        Next
    End Sub

    Friend Overrides Sub ReadSolutionValuesThatAreNotVariablesOrExpressions()
        SolutionValuesThatAreNotExpressionsHaveBeenReadFlag = True
    End Sub

    ''' <summary>
    ''' Bounds the fluid variable by potential. In the curtailment form the same bound keeps the
    ''' fluid rate from going negative.
    ''' </summary>
    Friend Overrides Sub SetUpRateConstraints()
        If Not Double.IsNaN(MaxFluidRateCD) Then FluidRateVariable.ApplyConstraintOnMaximumValue(MaxFluidRateCD)

        If ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
            Dim MaxLiftGas As Double = MaxLiftGasRateInCalculations(False)
            If Not Double.IsNaN(MaxLiftGas) Or ForecastProperties.IsCalculatingPressures Then
                Dim TotalLiftGas As Double
                If Not Double.IsNaN(MaxLiftGas) Then
                    TotalLiftGas = MaxLiftGas
                Else
                    ' With no lift gas limit but pressures being calculated, a cap of 5000 times
                    ' the rate multiplier is used.
                    TotalLiftGas = 5000 * RateMultiplierInCurrentTimeStep
                End If
                ' The cap is split evenly over the allocation variables.
                Dim LiftGasPerVariable As Double = TotalLiftGas / ForecastProperties.NumberOfGasLiftAllocationVariables
                For Each AllocVar As Variable In GasLiftAllocationVariables
                    AllocVar.ApplyConstraintOnMaximumValue(LiftGasPerVariable)
                Next
            End If

            Dim MinimumTGLR As Double = GasLiftMinimumTGLR(True)
            ' A TGLR constraint is needed only when formation gas on its own falls short of the
            ' floor.
            If OFR_AI + WFR_AI > 0 AndAlso MinimumTGLR > PGFR_AI / (OFR_AI + WFR_AI) Then
                ' Example: TGLR 1.0, liquid fraction 0.7 and gas fraction 0.3 require lift gas of
                ' at least 0.4 times the fluid rate.
                Dim LiftGasFraction As Double = MinimumTGLR * (OFR_AI + WFR_AI) - PGFR_AI
                Dim TglrConstraint As New Constraint(Me)
                With TglrConstraint
                    .Name = Name & " minimum TGLR"
                    .ConstraintType = Constraint.ConstraintTypes.MoreThanOrEquals
                    .ValueofConstraint = 0
                    For Each AllocVar As Variable In GasLiftAllocationVariables
                        .ConstraintFunction.AddVariable(1, AllocVar)
                    Next
                    .IsForReportingShadowPrices = False
                    .ConstraintFunction.AddLinearExpression(-LiftGasFraction, FluidRateExpressionAfterIncrements)
                End With
                ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(TglrConstraint)
            End If
        End If

        If Not (Double.IsNaN(MaxTotalGasRateInCalculations) Or ParentNetwork.NetworkType = Network.NetworkTypeList.ftWaterInjection) Then
            Dim TotalGasConstraint As New Constraint(Me)
            With TotalGasConstraint
                .Name = Name & " max total gas rate"
                .ConstraintType = Constraint.ConstraintTypes.LessThanOrEquals
                .ValueofConstraint = MaxTotalGasRateInCalculations
                ' For producers, total gas is produced gas plus lift gas; for gas injectors it is
                ' the injected gas.
                If ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                    .ConstraintFunction.AddLinearExpression(1, RateExpressions.ProdGas)
                    For Each AllocVar As Variable In GasLiftAllocationVariables
                        .ConstraintFunction.AddVariable(1, AllocVar)
                    Next
                Else
                    .ConstraintFunction.AddLinearExpression(1, RateExpressions.InjectionGas)
                End If
            End With
            ParentModel.MeAsForecastRun.FlowAndPressureCalculation.AddConstraint(TotalGasConstraint)
        End If
    End Sub

    Public ReadOnly Property MaxFluidRateCD As Double
        Get
            Return m_MaxFluidRateCD
        End Get
    End Property

    Public ReadOnly Property MaxFluidRateIsNonZero As Boolean
        Get
            ' NaN (unconstrained) counts as non-zero.
            If m_MaxFluidRateCD > 0 Or Double.IsNaN(m_MaxFluidRateCD) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property


#Region "Pressures calculations"

    ''' <summary>
    ''' Loads the well's settings from one database row. A missing parent node or reservoir is
    ''' logged as an input error rather than thrown, and the well keeps its earlier link.
    ''' </summary>
    Friend Overrides Sub ReadPropertiesFromRecordSet(RS As FutureRecordSet, RunID As String, DatabaseToRead As FUTUREDatabase)

        Name = RemoveDBNullsFromString(RS.Fields("Well").Value, "")
        Id = RemoveDBNullsFromIdString(RS.Fields("Id").Value)
        Dim ThisWellsParentNode As Node = ParentModel.NodeFoundFromName(RemoveDBNullsFromString(RS.Fields("Parent").Value, ""), False, False)
        ReportFlowPressureRelationFlag = RemoveDBNullsFromBoolean(RS.Fields("ReportFlowPressureRelation").Value, False)
        OmitFromImpactReport = RemoveDBNullsFromBoolean(RS.Fields("OmitFromImpactReport").Value, False)
        InStochasticReserves = RemoveDBNullsFromBoolean(RS.Fields("InStochasticReserves").Value, True)
        InStochasticRates = RemoveDBNullsFromBoolean(RS.Fields("InStochasticRates").Value, True)
        If Not ThisWellsParentNode Is Nothing Then
            ParentNode = ThisWellsParentNode
        Else
            With New LogEntry
                .AboutEntity = Me
                .EntryType = LogEntry.EntryTypes.Input_Error
                .TextOfEntry = "Parent node '" & RemoveDBNullsFromString(RS.Fields("Parent").Value, "") & "' cannot be found. "
                .WriteAndClear()
            End With
        End If

        Dim ThisWellsReservoir As Reservoir = ParentModel.ReservoirFoundFromName(RemoveDBNullsFromString(RS.Fields("Reservoir").Value, ""), False)
        If Not ThisWellsReservoir Is Nothing Then
            ParentReservoir = ThisWellsReservoir

        Else
            With New LogEntry
                .AboutEntity = Me
                .EntryType = LogEntry.EntryTypes.Input_Error
                .TextOfEntry = "Reservoir '" & RemoveDBNullsFromString(RS.Fields("Reservoir").Value, "") & "' cannot be found. "
                .WriteAndClear()
            End With
        End If
        m_NodeStatusReadFromDatabase = RemoveDBNullsFromString(RS.Fields("Enabled").Value, "")

        ' Assigning the flag through the property runs its setter, which zeroes lift gas and
        ' operating-day cums when the flag is False.
        ReadCumsAtPredStartFromHistFlag = RemoveDBNullsFromBoolean(RS.Fields("ReadCumsAtPredStartFromHist").Value, False)

        DateHistCumsHaveBeenReadFor = RemoveDBNullsFromDate(RS.Fields("DateHistCumsHaveBeenReadFor").Value, #1/1/1900#)
        DateHistCumsHaveBeenReadOn = RemoveDBNullsFromDate(RS.Fields("DateHistCumsHaveBeenReadOn").Value, #1/1/1900#)
        DateHistCumsActuallyAvailable = RemoveDBNullsFromDate(RS.Fields("DateHistCumsActuallyAvailable").Value, #1/1/1900#)
        IdOfSpectrefromWhichHistCumsRead = RemoveDBNullsFromString(RS.Fields("DBfromWhichHistCumsRead").Value, "")
        NameForWhichHistCumsRead = Name

        CumulativeOil(0) = RemoveDBNulls(RS.Fields("CumOilAtPredictionStart").Value, 0.0)
        CumulativeWater(0) = RemoveDBNulls(RS.Fields("CumWaterAtPredictionStart").Value, 0.0)
        CumulativeGasInj(0) = RemoveDBNulls(RS.Fields("CumInjGasAtPredictionStart").Value, 0.0)
        CumulativeWaterInj(0) = RemoveDBNulls(RS.Fields("CumInjWaterAtPredictionStart").Value, 0.0)
        ' Lift gas and operating-day cums are read from the row only when history reading is on.
        ' Otherwise the zeros set by the setter stay.
        If ReadCumsAtPredStartFromHistFlag Then
            ResultsProfile.LiftGas.Cumulative(0) = RemoveDBNulls(RS.Fields("CumLiftGasAtPredictionStart").Value, 0.0)
            ResultsProfile.CumulativeOperatingDays(0) = RemoveDBNulls(RS.Fields("CumOperatingDaysAtPredStart").Value, 0.0)
        End If

        ResultsProfile.TotalGas.Cumulative(0) = RemoveDBNulls(RS.Fields("CumGasAtPredictionStart").Value, 0.0)
        ' Rows without a produced gas value fall back to total gas less lift gas.
        ResultsProfile.ProdGas.Cumulative(0) = RemoveDBNulls(RS.Fields("CumProdGasAtPredictionStart").Value, CumTotalGasAtPredStart - CumulativeLiftGas(0))
        SetDateOfFirstHistoricals(RemoveDBNullsFromDate(RS.Fields("DateOnProduction").Value, Date.MaxValue))
        '6/2/2018 - moved here - otherwise reading cumulatives was applying to the current value of X_start which had not been defined
        If ReadCumsAtPredStartFromHistFlag Then
            ReadCumsAtPredStartFromHistIfNecessary()
        End If

        Dim ProfileType As String
        ' The legacy IncrementalProfile flag supplies the default when the ProfileType column is
        ' empty.
        If RemoveDBNullsFromBoolean(RS.Fields("IncrementalProfile").Value, False) Then
            ProfileType = "Increment"
        Else
            ProfileType = "Simple"
        End If
        ' Enum.TryParse leaves the enum's default (Simple, or Reservoir below) when the name is
        ' not recognised.
        [Enum].TryParse(Of ProfileTypes)(RemoveDBNullsFromString(RS.Fields("ProfileType").Value, ProfileType), m_ProfileType)
        Dim WellIncRecipient As String = RemoveDBNullsFromString(RS.Fields("IncrementRecipient").Value, "Reservoir")
        [Enum].TryParse(Of IncrementRecipients)(WellIncRecipient, IncrementRecipient)

        If IncrementRecipient = IncrementRecipients.IndividualWell Then
            NameOfSingleWellForIncAcc = RemoveDBNullsFromString(RS.Fields("SingleWellForIncAcc").Value, "")
        End If

        ReadApprovalInfoFromRecordSet(RS)

        Project = ParentModel.ProjectFoundFromName(RemoveDBNullsFromString(RS.Fields("Project").Value, ""), False)
        ProjectGroupOverriding = ParentModel.ProjectGroupFoundFromName(RemoveDBNullsFromString(RS.Fields("ProjectGroupOverriding").Value, ""), False)
        ActivityGroup = ParentModel.ActivityGroupFoundFromName(RemoveDBNullsFromString(RS.Fields("ActivityGroup").Value, ""), False)

        CurrencyUnit = RemoveDBNullsFromString(RS.Fields("CurrencyUnit").Value, ParentModel.CurrencyString)
        CashFlowName = RemoveDBNullsFromString(RS.Fields("CashFlow").Value, ParentModel.CashFlows(0))

        Remarks = New Text.StringBuilder(RemoveDBNullsFromString(RS.Fields("Remarks").Value, ""))
    End Sub

    ''' <summary>
    ''' Writes reservoir flow-pressure pairs from zero up to a maximum rate in 40 equal steps, plus
    ''' a linearised copy unless the inflow is gas-only linear. Returns the number of pairs written.
    ''' </summary>
    Protected Overrides Function WriteManifoldOrReservoirFlowPressureRelation(FprInsertString As SqlInsertion) As Integer
        FprInsertString.ChangeValue("FlowType", FprFlowType.Reservoir.ToString)


        Dim NumberOfPairs As Integer

        Dim LinearisedFprRequired As Boolean = True
        If ForecastProperties.InflowEquation = WellProperties.InflowEquationTypes.GasPseudoPressure Then
            FprInsertString.ChangeValue("CalculationType", "GasPseudoPressure")
        ElseIf ForecastProperties.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.GasOnly Then
            FprInsertString.ChangeValue("CalculationType", "LinearPI")
            LinearisedFprRequired = False
        Else
            FprInsertString.ChangeValue("CalculationType", "Vogel")
        End If
        FprInsertString.ChangeValue("BoundaryPressure", Nothing)
        FprInsertString.ChangeValue("LiftGasPerOpDay", Nothing)

        Dim FluidRateCd As Double
        'Decide the maximum rate
        If MaxFluidRateCD > 0 Then
            ' Potential is converted to a per-operating-day rate. Example: 900 at uptime 0.9 gives
            ' 1000, in steps of 25.
            FluidRateCd = MaxFluidRateCD / ForecastProperties.Uptime
        Else
            ' Without a potential, four times the current rate is used, and 50000 if that is zero.
            FluidRateCd = 4 * (RatesCD.Oil + RatesCD.Water + RatesCD.ProducedGas) / ForecastProperties.Uptime
        End If
        If FluidRateCd <= 0 Then FluidRateCd = 50000

        Dim P As Integer
        Dim LocalMaxP As Integer = 40

        Dim Pressures(LocalMaxP) As Double
        Dim PressuresL(LocalMaxP) As Double
        Dim Bhps(LocalMaxP) As Double
        Dim BhpsL(LocalMaxP) As Double
        Dim OilRates(LocalMaxP) As Double
        Dim WaterRates(LocalMaxP) As Double
        Dim GasRates(LocalMaxP) As Double
        Dim ReverseRates(LocalMaxP) As Double

        For P = 0 To LocalMaxP
            Dim FluidRate As Double = FluidRateCd * P / 40

            ' The BHP functions take rates without multiplier, so the multiplier is divided out.
            Pressures(P) = BhpFromFluidRate(FluidRate / RateMultiplierInCurrentTimeStep)

            OilRates(P) = OFR * FluidRate
            GasRates(P) = PGFR * FluidRate
            WaterRates(P) = WFR * FluidRate

            ' linearised values
            If LinearisedFprRequired Then
                PressuresL(P) = BhpFromFluidRate_Linearisation(FluidRate / RateMultiplierInCurrentTimeStep)
            End If

            ' The table stops at the first point whose BHP reaches 100, and all arrays are trimmed
            ' to that length.
            If Pressures(P) <= 100.0001 Then
                LocalMaxP = P
                ReDim Preserve Pressures(LocalMaxP)
                ReDim Preserve Bhps(LocalMaxP)
                ReDim Preserve PressuresL(LocalMaxP)
                ReDim Preserve BhpsL(LocalMaxP)
                ReDim Preserve OilRates(LocalMaxP)
                ReDim Preserve GasRates(LocalMaxP)
                ReDim Preserve WaterRates(LocalMaxP)
                ReDim Preserve ReverseRates(LocalMaxP)
                Exit For
            End If
        Next
        NumberOfPairs = LocalMaxP + 1

        FprInsertString.ChangeValue("JunctionPressure", ConvertDoubleArrayToByteArray(Pressures, False))
        FprInsertString.ChangeValue("OilPerOpDay", ConvertDoubleArrayToByteArray(OilRates, False))
        FprInsertString.ChangeValue("TotalGasPerOpDay", ConvertDoubleArrayToByteArray(GasRates, False))
        FprInsertString.ChangeValue("WaterPerOpDay", ConvertDoubleArrayToByteArray(WaterRates, False))

        FprInsertString.SubmitCurrentValuesToGroup()
        ' The linearised set reuses the rate columns already written and replaces only the
        ' calculation type and the pressures.
        If LinearisedFprRequired Then
            NumberOfPairs *= 2
            FprInsertString.ChangeValue("CalculationType", "Linear")
            FprInsertString.ChangeValue("JunctionPressure", ConvertDoubleArrayToByteArray(PressuresL, False))
            FprInsertString.SubmitCurrentValuesToGroup()
        End If
        Return NumberOfPairs
    End Function

    ''' <summary>
    ''' For well-level computations historicals are by-well or there is no node level at all.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function GetWeightedNodesForHistoricals() As WeightedSet(Of Node)
        Dim WeightedNodesForHistoricals As New WeightedSet(Of Node)
        Dim NodeWeight As New ItemWeightPair(Of Node)(Me)
        WeightedNodesForHistoricals.Add(NodeWeight)
        Return WeightedNodesForHistoricals
    End Function


    ''' <summary>
    ''' Column names here must match those in GetSqlInsertion and ReadPropertiesFromRecordSet.
    ''' </summary>
    Protected Overrides Sub WritePropertiesToSqlInsertion(SharedSqlInsertion As SqlInsertion)

        With SharedSqlInsertion
            .ChangeValue("Well", Name)
            .ChangeValue("Id", Id)
            .ChangeValue("ReportFlowPressureRelation", ReportFlowPressureRelationFlag)
            .ChangeValue("OmitFromImpactReport", OmitFromImpactReport)
            .ChangeValue("Reservoir", ParentReservoir.Name)
            .ChangeValue("Network", ParentNetwork.Name)
            .ChangeValue("Parent", ParentNode.Name)

            .ChangeValue("InStochasticReserves", InStochasticReserves)
            .ChangeValue("InStochasticRates", InStochasticRates)

            ' ProfileType is written through its getter, so an Increment well with history before
            ' start is saved as Simple.
            .ChangeValue("ProfileType", ProfileType.ToString)
            .ChangeValue("IncrementRecipient", IncrementRecipient.ToString)

            If IncrementRecipient = IncrementRecipients.IndividualWell Then
                .ChangeValue("SingleWellForIncAcc", NameOfSingleWellForIncAcc)
            Else
                .ChangeValue("SingleWellForIncAcc", Nothing)
            End If


            .ChangeValue("ReadCumsAtPredStartFromHist", ReadCumsAtPredStartFromHistFlag)

            .ChangeValue("CumOilAtPredictionStart", CumOilAtPredStart)
            .ChangeValue("CumGasAtPredictionStart", CumTotalGasAtPredStart)
            .ChangeValue("CumWaterAtPredictionStart", CumWaterAtPredStart)
            .ChangeValue("CumProdGasAtPredictionStart", CumulativeProducedGas(0))
            .ChangeValue("CumInjGasAtPredictionStart", CumulativeGasInj(0))
            .ChangeValue("CumInjWaterAtPredictionStart", CumulativeWaterInj(0))
            .ChangeValue("CumLiftGasAtPredictionStart", CumulativeLiftGas(0))
            .ChangeValue("CumOperatingDaysAtPredStart", ResultsProfile.CumulativeOperatingDays(0))
            .ChangeValue("DateHistCumsHaveBeenReadFor", DateHistCumsHaveBeenReadFor)
            .ChangeValue("DateHistCumsHaveBeenReadOn", DateHistCumsHaveBeenReadOn)
            .ChangeValue("DateHistCumsActuallyAvailable", DateHistCumsActuallyAvailable)
            .ChangeValue("DBfromWhichHistCumsRead", IdOfSpectrefromWhichHistCumsRead)
            .ChangeValue("DateOnProduction", DateOfFirstHistoricals)

            If Not Project Is Nothing Then
                .ChangeValue("Project", Project.Name)
            Else
                .ChangeValue("Project", Nothing)
            End If
            If Not ProjectGroupOverriding Is Nothing Then
                .ChangeValue("ProjectGroupOverriding", ProjectGroupOverriding.Name)
            Else
                .ChangeValue("ProjectGroupOverriding", Nothing)
            End If

            .ChangeValue("CurrencyUnit", CurrencyUnit)
            .ChangeValue("CashFlow", CashFlowName)
            If Not ActivityGroup Is Nothing Then
                .ChangeValue("ActivityGroup", ActivityGroup.Name)
            Else
                .ChangeValue("ActivityGroup", Nothing)
            End If

            .ChangeValue("Remarks", Remarks.ToString)
        End With
        WriteApprovalInfoToSqlInsertion(SharedSqlInsertion)
    End Sub


    Friend Overrides Function GetSqlInsertion(Database As FUTUREDatabase) As SqlInsertion
        Dim SqlInsertion As New SqlInsertion(Database) With {.TableName = DatabaseTableName()}
        SqlInsertion.AddField("Run", Nothing, FutureDataType.ftString)
        SqlInsertion.AddField("Well", Nothing, FutureDataType.ftString)
        SqlInsertion.AddField("Id", Nothing, FutureDataType.ftString)
        SqlInsertion.AddField("ReportFlowPressureRelation", Nothing, FutureDataType.ftBoolean)
        SqlInsertion.AddField("OmitFromImpactReport", Nothing, FutureDataType.ftBoolean)
        SqlInsertion.AddField("Reservoir", Nothing, FutureDataType.ftString)
        SqlInsertion.AddField("Network", Nothing, FutureDataType.ftString)
        SqlInsertion.AddField("Parent", Nothing, FutureDataType.ftString)

        SqlInsertion.AddField("InStochasticReserves", Nothing, FutureDataType.ftBoolean)
        SqlInsertion.AddField("InStochasticRates", Nothing, FutureDataType.ftBoolean)

        SqlInsertion.AddField("ProfileType", Nothing, FutureDataType.ftString)
        SqlInsertion.AddField("IncrementRecipient", Nothing, FutureDataType.ftString)
        SqlInsertion.AddField("SingleWellForIncAcc", Nothing, FutureDataType.ftString)

        SqlInsertion.AddField("ReadCumsAtPredStartFromHist", Nothing, FutureDataType.ftBoolean)
        SqlInsertion.AddField("CumOilAtPredictionStart", Nothing, FutureDataType.ftdouble)
        SqlInsertion.AddField("CumGasAtPredictionStart", Nothing, FutureDataType.ftdouble)
        SqlInsertion.AddField("CumWaterAtPredictionStart", Nothing, FutureDataType.ftdouble)
        SqlInsertion.AddField("CumProdGasAtPredictionStart", Nothing, FutureDataType.ftdouble)
        SqlInsertion.AddField("CumInjGasAtPredictionStart", Nothing, FutureDataType.ftdouble)
        SqlInsertion.AddField("CumInjWaterAtPredictionStart", Nothing, FutureDataType.ftdouble)
        SqlInsertion.AddField("CumLiftGasAtPredictionStart", Nothing, FutureDataType.ftdouble)
        SqlInsertion.AddField("CumOperatingDaysAtPredStart", Nothing, FutureDataType.ftdouble)
        SqlInsertion.AddField("DateHistCumsHaveBeenReadFor", Nothing, FutureDataType.ftDate)
        SqlInsertion.AddField("DateHistCumsHaveBeenReadOn", Nothing, FutureDataType.ftDate)
        SqlInsertion.AddField("DateHistCumsActuallyAvailable", Nothing, FutureDataType.ftDate)
        SqlInsertion.AddField("DBfromWhichHistCumsRead", Nothing, FutureDataType.ftString)

        SqlInsertion.AddField("DateOnProduction", Nothing, FutureDataType.ftDate)

        SqlInsertion.AddField("Project", Nothing, FutureDataType.ftString)
        SqlInsertion.AddField("ProjectGroupOverriding", Nothing, FutureDataType.ftString)

        ' Cost properties
        SqlInsertion.AddField("CurrencyUnit", Nothing, FutureDataType.ftString)
        SqlInsertion.AddField("CashFlow", Nothing, FutureDataType.ftString)
        SqlInsertion.AddField("ActivityGroup", Nothing, FutureDataType.ftString)
        SqlInsertion.AddField("Remarks", Nothing, FutureDataType.ftMemo)
        AddApprovalInfoToSqlInsertion(SqlInsertion)
        Return SqlInsertion
    End Function

#End Region

#Region "Methods and properties for well on-production status"

    Public Overrides ReadOnly Property IsIncludedInForecast As Boolean
        Get
            Return MyBase.IsIncludedInForecast And ForecastProperties.Status > NodeStates.ShutInUntilFurtherNotice
        End Get
    End Property

    Friend Overrides ReadOnly Property IsIncludedInSpecifiedForecast(SpecifiedForecastDefinition As ForecastDefinition) As Boolean
        Get
            If CType(Me(SpecifiedForecastDefinition.ScenarioRun), WellProperties).Status > NodeStates.ShutInUntilFurtherNotice Then
                Return MyBase.IsIncludedInSpecifiedForecast(SpecifiedForecastDefinition)
            Else
                Return False
            End If
        End Get

    End Property

    ' End of section on changing WellStatuses
#End Region

    Public Overrides ReadOnly Property NodeTypeIsBase As Boolean
        Get
            Return True ' applies to wells
        End Get
    End Property

    Friend Overrides ReadOnly Property IsWellBased As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Moves or copies the well according to the destination type. Within the same model, a
    ''' reservoir or project change is an in-place edit (cut) or a renamed copy. Into another model,
    ''' it finds a parent node by name, or else the head node of a network of the same type, and
    ''' copies settings into a new or same-named well.
    ''' </summary>
    Public Overrides Sub PasteToEntity(Destination As EntityInModel, CutOrCopy As DatabaseItem.CutCopyStates, Parent_Edit As UserEdit, Optional IncludeSubEntities As Boolean = True)
        If Destination.GetType Is GetType(Node) Then
            MyBase.PasteToEntity(Destination, CutOrCopy, Parent_Edit, IncludeSubEntities)

        ElseIf Destination.GetType Is GetType(Reservoir) Then
            Dim DestinationReservoir As Reservoir = CType(Destination, Reservoir)
            If DestinationReservoir.ParentModel Is ParentModel Then
                ' Potentially moving the well to another reservoir but same run
                If CutOrCopy = DatabaseItem.CutCopyStates.ftCut Then
                    Dim EditObj As New UserEdit(Me, Parent_Edit)
                    ParentReservoir = DestinationReservoir
                Else
                    Dim NewName As String = Name
                    DestinationReservoir.ParentModel.NameCheck(NewName, Nothing, True)
                    Dim NewWell As New Well(ParentNode, DestinationReservoir, NewName)
                    CopySettingsAndRelatedEntitiesTo(NewWell)
                    Dim NewWellEdit As New UserEdit(NewWell, Parent_Edit)
                    NewWellEdit.NewlyCreatedEntityFlag = True
                End If
            Else
                Dim NewParentNode As Node = DestinationReservoir.ParentModel.NodeFoundFromName(ParentNode.Name, False, False)
                If NewParentNode Is Nothing Then
                    For Each Network As Network In DestinationReservoir.ParentModel.Networks
                        If Network.NetworkType = ParentNetwork.NetworkType Then
                            NewParentNode = Network.HeadNode
                            Exit For
                        End If
                    Next
                End If
                If NewParentNode Is Nothing Then Throw New ApplicationException("Unable to paste well '" & Name & "' since there are no suitable networks in the destination run")
                Dim NewName As String = Name
                Dim WellWithThisNameAlreadyExists As Well = DestinationReservoir.ParentModel.WellSegmentFoundFromName(NewName, False)
                Dim NewWellSegment As Well
                ' A same-named well in the destination is overwritten unless the model requires a
                ' new copy.
                If Not WellWithThisNameAlreadyExists Is Nothing AndAlso Not IsNewCopyRequiredInPaste(DestinationReservoir.ParentModel) Then
                    NewWellSegment = WellWithThisNameAlreadyExists
                Else
                    DestinationReservoir.ParentModel.NameCheck(NewName, Nothing, True)
                    NewWellSegment = New Well(NewParentNode, DestinationReservoir, NewName)
                End If

                CopySettingsAndRelatedEntitiesTo(NewWellSegment)
                NewWellSegment.ParentReservoir = DestinationReservoir
                Dim NewWellEdit As New UserEdit(NewWellSegment, Parent_Edit)
                NewWellEdit.NewlyCreatedEntityFlag = True
                ' The source is deleted only after its settings have been copied.
                If CutOrCopy = DatabaseItem.CutCopyStates.ftCut Then
                    Delete(Nothing)
                End If
            End If

        ElseIf Destination.GetType Is GetType(HCField) Then
            Dim DestinationHCField As HCField = CType(Destination, HCField)
            ' Within one model a field takes no wells directly.
            If DestinationHCField.ParentModel Is ParentModel Then
                Throw New ApplicationException("It is not possible, within the same Model, to paste a Well to a Field. Paste it, instead, to a Node or Reservoir.")
            Else

                Dim NewParentNode As Node = DestinationHCField.ParentModel.NodeFoundFromName(ParentNode.Name, False, False)
                If NewParentNode Is Nothing Then
                    For Each Network As Network In DestinationHCField.ParentModel.Networks
                        If Network.NetworkType = ParentNetwork.NetworkType Then
                            NewParentNode = Network.HeadNode
                            Exit For
                        End If
                    Next
                End If
                If NewParentNode Is Nothing Then Throw New ApplicationException("Unable to paste well '" & Name & "' since there are no suitable networks in the destination run")

                ' first - search for reservoir with the same name
                Dim NewReservoir As Reservoir = DestinationHCField.ParentModel.ReservoirFoundFromName(ParentReservoir.Name, False)
                ' A reservoir of the same name is used only if it belongs to the destination
                ' field; otherwise the field's first reservoir is used.
                If NewReservoir Is Nothing OrElse (NewReservoir.HCField IsNot DestinationHCField) Then
                    If DestinationHCField.Reservoirs.Count < 1 Then Throw New ApplicationException("Cannot paste well to Field '" & DestinationHCField.Name & "' since the Field has no Reservoirs defined.")
                    NewReservoir = DestinationHCField.Reservoirs(0)

                End If
                Dim NewName As String = Name
                Dim WellWithThisNameAlreadyExists As Well = DestinationHCField.ParentModel.WellSegmentFoundFromName(NewName, False)
                Dim NewWellSegment As Well
                If Not WellWithThisNameAlreadyExists Is Nothing AndAlso Not IsNewCopyRequiredInPaste(DestinationHCField.ParentModel) Then
                    NewWellSegment = WellWithThisNameAlreadyExists
                    Dim EditObj As New UserEdit(NewWellSegment, Parent_Edit)
                Else
                    DestinationHCField.ParentModel.NameCheck(NewName, Nothing, True)
                    NewWellSegment = New Well(NewParentNode, NewReservoir, NewName)
                    Dim NewWellEdit As New UserEdit(NewWellSegment, Parent_Edit)
                    NewWellEdit.NewlyCreatedEntityFlag = True
                End If
                CopySettingsAndRelatedEntitiesTo(NewWellSegment)

                NewWellSegment.ParentReservoir = NewReservoir

                If CutOrCopy = DatabaseItem.CutCopyStates.ftCut Then Delete(Nothing)
            End If
        ElseIf Destination.GetType Is GetType(Project) Then
            Dim DestinationProject As Project = CType(Destination, Project)
            If DestinationProject.ParentModel Is ParentModel Then


                ' Probably moving to a different project but same model
                If CutOrCopy = DatabaseItem.CutCopyStates.ftCut Then
                    Dim EditObj As New UserEdit(Me, Parent_Edit)
                    Project = DestinationProject
                Else
                    Dim NewName As String = Name
                    DestinationProject.ParentModel.NameCheck(NewName, Nothing, True)
                    Dim NewWell As New Well(ParentNode, ParentReservoir, NewName)
                    CopySettingsAndRelatedEntitiesTo(NewWell)
                    NewWell.Project = DestinationProject
                    Dim NewWellEdit As New UserEdit(NewWell, Parent_Edit)
                    NewWellEdit.NewlyCreatedEntityFlag = True
                End If

            Else
                Dim NewParentNode As Node = DestinationProject.ParentModel.NodeFoundFromName(ParentNode.Name, False, False)
                If NewParentNode Is Nothing Then
                    For Each Network As Network In DestinationProject.ParentModel.Networks
                        If Network.NetworkType = ParentNetwork.NetworkType Then
                            NewParentNode = Network.HeadNode
                            Exit For
                        End If
                    Next
                End If
                If NewParentNode Is Nothing Then Throw New ApplicationException("Unable to paste well '" & Name & "' since there are no suitable networks in the destination run")

                Dim NewReservoir As Reservoir
                NewReservoir = DestinationProject.ParentModel.ReservoirFoundFromName(ParentReservoir.Name, False)
                If NewReservoir Is Nothing Then NewReservoir = DestinationProject.ParentModel.Reservoirs(0)

                Dim NewName As String = Name
                Dim WellWithThisNameAlreadyExists As Well = DestinationProject.ParentModel.WellSegmentFoundFromName(NewName, False)
                Dim NewWellSegment As Well
                If Not WellWithThisNameAlreadyExists Is Nothing Then
                    NewWellSegment = WellWithThisNameAlreadyExists
                    Dim EditObj As New UserEdit(NewWellSegment, Parent_Edit)
                Else

                    DestinationProject.ParentModel.NameCheck(NewName, Nothing, True)
                    NewWellSegment = New Well(NewParentNode, NewReservoir, NewName)
                    Dim NewWellEdit As New UserEdit(NewWellSegment, Parent_Edit)
                    NewWellEdit.NewlyCreatedEntityFlag = True
                End If

                CopySettingsAndRelatedEntitiesTo(NewWellSegment)

                NewWellSegment.Project = DestinationProject
                If CutOrCopy = DatabaseItem.CutCopyStates.ftCut Then Delete(Nothing)
            End If
        Else
            Throw New ApplicationException("Unable to paste " & Name & " to " & Destination.Name & " since it is neither a node nor a reservoir. Please contact Evvezo.")

        End If
    End Sub

    Friend Overrides Function DatabaseFieldHoldingName() As String
        Return "Well"
    End Function

    Friend Overrides Function DatabaseTableName() As String
        Return "GUIWells"
    End Function

    ''' <summary>
    ''' Durations use the start distribution.
    ''' </summary>
    Friend Function SetUpDurationsDistribution() As Boolean Implements IEntityWithProbabilityDistribution.SetUpDurationsDistribution
        Return SetUpStartDistribution()

    End Function

    Friend ReadOnly Property DurationsDistribution As RandomVariable Implements IEntityWithProbabilityDistribution.DurationsDistribution
        Get
            Return StartDistribution

        End Get
    End Property
    Private m_ReservesDistribution As RandomVariable

    ''' <summary>
    ''' Builds a trapezium distribution of BOE reserves over scenarios ordered by reserves
    ''' probability. On any failure it logs a warning, returns False and leaves the distribution as
    ''' Nothing.
    ''' </summary>
    Friend Function SetUpReservesDistribution() As Boolean Implements IEntityWithProbabilityDistribution.SetUpReservesDistribution
        m_ReservesDistribution = Nothing
        Dim NewDistribution As New RandomVariable
        Dim Scenarios As List(Of Scenario) = If(ParentModel.MeAsForecastRun Is Nothing, ParentModel, ParentModel.MeAsForecastRun.ParentModel).ScenariosInOrderOfIncreasingReservesProbability

        Dim Values(Scenarios.Count - 1) As Double
        Dim Weights(Scenarios.Count - 1) As Double

        For N As Integer = 0 To Scenarios.Count - 1
            Dim CurrentScenario As Scenario = Scenarios(N)
            Dim WellProperties As WellProperties = CType(ForecastProperties(CurrentScenario), WellProperties)
            Values(N) = WellProperties.BoeReservesForStochasticCalculations
            Weights(N) = CurrentScenario.ReservesProbability
        Next
        Try
            NewDistribution.DefineTrapeziumFromPointsInCDF(Values, Weights)
        Catch ex As Exception
            With New LogEntry
                .AboutEntity = Me
                .EntryType = LogEntry.EntryTypes.Calculation_Warning
                .TextOfEntry = "Error in well reserves distribution. Details = " & ex.Message
                .WriteAndClear()
            End With
            Return False
        End Try

        ' NaN moments or a negative mean are rejected.
        If Double.IsNaN(NewDistribution.Mean) Or Double.IsNaN(NewDistribution.SD) Or NewDistribution.Mean < 0 Then
            With New LogEntry
                .AboutEntity = Me
                .EntryType = LogEntry.EntryTypes.Calculation_Warning
                .TextOfEntry = "Error in well reserves distribution. "
                .WriteAndClear()
            End With
            Return False
        End If
        m_ReservesDistribution = NewDistribution
        Return True
    End Function

    Friend ReadOnly Property ReservesDistribution As RandomVariable Implements IEntityWithProbabilityDistribution.ReservesDistribution
        Get
            Return m_ReservesDistribution
        End Get
    End Property


    Private m_RatesDistribution As RandomVariable

    ''' <summary>
    ''' Same as the reserves distribution, but using BOE potential rate at prediction start and
    ''' rates probability.
    ''' </summary>
    Friend Function SetUpRatesDistribution() As Boolean Implements IEntityWithProbabilityDistribution.SetUpRatesDistribution
        m_RatesDistribution = Nothing
        Dim NewDistribution As New RandomVariable
        Dim Scenarios As List(Of Scenario) = If(ParentModel.MeAsForecastRun Is Nothing, ParentModel, ParentModel.MeAsForecastRun.ParentModel).ScenariosInOrderOfIncreasingRatesProbability

        Dim Values(Scenarios.Count - 1) As Double
        Dim Weights(Scenarios.Count - 1) As Double

        For N As Integer = 0 To Scenarios.Count - 1
            Dim CurrentScenario As Scenario = Scenarios(N)
            Dim WellProperties As WellProperties = CType(ForecastProperties(CurrentScenario), WellProperties)

            Values(N) = WellProperties.BoePotentialRateAtPredictionStart
            Weights(N) = CurrentScenario.RatesProbability
        Next
        Try
            NewDistribution.DefineTrapeziumFromPointsInCDF(Values, Weights)
        Catch ex As Exception
            With New LogEntry
                .AboutEntity = Me
                .EntryType = LogEntry.EntryTypes.Calculation_Warning
                .TextOfEntry = "Error in well rates distribution. Details = " & ex.Message
                .WriteAndClear()
            End With

            Return False
        End Try

        If Double.IsNaN(NewDistribution.Mean) Or Double.IsNaN(NewDistribution.SD) Or NewDistribution.Mean < 0 Then
            With New LogEntry
                .AboutEntity = Me
                .EntryType = LogEntry.EntryTypes.Calculation_Warning
                .TextOfEntry = "Error in well rates distribution."
                .WriteAndClear()
            End With
            Return False
        End If
        m_RatesDistribution = NewDistribution
        Return True
    End Function

    Friend ReadOnly Property RatesDistribution As RandomVariable Implements IEntityWithProbabilityDistribution.RatesDistribution
        Get
            Return m_RatesDistribution
        End Get
    End Property

    Friend Overrides ReadOnly Property IsSuitableForStochasticStartCalculation As Boolean
        Get
            ' Ignore historicals for the purpose of the start of well distributions.
            Return MyBase.IsSuitableForStochasticStartCalculation And ForecastProperties.Status > NodeStates.ShutInForCurrentTimestep
        End Get
    End Property

    ''' <summary>
    ''' Only ordinary wells that are enabled or shut in for the current step, flagged for stochastic
    ''' rates and run in the forecast's own scenario take part.
    ''' </summary>
    Friend ReadOnly Property IsSuitableForStochasticRatesCalculation As Boolean
        Get
            If IsIncrementalProfile Then Return False
            If Not IsIncludedInForecast Then Return False
            If ForecastProperties.Status <= NodeStates.ShutInForCurrentTimestep Then Return False
            If Not InStochasticRates Then Return False
            If ScenarioNameUsedInForecast <> ParentModel.MeAsForecastRun.Forecast.ScenarioRun.ScenarioName Then Return False
            Return True
        End Get
    End Property

    Friend ReadOnly Property IsSuitableForStochasticReservesCalculation As Boolean
        Get
            If IsIncrementalProfile Then Return False
            If Not IsIncludedInForecast Then Return False
            If ForecastProperties.Status <= NodeStates.ShutInForCurrentTimestep Then Return False
            If Not InStochasticReserves Then Return False
            If ScenarioNameUsedInForecast <> ParentModel.MeAsForecastRun.Forecast.ScenarioRun.ScenarioName Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Moves the decline curvature part of the way towards the bracketing scenario, so that
    ''' reserves approach ScaledTechnicalReserves. Example: 100 here, 150 in the other scenario and
    ''' a target of 120 give a factor of (120 - 100) / 50 = 0.4.
    ''' </summary>
    Friend Sub ScaleDeclineCurvature(ScaledTechnicalReserves As Double)
        If ParentModel.MeAsForecastRun.OtherScenarioForBracketInReservesProbability Is Nothing Then Exit Sub
        Dim WellPropertiesorMaxRrsv As WellProperties = CType(ForecastProperties(ParentModel.MeAsForecastRun.OtherScenarioForBracketInReservesProbability), WellProperties)
        Dim WellPropertiesWithOtherScenarioPercentile As WellProperties = ForecastProperties

        Dim ForecastTechnicalReserves As Double = WellPropertiesWithOtherScenarioPercentile.BoeReservesForStochasticCalculations
        Dim OtherScenarioTechnicalReserves As Double = WellPropertiesorMaxRrsv.BoeReservesForStochasticCalculations
        Dim ReservesBracket As Double = OtherScenarioTechnicalReserves - ForecastTechnicalReserves
        If ReservesBracket = 0 Then Exit Sub
        Dim ScaleFactor As Double = (ScaledTechnicalReserves - ForecastTechnicalReserves) / ReservesBracket
        ' Targets at or below this scenario's reserves, or a NaN factor, change nothing, and
        ' factors above 1 are capped at 1.
        If Not ScaleFactor > 0 Then Exit Sub
        If ScaleFactor > 1 Then ScaleFactor = 1
        Dim CumOilToShiftYzero As Double = -1.0#

        ' Added 18 jan 2017 - scale decline curve for reserves above the point when scaling
        If WellPropertiesWithOtherScenarioPercentile.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Decline _
            AndAlso WellPropertiesorMaxRrsv.ProductionModel.ProductionModelType = ProductionModel.ProductionModelTypes.Decline Then
            Dim ImpactUporR, ImpactUorR As Boolean
            Dim ImpactCutorRporR As Boolean

            With WellPropertiesWithOtherScenarioPercentile.ProductionModel.OilWaterDeclineModel
                ' Except for independent cut-and-rate models, the liquid rate at the cum oil at
                ' start is recorded, so the liquid trend can be re-anchored there after scaling.
                If .LiquidCalculationType <> DeclineModel_OilWater.LiquidCalculationTypes.IndependentCutAndRateDeclines Then
                    .MoveToPointOnCurves_CumHC(CumOilAtPredStart)
                    CumOilToShiftYzero = .LiquidRate
                End If
                If .LiquidCalculationType <> DeclineModel_OilWater.LiquidCalculationTypes.RateDeclineWithLiquidTrend _
                       And WellPropertiesorMaxRrsv.ProductionModel.OilWaterDeclineModel.LiquidCalculationType _
                       <> DeclineModel_OilWater.LiquidCalculationTypes.RateDeclineWithLiquidTrend Then
                    ImpactUporR = True
                    ' Only scale the nominated decline. If both are nominated then the rates are scaled
                    If WellPropertiesorMaxRrsv.ProductionModel.OilWaterDeclineModel.CutModel.bh_Equivalent < .CutModel.bh_Equivalent Then
                        ImpactCutorRporR = True
                    End If
                End If

                If .LiquidCalculationType <> DeclineModel_OilWater.LiquidCalculationTypes.GorDeclineFractionalFlow _
                    And WellPropertiesorMaxRrsv.ProductionModel.OilWaterDeclineModel.LiquidCalculationType <> DeclineModel_OilWater.LiquidCalculationTypes.GorDeclineFractionalFlow Then
                    ImpactUorR = True
                End If

                ' The order of the two scalings depends on which scenario's cut decline has the
                ' larger bh_Equivalent.
                If ImpactCutorRporR Then
                    If ImpactUorR Then .RateModel.ScaleCurvature(WellPropertiesorMaxRrsv.ProductionModel.OilWaterDeclineModel.RateModel, ScaleFactor)
                    If ImpactUporR Then .CutModel.ScaleCurvature(WellPropertiesorMaxRrsv.ProductionModel.OilWaterDeclineModel.CutModel, ScaleFactor)
                Else
                    If ImpactUporR Then .CutModel.ScaleCurvature(WellPropertiesorMaxRrsv.ProductionModel.OilWaterDeclineModel.CutModel, ScaleFactor)
                    If ImpactUorR Then .RateModel.ScaleCurvature(WellPropertiesorMaxRrsv.ProductionModel.OilWaterDeclineModel.RateModel, ScaleFactor)
                End If

                ' Re-fits the liquid trend through the start point and the liquid rate recorded
                ' before scaling.
                If CumOilToShiftYzero > 0 Then
                    .SetLiquidRateTrendFromTwoPoints(CumOilAtPredStart, CumOilToShiftYzero, .PrimaryDeclineModel.TechnicalUR, .LiquidRate_Terminal, DeclineModel.SubsidiaryTrendActionOnNegativeValues.HonourFirstPoint)
                End If
            End With
        End If

        If WellPropertiesWithOtherScenarioPercentile.ProductionModel.UsingGasDecline _
            And WellPropertiesorMaxRrsv.ProductionModel.UsingGasDecline Then
            WellPropertiesWithOtherScenarioPercentile.ProductionModel.GasDeclineModel.ScaleCurvature(WellPropertiesorMaxRrsv.ProductionModel.GasDeclineModel, ScaleFactor)
        End If

    End Sub

    ''' <summary>
    ''' An incremental well that names this well as its sole recipient, and whose status is past
    ''' Working, counts as an approved dependant.
    ''' </summary>
    Protected Overrides Function ApprovedMeOrDependentEntity() As EntityInModel
        Dim BaseResult As EntityInModel
        BaseResult = MyBase.ApprovedMeOrDependentEntity
        If BaseResult Is Nothing Then
            For Each IncrementalProfileWell As Well In GetWellsThatIncrementDirectlyToMe()
                If IncrementalProfileWell.ApprovalStatus <> ApprovalStates.Working Then Return IncrementalProfileWell
            Next IncrementalProfileWell
        End If
        Return BaseResult
    End Function

    ''' <summary>
    ''' Changes are passed on to the parent node and the reservoir.
    ''' </summary>
    Public Overrides Sub NotifyPropertyChanged(Optional propertyName As String = "")
        MyBase.NotifyPropertyChanged(propertyName)
        ParentNode?.NotifyPropertyChanged("NotifyPropertyChanged")
        ParentReservoir?.NotifyPropertyChanged("NotifyPropertyChanged")
    End Sub

    ''' <summary>
    ''' Declines are refitted at the end of each user action. Errors go to the GUI error handler
    ''' instead of aborting the action.
    ''' </summary>
    Private Sub Well_UserActionCompleting(sender As Object, e As FutureEventArgs) Handles Me.UserActionCompleting
        Try
            For Each WellProperties As WellProperties In ScenarioEntities
                WellProperties.ProductionModel.AutoFitDeclinesNowIfNecessary()
            Next
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
End Class
