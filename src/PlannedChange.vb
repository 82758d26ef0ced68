''' <summary>
''' Describes a scheduled change to one network node and applies it by copying values from its own
''' PlannedChangeProperties onto that node, skipping any left at -999.25 (or, for PipelineId, left
''' empty), optionally moving the node to a new parent or step parent, and multiplying the node's
''' running multipliers. SetupReverseChange must run before Exe_cute, because it captures the node's
''' current values into a separate reversal change. ApplyReverseChange later executes that reversal
''' and clears ImplementedFlag. Header fields are written to and read from the GUIPlannedChanges
''' table by paired SQL methods whose field names must match.
''' </summary>
Public Class PlannedChange
    Inherits Modification

    ''' <summary>
    ''' Set True at the end of Exe_cute and back to False by ApplyReverseChange.
    ''' </summary>
    Private m_ImplementedFlag As Boolean
    ''' <summary>
    ''' Built by SetupReverseChange from the node's values before this change runs, so executing it
    ''' restores them.
    ''' </summary>
    Private m_ReverseChange As PlannedChange

    ''' <summary>
    ''' Set True only on the reversal objects that SetupReverseChange creates.
    ''' </summary>
    Friend IsReversal As Boolean = False

    ''' <summary>
    ''' Only a Node can receive a pasted planned change; a null destination or any other entity type
    ''' is rejected.
    ''' </summary>
    Public Overrides Function IsValidForPaste(ByVal Destination As EntityInModel) As Boolean
        If Destination Is Nothing Then Return False
        If TypeOf (Destination) Is Node Then Return True
        Return False
    End Function
    Friend Overrides ReadOnly Property CollectionOfParentModel As IList
        Get
            Return ParentModel.PlannedChanges
        End Get
    End Property
    Protected Overrides Sub RemoveMeFromCollection(ByVal OfOldParentNode As Node)
        OfOldParentNode.PlannedChanges.Remove(Me)
    End Sub
    Protected Overrides Sub AddMeToCollection(ByVal OfNewParentNode As Node)
        OfNewParentNode.PlannedChanges.Add(Me)
    End Sub
    ''' <summary>
    ''' Every scenario gets a PlannedChangeProperties bound to this change; ForecastProperties reads
    ''' the first of these.
    ''' </summary>
    Friend Overrides Function AddNewScenarioEntity(ByVal ParentScenario As Scenario) As EntityInScenario
        Return New PlannedChangeProperties(ParentScenario, Me)
    End Function
    ''' <summary>
    ''' The first scenario entity holds the values that Exe_cute applies and SetupReverseChange
    ''' compares against.
    ''' </summary>
    Public ReadOnly Property ForecastProperties As PlannedChangeProperties
        Get
            Return ScenarioEntities(0)
        End Get
    End Property
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Name and parent model are handled entirely by the Modification base constructor.
    ''' </summary>
    Public Sub New(ByVal ParentRun As Model, ByVal NameOfChange As String)
        MyBase.New(ParentRun, NameOfChange)
    End Sub
    Friend Sub SetupReverseChange()
        ' The appended GUID keeps reversal names unique even when the same change is set up more
        ' than once.
        m_ReverseChange = New PlannedChange(ParentModel, "Reversal of " & Me.Name & "; " & Guid.NewGuid.ToString)
        m_ReverseChange.IsReversal = True
        ' Removing the reversal from the model's PlannedChanges list means it is reached only
        ' through m_ReverseChange.
        ParentModel.PlannedChanges.Remove(m_ReverseChange)
        ' The reversal targets the same node as this change, so its Exe_cute writes back onto that
        ' node.
        m_ReverseChange.EntityForModification = EntityForModification
        ' NPX is the node's forecast properties read before this change is applied, so every value
        ' copied from it is a value to restore.
        Dim NPX As NodeProperties = NodeForModification.ForecastProperties
        With m_ReverseChange.ForecastProperties
            ' Each field is captured only when this change sets it, so the reversal writes back no
            ' more than this change alters; here the node's current parent becomes the reversal's
            ' new parent.
            If ForecastProperties.NewParentNode IsNot Nothing Then .NewParentNode = NodeForModification.ParentNode

            If ForecastProperties.NewStepParent IsNot Nothing Then .NewStepParent = NodeForModification.StepParentNode

            If NodeForModification.ForecastProperties.TopChoke.FractionToStepParent = Choke.FractionToStepParentOptions.Fixed And NodeForModification.NodeTypeIsBase = False Then
                ' Exe_cute sets a carry-through factor to 1 minus the fraction, so the reversal
                ' stores 1 minus the current factor; a current factor of 0.3 gives a reversal
                ' fraction of 0.7, and executing it sets the factor to 1 - 0.7 = 0.3 again.
                If ForecastProperties.OilFractionToStepParent = -999.25 Then
                    .OilFractionToStepParent = -999.25
                Else
                    .OilFractionToStepParent = 1 - NPX.TopChoke.OilCarryThroughFactor
                End If
                If ForecastProperties.WaterFractionToStepParent = -999.25 Then
                    .WaterFractionToStepParent = -999.25
                Else
                    .WaterFractionToStepParent = 1 - NPX.TopChoke.WaterCarryThroughFactor
                End If
                If ForecastProperties.GasFractionToStepParent = -999.25 Then
                    .GasFractionToStepParent = -999.25
                Else
                    .GasFractionToStepParent = 1.0# - NPX.TopChoke.GasCarryThroughFactor
                End If
                If ForecastProperties.UdfFractionToStepParent = -999.25 Then
                    .UdfFractionToStepParent = -999.25
                Else
                    .UdfFractionToStepParent = 1 - NPX.TopChoke.UdfCarryThroughFactor
                End If
            End If

            ' The test reads this change's field, but the value stored is the node's current
            ' constraint, which the reversal puts back when executed.
            If ForecastProperties.LiquidConstraint <> -999.25 Then .LiquidConstraint = NPX.LiquidConstraint
            If ForecastProperties.OilConstraint <> -999.25 Then .OilConstraint = NPX.OilConstraint
            If ForecastProperties.WaterConstraint <> -999.25 Then .WaterConstraint = NPX.WaterConstraint
            If ForecastProperties.ProdGasConstraint <> -999.25 Then .ProdGasConstraint = NPX.ProdGasConstraint
            If ForecastProperties.TotalGasConstraint <> -999.25 Then .TotalGasConstraint = NPX.TotalGasConstraint
            If ForecastProperties.LiftGasConstraint <> -999.25 Then .LiftGasConstraint = NPX.LiftGasConstraint
            If ForecastProperties.LiftGasUsedConstraint <> -999.25 Then .LiftGasUsedConstraint = NPX.LiftGasUsedConstraint
            If ForecastProperties.TGLRConstraint <> -999.25 Then .TGLRConstraint = NPX.TGLRConstraint
            If ForecastProperties.UdfConstraint <> -999.25 Then .UdfConstraint = NPX.UdfConstraint
            If ForecastProperties.InjectionGasConstraint <> -999.25 Then .InjectionGasConstraint = NPX.InjectionGasConstraint
            If ForecastProperties.InjectionWaterConstraint <> -999.25 Then .InjectionWaterConstraint = NPX.InjectionWaterConstraint
            If ForecastProperties.PowerSuppliedConstraint <> -999.25 Then .PowerSuppliedConstraint = NPX.PowerSuppliedConstraint
            If ForecastProperties.GhgConstraint <> -999.25 Then .GhgConstraint = NPX.GhgConstraint

            If ForecastProperties.CO2FractionConstraint <> -999.25 Then .CO2FractionConstraint = NPX.CO2FractionConstraint
            If ForecastProperties.H2SFractionConstraint <> -999.25 Then .H2SFractionConstraint = NPX.H2SFractionConstraint
            If ForecastProperties.WaterCutConstraint <> -999.25 Then .WaterCutConstraint = NPX.WaterCutConstraint
            If ForecastProperties.TGORConstraint <> -999.25 Then .TGORConstraint = NPX.TGORConstraint
            If ForecastProperties.PGORConstraint <> -999.25 Then .PGORConstraint = NPX.PGORConstraint

            ' Abandonment limits are read from the node's top choke, the same place Exe_cute
            ' writes them.
            If ForecastProperties.AbandonmentOilRate <> -999.25 Then .AbandonmentOilRate = NPX.TopChoke.AbandonmentOilRate
            If ForecastProperties.AbandonmentGasRate <> -999.25 Then .AbandonmentGasRate = NPX.TopChoke.AbandonmentGasRate
            If ForecastProperties.AbandonmentWaterCut <> -999.25 Then .AbandonmentWaterCut = NPX.TopChoke.AbandonmentWaterCut
            If ForecastProperties.AbandonmentPGOR <> -999.25 Then .AbandonmentPGOR = NPX.TopChoke.AbandonmentPGOR

            ' Productivity index exists only on base nodes, where it is held by the well segment
            ' as InitialLiquidPI.
            If NodeForModification.NodeTypeIsBase AndAlso ForecastProperties.NewPi <> -999.25 Then .NewPi = NodeForModification.AsWellSegment.ForecastProperties.InitialLiquidPI

            ' NewBhp maps onto ManifoldPressureLimit and NewThp onto ThpLimit, mirroring Exe_cute.
            If ForecastProperties.NewBhp <> -999.25 Then .NewBhp = NPX.ManifoldPressureLimit

            If ForecastProperties.NewThp <> -999.25 Then .NewThp = NPX.ThpLimit

            ' When this change replaces transformation factors, the whole block of nine factors
            ' and the use flag is captured together.
            If ForecastProperties.NewTransformationFactors = True Then
                .NewTransformationFactors = True
                .UseTransformationFactors = NPX.UseTransformationFactors
                .OilToOilTransFactor = NPX.OilToOilTransFactor
                .OilToGasTransFactor = NPX.OilToGasTransFactor
                .OilToWaterTransFactor = NPX.OilToWaterTransFactor
                .GasToOilTransFactor = NPX.GasToOilTransFactor
                .GasToGasTransFactor = NPX.GasToGasTransFactor
                .GasToWaterTransFactor = NPX.GasToWaterTransFactor
                .WaterToOilTransFactor = NPX.WaterToOilTransFactor
                .WaterToGasTransFactor = NPX.WaterToGasTransFactor
                .WaterToWaterTransFactor = NPX.WaterToWaterTransFactor
            End If

            ' pipeline
            If ForecastProperties.PipelineId <> "" Then .PipelineId = NPX.TopPipelineId

            If NodeForModification.NodeTypeIsBase Then
                ' Exe_cute multiplies the node's running multipliers, so the reversal divides its
                ' own by this change's; with a reversal multiplier of 1 and a change multiplier of
                ' 2 the reversal holds 0.5, and applying both gives 2 × 0.5 = 1.
                .ReservesMultiplier /= ForecastProperties.ReservesMultiplier
                .RateMultiplier /= ForecastProperties.RateMultiplier
                .ValueMultiplier /= ForecastProperties.ValueMultiplier
            End If
            ' These three multipliers apply to every node type, not only base nodes.
            .GhgMultiplier /= ForecastProperties.GhgMultiplier
            .PowerUsedMultiplier /= ForecastProperties.PowerUsedMultiplier
            .FuelConsumptionMultiplier /= ForecastProperties.FuelConsumptionMultiplier

            If ForecastProperties.NewUptimeFactor <> -999.25 Then
                .NewUptimeFactor = NPX.UptimeFactor
            End If
        End With
    End Sub
    Friend Sub ApplyReverseChange()
        ' Needs SetupReverseChange to have run first, since m_ReverseChange is created only there.
        m_ReverseChange.Exe_cute()
        m_ImplementedFlag = False
    End Sub
    Friend Sub ExecuteMaxWellCountChange()
        ' Kept out of Exe_cute so the maximum well count can be applied on its own; -999.25 leaves
        ' it unchanged.
        If ForecastProperties.MaxWellCount <> -999.25 Then
            NodeForModification.ForecastProperties.MaxWellCount = ForecastProperties.MaxWellCount
        End If
    End Sub
    Public Sub Exe_cute()
        Dim OldParent As Node = NodeForModification.StepParentNode
        ' OldStepParent holds this change's target step parent, not the node's current one; it is
        ' what gets assigned to StepParentNode further down.
        Dim OldStepParent As Node = ForecastProperties.NewStepParent

        If ForecastProperties.NewParentNode IsNot Nothing Then
            If ForecastProperties.NewStepParent IsNot Nothing Then
                ' Parent and step parent must belong to the same network, otherwise the change is
                ' refused with an exception before anything is modified.
                If ForecastProperties.NewParentNode.ParentNetwork IsNot ForecastProperties.NewStepParent.ParentNetwork Then
                    Throw New Exception(Name & " (PlannedChange) - NewParentNode and NewStepParent must be in the same Network")
                End If
            End If
            ' OldNetwork is the node's current parent, read before reassignment so its network can
            ' be refreshed afterwards.
            Dim OldNetwork As Node = NodeForModification.ParentNode
            Dim NewNetwork As Node = ForecastProperties.NewParentNode

            NodeForModification.ParentNode = NewNetwork

            ' The network losing the node is always refreshed; the receiving network is refreshed
            ' only when it differs, avoiding a second refresh of the same one.
            OldNetwork.ParentNetwork.RefreshRequiredForEnabledNodesWithAncestorsPreceeding()
            If NewNetwork.ParentNetwork IsNot OldNetwork.ParentNetwork Then
                NewNetwork.ParentNetwork.RefreshRequiredForEnabledNodesWithAncestorsPreceeding()
            End If
        End If

        If ForecastProperties.NewStepParent IsNot Nothing Then NodeForModification.StepParentNode = OldStepParent

        ' Fractions are converted to carry-through factors as 1 minus the fraction, so a fraction
        ' of 0.25 gives a factor of 0.75; this applies only to non-base nodes whose top choke uses
        ' fixed fractions.
        If NodeForModification.ForecastProperties.TopChoke.FractionToStepParent = Choke.FractionToStepParentOptions.Fixed And NodeForModification.NodeTypeIsBase = False Then
            With NodeForModification.ForecastProperties.TopChoke
                If ForecastProperties.OilFractionToStepParent <> -999.25 Then .OilCarryThroughFactor = 1 - ForecastProperties.OilFractionToStepParent
                If ForecastProperties.WaterFractionToStepParent <> -999.25 Then .WaterCarryThroughFactor = 1 - ForecastProperties.WaterFractionToStepParent
                If ForecastProperties.GasFractionToStepParent <> -999.25 Then .GasCarryThroughFactor = 1 - ForecastProperties.GasFractionToStepParent
                If ForecastProperties.UdfFractionToStepParent <> -999.25 Then .UdfCarryThroughFactor = 1 - ForecastProperties.UdfFractionToStepParent
            End With
        End If

        ' Each constraint is overwritten only when this change holds a value other than -999.25;
        ' the rest keep the node's current setting.
        With NodeForModification.ForecastProperties
            If ForecastProperties.LiquidConstraint <> -999.25 Then .LiquidConstraint = ForecastProperties.LiquidConstraint
            If ForecastProperties.OilConstraint <> -999.25 Then .OilConstraint = ForecastProperties.OilConstraint
            If ForecastProperties.WaterConstraint <> -999.25 Then .WaterConstraint = ForecastProperties.WaterConstraint
            If ForecastProperties.ProdGasConstraint <> -999.25 Then .ProdGasConstraint = ForecastProperties.ProdGasConstraint
            If ForecastProperties.TotalGasConstraint <> -999.25 Then .TotalGasConstraint = ForecastProperties.TotalGasConstraint
            If ForecastProperties.LiftGasConstraint <> -999.25 Then .LiftGasConstraint = ForecastProperties.LiftGasConstraint
            If ForecastProperties.LiftGasUsedConstraint <> -999.25 Then .LiftGasUsedConstraint = ForecastProperties.LiftGasUsedConstraint
            If ForecastProperties.TGLRConstraint <> -999.25 Then .TGLRConstraint = ForecastProperties.TGLRConstraint
            If ForecastProperties.UdfConstraint <> -999.25 Then .UdfConstraint = ForecastProperties.UdfConstraint

            If ForecastProperties.CO2FractionConstraint <> -999.25 Then .CO2FractionConstraint = ForecastProperties.CO2FractionConstraint
            If ForecastProperties.H2SFractionConstraint <> -999.25 Then .H2SFractionConstraint = ForecastProperties.H2SFractionConstraint
            If ForecastProperties.WaterCutConstraint <> -999.25 Then .WaterCutConstraint = ForecastProperties.WaterCutConstraint
            If ForecastProperties.TGORConstraint <> -999.25 Then .TGORConstraint = ForecastProperties.TGORConstraint
            If ForecastProperties.PGORConstraint <> -999.25 Then .PGORConstraint = ForecastProperties.PGORConstraint

            If ForecastProperties.AbandonmentOilRate <> -999.25 Then .TopChoke.AbandonmentOilRate = ForecastProperties.AbandonmentOilRate
            If ForecastProperties.AbandonmentGasRate <> -999.25 Then .TopChoke.AbandonmentGasRate = ForecastProperties.AbandonmentGasRate
            If ForecastProperties.AbandonmentWaterCut <> -999.25 Then .TopChoke.AbandonmentWaterCut = ForecastProperties.AbandonmentWaterCut
            If ForecastProperties.AbandonmentPGOR <> -999.25 Then .TopChoke.AbandonmentPGOR = ForecastProperties.AbandonmentPGOR

            ' NewBhp is stored as the manifold pressure limit and NewThp as the THP limit.
            If ForecastProperties.NewBhp <> -999.25 Then
                .ManifoldPressureLimit = ForecastProperties.NewBhp
            End If
            If ForecastProperties.NewThp <> -999.25 Then
                .ThpLimit = ForecastProperties.NewThp
            End If

            If ForecastProperties.InjectionGasConstraint <> -999.25 Then .InjectionGasConstraint = ForecastProperties.InjectionGasConstraint
            If ForecastProperties.InjectionWaterConstraint <> -999.25 Then .InjectionWaterConstraint = ForecastProperties.InjectionWaterConstraint
            If ForecastProperties.PowerSuppliedConstraint <> -999.25 Then .PowerSuppliedConstraint = ForecastProperties.PowerSuppliedConstraint
            If ForecastProperties.GhgConstraint <> -999.25 Then .GhgConstraint = ForecastProperties.GhgConstraint
        End With
        ' Only base nodes have a well segment, so the new PI is applied only to them.
        If NodeForModification.NodeTypeIsBase Then
            With NodeForModification.AsWellSegment.ForecastProperties
                If ForecastProperties.NewPi <> -999.25 Then .InitialLiquidPI = ForecastProperties.NewPi
            End With
        End If

        ' When the flag is set, every factor and the use flag are copied as a block with no
        ' -999.25 check.
        If ForecastProperties.NewTransformationFactors = True Then
            With NodeForModification.ForecastProperties
                .UseTransformationFactors = ForecastProperties.UseTransformationFactors

                .OilToOilTransFactor = ForecastProperties.OilToOilTransFactor
                .OilToGasTransFactor = ForecastProperties.OilToGasTransFactor
                .OilToWaterTransFactor = ForecastProperties.OilToWaterTransFactor

                .GasToOilTransFactor = ForecastProperties.GasToOilTransFactor
                .GasToGasTransFactor = ForecastProperties.GasToGasTransFactor
                .GasToWaterTransFactor = ForecastProperties.GasToWaterTransFactor

                .WaterToOilTransFactor = ForecastProperties.WaterToOilTransFactor
                .WaterToGasTransFactor = ForecastProperties.WaterToGasTransFactor
                .WaterToWaterTransFactor = ForecastProperties.WaterToWaterTransFactor
            End With
        End If

        ' pipeline 
        If ForecastProperties.PipelineId <> "" Then
            ' After the top pipeline changes, the pressure-table calculation object is set up
            ' again so it matches the new pipeline.
            NodeForModification.ForecastProperties.TopPipelineId = ForecastProperties.PipelineId
            NodeForModification.SetUpPressureTableCalculationObjectIfToBeUsed()
        End If

        If NodeForModification.NodeTypeIsBase Then
            With NodeForModification.AsWellSegment
                ' Multipliers compound across changes: two changes with rate multipliers 2 and 1.5
                ' leave the segment at 3 times its starting value.
                .ReservesMultiplierAfterPlannedChangesAndInfillWells = .ReservesMultiplierAfterPlannedChangesAndInfillWells * ForecastProperties.ReservesMultiplier
                .RateMultiplierAfterPlannedChanges = .RateMultiplierAfterPlannedChanges * ForecastProperties.RateMultiplier
                .ValueMultiplierAfterPlannedChanges = .ValueMultiplierAfterPlannedChanges * ForecastProperties.ValueMultiplier
            End With
        End If
        ' These three multipliers compound on every node type; a multiplier of 1 leaves them
        ' unchanged.
        NodeForModification.GhgMultiplierAfterPlannedChanges *= ForecastProperties.GhgMultiplier
        NodeForModification.PowerUsedMultiplierAfterPlannedChanges *= ForecastProperties.PowerUsedMultiplier
        NodeForModification.FuelConsumptionMultiplierAfterPlannedChanges *= ForecastProperties.FuelConsumptionMultiplier

        If ForecastProperties.NewUptimeFactor <> -999.25 Then
            NodeForModification.ForecastProperties.UptimeFactor = ForecastProperties.NewUptimeFactor
        End If
        ' Set only after every step has run; an exception part way through leaves the flag
        ' unchanged.
        m_ImplementedFlag = True
    End Sub
    Public ReadOnly Property ImplementedFlag As Boolean
        Get
            Return m_ImplementedFlag
        End Get
    End Property
    ''' <summary>
    ''' Fills the fields that GetSqlInsertion declared; the names used here must match those
    ''' declarations.
    ''' </summary>
    Protected Overrides Sub WritePropertiesToSqlInsertion(ByVal SharedSqlInsertion As SqlInsertion)
        With SharedSqlInsertion
            .ChangeValue("NameOfChange", Name)
            .ChangeValue("Id", Id)
            .ChangeValue("PlatformToChange", NodeForModification.Name)
            .ChangeValue("OmitFromImpactReport", OmitFromImpactReport)
            ' Optional links are written as their names, or Nothing when absent, which
            ' ReadPropertiesFromRecordSet turns back into an empty-name lookup.
            If Project IsNot Nothing Then
                .ChangeValue("Project", Project.Name)
            Else
                .ChangeValue("Project", Nothing)
            End If
            If ProjectGroupOverriding IsNot Nothing Then
                .ChangeValue("ProjectGroupOverriding", ProjectGroupOverriding.Name)
            Else
                .ChangeValue("ProjectGroupOverriding", Nothing)
            End If
            If ActivityGroup IsNot Nothing Then
                .ChangeValue("ActivityGroup", ActivityGroup.Name)
            Else
                .ChangeValue("ActivityGroup", Nothing)
            End If
            .ChangeValue("CurrencyUnit", CurrencyUnit)
            .ChangeValue("CashFlow", CashFlowName)
            .ChangeValue("Remarks", Remarks.ToString)
        End With
        ' Approval fields are written after the change's own fields, to the same insertion.
        WriteApprovalInfoToSqlInsertion(SharedSqlInsertion)
    End Sub
    Friend Overrides Function GetSqlInsertion(ByVal Database As FUTUREDatabase) As SqlInsertion
        ' Declares the table's columns with empty values; WritePropertiesToSqlInsertion later
        ' fills each one in.
        Dim Ins As New SqlInsertion(Database) With {.TableName = DatabaseTableName()}

        With Ins
            ' The Run column is declared here but not filled by WritePropertiesToSqlInsertion.
            .AddField("Run", Nothing, FutureDataType.ftString)

            .AddField("NameOfChange", Nothing, FutureDataType.ftString)
            .AddField("Id", Nothing, FutureDataType.ftString)
            .AddField("PlatformToChange", Nothing, FutureDataType.ftString)
            .AddField("OmitFromImpactReport", Nothing, FutureDataType.ftBoolean)
            .AddField("Project", Nothing, FutureDataType.ftString)
            .AddField("ProjectGroupOverriding", Nothing, FutureDataType.ftString)
            .AddField("ActivityGroup", Nothing, FutureDataType.ftString)
            .AddField("CurrencyUnit", Nothing, FutureDataType.ftString)
            .AddField("CashFlow", Nothing, FutureDataType.ftString)
            ' Remarks is given the current text at creation and is rewritten when the properties
            ' are written.
            .AddField("Remarks", Remarks.ToString, FutureDataType.ftMemo)
        End With
        ' Approval columns are declared after the change's own columns, matching the order they
        ' are written in.
        EntityInModel.AddApprovalInfoToSqlInsertion(Ins)
        Return Ins
    End Function
    Friend Overrides Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet, ByVal RunID As String, ByVal DatabaseToRead As FUTUREDatabase)
        ' Names are read back from the same columns written by WritePropertiesToSqlInsertion, and
        ' the target node is found by its name.
        Name = RS.Fields("NameOfChange").Value
        Id = Utilities.RemoveDBNullsFromIdString(RS.Fields("Id").Value)
        EntityForModification = ParentModel.NodeFoundFromName(RS.Fields("PlatformToChange").Value, True, True)
        ' Database nulls become defaults: false for OmitFromImpactReport and an empty name for
        ' optional links, which are then looked up by that name.
        OmitFromImpactReport = Utilities.RemoveDBNullsFromBoolean(RS.Fields("OmitFromImpactReport").Value, False)
        Project = ParentModel.ProjectFoundFromName(Utilities.RemoveDBNullsFromString(RS.Fields("Project").Value, ""), False)
        ProjectGroupOverriding = ParentModel.ProjectGroupFoundFromName(Utilities.RemoveDBNullsFromString(RS.Fields("ProjectGroupOverriding").Value, ""), False)
        ActivityGroup = ParentModel.ActivityGroupFoundFromName(Utilities.RemoveDBNullsFromString(RS.Fields("ActivityGroup").Value, ""), False)
        ' A missing currency falls back to the model's currency string, and a missing cash flow
        ' falls back to the model's first cash flow.
        CurrencyUnit = Utilities.RemoveDBNullsFromString(RS.Fields("CurrencyUnit").Value, ParentModel.CurrencyString)
        CashFlowName = Utilities.RemoveDBNullsFromString(RS.Fields("CashFlow").Value, ParentModel.CashFlows(0))
        Remarks = New System.Text.StringBuilder(Utilities.RemoveDBNullsFromString(RS.Fields("Remarks").Value, ""))
        ReadApprovalInfoFromRecordSet(RS)

        ' The target node is told its planned changes have changed once all fields, including
        ' approval info, are loaded.
        NodeForModification.NotifyPropertyChanged("Planned Changes")
    End Sub
    ''' <summary>
    ''' The column that holds the change's name, matching the NameOfChange field used for reading
    ''' and writing.
    ''' </summary>
    Friend Overrides Function DatabaseFieldHoldingName() As String
        Return "NameOfChange"
    End Function
    Friend Overrides Function DatabaseTableName() As String
        Return "GUIPlannedChanges"
    End Function
End Class
