' Reads and writes a node's database row, works out which base nodes feed this node's historical
' production and with what fluid weights, and turns tubing-head pressure into bottom-hole pressure
' through the node's pressure tables. It also builds map tooltips, lists ancestors and sums up
' on/off status across scenarios. GetSqlInsertion declares the columns,
' WritePropertiesToSqlInsertion fills them by the same names, and ReadPropertiesFromRecordSet
' reads them back by those names. The weighted-node set and the collective status are both cached
' in fields and rebuilt on next access after their reset methods clear them. The historical
' weights are built recursively: each node combines its children's cached sets with the
' transmission factors of its first scenario.
Imports FutureUtilities

Partial Public Class Node
    Inherits Activity
    Implements IEntityWithGUI, IEntityWithPrimaryDiagram


#Region "Tubing Tables (Pipelines)"
    ''' <summary>
    ''' Restores a non-base node from one record: identity, place in the network tree, sales
    ''' settings, map pictogram, constraint effect, coordinates, remarks and approval data. The
    ''' parent and step-parent are looked up by name through ParentModel, so those nodes must
    ''' already be resolvable by name when this runs.
    ''' </summary>
    Friend Overrides Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet, ByVal RunID As String, ByVal DatabaseToRead As FUTUREDatabase)
        Const routineName As String = "Future.Node.ReadNonBasePropertiesFromRecordSet"

        ' A base node is rejected with an error raised under routineName before any field is read.
        If Me.NodeTypeIsBase Then Err.Raise(-2147214504, routineName, _
                "Routine erroneously called from a base node (i.e. well). Contact Contoso Ltd")

        MyBase.Name = Utilities.RemoveDBNullsFromString(RS.Fields("Node").Value, "")
        Me.Id = Utilities.RemoveDBNullsFromIdString(RS.Fields("Id").Value)

        Dim ParentSetting As String = Utilities.RemoveDBNullsFromString(RS.Fields("Parent").Value, "")
        ' "<HeadNode>" is the same marker the writer stores for a network's head node. In that
        ' branch this node becomes the head of the network named in the Network column, and
        ' ParentNode and StepParentNode are not assigned here.
        If ParentSetting = "<HeadNode>" Then
            Me.ParentModel.NetworkFoundFromName(Utilities.RemoveDBNullsFromString(RS.Fields("Network").Value, ""), False).SetHeadNode(Me)
        Else
            Me.ParentNode = Me.ParentModel.NodeFoundFromName(Utilities.RemoveDBNullsFromString(RS.Fields("Parent").Value, ""), False, True)
            Dim StepParentKeyStr As String = Utilities.RemoveDBNullsFromString(RS.Fields("StepParent").Value, "")

            ' A null or empty StepParent column clears the step-parent, matching the writer, which
            ' stores Nothing when there is none.
            If StepParentKeyStr <> "" Then
                Me.StepParentNode = Me.ParentModel.NodeFoundFromName(StepParentKeyStr, False, True)
            Else
                Me.StepParentNode = Nothing
            End If
        End If


        Me.KeyNode = Utilities.RemoveDBNullsFromBoolean(RS.Fields("KeyNode").Value, False)
        Me.IsSalesPoint = Utilities.RemoveDBNullsFromBoolean(RS.Fields("ReportActivityImpacts").Value, False)

        ' A null column falls back to "WellHeadRates". The string must be an exact member name of
        ' SalesAllocationMethods or Enum.Parse throws; the writer stores the member's ToString, so
        ' written values round-trip.
        Dim SalesAllocationMethodString As String = Utilities.RemoveDBNullsFromString(RS.Fields("SalesAllocationMethod").Value, _
                "WellHeadRates")
        Me.SalesAllocationMethod = CType(System.Enum.Parse(GetType(SalesAllocationMethods), SalesAllocationMethodString), SalesAllocationMethods)
        ' Only the category's name is kept here, while the writer takes the name from the
        ' CategoryForSalesAllocation object.
        Me.NameOfCategoryForSalesAllocation = Utilities.RemoveDBNullsFromString(RS.Fields("CategoryForSalesAllocation").Value, "")

        Me.ReportFlowPressureRelationFlag = Utilities.RemoveDBNullsFromBoolean(RS.Fields("ReportFlowPressureRelation").Value, False)

        Me.PictogramProps.ReadPictogramPropertiesFromRecordSet(RS)

        'ModelFlags may come from newer model for older run, therefore set constraints effect from model only in that case
        Me.m_NodeStatusReadFromDatabase = Utilities.RemoveDBNullsFromString(RS.Fields("Enabled").Value, "")
        ' In a forecast run the constraints effect already held is left untouched. A null column
        ' maps to Unknown, and any string not listed here also leaves the current value unchanged,
        ' since there is no Case Else.
        If Me.ParentModel.MeAsForecastRun Is Nothing Then
            Dim ConstraintsEffectStr As String = Utilities.RemoveDBNullsFromString(RS.Fields("ConstraintsEffect").Value, "Unknown")
            Select Case ConstraintsEffectStr
                Case "Unknown"
                    Me.ConstraintsEffect = Node.ConstraintsEffects.Unknown
                Case "None"
                    Me.ConstraintsEffect = Node.ConstraintsEffects.None
                Case "PotentialBottleneck"
                    Me.ConstraintsEffect = Node.ConstraintsEffects.PotentialBottleneck
                Case "ActualBottleneck"
                    Me.ConstraintsEffect = Node.ConstraintsEffects.ActualBottleneck
            End Select
        End If

        ' Missing coordinates become NaN rather than 0, so an unplaced node stays distinguishable
        ' from one placed at the origin.
        Me.XCoordinate = Utilities.RemoveDBNulls(RS.Fields("XCoordinate").Value, Double.NaN)
        Me.YCoordinate = Utilities.RemoveDBNulls(RS.Fields("YCoordinate").Value, Double.NaN)

        ' A new StringBuilder replaces any earlier remarks instead of appending to them.
        Me.Remarks = New System.Text.StringBuilder(Utilities.RemoveDBNullsFromString(RS.Fields("Remarks").Value, ""))
        Me.ReadApprovalInfoFromRecordSet(RS)
    End Sub


    ''' <summary>
    ''' Fills the values of an insertion whose fields GetSqlInsertion declared. Every name passed to
    ''' ChangeValue here must match a declared field, and the reader expects the same names back.
    ''' </summary>
    Protected Overrides Sub WritePropertiesToSqlInsertion(ByVal SharedSqlInsertion As SqlInsertion)
        With SharedSqlInsertion
            .ChangeValue("Node", Me.Name)
            .ChangeValue("Id", Me.Id)

            .ChangeValue("KeyNode", Me.KeyNode)
            .ChangeValue("ReportActivityImpacts", Me.IsSalesPoint)

            .ChangeValue("SalesAllocationMethod", Me.SalesAllocationMethod.ToString)
            If Me.CategoryForSalesAllocation IsNot Nothing Then
                .ChangeValue("CategoryForSalesAllocation", Me.CategoryForSalesAllocation.Name)
            Else
                .ChangeValue("CategoryForSalesAllocation", Nothing)
            End If

            .ChangeValue("ReportFlowPressureRelation", Me.ReportFlowPressureRelationFlag)

            ' Network and ConstructionOrder are written for every node. The reader uses Network
            ' only for a head node and does not read ConstructionOrder.
            .ChangeValue("Network", Me.ParentNetwork.Name)
            .ChangeValue("ConstructionOrder", Me.Generation)

            ' A head node is recognised by reference equality with its network's HeadNode. Any
            ' other node must have a ParentNode, or reading its Name fails.
            If Me.ParentNetwork.HeadNode Is Me Then
                .ChangeValue("Parent", "<HeadNode>")
            Else
                .ChangeValue("Parent", Me.ParentNode.Name)
            End If
            If Me.StepParentNode IsNot Nothing Then
                .ChangeValue("StepParent", Me.StepParentNode.Name)
            Else
                .ChangeValue("StepParent", Nothing)
            End If

            ' ToString yields the member name, which is exactly the text the reader's Select Case
            ' matches.
            .ChangeValue("ConstraintsEffect", Me.ConstraintsEffect.ToString)

            .ChangeValue("XCoordinate", Me.XCoordinate)
            .ChangeValue("YCoordinate", Me.YCoordinate)

            .ChangeValue("Remarks", Me.Remarks.ToString)
        End With
        Me.PictogramProps.WritePictogramPropertiesToSqlInsertion(SharedSqlInsertion)
        Me.WriteApprovalInfoToSqlInsertion(SharedSqlInsertion)
    End Sub


    ''' <summary>
    ''' Declares the node table's columns, each with a Nothing value, and appends the pictogram and
    ''' approval columns through their shared helpers. Values are filled in afterwards by
    ''' WritePropertiesToSqlInsertion.
    ''' </summary>
    Friend Overrides Function GetSqlInsertion(ByVal Database As FUTUREDatabase) As SqlInsertion
        Dim SqlIns As New SqlInsertion(Database)

        With SqlIns
            .TableName = Me.DatabaseTableName

            .AddField("Run", Nothing, FutureDataType.FtString)
            .AddField("Node", Nothing, FutureDataType.FtString)
            .AddField("Id", Nothing, FutureDataType.FtString)

            .AddField("KeyNode", Nothing, FutureDataType.FtBoolean)
            .AddField("ReportActivityImpacts", Nothing, FutureDataType.FtBoolean)
            .AddField("SalesAllocationMethod", Nothing, FutureDataType.FtString)
            .AddField("CategoryForSalesAllocation", Nothing, FutureDataType.FtString)
            .AddField("ReportFlowPressureRelation", Nothing, FutureDataType.FtBoolean)

            .AddField("Network", Nothing, FutureDataType.FtString)
            .AddField("ConstructionOrder", Nothing, FutureDataType.FtInteger)
            .AddField("Parent", Nothing, FutureDataType.FtString)
            .AddField("StepParent", Nothing, FutureDataType.FtString)

            .AddField("ConstraintsEffect", Nothing, FutureDataType.FtString)

            .AddField("XCoordinate", Nothing, FutureDataType.FtDouble)
            .AddField("YCoordinate", Nothing, FutureDataType.FtDouble)
            .AddField("Remarks", Nothing, FutureDataType.FtMemo)

        End With

        PictogramModel.AddPictogramPropertiesToSQLInsertion(SqlIns, True)
        EntityInModel.AddApprovalInfoToSqlInsertion(SqlIns)

        Return SqlIns
    End Function


    ''' <summary>
    ''' A node that is not in the Working state answers with itself. A Working node answers with its
    ''' first non-Working planned change, checked before curbs, then its first non-Working curb, or
    ''' Nothing when all of them are Working.
    ''' </summary>
    Protected Overrides Function ApprovedMeOrDependentEntity() As EntityInModel
        If Me.ApprovalStatus = EntityInModel.ApprovalStates.Working Then
            For Each thisPlannedChange In Me.PlannedChanges
                If thisPlannedChange.ApprovalStatus <> EntityInModel.ApprovalStates.Working Then
                    Return thisPlannedChange
                End If
            Next
            For Each thisCurb In Me.Curbs
                If thisCurb.ApprovalStatus <> EntityInModel.ApprovalStates.Working Then
                    Return thisCurb
                End If
            Next
            Return Nothing
        Else
            Return Me
        End If
    End Function

