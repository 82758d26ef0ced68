''' <summary>
''' Planned change and schedule entity properties: derives from <see cref="ModificationProperties" /> for a <see cref="PlannedChange" />
''' </summary>
Public Class PlannedChangeProperties
    Inherits ModificationProperties

    ''' <summary>
    ''' True if new carry-through factors (to the step-parent network) are being defined
    ''' </summary>
    Public NewTransformationFactors As Boolean

    ''' <summary>
    ''' True if new oil/gas transformation factors are to be used
    ''' </summary>
    Public UseTransformationFactors As Boolean

    ''' <summary>
    ''' Transformation factor of oil to oil
    ''' </summary>
    Public OilToOilTransFactor As Double = 1

    ''' <summary>
    ''' Transformation factor of oil to water
    ''' </summary>
    Public OilToWaterTransFactor As Double

    ''' <summary>
    ''' Transformation factor of oil to gas
    ''' </summary>
    Public OilToGasTransFactor As Double

    ''' <summary>
    ''' Transformation factor of gas to gas
    ''' </summary>
    Public GasToGasTransFactor As Double = 1

    ''' <summary>
    ''' Transformation factor of gas to oil
    ''' </summary>
    Public GasToOilTransFactor As Double

    ''' <summary>
    ''' Transformation factor of gas to water
    ''' </summary>
    Public GasToWaterTransFactor As Double

    ''' <summary>
    ''' Transformation factor of water to water
    ''' </summary>
    Public WaterToWaterTransFactor As Double = 1

    ''' <summary>
    ''' Transformation factor of water to oil
    ''' </summary>
    Public WaterToOilTransFactor As Double

    ''' <summary>
    ''' Transformation factor of water to gas
    ''' </summary>
    Public WaterToGasTransFactor As Double

    ''' <summary>
    ''' The name of the pipeline table being implemented
    ''' </summary>
    Public PipelineId As String
    ''' <summary>
    ''' The reserves volume multiplier, applied to any reserves associated with the new candidate, or with new drilling (for APrObjects)
    ''' </summary>
    Private m_ReservesMultiplier As Double = 1

    ''' <summary>
    ''' The PV multiplier, applied to the value of production forecast from new candidates or from new drilling
    ''' </summary>
    Private m_ValueMultiplier As Double = 1

    ''' <summary>
    ''' The greenhouse gas multiplier, applied to the levels of greehouse gases (CO2Eq tonnes)
    ''' </summary>
    Private m_GhgMultiplier As Double = 1

    ''' <summary>
    ''' The power usage multiplier, applied to the power usage (MWs)
    ''' </summary>
    Private m_PowerUsedMultiplier As Double = 1

    ''' <summary>
    ''' The fuel gas multiplier, applied to the levels of fuel consumption
    ''' </summary>
    Private m_FuelConsumptionMultiplier As Double = 1

    Private m_NewParentNode As Node
    Private m_NewStepParent As Node
    Private m_GasLiftTargetTGLR As Double = VALUEFORUNCHANGED
    Private m_NewUptimefactor As Double = VALUEFORUNCHANGED
    Private m_Cost As Double

    ''' <summary>
    ''' The fraction of oil carried through to the step-parent
    ''' </summary>
    Private m_OilFractionToStepParent As Double = VALUEFORUNCHANGED

    ''' <summary>
    ''' The fraction of gas carried through to the step-parent
    ''' </summary>
    Private m_GasFractionToStepParent As Double = VALUEFORUNCHANGED

    ''' <summary>
    ''' The fraction of water carried through to the step-parent
    ''' </summary>
    Private m_WaterFractionToStepParent As Double = VALUEFORUNCHANGED

    ''' <summary>
    ''' The fraction of UDF carried through to the step-parent
    ''' </summary>
    Private m_UdfFractionToStepParent As Double = VALUEFORUNCHANGED

    ''' <summary>
    ''' An abandonment rate override for oil for APrObjects
    ''' </summary>
    Private m_AbandomentOilRate As Double = VALUEFORUNCHANGED

    ''' <summary>
    ''' An abandonment rate override for gas for APrObjects
    ''' </summary>
    Private m_AbandomentGasRate As Double = VALUEFORUNCHANGED

    ''' <summary>
    ''' An abandonment rate override for water cut for APrObjects
    ''' </summary>
    Private m_AbandomentWaterCut As Double = VALUEFORUNCHANGED
    ''' <summary>
    ''' An abandonment rate override for GOR for APrObjects
    ''' </summary>
    Private m_AbandomentGOR As Double = VALUEFORUNCHANGED

    ''' <summary>
    ''' The minimum multiplication factor allowed for the PCP: can be set to zero for a multiple of zero
    ''' </summary>
    Public Const MINIMUM_MULTIPLIER As Double = 0.000001
    ''' <summary>
    ''' Planned changes may leave their constraints at the unchanged marker, which
    ''' ConstraintDefaultValue also returns.
    ''' </summary>
    Public Overrides ReadOnly Property ConstraintsCanBeUnchanged As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Date upon which the record is to be terminated (and for planned events exists)
    ''' </summary>
    Public Overrides Property TerminationDate As Date
        Get
            Return MyBase.TerminationDate
        End Get
        Set(ByVal value As Date)
            ' This marks the dates as non-default even when the value itself is ignored because
            ' ImplementationWork is present.
            m_IsUsingDefaultDates = False
            If ImplementationWork Is Nothing Then
                ' a planned event
                m_TerminationDate = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date upon which the event occurs; for planned changes this is the termination date
    ''' </summary>
    Public Overrides Property ImplementationDate As Date
        Get
            ' Inside a property Get, assigning to the property's own name sets the return value
            ' and does not call the setter. A planned event therefore reports its termination date
            ' as its implementation date.
            If ImplementationWork Is Nothing Then
                ' a planned event
                ImplementationDate = Me.TerminationDate
            Else
                Return MyBase.ImplementationDate
            End If
        End Get
        Set(ByVal value As Date)
            MyBase.ImplementationDate = value
        End Set
    End Property

    Friend Overrides ReadOnly Property ConstraintDefaultValue As Double
        Get
            ' Constraints on a planned change start at the unchanged marker and not at a number.
            Return VALUEFORUNCHANGED
        End Get
    End Property

    ''' <summary>
    ''' The PGOR at which abandonment occurs
    ''' </summary>
    Public Property AbandonmentPGOR As Double
        Get
            Return m_AbandomentGOR
        End Get
        Set(value As Double)
            ' The unchanged marker is exempt from the sign check. ModelEntity.ParentModel is only
            ' dereferenced for a negative value, so it must be set before a negative value is
            ' assigned. A NaN read from a null column passes the check and is stored.
            If value < 0 And value <> VALUEFORUNCHANGED Then
                ' in a forecast-run it is possible to be allowed a negative production rate - the well then acts as a delegator or a generator
                If ModelEntity.ParentModel.MeAsForecastRun Is Nothing Then
                    Throw New ApplicationException("The abandonment GOR cannot be negative")
                End If
            End If
            m_AbandomentGOR = value
        End Set
    End Property

    ''' <summary>
    ''' The water-cut at which abandonment occurs
    ''' </summary>
    Public Property AbandonmentWaterCut As Double
        Get
            Return m_AbandomentWaterCut
        End Get
        Set(value As Double)
            If value < 0 And value <> VALUEFORUNCHANGED Then
                ' in a forecast-run it is possible to be allowed a negative production rate - the well then acts as a delegator or a generator
                If ModelEntity.ParentModel.MeAsForecastRun Is Nothing Then
                    Throw New ApplicationException("The abandonment water-cut cannot be negative")
                End If
            End If
            m_AbandomentWaterCut = value
        End Set
    End Property

    ''' <summary>
    ''' The gas rate at which abandonment occurs
    ''' </summary>
    Public Property AbandonmentGasRate As Double
        Get
            Return m_AbandomentGasRate
        End Get
        Set(value As Double)
            If value < 0 And value <> VALUEFORUNCHANGED Then
                ' in a forecast-run it is possible to be allowed a negative production rate - the well then acts as a delegator or a generator
                If ModelEntity.ParentModel.MeAsForecastRun Is Nothing Then
                    Throw New ApplicationException("The abandonment gas rate cannot be negative")
                End If
            End If
            m_AbandomentGasRate = value
        End Set
    End Property

    ''' <summary>
    ''' The oil rate at which abandonment occurs
    ''' </summary>
    Public Property AbandonmentOilRate As Double
        Get
            Return m_AbandomentOilRate
        End Get
        Set(value As Double)
            If value < 0 And value <> VALUEFORUNCHANGED Then
                ' in a forecast-run it is possible to be allowed a negative production rate - the well then acts as a delegator or a generator
                If ModelEntity.ParentModel.MeAsForecastRun Is Nothing Then
                    Throw New ApplicationException("The abandonment oil rate cannot be negative")
                End If
            End If
            m_AbandomentOilRate = value
        End Set
    End Property

    ''' <summary>
    ''' The fraction of production of OIL lost when the change occurs and transferred to the step-parent
    ''' </summary>
    Public Property OilFractionToStepParent As Double
        Get
            Return m_OilFractionToStepParent
        End Get
        Set(value As Double)
            ' A value outside 0 to 1 that is not the marker is replaced by the marker, with no
            ' error raised. NaN fails every comparison, so it is also stored as the marker.
            If Not (value = VALUEFORUNCHANGED Or (value >= 0 And value <= 1.0#)) Then
                value = VALUEFORUNCHANGED
            End If
            m_OilFractionToStepParent = value
        End Set
    End Property

    ''' <summary>
    ''' The fraction of production of GAS lost when the change occurs and transferred to the step-parent
    ''' </summary>
    Public Property GasFractionToStepParent As Double
        Get
            Return m_GasFractionToStepParent
        End Get
        Set(value As Double)
            If Not (value = VALUEFORUNCHANGED Or (value >= 0 And value <= 1.0#)) Then
                value = VALUEFORUNCHANGED
            End If
            m_GasFractionToStepParent = value
        End Set
    End Property

    ''' <summary>
    ''' The fraction of production of WATER lost when the change occurs and transferred to the step-parent
    ''' </summary>
    Public Property WaterFractionToStepParent As Double
        Get
            Return m_WaterFractionToStepParent
        End Get
        Set(value As Double)
            If Not (value = VALUEFORUNCHANGED Or (value >= 0 And value <= 1.0#)) Then
                value = VALUEFORUNCHANGED
            End If
            m_WaterFractionToStepParent = value
        End Set
    End Property

    ''' <summary>
    ''' The fraction of production of UDF lost when the change occurs and transferred to the step-parent
    ''' </summary>
    Public Property UdfFractionToStepParent As Double
        Get
            Return m_UdfFractionToStepParent
        End Get
        Set(value As Double)
            ' Unlike the other three fractions, an out-of-range UDF fraction raises an error
            ' outside a forecast run and is kept as given inside one. NaN passes both comparisons
            ' and is stored as it is.
            If ((value < 0 Or value > 1.0#) And value <> VALUEFORUNCHANGED) Then
                ' in a forecast-run it is possible to be allowed a negative production rate - the well then acts as a delegator or a generator
                If ModelEntity.ParentModel.MeAsForecastRun Is Nothing Then
                    Throw New ApplicationException("The FractionToStepParent must be between 0 and 1")
                End If
            End If
            m_UdfFractionToStepParent = value
        End Set
    End Property

    ''' <summary>
    ''' The reserves volume multiplier when associated with candidates or drilling (APrObjects)
    ''' </summary>
    Public Property ReservesMultiplier As Double
        Get
            ' Only base node types use the stored multiplier. For any other node type the getter
            ' reports 1, while the stored value is kept. CopySettingsTo and the database write
            ' both go through this getter, so they carry 1 for such nodes.
            If PlannedChange.NodeForModification.NodeTypeIsBase Then
                Return m_ReservesMultiplier
            Else
                Return 1.0#
            End If
        End Get
        Set(value As Double)
            ' don't limit the amount - user wants to try this limit, fine, let him
            If value < MINIMUM_MULTIPLIER Then value = MINIMUM_MULTIPLIER
            m_ReservesMultiplier = value
        End Set
    End Property

    ''' <summary>
    ''' The PV multiplier, applied to the value of production forecast from new candidates or from new drilling
    ''' </summary>
    Public Property ValueMultiplier As Double
        Get
            If PlannedChange.NodeForModification.NodeTypeIsBase Then
                Return m_ValueMultiplier
            Else
                Return 1.0#
            End If
        End Get
        Set(value As Double)
            ' don't limit the amount - user wants to try this limit cutoff, fine, let him
            If value < MINIMUM_MULTIPLIER Then value = MINIMUM_MULTIPLIER
            m_ValueMultiplier = value
        End Set
    End Property

    ''' <summary>
    ''' The greenhouse gas multiplier, applied to the levels of greehouse gases (CO2Eq tonnes)
    ''' </summary>
    Public Property GhgMultiplier As Double
        Get
            Return m_GhgMultiplier
        End Get
        Set(value As Double)
            ' don't limit the amount - user wants to try this limit cutoff, fine, let him
            If value < MINIMUM_MULTIPLIER Then value = MINIMUM_MULTIPLIER
            m_GhgMultiplier = value
        End Set
    End Property

    ''' <summary>
    ''' The power usage multiplier, applied to the power usage values (MWs)
    ''' </summary>
    Public Property PowerUsedMultiplier As Double
        Get
            Return m_PowerUsedMultiplier
        End Get
        Set(value As Double)
            ' don't limit the amount - user wants to try this limit cutoff, fine, let him
            If value < MINIMUM_MULTIPLIER Then value = MINIMUM_MULTIPLIER
            m_PowerUsedMultiplier = value
        End Set
    End Property

    ''' <summary>
    ''' The fuel gas multiplier, applied to the levels of fuel consumption
    ''' </summary>
    Public Property FuelConsumptionMultiplier As Double
        Get
            Return m_FuelConsumptionMultiplier
        End Get
        Set(value As Double)
            ' don't limit the amount - user wants to try this limit cutoff, fine, let him
            If value < MINIMUM_MULTIPLIER Then value = MINIMUM_MULTIPLIER
            m_FuelConsumptionMultiplier = value
        End Set
    End Property

    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' These three start as unchanged. When a record is read, its own null defaults are used
    ''' instead.
    ''' </summary>
    Public Property NewPi As Double = VALUEFORUNCHANGED
    Public Property NewBhp As Double = VALUEFORUNCHANGED
    Public Property NewThp As Double = VALUEFORUNCHANGED


    ''' <summary>
    ''' true of the nodes/wells fractions to step-parent can be unchanged (e.g. in forecast runs for override reasons)
    ''' </summary>
    Public ReadOnly Property IsFractionsToStepParentChangeableConstants As Boolean
        Get
            ' The scenario's entry for the modified entity is cast to NodeProperties. The cast
            ' throws if that entry is of another type.
            Return CType(Me.PlannedChange.EntityForModification.Entities(Me.ParentScenario), NodeProperties).IsFractionsToStepParentChangeableConstants
        End Get
    End Property


    ''' <summary>
    ''' The node properites this modification is applied to, from a scenario prospective
    ''' </summary>
    Public ReadOnly Property NodePropertiesForModification As NodeProperties
        Get
            ' The same cast as above applies, with the same failure if the scenario entry is not
            ' NodeProperties.
            Return CType(Me.PlannedChange.EntityForModification.Entities(Me.ParentScenario), NodeProperties)
        End Get
    End Property

    Friend Sub New(Parent_Scenario As Scenario, ParentMsEntity As EntityInModel)
        ' The date is set through the property, so it only takes the model start date when
        ' ImplementationWork is Nothing.
        MyBase.New(Parent_Scenario, ParentMsEntity)
        ' change date when added - generally added to change between runs 
        TerminationDate = ParentMsEntity.ParentModel.StartDate
    End Sub

    ''' <summary>
    ''' The node or well on which the change is made
    ''' </summary>
    Public ReadOnly Property PlannedChange As PlannedChange
        Get
            ' ModelEntity is returned as a PlannedChange by implicit conversion, which fails at
            ' run time if it is not one.
            Return ModelEntity
        End Get
    End Property

    ''' <summary>
    ''' The node uptime factor
    ''' </summary>
    Public Property NewUptimeFactor As Double
        Get
            Return m_NewUptimefactor
        End Get
        Set(value As Double)
            m_NewUptimefactor = value
        End Set
    End Property


    ''' <summary>
    ''' The node which is the new parent
    ''' </summary>
    Public Property NewParentNode As Node
        Get
            Return m_NewParentNode
        End Get
        Set(value As Node)
            m_NewParentNode = value
        End Set
    End Property

    ''' <summary>
    ''' The node that is the new step-parent
    ''' </summary>
    Public Property NewStepParent As Node
        Get
            Return m_NewStepParent
        End Get
        Set(value As Node)
            m_NewStepParent = value
        End Set
    End Property

    Public Overrides Sub CopySettingsTo(AnotherEntity As Entity)
        MyBase.CopySettingsTo(AnotherEntity)
        ' The cast fails at run time if AnotherEntity is not a PlannedChangeProperties.
        Dim another As PlannedChangeProperties = AnotherEntity
        With another
            If NewParentNode IsNot Nothing Then
                ' The parent is looked up by name in the target model and is not copied as an
                ' object reference.
                Dim foundNode As Node = .ParentModel.NodeFoundFromName(CType(NewParentNode, EntityInModelWithForecastProfile).Name, False, False)
                If foundNode IsNot Nothing Then
                    .NewParentNode = foundNode
                Else
                    ' need to handle the name missing - probably need to add a node to the model - need a list to be able to do this later
                    Dim newParentMissing As New NewParentOrStepParentMissingDuringPaste
                    newParentMissing.IsStepParent = False
                    newParentMissing.ForPlannedChangeProperties = another
                    newParentMissing.NameMissed = CType(NewParentNode, EntityInModelWithForecastProfile).Name
                    ' When the name is not found, the target keeps whatever NewParentNode it had.
                    ' The entry queued on fMainForm is the only record of the missing name.
                    fMainForm.PlannedChangesMissingNewParentOrStepAfterPaste.Add(newParentMissing)
                End If
            Else
                ' A source with no new parent clears any new parent the target had.
                .NewParentNode = Nothing
            End If

            If NewStepParent IsNot Nothing Then
                Dim foundNode As Node = .ParentModel.NodeFoundFromName(CType(NewStepParent, EntityInModelWithForecastProfile).Name, False, False)
                If foundNode IsNot Nothing Then
                    .NewStepParent = foundNode
                Else
                    ' need to handle the name missing - probably need to add a node to the model - need a list to be able to do this later
                    Dim newParentMissing As New NewParentOrStepParentMissingDuringPaste
                    newParentMissing.IsStepParent = True
                    newParentMissing.ForPlannedChangeProperties = another
                    newParentMissing.NameMissed = CType(NewStepParent, EntityInModelWithForecastProfile).Name
                    ' The same rules apply as for the new parent. An unmatched name is queued with
                    ' IsStepParent set to True, and the target keeps its previous step-parent.
                    fMainForm.PlannedChangesMissingNewParentOrStepAfterPaste.Add(newParentMissing)
                End If
            Else
                .NewStepParent = Nothing
            End If
            ' These assignments go through the target's setters. Fractions are checked again, and
            ' an abandonment value or the UDF fraction can throw if it is negative and the target
            ' model is not a forecast run.
            .TGLRConstraint = TGLRConstraint
            .OilFractionToStepParent = OilFractionToStepParent
            .WaterFractionToStepParent = WaterFractionToStepParent
            .GasFractionToStepParent = GasFractionToStepParent
            .UdfFractionToStepParent = UdfFractionToStepParent
            .NewTransformationFactors = NewTransformationFactors
            .UseTransformationFactors = UseTransformationFactors
            .OilToOilTransFactor = OilToOilTransFactor
            .OilToGasTransFactor = OilToGasTransFactor
            .OilToWaterTransFactor = OilToWaterTransFactor
            .GasToOilTransFactor = GasToOilTransFactor
            .GasToGasTransFactor = GasToGasTransFactor
            .GasToWaterTransFactor = GasToWaterTransFactor
            .WaterToOilTransFactor = WaterToOilTransFactor
            .WaterToGasTransFactor = WaterToGasTransFactor
            .WaterToWaterTransFactor = WaterToWaterTransFactor
            .AbandonmentOilRate = AbandonmentOilRate
            .AbandonmentGasRate = AbandonmentGasRate
            .AbandonmentWaterCut = AbandonmentWaterCut
            .AbandonmentPGOR = AbandonmentPGOR
            .NewUptimeFactor = NewUptimeFactor
            .NewPi = NewPi
            .NewBhp = NewBhp
            .NewThp = NewThp
            ' These read through the getters, so a non-base node copies 1 and not its stored
            ' reserves or value multiplier.
            .ReservesMultiplier = ReservesMultiplier
            .ValueMultiplier = ValueMultiplier
            .GhgMultiplier = GhgMultiplier
            .PowerUsedMultiplier = PowerUsedMultiplier
            .FuelConsumptionMultiplier = FuelConsumptionMultiplier
            .PipelineId = PipelineId

            ' The pipeline table is only pasted when the two models use different databases, the
            ' id is not blank, and the target database has no pipeline with that id.
            If Not PlannedChange.ParentModel.Database.IsSameDatabase(.PlannedChange.ParentModel.Database) Then
                If Trim(PipelineId) <> "" Then
                    If .PlannedChange.ParentModel.Database.DatabasePipelineFromId(PipelineId) Is Nothing Then
                        PlannedChange.ParentModel.Database.DatabasePipelineFromId(PipelineId).Paste(.PlannedChange.ParentModel.Database.HeadFolder)
                    End If
                End If
            End If


        End With
    End Sub

    Friend Overrides Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet, ByVal RunID As String,
                    DatabaseToRead As FUTUREDatabase)
        ' Only planned events take their date from the record. A null date falls back to the fixed
        ' default given in the call.
        If ImplementationWork Is Nothing Then
            TerminationDate = Utilities.RemoveDBNullsFromDate(RS.Fields("DateOfChange").Value, #1/1/1900#)
        End If
        Dim newParentName As String = Utilities.RemoveDBNullsFromString(RS.Fields("DestinationPlatform").Value, "")
        ' An empty name leaves NewParentNode as it already was; it is not cleared.
        If newParentName <> "" Then
            NewParentNode = ParentModel.NodeFoundFromName(newParentName, True, False)
        End If
        Dim newStepParentName As String = Utilities.RemoveDBNullsFromString(RS.Fields("NewStepParent").Value, "")
        If newStepParentName <> "" Then
            NewStepParent = ParentModel.NodeFoundFromName(newStepParentName, True, False)
        End If

        ' Null constraint columns become NaN, which is distinct from the VALUEFORUNCHANGED marker
        ' used as a default elsewhere in this method.
        MaxWellCount = Utilities.RemoveDBNulls(RS.Fields("MaxWellCount").Value, Double.NaN)
        OilConstraint = Utilities.RemoveDBNulls(RS.Fields("MaxOilRate").Value, Double.NaN)
        WaterConstraint = Utilities.RemoveDBNulls(RS.Fields("MaxWaterRate").Value, Double.NaN)
        LiquidConstraint = Utilities.RemoveDBNulls(RS.Fields("MaxLiquidRate").Value, Double.NaN)
        TotalGasConstraint = Utilities.RemoveDBNulls(RS.Fields("MaxGasRate").Value, Double.NaN)
        LiftGasConstraint = Utilities.RemoveDBNulls(RS.Fields("MaxLiftGasRate").Value, Double.NaN)

        Dim liftGasUsedDefault As Double = Double.NaN
        ' For databases in the older format, a null LiftGasUsedConstraint is read as unchanged and
        ' not as NaN.
        If ParentModel.IsReadingFromDatabaseWithOlderFormat(587) Then
            liftGasUsedDefault = VALUEFORUNCHANGED
        End If
        LiftGasUsedConstraint = Utilities.RemoveDBNulls(RS.Fields("LiftGasUsedConstraint").Value, liftGasUsedDefault)
        ProdGasConstraint = Utilities.RemoveDBNulls(RS.Fields("MaxProdGasRate").Value, Double.NaN)
        TGLRConstraint = Utilities.RemoveDBNulls(RS.Fields("GasLiftTargetTGLR").Value, Double.NaN)
        CO2FractionConstraint = Utilities.RemoveDBNulls(RS.Fields("CO2FractionConstraint").Value, Double.NaN)
        H2SFractionConstraint = Utilities.RemoveDBNulls(RS.Fields("H2SFractionConstraint").Value, Double.NaN)
        UdfConstraint = Utilities.RemoveDBNulls(RS.Fields("UdfConstraint").Value, Double.NaN)

        Dim injectionGasDefault As Double = Double.NaN
        Dim injectionWaterDefault As Double = Double.NaN
        ' These are older-format defaults for the injection constraints. On a production network a
        ' null means unchanged. On other networks the total gas and water constraints are copied,
        ' so those two must be read before this point.
        If ParentModel.IsReadingFromDatabaseWithOlderFormat(570) Then
            If PlannedChange.EntityForModification.AsNode.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                injectionGasDefault = VALUEFORUNCHANGED
                injectionWaterDefault = VALUEFORUNCHANGED
            Else
                injectionGasDefault = TotalGasConstraint
                injectionWaterDefault = WaterConstraint
            End If
        End If
        InjectionGasConstraint = Utilities.RemoveDBNulls(RS.Fields("InjectionGasConstraint").Value, injectionGasDefault)
        InjectionWaterConstraint = Utilities.RemoveDBNulls(RS.Fields("InjectionWaterConstraint").Value, injectionWaterDefault)
        PowerSuppliedConstraint = Utilities.RemoveDBNulls(RS.Fields("PowerConstraint").Value, Double.NaN)
        GhgConstraint = Utilities.RemoveDBNulls(RS.Fields("GhgConstraint").Value, Double.NaN)
        WaterCutConstraint = Utilities.RemoveDBNulls(RS.Fields("WaterCutConstraint").Value, Double.NaN)
        TGORConstraint = Utilities.RemoveDBNulls(RS.Fields("TGORConstraint").Value, Double.NaN)
        PGORConstraint = Utilities.RemoveDBNulls(RS.Fields("PGORConstraint").Value, Double.NaN)
        AbandonmentOilRate = Utilities.RemoveDBNulls(RS.Fields("AbandonmentOilRate").Value, Double.NaN)
        AbandonmentGasRate = Utilities.RemoveDBNulls(RS.Fields("AbandonmentGasRate").Value, Double.NaN)
        AbandonmentWaterCut = Utilities.RemoveDBNulls(RS.Fields("AbandonmentWaterCut").Value, Double.NaN)
        AbandonmentPGOR = Utilities.RemoveDBNulls(RS.Fields("AbandonmentGOR").Value, Double.NaN)
        ' A null NewPi falls back to 1.0E+20. NewBhp and NewThp fall back to NaN, and all three
        ' properties start at the unchanged marker.
        NewPi = Utilities.RemoveDBNulls(RS.Fields("NewPi").Value, 1.0E+20)
        NewBhp = Utilities.RemoveDBNulls(RS.Fields("NewBhp").Value, Double.NaN)
        NewThp = Utilities.RemoveDBNulls(RS.Fields("NewThp").Value, Double.NaN)
        RateMultiplier = Utilities.RemoveDBNulls(RS.Fields("RateMultiplier").Value, 1.0#)
        ReservesMultiplier = Utilities.RemoveDBNulls(RS.Fields("ReservesMultiplier").Value, 1.0#)
        ValueMultiplier = Utilities.RemoveDBNulls(RS.Fields("ValueMultiplier").Value, 1.0#)
        GhgMultiplier = Utilities.RemoveDBNulls(RS.Fields("GhgMultiplier").Value, 1.0#)
        PowerUsedMultiplier = Utilities.RemoveDBNulls(RS.Fields("PowerUsedMultiplier").Value, 1.0#)
        FuelConsumptionMultiplier = Utilities.RemoveDBNulls(RS.Fields("FuelConsumptionMultiplier").Value, 1.0#)

        ' The database holds carry-through factors, which are one minus the fraction to the
        ' step-parent. When this flag is false or null, all four fractions go back to the
        ' unchanged marker and the stored factors are ignored.
        If Not Utilities.RemoveDBNullsFromBoolean(RS.Fields("NewCarryThroughFactors").Value, False) Then
            OilFractionToStepParent = VALUEFORUNCHANGED
            WaterFractionToStepParent = VALUEFORUNCHANGED
            GasFractionToStepParent = VALUEFORUNCHANGED
            UdfFractionToStepParent = VALUEFORUNCHANGED
        Else
            ' A null factor reads as 1.0 and so becomes a fraction of 0. For example, a stored
            ' factor of 0.75 sends 0.25 of the oil to the step-parent.
            OilFractionToStepParent = ConvertSplitFraction(Utilities.RemoveDBNulls(RS.Fields("OilCarryThroughFactor").Value, 1.0#))
            WaterFractionToStepParent = ConvertSplitFraction(Utilities.RemoveDBNulls(RS.Fields("WaterCarryThroughFactor").Value, 1.0#))
            GasFractionToStepParent = ConvertSplitFraction(Utilities.RemoveDBNulls(RS.Fields("GasCarryThroughFactor").Value, 1.0#))
            UdfFractionToStepParent = ConvertSplitFraction(Utilities.RemoveDBNulls(RS.Fields("UdfCarryThroughFactor").Value, 1.0#))
        End If
        ' A null uptime reads as unchanged, which matches the field's initial value.
        NewUptimeFactor = Utilities.RemoveDBNulls(RS.Fields("NewUptime").Value, VALUEFORUNCHANGED)
        PipelineId = Utilities.RemoveDBNullsFromString(RS.Fields("PipelineTable").Value, "")
        NewTransformationFactors = Utilities.RemoveDBNullsFromBoolean(RS.Fields("NewTransformationFactors").Value, False)
        UseTransformationFactors = Utilities.RemoveDBNullsFromBoolean(RS.Fields("UseTransformationFactors").Value, False)
        Me.OilToOilTransFactor = Utilities.RemoveDBNulls(RS.Fields("OilToOilTransFactor").Value, 1.0#)
        Me.OilToGasTransFactor = Utilities.RemoveDBNulls(RS.Fields("OilToGasTransFactor").Value, 0.0#)
        Me.OilToWaterTransFactor = Utilities.RemoveDBNulls(RS.Fields("OilToWaterTransFactor").Value, 0.0#)
        Me.GasToOilTransFactor = Utilities.RemoveDBNulls(RS.Fields("GasToOilTransFactor").Value, 0.0#)
        Me.GasToGasTransFactor = Utilities.RemoveDBNulls(RS.Fields("GasToGasTransFactor").Value, 1.0#)
        Me.GasToWaterTransFactor = Utilities.RemoveDBNulls(RS.Fields("GasToWaterTransFactor").Value, 0.0#)
        Me.WaterToOilTransFactor = Utilities.RemoveDBNulls(RS.Fields("WaterToOilTransFactor").Value, 0.0#)
        Me.WaterToGasTransFactor = Utilities.RemoveDBNulls(RS.Fields("WaterToGasTransFactor").Value, 0.0#)
        Me.WaterToWaterTransFactor = Utilities.RemoveDBNulls(RS.Fields("WaterToWaterTransFactor").Value, 1.0#)

        ' A record gives either a number of time steps or an interval with a unit. The time-step
        ' column takes priority whenever it is not null.
        If IsDBNull(RS.Fields("RepeatEveryNTimeSteps").Value) Then
            RepeatInterval = Utilities.RemoveDBNulls(RS.Fields("RepeatInterval").Value, Double.NaN)
            Dim timeUnitText As String = Utilities.RemoveDBNullsFromString(RS.Fields("RepeatTimeUnit").Value, "Month")
            ' If the text is not a DateInterval name, TryParse still writes its output argument.
            ' That leaves RepeatTimeUnit at the enum's zero value.
            [Enum].TryParse(Of DateInterval)(timeUnitText, RepeatTimeUnit)
        Else
            Dim repeatSteps As Integer = Utilities.RemoveDBNullsFromInteger(RS.Fields("RepeatEveryNTimeSteps").Value, 0)
            ' Zero or negative steps leave the repeat settings untouched. The conversion uses the
            ' first time-step specification: 3 steps with a primary step length of 2 give a
            ' RepeatInterval of 6 in that specification's unit.
            If repeatSteps > 0 Then
                RepeatTimeUnit = ParentModel.TimeSteps.Specifications(0).StepLengthUnit
                RepeatInterval = repeatSteps * ParentModel.TimeSteps.Specifications(0).PrimaryStepLength
            End If
        End If
        HasRepeatEndDate = Utilities.RemoveDBNullsFromBoolean(RS.Fields("HasRepeatEndDate").Value, False)
        RepeatEndDate = Utilities.RemoveDBNullsFromDate(RS.Fields("RepeatEndDate").Value, #1/1/1900#)
        Me.Cost = Utilities.RemoveDBNulls(RS.Fields("Cost").Value, Double.NaN)
        Dim linkageText As String = Utilities.RemoveDBNullsFromString(RS.Fields("CompletionLinkage").Value, ActivityProperties.LinkageToGroup.ToGroupEnd.ToString())
        ' Enum.Parse throws for text that is not a LinkageToGroup name. A null column falls back
        ' to ToGroupEnd.
        CompletionLinkage = CType([Enum].Parse(GetType(ActivityProperties.LinkageToGroup), linkageText), ActivityProperties.LinkageToGroup)
        CompletionLag = Utilities.RemoveDBNulls(RS.Fields("CompletionLag").Value, 0.0#)
    End Sub

    ''' <summary>
    ''' Converts between a carry-through factor and a fraction to the step-parent, leaving the unchanged marker as it is
    ''' </summary>
    Friend Shared Function ConvertSplitFraction(FractionToOne As Double) As Double
        ' The marker is passed through as it is, because one minus the marker would be an ordinary
        ' number and would lose the unchanged meaning. No range check is made here; the fraction
        ' setters apply their own rules afterwards.
        If FractionToOne = VALUEFORUNCHANGED Then
            Return VALUEFORUNCHANGED
        Else
            Return 1.0# - FractionToOne
        End If
    End Function

    Protected Overrides Sub WritePropertiesToSqlInsertion(SharedSqlInsertion As SqlInsertion)
        With SharedSqlInsertion
            .ChangeValue("NameOfChange", Me.PlannedChange.Name)
            .ChangeValue("DateOfChange", TerminationDate)
            ' An empty name is written when there is no parent. The reader treats an empty name as
            ' leaving the parent as it was.
            If NewParentNode IsNot Nothing Then
                .ChangeValue("DestinationPlatform", CType(NewParentNode, EntityInModelWithForecastProfile).Name)
            Else
                .ChangeValue("DestinationPlatform", "")
            End If
            If NewStepParent IsNot Nothing Then
                .ChangeValue("NewStepParent", CType(NewStepParent, EntityInModelWithForecastProfile).Name)
            Else
                .ChangeValue("NewStepParent", "")
            End If
            .ChangeValue("NewUptime", NewUptimeFactor)
            .ChangeValue("MaxWellCount", MaxWellCount)
            .ChangeValue("MaxOilRate", OilConstraint)
            .ChangeValue("MaxWaterRate", WaterConstraint)
            .ChangeValue("MaxLiquidRate", LiquidConstraint)
            .ChangeValue("MaxGasRate", TotalGasConstraint)
            .ChangeValue("MaxLiftGasRate", LiftGasConstraint)
            .ChangeValue("LiftGasUsedConstraint", LiftGasUsedConstraint)
            .ChangeValue("MaxProdGasRate", ProdGasConstraint)
            .ChangeValue("UdfConstraint", UdfConstraint)
            .ChangeValue("WaterCutConstraint", WaterCutConstraint)
            .ChangeValue("TGORConstraint", TGORConstraint)
            .ChangeValue("PGORConstraint", PGORConstraint)
            .ChangeValue("CO2FractionConstraint", CO2FractionConstraint)
            .ChangeValue("H2SFractionConstraint", H2SFractionConstraint)
            .ChangeValue("InjectionGasConstraint", InjectionGasConstraint)
            .ChangeValue("InjectionWaterConstraint", InjectionWaterConstraint)
            .ChangeValue("PowerConstraint", PowerSuppliedConstraint)
            .ChangeValue("GhgConstraint", GhgConstraint)
            .ChangeValue("AbandonmentOilRate", AbandonmentOilRate)
            .ChangeValue("AbandonmentGasRate", AbandonmentGasRate)
            .ChangeValue("AbandonmentWaterCut", AbandonmentWaterCut)
            .ChangeValue("AbandonmentGOR", AbandonmentPGOR)
            .ChangeValue("GasLiftTargetTGLR", TGLRConstraint)
            .ChangeValue("NewPi", NewPi)
            .ChangeValue("NewBhp", NewBhp)
            .ChangeValue("NewThp", NewThp)
            .ChangeValue("RateMultiplier", RateMultiplier)
            .ChangeValue("ReservesMultiplier", ReservesMultiplier)
            .ChangeValue("ValueMultiplier", ValueMultiplier)
            .ChangeValue("GhgMultiplier", GhgMultiplier)
            .ChangeValue("PowerUsedMultiplier", PowerUsedMultiplier)
            .ChangeValue("FuelConsumptionMultiplier", FuelConsumptionMultiplier)
            ' This is always true, so a record written here is always read back through the
            ' conversion branch. The unchanged marker passes through ConvertSplitFraction
            ' untouched in both directions.
            .ChangeValue("NewCarryThroughFactors", True)
            ' Fractions are written back as carry-through factors, the inverse of the conversion
            ' on read. A fraction of 0.25 is stored as 0.75, and the unchanged marker is stored as
            ' the marker.
            .ChangeValue("OilCarryThroughFactor", ConvertSplitFraction(OilFractionToStepParent))
            .ChangeValue("WaterCarryThroughFactor", ConvertSplitFraction(WaterFractionToStepParent))
            .ChangeValue("GasCarryThroughFactor", ConvertSplitFraction(GasFractionToStepParent))
            .ChangeValue("UdfCarryThroughFactor", ConvertSplitFraction(UdfFractionToStepParent))
            .ChangeValue("PipelineTable", PipelineId)
            .ChangeValue("NewTransformationFactors", NewTransformationFactors)
            .ChangeValue("UseTransformationFactors", UseTransformationFactors)
            .ChangeValue("OilToOilTransFactor", OilToOilTransFactor)
            .ChangeValue("OilToGasTransFactor", OilToGasTransFactor)
            .ChangeValue("OilToWaterTransFactor", OilToWaterTransFactor)
            .ChangeValue("GasToOilTransFactor", GasToOilTransFactor)
            .ChangeValue("GasToGasTransFactor", GasToGasTransFactor)
            .ChangeValue("GasToWaterTransFactor", GasToWaterTransFactor)
            .ChangeValue("WaterToOilTransFactor", WaterToOilTransFactor)
            .ChangeValue("WaterToGasTransFactor", WaterToGasTransFactor)
            .ChangeValue("WaterToWaterTransFactor", WaterToWaterTransFactor)
            .ChangeValue("RepeatInterval", RepeatInterval)
            .ChangeValue("RepeatTimeUnit", RepeatTimeUnit)
            .ChangeValue("HasRepeatEndDate", HasRepeatEndDate)
            .ChangeValue("RepeatEndDate", RepeatEndDate)
            .ChangeValue("Cost", Cost)
            .ChangeValue("CompletionLinkage", CompletionLinkage.ToString())
            .ChangeValue("CompletionLag", CompletionLag)
        End With
    End Sub

    Friend Overrides Function GetSqlInsertion(Database As FUTUREDatabase) As SqlInsertion
        ' The field names here must match the names set in WritePropertiesToSqlInsertion and read
        ' in ReadPropertiesFromRecordSet. "Run" is added here but is not set in
        ' WritePropertiesToSqlInsertion.
        Dim insertion As New SqlInsertion(Database) With {.TableName = "GUIPlannedChanges"}
        insertion.AddField("Run", Nothing, FutureDataType.ftString)
        insertion.AddField("NameOfChange", Nothing, FutureDataType.ftString)
        insertion.AddField("DateOfChange", Nothing, FutureDataType.ftDate)
        insertion.AddField("DestinationPlatform", Nothing, FutureDataType.ftString)
        insertion.AddField("NewStepParent", Nothing, FutureDataType.ftString)
        insertion.AddField("NewUptime", Nothing, FutureDataType.ftdouble)
        insertion.AddField("MaxWellCount", Nothing, FutureDataType.ftdouble)
        insertion.AddField("MaxOilRate", Nothing, FutureDataType.ftdouble)
        insertion.AddField("MaxWaterRate", Nothing, FutureDataType.ftdouble)
        insertion.AddField("MaxLiquidRate", Nothing, FutureDataType.ftdouble)
        insertion.AddField("MaxGasRate", Nothing, FutureDataType.ftdouble)
        insertion.AddField("MaxLiftGasRate", Nothing, FutureDataType.ftdouble)
        insertion.AddField("MaxProdGasRate", Nothing, FutureDataType.ftdouble)
        insertion.AddField("LiftGasUsedConstraint", Nothing, FutureDataType.ftdouble)
        insertion.AddField("UdfConstraint", Nothing, FutureDataType.ftdouble)
        insertion.AddField("WaterCutConstraint", Nothing, FutureDataType.ftdouble)
        insertion.AddField("TGORConstraint", Nothing, FutureDataType.ftdouble)
        insertion.AddField("PGORConstraint", Nothing, FutureDataType.ftdouble)
        insertion.AddField("CO2FractionConstraint", Nothing, FutureDataType.ftdouble)
        insertion.AddField("H2SFractionConstraint", Nothing, FutureDataType.ftdouble)
        insertion.AddField("InjectionGasConstraint", Nothing, FutureDataType.ftdouble)
        insertion.AddField("InjectionWaterConstraint", Nothing, FutureDataType.ftdouble)
        insertion.AddField("PowerConstraint", Nothing, FutureDataType.ftdouble)
        insertion.AddField("GhgConstraint", Nothing, FutureDataType.ftdouble)
        insertion.AddField("AbandonmentOilRate", Nothing, FutureDataType.ftdouble)
        insertion.AddField("AbandonmentGasRate", Nothing, FutureDataType.ftdouble)
        insertion.AddField("AbandonmentWaterCut", Nothing, FutureDataType.ftdouble)
        insertion.AddField("AbandonmentGOR", Nothing, FutureDataType.ftdouble)
        insertion.AddField("GasLiftTargetTGLR", Nothing, FutureDataType.ftdouble)
        insertion.AddField("NewPi", Nothing, FutureDataType.ftdouble)
        insertion.AddField("NewBhp", Nothing, FutureDataType.ftdouble)
        insertion.AddField("NewThp", Nothing, FutureDataType.ftdouble)
        insertion.AddField("RateMultiplier", Nothing, FutureDataType.ftdouble)
        insertion.AddField("ReservesMultiplier", Nothing, FutureDataType.ftdouble)
        insertion.AddField("ValueMultiplier", Nothing, FutureDataType.ftdouble)
        insertion.AddField("GhgMultiplier", Nothing, FutureDataType.ftdouble)
        insertion.AddField("PowerUsedMultiplier", Nothing, FutureDataType.ftdouble)
        insertion.AddField("FuelConsumptionMultiplier", Nothing, FutureDataType.ftdouble)
        ' This defaults to true, which matches the value WritePropertiesToSqlInsertion always
        ' sets.
        insertion.AddField("NewCarryThroughFactors", True, FutureDataType.ftBoolean)
        insertion.AddField("OilCarryThroughFactor", Nothing, FutureDataType.ftdouble)
        insertion.AddField("WaterCarryThroughFactor", Nothing, FutureDataType.ftdouble)
        insertion.AddField("GasCarryThroughFactor", Nothing, FutureDataType.ftdouble)
        insertion.AddField("UdfCarryThroughFactor", Nothing, FutureDataType.ftdouble)
        insertion.AddField("PipelineTable", Nothing, FutureDataType.ftString)
        insertion.AddField("NewTransformationFactors", Nothing, FutureDataType.ftBoolean)
        insertion.AddField("UseTransformationFactors", Nothing, FutureDataType.ftBoolean)
        insertion.AddField("OilToOilTransFactor", Nothing, FutureDataType.ftdouble)
        insertion.AddField("OilToGasTransFactor", Nothing, FutureDataType.ftdouble)
        insertion.AddField("OilToWaterTransFactor", Nothing, FutureDataType.ftdouble)
        insertion.AddField("GasToOilTransFactor", Nothing, FutureDataType.ftdouble)
        insertion.AddField("GasToGasTransFactor", Nothing, FutureDataType.ftdouble)
        insertion.AddField("GasToWaterTransFactor", Nothing, FutureDataType.ftdouble)
        insertion.AddField("WaterToOilTransFactor", Nothing, FutureDataType.ftdouble)
        insertion.AddField("WaterToGasTransFactor", Nothing, FutureDataType.ftdouble)
        insertion.AddField("WaterToWaterTransFactor", Nothing, FutureDataType.ftdouble)
        insertion.AddField("RepeatInterval", Nothing, FutureDataType.ftdouble)
        insertion.AddField("RepeatTimeUnit", Nothing, FutureDataType.ftString)
        insertion.AddField("HasRepeatEndDate", Nothing, FutureDataType.ftBoolean)
        insertion.AddField("RepeatEndDate", Nothing, FutureDataType.ftDate)
        insertion.AddField("Cost", Nothing, FutureDataType.ftdouble)
        insertion.AddField("CompletionLinkage", Nothing, FutureDataType.ftString)
        insertion.AddField("CompletionLag", Nothing, FutureDataType.ftString)
        Return insertion
    End Function

    Friend Overrides Sub Delete()
        ' The node references are dropped before the base deletion runs.
        m_NewParentNode = Nothing
        m_NewStepParent = Nothing
        MyBase.Delete()
    End Sub

    ''' <summary>
    ''' A new parent or step-parent that could not be found by name when pasting a planned change into another model
    ''' </summary>
    Friend Class NewParentOrStepParentMissingDuringPaste
        ''' <summary>
        ''' This holds what is needed to set the link later: the properties to update, the name that
        ''' was not found, and whether it was for the parent or the step-parent.
        ''' </summary>
        Public ForPlannedChangeProperties As PlannedChangeProperties
        Public NameMissed As String
        Public IsStepParent As Boolean = False
    End Class

End Class
