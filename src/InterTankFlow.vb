''' <summary>
''' A flow between two reservoir tanks, driven by their pressure difference less a hydrostatic
''' drop, with a flow index per fluid (InterTankFlowProperties). Flows from the end to the source
''' tank when the difference is negative. Drawn as a link on the reservoirs map.
''' </summary>
Public Class InterTankFlow : Inherits EntityInModelWithForecastProfile
    Implements IEntityWithGUI

    ''' <summary>
    ''' Either end may be Nothing. CalculateFlowInCurrentStep and UpdateTanksWithFlow then do
    ''' nothing.
    ''' </summary>
    Private m_SourceReservoir As Reservoir
    Private m_EndReservoir As Reservoir
    ' Volumes moved from source to end in the current sub-interval.
    Friend FlowInCurrentStep As New DoubleFluidSet

    Public Sub New()
        MyBase.New()
        ' Both constructors set the same two flags.
        m_UsesAutomaticSchema = True
        UsesAutomaticCopyTo = True
    End Sub

    Public Sub New(ByVal ParentModel As Model, ByVal NameOfFlow As String)
        MyBase.New(ParentModel, NameOfFlow)
        m_UsesAutomaticSchema = True
        UsesAutomaticCopyTo = True
    End Sub

    Friend ReadOnly Property ForecastProperties As InterTankFlowProperties
        Get
            ' The calculation takes the first scenario entity's ParentScenario to find the tanks
            ' of both reservoirs.
            Return CType(ScenarioEntities(0), InterTankFlowProperties)
        End Get
    End Property

    Friend Overrides Function AddNewScenarioEntity(ByVal ParentScenario As Scenario) As EntityInScenario
        Return New InterTankFlowProperties(ParentScenario, Me)
    End Function

    Friend Overrides ReadOnly Property CollectionOfParentModel() As System.Collections.IList
        Get
            Return ParentModel.InterTankFlows
        End Get
    End Property

    Friend Overrides ReadOnly Property UsesSumOfWellsForProfiles() As Boolean
        Get
            ' False because the profile is not a sum over wells; CalculateFlowInCurrentStep adds
            ' the moved volumes to RatesCD itself.
            Return False
        End Get
    End Property

    Protected Overrides Function GetWeightedNodes() As WeightedSet(Of Node)
        'a flow between tanks has no wells.
        Return New WeightedSet(Of Node)
    End Function

    Protected Overrides Sub Delete_EntitySpecific()
        MyBase.Delete_EntitySpecific()
        ' The fields are cleared directly, not through the setters, so no property-change
        ' notification is raised on delete.
        m_SourceReservoir = Nothing
        m_EndReservoir = Nothing
    End Sub

#Region " Reservoirs "
    Public Property SourceReservoir() As Reservoir
        Get
            Return m_SourceReservoir
        End Get
        Set(ByVal value As Reservoir)
            ' The comparison is by reference, so assigning the reservoir already held raises no
            ' notification.
            If value IsNot m_SourceReservoir Then
                m_SourceReservoir = value
                NotifyPropertyChanged("SourceReservoir")
            End If
        End Set
    End Property

    Public Property SourceReservoirName() As String
        Get
            If m_SourceReservoir IsNot Nothing Then Return m_SourceReservoir.Name Else Return ""
        End Get
        Set(ByVal Value As String)
            ' Going through SourceReservoir means a change still raises its notification.
            SourceReservoir = ParentModel.ReservoirFoundFromName(Value, True)
        End Set
    End Property

    Public Property EndReservoir() As Reservoir
        Get
            Return m_EndReservoir
        End Get
        Set(ByVal value As Reservoir)
            If value IsNot m_EndReservoir Then
                m_EndReservoir = value
                NotifyPropertyChanged("EndReservoir")
            End If
        End Set
    End Property

    Public Property EndReservoirName() As String
        Get
            If m_EndReservoir IsNot Nothing Then Return m_EndReservoir.Name Else Return ""
        End Get
        Set(ByVal Value As String)
            EndReservoir = ParentModel.ReservoirFoundFromName(Value, True)
        End Set
    End Property

    Public Sub SwopSourceAndEndReservoirs()
        ' Both setters are used, so each end raises its notification if it actually changed.
        Dim temp As Reservoir = EndReservoir
        EndReservoir = SourceReservoir
        SourceReservoir = temp
    End Sub

    ''' <summary>
    ''' Joins the first two reservoirs of the model, or the preferred one and another.
    ''' </summary>
    Friend Sub SetInitialReservoirs(Optional ByVal PreferredReservoir As Reservoir = Nothing)
        ' If PreferredReservoir is Reservoirs(2), source becomes Reservoirs(2) and end becomes
        ' Reservoirs(0). With no preferred reservoir, source is Reservoirs(0) and end is the first
        ' other reservoir in the list.
        If ParentModel.Reservoirs.Count < 2 Then Throw New ApplicationException("Do not have two reservoirs to use as initial set-up for a Inter-Tank Flow. ")
        If PreferredReservoir Is Nothing Then PreferredReservoir = ParentModel.Reservoirs(0)
        SourceReservoir = PreferredReservoir
        EndReservoir = ParentModel.Reservoirs.First(Function(r) r IsNot PreferredReservoir)
    End Sub
