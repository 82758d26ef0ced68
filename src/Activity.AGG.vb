''' <summary>
''' Models planned activities in three layers. ActivityBase holds the project and project-group
''' assignment, currency and cash flow, and decides forecast inclusion and which scenario applies;
''' it can also fit a trapezium random variable to start dates taken across scenarios. Activity adds
''' membership of an ActivityGroup, whose Activities list is kept in step by the ActivityGroup
''' setter and whose project overrides the activity's own. Activity also measures impact:
''' TakeNoteOfReferenceNodesProduction snapshots sales-point node rates, and WriteImpactToDatabase
''' later compares them with current rates, writing one ActivityImpacts row per node and keeping the
''' result in Impacts. ActivityBaseProperties holds each scenario's dates and cost, which defer to
''' an assigned WorkItem when there is one.
''' </summary>
<Serializable()> Public MustInherit Class Activity
    Inherits ActivityBase

    Sub New()
        MyBase.New()
    End Sub

    Sub New(ParentRun As Model, NameOfChange As String)
        MyBase.new(ParentRun, NameOfChange)
    End Sub

    ''' <summary>
    ''' The name of this entity is written to the NodeOrWellActedOn field of every impact row built
    ''' by GetSqlInsertStringForWriteImpactToDb.
    ''' </summary>
    Friend MustOverride ReadOnly Property EntityActedOn As EntityInModelWithForecastProfile

    ''' <summary>
    ''' WriteImpactToDatabase appends one entry per reference node on each call, with the node in
    ''' Tag; nothing in this class clears the list.
    ''' </summary>
    Friend Impacts As New List(Of DoubleFluidSet)

    ''' <summary>
    ''' Copied to other activities by CopySettingsTo; defaults to included in reports.
    ''' </summary>
    Private m_OmitFromImpactReport As Boolean = False

    ''' <summary>
    ''' If true activity not to be included in impact reports. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OmitFromImpactReport As Boolean
        Get
            Return m_OmitFromImpactReport
        End Get
        Set(value As Boolean)
            m_OmitFromImpactReport = value
        End Set
    End Property

    Friend Overrides ReadOnly Property IsSuitableForStochasticStartCalculation As Boolean
        Get
            ' Grouped activities are excluded on top of every base-class condition, so setting
            ' ActivityGroup removes an activity from the stochastic start calculation.
            Return MyBase.IsSuitableForStochasticStartCalculation And ActivityGroup Is Nothing
        End Get
    End Property

    Protected Overrides Sub Delete_EntitySpecific()
        MyBase.Delete_EntitySpecific()
        ' Going through the property setter, not the field, removes this activity from the old
        ' group's Activities list as well.
        ActivityGroup = Nothing
    End Sub

    ''' <summary>
    ''' The ActivityGroup to which the activity belongs. This method will in addition add the new activity to the list of its members.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ActivityGroup As ActivityGroup
        Get
            Return m_ActivityGroup
        End Get
        Set(value As ActivityGroup)

            ' Without this identity check, reassigning the same group would Remove and then Add
            ' the activity, moving it to the end of the group's member list.
            If value Is m_ActivityGroup Then Exit Property

            If m_ActivityGroup IsNot Nothing Then
                ' The old group's member list must drop this activity so that each activity
                ' appears in the Activities list of only its current group.
                m_ActivityGroup.Activities.Remove(Me)
            End If

            ' The project is read before the field changes because the Project getter goes through
            ' the group. For example, an ungrouped activity with project P joining group G that
            ' has no project gives G the project P.
            Dim ProjectUsed As Project = Me.Project
            m_ActivityGroup = value

            If m_ActivityGroup IsNot Nothing Then
                m_ActivityGroup.Activities.Add(Me)
                ' An existing project on the new group is kept; only a group without a project
                ' adopts the one the activity had before the change.
                If m_ActivityGroup.Project Is Nothing Then m_ActivityGroup.Project = ProjectUsed
            End If

        End Set
    End Property

    ''' <summary>
    ''' Returns the project which contains the ActivityGroup  to which the activity belongs (if it is a member of an ActivityGroup).
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Property Project As Project
        Get
            ' While grouped, the group's project wins, and the value stored in the base class is
            ' ignored until the activity leaves the group.
            If ActivityGroup Is Nothing Then Return MyBase.Project
            Return ActivityGroup.Project

        End Get
        Set(value As Project)
            ' The value is stored even while the activity is grouped, so it becomes visible only
            ' after ActivityGroup is set to Nothing.
            MyBase.Project = value

        End Set
    End Property

    Private m_ActivityGroup As ActivityGroup

    ''' <summary>
    ''' True only for an activity in Working approval status that is not yet grouped and has no
    ''' scenario in which it is already tied to implementation work.
    ''' </summary>
    Public Overridable ReadOnly Property IsAssignableToAnActivityGroup As Boolean
        Get
            Dim ReturnValue As Boolean = True

            ' Both conditions are evaluated because Or does not short-circuit; either one alone
            ' makes the activity unassignable.
            If Me.ApprovalStatus <> ApprovalStates.Working Or Me.ActivityGroup IsNot Nothing Then
                ReturnValue = False
            Else
                ' Every scenario entity is cast to ActivityProperties, so an entity of another
                ' type would make the cast fail here.
                For Each ScenEnt In ScenarioEntities
                    'Not available for scenarios for which the associated activity has been implemented
                    If CType(ScenEnt, ActivityProperties).ImplementationWork IsNot Nothing Then
                        ReturnValue = False
                        Exit For
                    End If
                Next
            End If

            Return ReturnValue
        End Get
    End Property

    ''' <summary>
    ''' Name of the group to which the activity belongs. If there is no such group, this property returns the no-group key.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ActivityGroupName As String
        Get
            If m_ActivityGroup IsNot Nothing Then Return m_ActivityGroup.Name
            ' The fixed key string stands for "no group". The setter below and the NameOfProject
            ' and NameOfProjGpOverriding properties in the base class recognise the same literal.
            Return "{EE06C4D4-3DC5-4FE2-9049-A841F683A5EF}"
        End Get
        Set(value As String)
            ' Unlike the base class name setters, blank or whitespace input also clears the group
            ' here.
            If String.IsNullOrWhiteSpace(value) _
                Or value = "{EE06C4D4-3DC5-4FE2-9049-A841F683A5EF}" Then
                ActivityGroup = Nothing
            Else
                ' The group is looked up by name with True as the second argument, while every
                ' other name lookup in this code passes False.
                ActivityGroup = ParentModel.ActivityGroupFoundFromName(value, True)
            End If
        End Set
    End Property

    Public Overrides Sub CopySettingsTo(AnotherEntity As Entity)
        ' The group is found by name in the target's own model, so a copy made into another model
        ' points at that model's group object and not the source's.
        With DirectCast(AnotherEntity, Activity)
            If ActivityGroup IsNot Nothing Then
                ' This runs before MyBase.CopySettingsTo, so the target's group is already set
                ' when the base copy assigns its project.
                .ActivityGroup = .ParentModel.ActivityGroupFoundFromName(ActivityGroup.Name, False)
            Else
                .ActivityGroup = Nothing
            End If

            MyBase.CopySettingsTo(AnotherEntity)

            ' Set after the base copy, so it is applied to the target last.
            .OmitFromImpactReport = OmitFromImpactReport
        End With

    End Sub

    ''' <summary>
    ''' True if the 'activity is planned to have its start date within the time step that precedes that on which the calculation routine is 
    ''' currently dealing with. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Overridable ReadOnly Property WouldStartInThisCalculationStep As Boolean
        Get
            'Note: used by sub-classes CompletionActivity and NewVoidageReplacementWell 
            Dim DateOfStartCurrentCalcStep As Date = ParentModel.MeAsForecastRun.Date_StartOfCurrentTimeStep

            ' The start of the previous calculation step is taken from TimeStepArray at the
            ' current index minus 2.
            Dim DateOfStartPreviousCalcStep As Date
            Dim IndexOfCurrentCalculationStep As Integer = ParentModel.MeAsForecastRun.CurrentTimeStepIndex
            ' An index of 1 or less has no earlier step, and Date.MinValue leaves the lower bound
            ' effectively open.
            If IndexOfCurrentCalculationStep > 1 Then
                DateOfStartPreviousCalcStep = ParentModel.MeAsForecastRun.TimeStepArray(IndexOfCurrentCalculationStep - 2)
            Else
                DateOfStartPreviousCalcStep = Date.MinValue
            End If

            With ForecastProperties
                Dim ImpactStartDate As Date = .ImpactStartDate
                Dim MinTimeStep As TimeSpan = ParentModel.MeAsForecastRun.MinimumTimeStep
                ' The window is the half-open interval (previous start + MinimumTimeStep, current
                ' start + MinimumTimeStep]. For example, with steps starting at day 0 and day 31
                ' and a minimum step of 1 day, impact dates after day 1 up to and including day 32
                ' return True.
                If ImpactStartDate <= (DateOfStartCurrentCalcStep + MinTimeStep) _
                And ImpactStartDate > (DateOfStartPreviousCalcStep + MinTimeStep) Then
                    Return True
                Else
                    Return False
                End If
            End With

        End Get
    End Property

    ''' <summary>
    ''' Filled by TakeNoteOfReferenceNodesProduction with one rate set per sales-point node, tagged
    ''' with that node, and read by WriteImpactToDatabase as the reference to subtract.
    ''' </summary>
    Friend ReferenceEntitiesCalDayRatesForImpactCalc As New List(Of DoubleFluidSet)

    ''' <summary>
    ''' Not serialized, so a deserialized activity holds False here.
    ''' </summary>
    <NonSerialized()> Friend IsOverwrittenPlannedChange As Boolean = False

    Public Sub TakeNoteOfReferenceNodesProduction()

        For Each Nd In ParentModel.MeAsForecastRun.SalesPointNodes
            ' The product of the node's calendar-day rates and 1 is kept as the reference, and Tag
            ' records the node so that WriteImpactToDatabase can read the same node's rates later.
            Dim ReferenceProfile As DoubleFluidSet = Nd.RatesCD * 1
            ReferenceProfile.Tag = Nd
            ReferenceEntitiesCalDayRatesForImpactCalc.Add(ReferenceProfile)
        Next

    End Sub

    Friend IsInCalculationOfMyImpact As Boolean

    Public Sub WriteImpactToDatabase(UsingBatch As List(Of IDbCommand))
        ' The insert template is built once. Only the node and rate fields are overwritten for
        ' each reference node below.
        Dim SqlImpact As SqlInsertion = GetSqlInsertStringForWriteImpactToDb()

        For Each heurImp In ReferenceEntitiesCalDayRatesForImpactCalc
            Dim SenseImpact As DoubleFluidSet

            Dim Nd As Node = CType(heurImp.Tag, Node)
            ' The sign depends on inclusion so that both cases are measured the same way. An
            ' included activity whose node oil goes from a reference of 100 to 120 gives +20, and
            ' an excluded one with a reference of 120 against a current 100 also gives +20.
            If Me.IsIncludedInForecast Then
                SenseImpact = Nd.RatesCD - heurImp
            Else
                SenseImpact = heurImp - Nd.RatesCD
            End If
            SenseImpact.Tag = Nd


            ' HeurOrig refers to the same object as SenseImpact; the rate fields are read from it.
            Dim HeurOrig As DoubleFluidSet = SenseImpact
            With SqlImpact
                .ChangeValue("NodeWhereImpactMeasured", Nd.Name)

                .ChangeValue("OilPerCalendarDay", HeurOrig.Oil)
                .ChangeValue("CondensatePerCalendarDay", HeurOrig.Condensate)
                .ChangeValue("TotalGasPerCalendarDay", HeurOrig.TotalGas)
                .ChangeValue("ProducedGasPerCalendarDay", HeurOrig.ProducedGas)

                .ChangeValue("SolutionGasPerCalendarDay", HeurOrig.SolutionGas)
                .ChangeValue("LiftGasPerCalendarDay", HeurOrig.LiftGas)
                .ChangeValue("WaterPerCalendarDay", HeurOrig.Water)

                .ChangeValue("InjectionGasPerCalendarDay", HeurOrig.InjectionGas)
                .ChangeValue("InjectionWaterPerCalendarDay", HeurOrig.InjectionWater)

                ' Each reference node yields one record added to the supplied command batch.
                .SubmitSingleRecord(UsingBatch)
            End With
            ' The impact is stored after its row is submitted, so Impacts and the batch receive
            ' entries in the same node order.
            Impacts.Add(SenseImpact)
        Next

    End Sub

    ''' <summary>
    ''' Prepares an insert string which does not contain the values for the fields indicative of impact. The impact values are to be overwritten 
    ''' for every time step for each incidence of this impact parameter(fe oil effect at field/reservoir/facility/well) 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overridable Function GetSqlInsertStringForWriteImpactToDb() As SqlInsertion
        ' The row holds the fixed fields of the run and activity. The node and rate fields are
        ' added with Nothing so that WriteImpactToDatabase can fill them with ChangeValue, which
        ' relies on the field names matching exactly.
        Dim SqlImpact As New SqlInsertion(ParentModel.Database) With {.TableName = "ActivityImpacts"}
        'Map the properties of SgsActivityImpact to the fields of table ActivityImpacts as array. 

        With SqlImpact
            .AddField("Run", ParentModel.ID, FutureDataType.ftString)
            .AddField("Name", Name, FutureDataType.ftString)
            ' GetType returns the runtime type even when called through MyBase, so the concrete
            ' subclass name is stored.
            .AddField("ActivityType", MyBase.GetType.Name, FutureDataType.ftString)

            ' Stream of impact
            .AddField("NodeOrWellActedOn", EntityActedOn.Name, FutureDataType.ftString)

            ' ImpactStartDate is the termination date unless a subclass overrides it.
            .AddField("StartDate", ForecastProperties.ImpactStartDate, FutureDataType.ftDate)
            .AddField("IncludedInForecast", IsIncludedInForecast, FutureDataType.ftBoolean)
            .AddField("NodeWhereImpactMeasured", Nothing, FutureDataType.ftString)

            .AddField("OilPerCalendarDay", Nothing, FutureDataType.ftdouble)
            .AddField("CondensatePerCalendarDay", Nothing, FutureDataType.ftdouble)
            .AddField("TotalGasPerCalendarDay", Nothing, FutureDataType.ftdouble)
            .AddField("ProducedGasPerCalendarDay", Nothing, FutureDataType.ftdouble)
            .AddField("SolutionGasPerCalendarDay", Nothing, FutureDataType.ftdouble)
            .AddField("LiftGasPerCalendarDay", Nothing, FutureDataType.ftdouble)
            .AddField("WaterPerCalendarDay", Nothing, FutureDataType.ftdouble)
            .AddField("InjectionGasPerCalendarDay", Nothing, FutureDataType.ftdouble)
            .AddField("InjectionWaterPerCalendarDay", Nothing, FutureDataType.ftdouble)
        End With

        Return SqlImpact
    End Function

End Class

''' <summary>
''' Shared base of Activity and ActivityGroup, holding assignment to projects and project groups,
''' currency, cash flow and the stochastic start distribution.
''' </summary>
<Serializable()> Public MustInherit Class ActivityBase
    Inherits EntityInModelWithForecastProfile
    Sub New()
        MyBase.New()
    End Sub


    Sub New(ParentRun As Model, NameOfChange As String)
        MyBase.New(ParentRun, NameOfChange)
        ' A new activity takes the model's currency string and the first entry of its CashFlows as
        ' defaults.
        Me.CurrencyUnit = ParentRun.CurrencyString
        Me.CashFlowName = ParentRun.CashFlows(0)
    End Sub

    ''' <summary>
    ''' The project and overriding group are resolved by name in the target's model, so copies
    ''' across models never reference the source model's objects.
    ''' </summary>
    Public Overrides Sub CopySettingsTo(AnotherEntity As Entity)
        With DirectCast(AnotherEntity, ActivityBase)
            If Project IsNot Nothing Then
                .Project = .ParentModel.ProjectFoundFromName(Project.Name, False)
            Else
                .Project = Nothing
            End If

            ' The getter returns Nothing when the source model does not use overriding groups, so
            ' in that case the target's overriding group is cleared.
            If ProjectGroupOverriding IsNot Nothing Then
                .ProjectGroupOverriding = .ParentModel.ProjectGroupFoundFromName(ProjectGroupOverriding.Name, False)
            Else
                .ProjectGroupOverriding = Nothing
            End If

            .CurrencyUnit = CurrencyUnit
            .CashFlowName = CashFlowName

        End With

        MyBase.CopySettingsTo(AnotherEntity)

    End Sub

    Public ReadOnly Property ForecastProperties As ActivityBaseProperties
        Get
            ' The first scenario entity is taken as the forecast properties, so at least one
            ' scenario entity must exist.
            Return DirectCast(ScenarioEntities(0), ActivityBaseProperties)
        End Get
    End Property

    Private m_StartDistribution As RandomVariable

    Friend ReadOnly Property StartDistribution As RandomVariable
        Get
            ' Nothing until SetUpStartDistribution succeeds, and reset to Nothing at the start of
            ' each call.
            Return m_StartDistribution
        End Get
    End Property

    Friend Overridable ReadOnly Property IsSuitableForStochasticStartCalculation As Boolean
        Get
            'Conditions under which the S distribution for start date of an activity cannot be calculated
            With ForecastProperties
                Dim ImpactStartDate As Date = .ImpactStartDate

                ' Every condition is evaluated because Or does not short-circuit, so this property
                ' must be read in a forecast run, where ScenarioNameUsedInForecast does not throw.
                If Not IsIncludedInForecast _
                            Or ImpactStartDate <= ParentModel.StartDate _
                            Or ImpactStartDate >= ParentModel.EndDate _
                            Or .ImplementationWork IsNot Nothing _
                            Or ScenarioNameUsedInForecast <> ParentModel.MeAsForecastRun.Forecast.ScenarioRun.ScenarioName Then
                    Return False
                Else
                    Return True
                End If

            End With

        End Get

    End Property

    ''' <summary>
    ''' Method to set up well start RV for the purpose of the stochastic time step calculation. Returns boolean indicating success or failure. 
    ''' The latter is due to an exception thrown by the trapezium modelling routine or because the calculated mean is not valid
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function SetUpStartDistribution() As Boolean
        ' Clearing first means a failed call never leaves an older distribution in place.
        m_StartDistribution = Nothing
        Dim returnBoolean As Boolean

        ' distribute the probabilities that the well will start on the respective CDFs
        Dim NewDist As New RandomVariable
        With Me
            ' Scenarios come from the forecast run's parent model when this is a forecast run,
            ' otherwise from this model. Their order by increasing DurationsProbability makes Cums
            ' non-decreasing, as a CDF requires.
            Dim ScenarioList As List(Of Scenario) = If(.ParentModel.MeAsForecastRun Is Nothing, .ParentModel, .ParentModel.MeAsForecastRun.ParentModel).ScenariosInOrderOfIncreasingDurationsProbability
            Dim count As Integer = ScenarioList.Count
            Dim Starts(count - 1) As Double
            Dim Cums(count - 1) As Double
            For Count1 As Integer = 0 To ScenarioList.Count - 1
                Dim Scen As Scenario = ScenarioList(Count1)
                Dim WellProps As ActivityBaseProperties = DirectCast(.ForecastProperties.EntityInOtherScenario(Scen), ActivityBaseProperties)
                ' Start dates become OLE Automation day numbers for the x axis, and each
                ' scenario's DurationsProbability becomes the cumulative level. For example,
                ' points (100, 0.1), (130, 0.5) and (160, 0.9) would be passed for three
                ' scenarios.
                Starts(Count1) = WellProps.ImpactStartDate.ToOADate
                Cums(Count1) = Scen.DurationsProbability
            Next
            Try
                ' Any exception from the fit is logged as a calculation warning, and False is
                ' returned with StartDistribution left as Nothing.
                NewDist.DefineTrapeziumFromPointsInCDF(Starts, Cums)
            Catch ex As Exception
                Dim aLog As New Utilities.LogEntry With {.AboutEntity = Me, .EntryType = Utilities.LogEntry.EntryTypes.Calculation_Warning, .TextOfEntry = "Error in Activity start distribution. " & "Details = " & ex.Message}
                aLog.WriteAndClear()
                Return False
            End Try

            ' A NaN mean or SD is rejected. So is a mean of zero or less, which as a day number is
            ' at or before the OLE Automation base date.
            If Double.IsNaN(NewDist.Mean) Or Double.IsNaN(NewDist.SD) Or NewDist.Mean <= 0 Then
                Dim aLog As New Utilities.LogEntry With {.AboutEntity = Me, .EntryType = Utilities.LogEntry.EntryTypes.Calculation_Warning, .TextOfEntry = "Error in well start distribution. "}
                aLog.WriteAndClear()
                m_StartDistribution = Nothing
                returnBoolean = False
            Else
                m_StartDistribution = NewDist
                returnBoolean = True
            End If
        End With
        Return returnBoolean
    End Function

    Private m_CurrencyUsed As String
    ''' <summary>
    ''' Read by ActivityBaseProperties.CurrencyUnit only when no work item is assigned.
    ''' </summary>
    Property CurrencyUnit As String
        Get
            Return m_CurrencyUsed
        End Get
        Set(value As String)
            m_CurrencyUsed = value
        End Set
    End Property

    Private m_CashFlowName As String
    Public Property CashFlowName As String
        Get
            Return m_CashFlowName
        End Get
        Set(Value As String)
            m_CashFlowName = Value
        End Set
    End Property

    Protected Overrides Function GetWeightedNodes() As WeightedSet(Of Node)
        ' Activities contribute no weighted nodes; each call returns a new empty set.
        Return New WeightedSet(Of Node)
    End Function

    ''' <summary>
    ''' The project to which the Activity is assigned. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Property Project As Project
        Get
            Return m_Project
        End Get
        Set(value As Project)
            ' Both the old and new projects are flagged to refresh their historical profile and
            ' weighted node list. The identity check avoids flagging them when nothing changes.
            If m_Project Is value Then Exit Property
            If m_Project IsNot Nothing Then m_Project.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
            If value IsNot Nothing Then value.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
            m_Project = value
        End Set
    End Property

    Private m_Project As Project

    ''' <summary>
    ''' In a stochastic run, if this object has overriding project group set to True, this overriding project group within the  
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ProjectGroupOverriding As ProjectGroup
        Get
            ' The stored group is hidden while the model does not use overriding, but the setter
            ' still stores and flags groups.
            If ParentModel.UseProjectGroupsOverriding Then
                Return m_ProjectGroupOveriding
            Else
                Return Nothing
            End If
        End Get
        Set(value As ProjectGroup)
            If m_ProjectGroupOveriding Is value Then Exit Property
            If m_ProjectGroupOveriding IsNot Nothing Then m_ProjectGroupOveriding.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
            If value IsNot Nothing Then value.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
            m_ProjectGroupOveriding = value
        End Set
    End Property

    Private m_ProjectGroupOveriding As ProjectGroup

    ''' <summary>
    ''' The resultant group must be a key of the definition's ProjectGroups; failing a group, the
    ''' project must be in UngroupedProjects. An activity with neither is always included.
    ''' </summary>
    Friend Overridable ReadOnly Property IsIncludedInSpecifiedForecast(SpecifiedForecastDefinition As ForecastDefinition) As Boolean
        Get
            Dim ProjGp As ProjectGroup = ProjectGroupResultant
            Dim ReturnValue As Boolean = True
            If ProjGp IsNot Nothing Then
                If Not SpecifiedForecastDefinition.ProjectGroups.ContainsKey(ProjGp) Then ReturnValue = False
            ElseIf Me.Project IsNot Nothing Then
                If Not SpecifiedForecastDefinition.UngroupedProjects.ContainsKey(Me.Project) Then ReturnValue = False
            End If
            Return ReturnValue
        End Get
    End Property


    ''' <summary>
    ''' The project group resultant which is of relevance when carrying a stochastic run. 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ProjectGroupResultant As ProjectGroup
        Get
            'If the object is associated with a directly specified project group, then this is the resultant
            If ProjectGroupOverriding IsNot Nothing Then Return ProjectGroupOverriding
            ' An overriding group takes precedence over the project's own group.
            If Me.Project IsNot Nothing Then Return Me.Project.ProjectGroup

            Return Nothing

        End Get
    End Property

    Public ReadOnly Property ProjectAsString As String
        Get
            If Project Is Nothing Then Return String.Empty
            Return Project.Name
        End Get
    End Property

    Public Property NameOfProjGpOverriding As String
        Get
            If ProjectGroupOverriding IsNot Nothing Then Return ProjectGroupOverriding.Name
            Return "{EE06C4D4-3DC5-4FE2-9049-A841F683A5EF}"

        End Get
        Set(value As String)
            ' Unlike ActivityGroupName, a blank string is not treated as "none" here; it is looked
            ' up by name like any other value.
            If value = "{EE06C4D4-3DC5-4FE2-9049-A841F683A5EF}" Then
                ProjectGroupOverriding = Nothing
            Else
                ProjectGroupOverriding = ParentModel.ProjectGroupFoundFromName(value, False)
            End If

        End Set
    End Property

    Public Property NameOfProject As String
        Get
            If Project IsNot Nothing Then Return Project.Name
            Return "{EE06C4D4-3DC5-4FE2-9049-A841F683A5EF}"
        End Get
        Set(value As String)
            ' The same key string clears the project, and any other value is looked up in the
            ' parent model.
            If value = "{EE06C4D4-3DC5-4FE2-9049-A841F683A5EF}" Then
                Project = Nothing
            Else
                Project = ParentModel.ProjectFoundFromName(value, False)
            End If

        End Set
    End Property

    Public ReadOnly Property ProjectGroupResultantAsString() As String
        Get
            If ProjectGroupResultant IsNot Nothing Then
                Return ProjectGroupResultant.Name
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <value></value>
    ''' <returns>True if the object is assigned to a project group which is included for forecast purposes</returns>
    ''' <remarks></remarks>
    Public Overridable ReadOnly Property IsIncludedInForecast As Boolean
        Get
            ' Inclusion comes from the resultant group if any, else from the project; an
            ' unassigned activity counts as included.
            Dim ProjGp As ProjectGroup = ProjectGroupResultant
            If ProjGp IsNot Nothing Then
                Return ProjGp.IncludedInForecast
            ElseIf Project IsNot Nothing Then
                Return Project.IncludedInForecast
            Else
                Return True
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property ScenarioNameUsedInForecast As String
        Get
            ' Only a forecast run has a forecast definition to consult, so any other model throws.
            If ParentModel.MeAsForecastRun Is Nothing Then
                Throw New ApplicationException("ActivityBase.ScenarioNameUsedInForecast should only be used in a ForecastRun. Please contact Support - tel +00 00 0000 0000 or email support@vendor.example. ")
            Else
                Dim SpecifiedScen As Scenario
                Dim Forec As ForecastDefinition = ParentModel.MeAsForecastRun.Forecast

                Dim ProjGp As ProjectGroup = Me.ProjectGroupResultant
                If ProjGp IsNot Nothing Then
                    ' The forecast definition is keyed by parent-model objects, so the group or
                    ' project is first mapped from the forecast run to its counterpart.
                    ' TryGetValue leaves SpecifiedScen as Nothing when no entry exists.
                    Forec.ProjectGroups.TryGetValue(ProjGp.MeInParentModel_ForEntityInForecastRun.AsProjectGroup, SpecifiedScen)
                ElseIf Project IsNot Nothing Then
                    Forec.UngroupedProjects.TryGetValue(Project.MeInParentModel_ForEntityInForecastRun.AsProject, SpecifiedScen)
                End If

                ' A scenario chosen per group or project is used only when the forecast allows
                ' individual scenarios; otherwise the base-class choice applies.
                If SpecifiedScen IsNot Nothing And Forec.AllowIndividualScenarios Then
                    Return SpecifiedScen.ScenarioName
                Else
                    Return MyBase.ScenarioNameUsedInForecast
                End If
            End If
        End Get
    End Property

End Class

''' <summary>
''' Per-scenario data of an activity: dates and cost, each of which defers to ImplementationWork
''' when a work item is assigned.
''' </summary>
<Serializable()> Public MustInherit Class ActivityBaseProperties
    Inherits EntityInScenario

    Sub New()

    End Sub

    Friend Sub New(ByVal Parent_Scenario As Scenario, ByVal ParentMsEntity As EntityInModel)
        MyBase.New(Parent_Scenario, ParentMsEntity)
        ' Defaults are the model's start date and one month later, and m_IsUsingDefaultDates stays
        ' True until either date setter runs.
        m_ImplementationDate = ParentMsEntity.ParentModel.StartDate
        m_TerminationDate = m_ImplementationDate.AddMonths(1)
    End Sub

    ''' <summary>
    ''' When this is set, the dates, cost, currency and cash flow are read from the work item. The
    ''' date setters then only clear the default-dates flag.
    ''' </summary>
    Public Overridable Property ImplementationWork As WorkItem

    Friend Overridable ReadOnly Property IsUsingDefaultDates As Boolean
        Get
            Return m_IsUsingDefaultDates
        End Get
    End Property

    Friend Overrides Sub Delete()

        'In case itis a well to delete, any work sequence which has been assigned to it must 
        'be deleted before the 'scenario property has been removed
        If ImplementationWork IsNot Nothing Then
            ' The work item is deleted before the base deletion removes this scenario entity.
            ImplementationWork.Delete(False)
        End If

        MyBase.Delete()
    End Sub

    Public ReadOnly Property ActivityBase As ActivityBase
        Get
            Return DirectCast(ModelEntity, ActivityBase)
        End Get
    End Property

    Public Overridable Property TerminationDate As Date
        Get
            If ImplementationWork Is Nothing Then
                Return m_TerminationDate
            Else
                Return ImplementationWork.FinishDate
            End If
        End Get
        Set(value As Date)
            m_IsUsingDefaultDates = False
            If ImplementationWork Is Nothing Then
                ' A termination date before the implementation date shifts both while keeping the
                ' duration. For example, implementation 100 and termination 130, set to 90, gives
                ' 60 and 90.
                If value >= ImplementationDate Then
                    m_TerminationDate = value
                Else
                    ' Duration is measured from the current values before any change. A negative
                    ' duration, or any duration when OmitChecks is set, is treated as zero, so
                    ' both dates then take the new value.
                    Dim activityDuration As TimeSpan = Me.TerminationDate - Me.ImplementationDate
                    If activityDuration < TimeSpan.Zero Or ParentModel.OmitChecks Then activityDuration = TimeSpan.Zero
                    m_TerminationDate = value
                    m_ImplementationDate = value - activityDuration
                End If

            End If
        End Set
    End Property

    ''' <summary>
    ''' Protected so that subclasses can read or reset whether default dates are still in use.
    ''' </summary>
    Protected m_IsUsingDefaultDates As Boolean = True

    Public Overridable ReadOnly Property GroupWorkStartDate As Date
        Get
            ' Subclasses can override this to start group work on a date other than the
            ' implementation date.
            Return ImplementationDate
        End Get
    End Property

    Protected m_ImplementationDate, m_TerminationDate As Date

    Public Overridable Property ImplementationDate As Date
        Get
            If ImplementationWork Is Nothing Then
                Return m_ImplementationDate
            Else
                Return ImplementationWork.StartDate
            End If
        End Get
        Set(value As Date)
            m_IsUsingDefaultDates = False
            If ImplementationWork Is Nothing Then
                ' An implementation date after the termination date carries the termination date
                ' along. For example, implementation 100 and termination 130, set to 150, gives
                ' 150 and 180.
                If value <= TerminationDate Then
                    m_ImplementationDate = value
                Else
                    Dim activityDuration As TimeSpan = Me.TerminationDate - Me.ImplementationDate
                    If activityDuration < TimeSpan.Zero Or ParentModel.OmitChecks Then activityDuration = TimeSpan.Zero
                    m_ImplementationDate = value
                    m_TerminationDate = value + activityDuration
                End If

            End If
        End Set
    End Property

    Public ReadOnly Property CurrencyUnit As String
        Get
            If ImplementationWork IsNot Nothing Then
                ' With a work item, currency and cash flow come from the work sequence that owns
                ' the item and not from the activity.
                Return ImplementationWork.ParentSequenceProperties.WorkSequence.CurrencyUnit
            Else
                Return ActivityBase.CurrencyUnit
            End If
        End Get
    End Property

    Public ReadOnly Property CashFlowName As String
        Get
            If ImplementationWork IsNot Nothing Then Return ImplementationWork.ParentSequenceProperties.WorkSequence.CashFlowName
            Return ActivityBase.CashFlowName

        End Get

    End Property

    Public MustOverride ReadOnly Property IsAssignableToWorkSequence As Boolean

    Private m_Cost As Double

    Public Overridable Property Cost As Double
        Get
            If ImplementationWork IsNot Nothing Then
                Return ImplementationWork.TotalCost
            Else
                Return m_Cost
            End If
        End Get
        Set(value As Double)
            ' The stored cost changes even while a work item is assigned, but the getter returns
            ' the work item's total cost until the work item is removed.
            m_Cost = value
        End Set
    End Property

    Public Overridable ReadOnly Property ImpactStartDate As Date
        Get
            ' The impact starts when the activity terminates, which with a work item is the work
            ' item's finish date.
            Return TerminationDate
        End Get
    End Property

    Public Overrides Sub CopySettingsTo(AnotherEntity As Entity)
        With DirectCast(AnotherEntity, ActivityBaseProperties)
            ' Without source work, any work item on the target is deleted, and the dates and cost
            ' are copied directly.
            If ImplementationWork Is Nothing Then
                If .ImplementationWork IsNot Nothing Then .ImplementationWork.Delete(False)
                ' Setting the implementation date first can push an earlier target termination
                ' forward; the next line then sets the final termination date.
                .ImplementationDate = ImplementationDate
                .TerminationDate = TerminationDate
                .Cost = Cost
            Else
                ' A work item is recreated only when copying into a different model whose target
                ' has no work item. Within the same model, the target's work item and dates are
                ' left unchanged.
                If Not .ModelEntity.ParentModel Is ModelEntity.ParentModel _
                    And .ImplementationWork Is Nothing Then
                    Dim AlternativeWorkSequence As WorkSequenceProperties
                    'Find an alternative work sequence in the destination scenario
                    AlternativeWorkSequence = .ParentScenario.WorkSequencePropsFoundFromName(ImplementationWork.ParentSequenceProperties.Name)
                    Dim PlaceInNewSequence As Integer

                    If AlternativeWorkSequence IsNot Nothing Then
                        ' The new item is placed before the earliest destination item whose name
                        ' matches an item that came after this one in the source sequence. For
                        ' example, a source of A, this, B, C and a destination of C, D, B gives
                        ' position 0. With no match, the position stays at the source sequence
                        ' count.
                        PlaceInNewSequence = ImplementationWork.ParentSequenceProperties.Count
                        For j As Integer = 0 To ImplementationWork.ParentSequenceProperties.Count - 1
                            Dim WorkleItem As WorkItem = ImplementationWork.ParentSequenceProperties.Item(j)
                            If WorkleItem.CurrentPlaceInSequence > ImplementationWork.CurrentPlaceInSequence Then
                                For i = 0 To AlternativeWorkSequence.Count - 1
                                    If AlternativeWorkSequence.Item(i).Name = WorkleItem.Name _
                                        And PlaceInNewSequence > i Then
                                        PlaceInNewSequence = i
                                    End If
                                Next
                            End If
                        Next

                        ' The new work item gets a fresh GUID string as its name.
                        With New WorkItem(AlternativeWorkSequence, Guid.NewGuid.ToString)
                            ' Only an ActivityProperties target can be linked to the new work
                            ' item; any other type throws.
                            If TypeOf AnotherEntity Is ActivityProperties Then
                                .ActivityBaseProps = DirectCast(AnotherEntity, ActivityProperties)

                            Else
                                Throw New ApplicationException("Unable to copy work sequence entry for '" & Name & "'. Please contact Support - tel +00 00 0000 0000 or email support@vendor.example. ")
                            End If

                            .MoveTo(PlaceInNewSequence, .ParentSequenceProperties)
                            ' Copying the duration makes the target's dates, now read from the
                            ' work item, follow the source's span.
                            .Duration = ImplementationWork.Duration
                        End With
                    End If

                End If

            End If

        End With

    End Sub
End Class