#End Region 'Pipelines




#Region "Node Graph / Recursive Interface"

    ''' <summary>
    ''' Depth-first, parent-before-descendants walk of ChildNodes only; step-children are not
    ''' followed. For A with child B, which has child C, A yields [B, C]. The list is rebuilt on
    ''' every call.
    ''' </summary>
    Public Overrides ReadOnly Property SubEntities() As List(Of EntityInModel)
        Get
            Dim AllSubNodes As New List(Of EntityInModel)
            For Each ChildNode In Me.ChildNodes
                AllSubNodes.Add(ChildNode)
                AllSubNodes.AddRange(ChildNode.SubEntities)
            Next
            Return AllSubNodes
        End Get
    End Property
    ''' <summary>
    ''' Only one generation deep: direct children followed by step-children, with no recursion.
    ''' </summary>
    Public Overrides ReadOnly Property SubProfilesInFirstGeneration() As List(Of EntityInModelWithForecastProfile)
        Get
            Dim ChildProfiles As New List(Of EntityInModelWithForecastProfile)
            ChildProfiles.AddRange(Me.ChildNodes)
            ChildProfiles.AddRange(Me.StepChildNodes)
            Return ChildProfiles
        End Get
    End Property

#End Region


#Region "Well Connections"

    ''' <summary>
    ''' Holds just this node, with whatever weight ItemWeightPair gives when none is passed.
    ''' </summary>
    Protected Overrides Function GetWeightedNodes() As WeightedSet(Of Node)
        Dim TempWeightedNodes As New WeightedSet(Of Node)
        TempWeightedNodes.Add(New ItemWeightPair(Of Node)(Me))
        Return TempWeightedNodes
    End Function


#Region "Choke"

    Friend Overrides ReadOnly Property IsWellBased() As Boolean
        Get
            Return False 'default for most nodes
        End Get
    End Property

    ''' <summary>
    ''' Collects every base node that feeds this node, each weighted by the fluid fractions that
    ''' reach here. Base children enter directly. Each non-base child contributes its own cached
    ''' set, every weight multiplied by that child's transmission to its parent. Each step-child
    ''' contributes likewise, scaled by its transmission to its step-parent. The recursion runs
    ''' through the children's WeightedNodesForHistoricals, so their caches feed this result.
    ''' </summary>
    Protected Overridable Function GetWeightedNodesForHistoricals() As WeightedSet(Of Node)
        'implement this function for nodes, wells and subassemblies

        Dim TempWeightedNodes As New WeightedSet(Of Node)

        'first, pass up all weighted nodes that come up from my children
        For Each ChildNode As Node In Me.ChildNodes
            ' A base child is a leaf. It enters with the default weight and is not scaled by any
            ' transmission.
            If ChildNode.NodeTypeIsBase Then
                TempWeightedNodes.Add(New ItemWeightPair(Of Node)(ChildNode))
            Else
                Dim TransmissionFromBaseToThisDoubleFluid As DoubleFluidSet = ChildNode.HistoricalTransmissionToParent
                'transmission from relevant child base then goes on into 'me'
                For Each WeightedNodePair In ChildNode.WeightedNodesForHistoricals.InternalDictionary
                    Dim fromChildToMe As DoubleFluidSet = WeightedNodePair.Value * TransmissionFromBaseToThisDoubleFluid
                    Dim fromChildToParentPair As New ItemWeightPair(Of Node)(WeightedNodePair.Key, fromChildToMe)
                    ' now an important and subtle difference of principle:
                    'Our weighted child may or may not put this on to our immediate parent
                    'It may instead have a higher step-parent and put the production on to that.
                    TempWeightedNodes.Add(fromChildToParentPair)
                Next
            End If
        Next

        ' A node with a step-parent is listed under both its parent and its step-parent. Its
        ' output is split between them by the complementary choke fractions computed in
        ' HistoricalTransmissionToGuardian.
        For Each ChildNode As Node In Me.StepChildNodes
            Dim TransmissionFromBaseToStepParentDoubleFluid As DoubleFluidSet = ChildNode.HistoricalTransmissionToStepParent
            For Each WeightedNodePair In ChildNode.WeightedNodesForHistoricals.InternalDictionary
                Dim fromChildToStepParentDoubleFluid As DoubleFluidSet = WeightedNodePair.Value * TransmissionFromBaseToStepParentDoubleFluid
                Dim fromChildToStepParentPair As New ItemWeightPair(Of Node)(WeightedNodePair.Key, fromChildToStepParentDoubleFluid)
                TempWeightedNodes.Add(fromChildToStepParentPair)
            Next
        Next

        Return TempWeightedNodes

    End Function

    ''' <summary>
    ''' Historical calculations use the node's properties in the model's first scenario. DirectCast
    ''' throws if that entity is not a NodeProperties.
    ''' </summary>
    Friend ReadOnly Property HistoricalNodeProperties As NodeProperties
        Get
            Return DirectCast(Me.EntityInSpecifiedScenario(Me.ParentModel.Scenarios(0)), NodeProperties)
        End Get
    End Property

    ''' <summary>
    ''' Fraction of each fluid that passes from this node to its parent (False) or to its
    ''' step-parent (True). The transformation factor, or 1 when factors are off, is multiplied by a
    ''' choke split. With OilCarryThroughFactor 0.3 and factors off, the step-parent gets oil 1 -
    ''' 0.3 = 0.7 and the parent gets 1 - 0.7 = 0.3.
    ''' </summary>
    Private ReadOnly Property HistoricalTransmissionToGuardian(ByVal IsStepParentNotParent As Boolean) As DoubleFluidSet
        Get
            Dim TempProduct As New DoubleFluidSet

            Dim NodeProps As NodeProperties = HistoricalNodeProperties

            Dim HistOilTrans As Double
            Dim HistGasTrans As Double
            Dim HistWaterTrans As Double

            If NodeProps.UseTransformationFactors Then
                HistOilTrans = NodeProps.OilToOilTransFactor
                HistGasTrans = NodeProps.GasToGasTransFactor
                HistWaterTrans = NodeProps.WaterToWaterTransFactor
            Else
                HistOilTrans = 1.0#
                HistGasTrans = 1.0#
                HistWaterTrans = 1.0#
            End If

            Dim HistChokeGasTransmission As Double
            Dim HistChokeOilTransmission As Double
            Dim HistChokeWaterTransmission As Double
            ' The choke split applies only when there is a step-parent and the top choke sends All
            ' to it. Otherwise the three Doubles keep their default of 0, so the parent gets the
            ' full factor and the step-parent gets nothing.
            If Me.StepParentNode IsNot Nothing AndAlso NodeProps.TopChoke.FractionToStepParent = Choke.FractionToStepParentOptions.All Then
                HistChokeGasTransmission = 1.0# - NodeProps.TopChoke.GasCarryThroughFactor
                HistChokeOilTransmission = 1.0# - NodeProps.TopChoke.OilCarryThroughFactor
                HistChokeWaterTransmission = 1.0# - NodeProps.TopChoke.WaterCarryThroughFactor
            End If

            If IsStepParentNotParent Then
                HistOilTrans *= HistChokeOilTransmission
                HistGasTrans *= HistChokeGasTransmission
                HistWaterTrans *= HistChokeWaterTransmission
            Else
                HistOilTrans *= (1.0# - HistChokeOilTransmission)
                HistGasTrans *= (1.0# - HistChokeGasTransmission)
                HistWaterTrans *= (1.0# - HistChokeWaterTransmission)
            End If

            ' Each fluid follows one of three factors. Gas kinds (total, produced, injection,
            ' solution) follow gas, water kinds follow water, and condensate, user-defined fluid
            ' and liquid follow oil.
            TempProduct.Oil = HistOilTrans
            TempProduct.TotalGas = HistGasTrans
            TempProduct.ProducedGas = HistGasTrans
            TempProduct.Water = HistWaterTrans
            TempProduct.InjectionGas = HistGasTrans
            TempProduct.InjectionWater = HistWaterTrans


            TempProduct.Condensate = HistOilTrans 'use Oil as upstream transmission factor
            ' condensate transmission follows oil

            TempProduct.SolutionGas = HistGasTrans
            TempProduct.UserDefinedFluid = HistOilTrans

            TempProduct.Liquid = HistOilTrans

            ' A lift-gas provider passes on no lift gas and no total gas to either guardian.
            ' Otherwise all lift gas goes to the parent and none to the step-parent, whatever the
            ' choke settings.
            If NodeProps.IsLiftGasProvider Then
                TempProduct.LiftGas = 0.0#
                TempProduct.TotalGas = 0.0#
            Else
                If IsStepParentNotParent Then
                    TempProduct.LiftGas = 0.0#
                Else
                    TempProduct.LiftGas = 1.0#
                End If
            End If

            Return TempProduct
        End Get
    End Property

    Private ReadOnly Property HistoricalTransmissionToParent() As DoubleFluidSet
        Get
            Return Me.HistoricalTransmissionToGuardian(False)
        End Get
    End Property

    Private ReadOnly Property HistoricalTransmissionToStepParent() As DoubleFluidSet
        Get
            Return Me.HistoricalTransmissionToGuardian(True)
        End Get
    End Property

    ''' <summary>
    ''' Built on first access and reused until RequireRefreshOfHistoricalProfileAndWeightedNodesList
    ''' clears it. Because parents build from their children's caches, a child's stale set carries
    ''' into every ancestor built from it.
    ''' </summary>
    Friend Overrides ReadOnly Property WeightedNodesForHistoricals() As WeightedSet(Of Node)
        Get
            If Me.m_WeightedNodesForHistoricals Is Nothing Then
                Me.m_WeightedNodesForHistoricals = GetWeightedNodesForHistoricals()
            End If
            Return Me.m_WeightedNodesForHistoricals
        End Get
    End Property

    ''' <summary>
    ''' The old set is deleted before the reference is dropped, and the field is set to Nothing so
    ''' the next read of WeightedNodesForHistoricals rebuilds it.
    ''' </summary>
    Friend Overrides Sub RequireRefreshOfHistoricalProfileAndWeightedNodesList(ByVal AlsoRefreshDependentProfiles As Boolean)
        MyBase.RequireRefreshOfHistoricalProfileAndWeightedNodesList(AlsoRefreshDependentProfiles)
        If Me.m_WeightedNodesForHistoricals IsNot Nothing Then
            Me.m_WeightedNodesForHistoricals.Delete()
            Me.m_WeightedNodesForHistoricals = Nothing
        End If
    End Sub

#End Region ' Chokes

#End Region


#Region "Thp->Bhp"

    'This routine takes account of sign convention, equal and opposite pressures,
    'enthalpy gains rather than losses, etc.
    'Look carefully at the signs and causal relationships

    Protected Function BhpFromThpAndRatesWithoutMultiplier(ByVal Thp As Double,
                                                        ByVal OilRate As Double, ByVal ProdGasRate As Double, ByVal WaterRate As Double, ByVal LiftGasRate As Double,
                                                        ByVal AbandonIfProhibitedViolation As Boolean) As Double

        ' BHP comes from the exact top-pipeline table lookup. With no top pipeline, THP is
        ' returned unchanged. Each failure returns NaN, so callers must test for NaN.
        Dim IsOutside As PipelineTable.IsOutsideBoundsInformation

        If Me.ForecastProperties.TopPipeline Is Nothing Then
            Return Thp
        Else
            ' A negative lift-gas rate is clamped to 0 before both the bounds check and the
            ' lookup; for example, -5 becomes 0.
            If LiftGasRate <= 0.0# Then
                LiftGasRate = 0.0#
            End If

            IsOutside = Me.ForecastProperties.TopPipeline.IsOutsideTableBounds_Rates(OilRate, ProdGasRate, WaterRate, _
                                                            Thp, LiftGasRate)
            ' NaN is returned whether or not AbandonIfProhibitedViolation is set. The flag only
            ' decides whether the node is also abandoned with a message.
            If IsOutside.IsProhibitedViolation Then
                If AbandonIfProhibitedViolation Then
                    Select Case IsOutside.TypeOfViolation
                        Case PipelineTable.BoundsViolationTypes.MoreThanMaximum
                    End Select
                    Dim Message As String = "Calculation of local reservoir pressure from THP uses values outside of the tubing table's range. " & IsOutside.Message
                    Me.Abandon(Message)
                End If
                Return Double.NaN
            End If

            Dim BHP As Double = Me.ForecastProperties.TopPipeline.ManifoldPressure(OilRate, ProdGasRate, WaterRate, Thp, LiftGasRate)

            ' A negative result is treated like a prohibited violation: NaN, and abandonment only
            ' if the flag is set.
            If BHP < 0.0# Then
                If AbandonIfProhibitedViolation Then
                    Dim message As String = "Calculation Of local reservoir pressure from THP gives negative BHP. The reason for this is unknown. " & _
                                                    "Please contact Contoso - tel +44 20 7946 0000 or email support@contoso.example. "
                    Me.Abandon(message)
                End If
                Return Double.NaN
            End If

            Return BHP

        End If
    End Function


    ''' <summary>
    ''' Each derivative comes from the active pressure-table calculation when there is one,
    ''' otherwise from the fixed value in ForecastProperties. Together with BhpConstant these form
    ''' the linear model that ManifoldPressure_LinearApproximation evaluates.
    ''' </summary>
    Public ReadOnly Property dBhp_dThp() As Double
        Get
            If Me.PressureTableCalculationInUse IsNot Nothing Then
                Return Me.PressureTableCalculationInUse.dBhp_dThp
            Else
                Return Me.ForecastProperties.dBhp_dThp_Fixed
            End If
        End Get
    End Property
    Public ReadOnly Property dBhp_dOil() As Double
        Get
            If Me.PressureTableCalculationInUse IsNot Nothing Then
                Return Me.PressureTableCalculationInUse.dBhp_dOil
            Else
                Return Me.ForecastProperties.dBhp_dOil_Fixed
            End If
        End Get
    End Property
    Public ReadOnly Property dBhp_dGas() As Double
        Get
            If Me.PressureTableCalculationInUse IsNot Nothing Then
                Return Me.PressureTableCalculationInUse.dBhp_dGas
            Else
                Return Me.ForecastProperties.dBhp_dGas_Fixed
            End If
        End Get
    End Property
    Public ReadOnly Property dBhp_dWater() As Double
        Get
            If Me.PressureTableCalculationInUse IsNot Nothing Then
                Return Me.PressureTableCalculationInUse.dBhp_dWater
            Else
                Return Me.ForecastProperties.dBhp_dWater_Fixed
            End If
        End Get
    End Property
    ''' <summary>
    ''' Same fallback as the derivatives, so the constant and the slopes always come from the same
    ''' source.
    ''' </summary>
    Public ReadOnly Property BhpConstant() As Double
        Get
            If Me.PressureTableCalculationInUse IsNot Nothing Then
                Return Me.PressureTableCalculationInUse.BhpConstant
            Else
                Return Me.ForecastProperties.BhpConstant_Fixed
            End If
        End Get
    End Property

    ''' <summary>
    ''' These three accessors return their fields whatever pressure type is active.
    ''' PressureTableCalculationInUse picks among them.
    ''' </summary>
    Public ReadOnly Property PipelineTableCalculation() As PipelineTable_Calculation
        Get
            Return Me.m_PipelineTableCalculation
        End Get
    End Property

    Public ReadOnly Property CompressorTableCalculation() As CompressorTable_Calculation
        Get
            Return Me.m_CompressorTableCalculation
        End Get
    End Property

    Public ReadOnly Property PumpTableCalculation() As PumpTable_Calculation
        Get
            Return Me.m_PumpTableCalculation
        End Get
    End Property

    ''' <summary>
    ''' Maps the forecast pressure type to its calculation object. Any other type returns Nothing,
    ''' and so does an unset field for the chosen type; either way the properties above fall back to
    ''' the fixed values.
    ''' </summary>
    Public ReadOnly Property PressureTableCalculationInUse() As PressureTable_Calculation
        Get
            Select Case Me.ForecastProperties.PressureCalcType
                Case NodeProperties.PressureCalcTypes.VfpTable
                    Return Me.m_PipelineTableCalculation
                Case NodeProperties.PressureCalcTypes.HeadVsLiquidRateTable
                    Return Me.m_PumpTableCalculation
                Case NodeProperties.PressureCalcTypes.CompressionRatioVsGasRateTable
                    Return Me.m_CompressorTableCalculation
            End Select
            Return Nothing
        End Get
    End Property


    ''' <summary>
    ''' Holds a linearisation of manifold pressure for one node. Subclasses set the protected
    ''' coefficients in UpdateLinearConstants and give the exact table pressure through
    ''' ManifoldPressure_Exact.
    ''' </summary>
    Public MustInherit Class PressureTable_Calculation
        Private m_Node As Node
        Protected m_BhpConstant As Double
        Protected m_dBhp_dOil As Double
        Protected m_dBhp_dGas As Double
        Protected m_dBhp_dWater As Double
        Protected m_dBhp_dThp As Double
        ''' <summary>
        ''' Starts False in the constructor. Subclasses read and set it; it is not set again in this
        ''' class.
        ''' </summary>
        Protected m_HadInitialEstimateOfLinearisationPoint As Boolean
        Protected m_Status As NodeStates

        Friend MustOverride Sub UpdateLinearConstants()

        Friend MustOverride ReadOnly Property ManifoldPressure_Exact(ByVal OilRate As Double, ByVal GasRate As Double, ByVal WaterRate As Double,
                                                                     ByVal THP As Double, Optional ByVal LiftGasRate As Double = 0.0#) As Double

        Public Sub New(ByVal ForNode As Node)
            Me.m_HadInitialEstimateOfLinearisationPoint = False
            Me.m_Node = ForNode
        End Sub

        ''' <summary>
        ''' Drops the back-reference to the node. Overrides clear their own references first and
        ''' then call this.
        ''' </summary>
        Public Overridable Sub Delete()
            Me.m_Node = Nothing
        End Sub

        Public ReadOnly Property Node() As Node
            Get
                Return Me.m_Node
            End Get
        End Property

        Public ReadOnly Property BhpConstant() As Double
            Get
                Return Me.m_BhpConstant
            End Get
        End Property
        Public ReadOnly Property dBhp_dGas() As Double
            Get
                Return Me.m_dBhp_dGas
            End Get
        End Property
        Public ReadOnly Property dBhp_dOil() As Double
            Get
                Return Me.m_dBhp_dOil
            End Get
        End Property
        Public ReadOnly Property dBhp_dWater() As Double
            Get
                Return Me.m_dBhp_dWater
            End Get
        End Property
        Public ReadOnly Property dBhp_dThp() As Double
            Get
                Return Me.m_dBhp_dThp
            End Get
        End Property

        ''' <summary>
        ''' Blends an old value toward a new one. Either side being NaN returns the other, and both
        ''' NaN returns NaN. With old 100, new 110 and the default weight 0.4: 0.6 × 100 + 0.4 × 110
        ''' = 104.
        ''' </summary>
        Protected Function WeightedUpdate(ByVal OldVal As Double, ByVal NewVal As Double, Optional ByVal WeightForNewPt As Double = 0.4) As Double
            If Double.IsNaN(OldVal) Then
                Return NewVal
            ElseIf Double.IsNaN(NewVal) Then
                Return OldVal
            Else
                Return (1.0# - WeightForNewPt) * OldVal + WeightForNewPt * NewVal
            End If
        End Function

        ''' <summary>
        ''' Evaluates the linear model. With constant 50, dBhp_dOil 0.01, oil 1000, dBhp_dThp 1, THP
        ''' 20 and the other terms zero: 50 + 10 + 20 = 80.
        ''' </summary>
        Default Friend Overridable ReadOnly Property ManifoldPressure_LinearApproximation(ByVal OilRate As Double, ByVal GasRate As Double, ByVal WaterRate As Double,
                                                                                       ByVal THP As Double, Optional ByVal LiftGasRate As Double = 0.0#) As Double
            Get
                Return Me.BhpConstant + OilRate * Me.dBhp_dOil + GasRate * Me.dBhp_dGas + WaterRate * Me.dBhp_dWater + THP * Me.dBhp_dThp
            End Get
        End Property
    End Class


    Partial Public Class PipelineTable_Calculation
        Inherits PressureTable_Calculation
        Private m_dBhp_dLiftGas() As Double
        'the following properties and fields relate to the initial search, convergence etc. in a pipeline calculation

        Private m_convergence As Double

        Private m_Pipeline_Table As PipelineTable
        ''' <summary>
        ''' Releases the pipeline table before the base clears the node reference.
        ''' </summary>
        Public Overrides Sub Delete()
            Me.m_Pipeline_Table = Nothing
            MyBase.Delete()
        End Sub

    End Class
#End Region 'thp->bhp'

#Region "Positioning on Map Display"

    ''' <summary>
    ''' The map treats the node's network as its parent entity, not its parent node.
    ''' </summary>
    Public ReadOnly Property parentEntity() As IEntityWithMapGUI Implements IEntityWithGUI.parentEntity
        Get
            Return Me.ParentNetwork
        End Get
    End Property

    Private ReadOnly Property IEntityWithGUI_Name() As String Implements IEntityWithGUI.Name
        Get
            Return MyBase.Name
        End Get
    End Property

    ''' <summary>
    ''' Line one is the name, with " (Head Node)" appended on the same line when there is no parent.
    ''' Base children are listed as wells and the rest as child nodes. Each list shows names when it
    ''' has 10 or fewer entries and only a count above that.
    ''' </summary>
    Public ReadOnly Property ToolTipForGUI() As String Implements IEntityWithGUI.ToolTipForGUI
        Get
            Dim stringForInfoForm As New System.Text.StringBuilder()
            stringForInfoForm.Append(MyBase.Name)

            ' Line two: Parent
            If Me.ParentNode IsNot Nothing Then
                stringForInfoForm.Append(vbLf & "Parent: " & Me.ParentNode.Name)
            Else
                stringForInfoForm.Append(" (Head Node)")
            End If
            ' Line three: Step-Parent (optional)
            If Me.StepParentNode IsNot Nothing Then
                stringForInfoForm.Append(vbLf & "Step-Parent: " & Me.StepParentNode.Name)
            End If

            ' Line four: lists of child nodes, step child nodes and wells
            Dim Children As New List(Of Node)
            Dim Wells As New List(Of Node)

            For Each ChildNode In Me.ChildNodes
                If ChildNode.NodeTypeIsBase Then
                    Wells.Add(ChildNode)
                Else
                    Children.Add(ChildNode)
                End If
            Next
            If Children.Count > 0 Then
                If Children.Count <= 10 Then
                    stringForInfoForm.Append(vbLf & "Child Nodes: ")
                    For Each ChildNode In Children
                        stringForInfoForm.Append(ChildNode.Name & ", ")
                    Next
                    ' Trims the trailing ", " from the last name, so children B and C give "Child
                    ' Nodes: B, C".
                    stringForInfoForm.Remove(stringForInfoForm.Length - 2, 2)
                Else
                    stringForInfoForm.Append(vbLf & Children.Count.ToString & " Child Nodes")
                End If
            End If

            If StepChildNodes.Count > 0 Then
                If StepChildNodes.Count <= 10 Then
                    stringForInfoForm.Append(vbLf & "Step-Child Nodes: ")
                    For Each stepChildNode In Me.StepChildNodes
                        stringForInfoForm.Append(stepChildNode.Name & ", ")
                    Next
                    stringForInfoForm.Remove(stringForInfoForm.Length - 2, 2)
                Else
                    stringForInfoForm.Append(vbLf & StepChildNodes.Count.ToString & " Step-Child Nodes")
                End If
            End If

            If Wells.Count > 0 Then
                If Wells.Count <= 10 Then
                    stringForInfoForm.Append(vbLf & "Wells: ")
                    For Each WellNode In Wells
                        stringForInfoForm.Append(WellNode.Name & ", ")
                    Next
                    stringForInfoForm.Remove(stringForInfoForm.Length - 2, 2)
                Else
                    stringForInfoForm.Append(vbLf & Wells.Count.ToString & " Well Elements")
                End If
            End If

            Return stringForInfoForm.ToString()
        End Get
    End Property


    ''' <summary>
    ''' The details pane shows the same text as the tooltip.
    ''' </summary>
    Public ReadOnly Property DetailsTextForGUI() As String Implements IEntityWithGUI.DetailsTextForGUI
        Get
            Return Me.ToolTipForGUI
        End Get
    End Property

    ''' <summary>
    ''' Only the rectangle's Left and Top are passed on to the pictogram.
    ''' </summary>
    Public Sub updateBoundsFromGUI(newBounds As System.Drawing.RectangleF, newAngleDegree As Single) Implements IEntityWithGUI.updateBoundsFromGUI
        Me.PictogramProps.UpdateCoordinates(newBounds.Left, newBounds.Top, False)
    End Sub

    Public ReadOnly Property ParentContainer() As MapContainerLabel Implements IEntityWithGUI.ParentContainer
        Get
            Return PictogramProps.ParentContainer
        End Get
    End Property

    Public Sub updateContainerFromGUI(newValue As MapContainerLabel) Implements IEntityWithGUI.updateContainerFromGUI
        'If you try to remove the node, the newValue will be nothing -- detect it in UpdateParentContainer
        Me.PictogramProps.UpdateParentContainer(newValue, False)
    End Sub

#End Region


#Region "Scenario-dependent functions"
    Public ReadOnly Property PictogramProps As PictogramModel Implements IEntityWithPrimaryDiagram.PictogramProps
        Get
            Return Me.m_PictogramProps
        End Get
    End Property

    ''' <summary>A change of shape, colour, rotation or place is the node's change, so its map redraws it.</summary>
    Private Sub m_PictogramProps_PictogramPropertyChanged(propertyName As String) Handles m_PictogramProps.PictogramPropertyChanged
        NotifyPropertyChanged(propertyName)
    End Sub

    Private ReadOnly Property Name2() As String Implements IEntityWithPrimaryDiagram.Name
        Get
            Return MyBase.Name
        End Get
    End Property

#End Region

#Region "Get ancestors list"
    ''' <summary>
    ''' Recurses up to the head node, which returns an empty list, and then appends on the way back
    ''' down. For head H, parent P and this node, the result is [H, P]: farthest first, immediate
    ''' parent last. With step ancestors, the step-parent's ancestors and then the step-parent are
    ''' appended, so a shared ancestor repeats; a step-parent S under H gives [H, P, H, S].
    ''' </summary>
    Public Function GetAncestors(ByVal includeStepAncestors As Boolean) As List(Of Node)
        ' get the ancestors of the current node (nearest first)
        If Me.IsHeadNode Then
            Return New List(Of Node)
        Else
            Dim cumulativeList As List(Of Node) = Me.ParentNode.GetAncestors(includeStepAncestors)
            cumulativeList.Add(Me.ParentNode)
            If includeStepAncestors AndAlso Me.StepParentNode IsNot Nothing Then
                cumulativeList.AddRange(Me.StepParentNode.GetAncestors(includeStepAncestors))
                cumulativeList.Add(Me.StepParentNode)
            End If
            Return cumulativeList
        End If
    End Function

#End Region

#Region "On/Off Status"


    ''' <summary>
    ''' The raw text of the Enabled column from the last ReadPropertiesFromRecordSet, not a parsed
    ''' state.
    ''' </summary>
    Public ReadOnly Property NodeStatusReadFromDatabase As String
        Get
            Return Me.m_NodeStatusReadFromDatabase
        End Get
    End Property

    ''' <summary>
    ''' Sets the status in every scenario's properties. CollectiveStatus keeps its cached value
    ''' until ResetCollectiveStatus is called.
    ''' </summary>
    Friend Sub SetStatusForAllScenarios(ByVal newNodeStatus As NodeStates)
        For Each ScenarioProperties As NodeProperties In Me.ScenarioEntities.Cast(Of NodeProperties)()
            ScenarioProperties.Status = newNodeStatus
        Next
    End Sub

    ''' <summary>
    ''' NotInitialized serves as the "not computed" marker. The value is computed on first read and
    ''' cached until ResetCollectiveStatus.
    ''' </summary>
    Public ReadOnly Property CollectiveStatus As CollectiveNodeStates
        Get
            If Me.m_CollectiveStatus = CollectiveNodeStates.NotInitialized Then
                Me.m_CollectiveStatus = GetCollectiveStatus()
            End If
            Return Me.m_CollectiveStatus
        End Get
    End Property

    Friend Sub ResetCollectiveStatus()
        Me.m_CollectiveStatus = CollectiveNodeStates.NotInitialized
    End Sub

    ''' <summary>
    ''' "Enabled" means a status strictly above PossiblyConnected in the enum order. The first
    ''' scenario's status decides which uniform state is assumed, and any scenario on the other side
    ''' of PossiblyConnected makes it MixedState. For example, statuses [above, above,
    ''' PossiblyConnected] give MixedState.
    ''' </summary>
    Private Function GetCollectiveStatus() As CollectiveNodeStates
        If DirectCast(Me.ScenarioEntities(0), NodeProperties).Status > NodeStates.PossiblyConnected Then

            Dim result As CollectiveNodeStates = CollectiveNodeStates.AllEnabled
            For Each Context As NodeProperties In Me.ScenarioEntities.Cast(Of NodeProperties)()
                If Context.Status <= NodeStates.PossiblyConnected Then
                    result = CollectiveNodeStates.MixedState
                    Exit For
                End If
            Next
            Return result

        Else

            Dim result As CollectiveNodeStates = CollectiveNodeStates.AllDisabled
            For Each Context As NodeProperties In Me.ScenarioEntities.Cast(Of NodeProperties)()
                If Context.Status > NodeStates.PossiblyConnected Then
                    result = CollectiveNodeStates.MixedState
                    Exit For
                End If
            Next
            Return result
        End If
    End Function

#End Region

End Class