#End Region

#Region " Calculation "
    ''' <summary>
    ''' Flow over Duration days: index times (source pressure - end pressure - hydrostatic drop)
    ''' for each fluid, limited to what the giving tank holds.
    ''' </summary>
    Friend Sub CalculateFlowInCurrentStep(ByVal Duration As Double)
        ' The set is reset first, so any early exit leaves no flow from an earlier sub-interval
        ' for UpdateTanksWithFlow to apply.
        FlowInCurrentStep = New DoubleFluidSet
        If SourceReservoir Is Nothing OrElse EndReservoir Is Nothing Then Exit Sub
        Dim SourceTank As MatBal = CType(SourceReservoir.EntityInSpecifiedScenario(ForecastProperties.ParentScenario), ReservoirProperties).MaterialBalance
        Dim EndTank As MatBal = CType(EndReservoir.EntityInSpecifiedScenario(ForecastProperties.ParentScenario), ReservoirProperties).MaterialBalance
        ' The flow runs only when both tanks are used for reservoir pressure. And evaluates both
        ' sides.
        If Not (SourceTank.UseForReservoirPressure And EndTank.UseForReservoirPressure) Then Exit Sub
        ' With source 3000, end 2800 and a drop of 50, the driving pressure is 150 and the source
        ' gives. At -150 the end tank gives and the sign turns negative.
        Dim DrivingPressure As Double = SourceTank.Pressure - EndTank.Pressure - ForecastProperties.HydrostaticPressureDrop
        Dim Giver As MatBal = If(DrivingPressure >= 0, SourceTank, EndTank)
        With FlowInCurrentStep
            ' With OilFlowIndex 2, driving pressure 150 and Duration 10, the demand is 3000; if
            ' the giver's OIP is 2000, Oil is +2000. Max(0, …) keeps a negative amount in place
            ' from reversing the limit, and a zero driving pressure gives zero through Sign.
            .Oil = Math.Sign(DrivingPressure) * Math.Min(Math.Abs(ForecastProperties.OilFlowIndex * DrivingPressure * Duration), Math.Max(0, Giver.OIP))
            .TotalGas = Math.Sign(DrivingPressure) * Math.Min(Math.Abs(ForecastProperties.GasFlowIndex * DrivingPressure * Duration), Math.Max(0, Giver.GIP))
            ' The produced gas moved is taken equal to the total gas moved.
            .ProducedGas = .TotalGas
            .Water = Math.Sign(DrivingPressure) * Math.Min(Math.Abs(ForecastProperties.WaterFlowIndex * DrivingPressure * Duration), Math.Max(0, Giver.WIP))
        End With
        ' RatesCD sums the sub-intervals of a step until UpdateCumulatives_EntitySpecificPortion
        ' books and clears it.
        RatesCD = RatesCD + FlowInCurrentStep
    End Sub

    Friend Sub UpdateTanksWithFlow()
        ' Positive amounts leave the source and enter the end; negative amounts move the other way
        ' through the same arithmetic. Each call applies the flow once, so this must run once per
        ' CalculateFlowInCurrentStep.
        If SourceReservoir Is Nothing OrElse EndReservoir Is Nothing Then Exit Sub
        With CType(SourceReservoir.EntityInSpecifiedScenario(ForecastProperties.ParentScenario), ReservoirProperties).MaterialBalance
            .OIP -= FlowInCurrentStep.Oil
            .GIP -= FlowInCurrentStep.TotalGas
            .WIP -= FlowInCurrentStep.Water
            .Update()
        End With
        With CType(EndReservoir.EntityInSpecifiedScenario(ForecastProperties.ParentScenario), ReservoirProperties).MaterialBalance
            .OIP += FlowInCurrentStep.Oil
            .GIP += FlowInCurrentStep.TotalGas
            .WIP += FlowInCurrentStep.Water
            .Update()
        End With
    End Sub

    Friend Overrides Sub Initialise()
        MyBase.Initialise()
        ' This clears any flow left from an earlier run.
        FlowInCurrentStep = New DoubleFluidSet
    End Sub

    ''' <summary>
    ''' RatesCD holds the volumes moved in the step (summed over its sub-intervals); they are booked
    ''' as cumulatives and cleared for the next step.
    ''' </summary>
    Protected Overrides Sub UpdateCumulatives_EntitySpecificPortion(ByVal TimeIndex As Integer)
        ' In a variant forecast nothing is booked, but RatesCD is still cleared below.
        If Not ParentModel.MeAsForecastRun.Forecast.IsVariantForecast Then
            With ResultsProfile
                .Oil.Cumulative(TimeIndex) += RatesCD.Oil
                .TotalGas.Cumulative(TimeIndex) += RatesCD.TotalGas
                .ProdGas.Cumulative(TimeIndex) += RatesCD.ProducedGas
                .Water.Cumulative(TimeIndex) += RatesCD.Water
                ' Liquid is recomputed from the oil and water cumulatives rather than accumulated
                ' itself.
                .Liquid.Cumulative(TimeIndex) = .Oil.Cumulative(TimeIndex) + .Water.Cumulative(TimeIndex)
            End With
        End If
        RatesCD = New DoubleFluidSet
    End Sub

    Friend Sub MergeCalculatedHistoryAndReportProfiles()
        UpdateReportingProfile()
    End Sub
#End Region

#Region " Map "
    Public ReadOnly Property LeftCoordinate As Single Implements IEntityWithGUI.LeftCoordinate
        Get
            ' A link has no position of its own. It is drawn between its reservoirs, so both
            ' coordinates are 0.
            Return 0
        End Get
    End Property

    Public ReadOnly Property TopCoordinate As Single Implements IEntityWithGUI.TopCoordinate
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' The map the entity is drawn on: the model's reservoirs map.
    ''' </summary>
    Public ReadOnly Property parentEntity As IEntityWithMapGUI Implements IEntityWithGUI.parentEntity
        Get
            Return ParentModel.MyReservoirsContainer
        End Get
    End Property

    Private ReadOnly Property IEntityWithGUI_Name As String Implements IEntityWithGUI.Name
        Get
            Return Name
        End Get
    End Property

    ''' <summary>
    ''' A link is not held in a container.
    ''' </summary>
    Public ReadOnly Property ParentContainer As MapContainerLabel Implements IEntityWithGUI.ParentContainer
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ToolTipForGUI As String Implements IEntityWithGUI.ToolTipForGUI
        Get
            Return String.Format("{0}: from {1} to {2}", Name, SourceReservoirName, EndReservoirName)
        End Get
    End Property

    Public ReadOnly Property DetailsTextForGUI As String Implements IEntityWithGUI.DetailsTextForGUI
        Get
            Return ToolTipForGUI
        End Get
    End Property

    Public Property RotationAngle As Single Implements IEntityWithGUI.RotationAngle
        Get
            ' Rotation is always 0, and any value set is ignored.
            Return 0
        End Get
        Set(ByVal value As Single)
        End Set
    End Property

    ''' <summary>
    ''' Bounds and container changes made on the map are ignored, since a link's shape follows its
    ''' reservoirs.
    ''' </summary>
    Public Sub updateBoundsFromGUI(ByVal newBounds As RectangleF, ByVal newAngleDegree As Single) Implements IEntityWithGUI.updateBoundsFromGUI
    End Sub

    Public Sub updateContainerFromGUI(ByVal newContainer As MapContainerLabel) Implements IEntityWithGUI.updateContainerFromGUI
    End Sub
#End Region

End Class
