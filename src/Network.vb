''' <summary>
''' Holds one flow network of a model: a node tree rooted at a single head node, the wells (base
''' nodes) hanging from it, and the per-timestep lists the forecast reads.
''' EnabledNonbaseNodesWithAncestorsPreceeding orders enabled non-base nodes parents-first.
''' UpdateProduciblesCollections walks that order to mark producible nodes and wells, then fills the
''' producible lists and the pressure-calculation count. The order and the well list are cached only
''' while ParentModel.MeAsForecastRun is set and are rebuilt on every read otherwise. When no
''' feasible solution is found, a tree search picks one node or well to shut in. The class also
''' saves itself to the GUINetworks table, copies itself with its whole tree into another network,
''' and exposes the map and active-node state used by the map view.
''' </summary>
Public Class Network
    Inherits EntityInModel
    Implements IEntityWithMapGUI

    Private m_MapModel As EntityMapGUIModel
    Private m_HeadNode As Node

    Private m_Nodes As New List(Of Node)
    Private m_EnabledNodesWithAncestorsPreceeding As List(Of Node) 'Includes wells and other nodes but MUST include the head node, if only head node has no ancestors
    Private m_Wells As List(Of Well)
    Private m_ProducibleNonbaseNodes As List(Of Node) 'nodes which are capable of receiving a deliverability - includes wells 
    Private m_ProducibleBaseNodes As List(Of Well)
    Private iUptimesIndependent As Boolean
    Private m_NetworkType As NetworkTypeList
    ''' <summary>
    ''' Recomputed at the end of UpdateProduciblesCollections. It counts producible nodes of both
    ''' kinds, wells included, whose ForecastProperties.IsCalculatingPressures is set.
    ''' </summary>
    Private m_NumberOfNodesCalculatingPressuresAndWellsCalculatingThpInThisTimeStep As Integer
    ''' <summary>
    ''' Set when a well rather than a node is active. ActiveNodeOrWellElement prefers it, and the
    ''' ActiveNode setter clears it.
    ''' </summary>
    Friend ActiveWellElement As Well
    Private m_ForecastProperties As NetworkProperties

    Friend Overrides ReadOnly Property CollectionOfParentModel As IList
        Get
            Return ParentModel.Networks
        End Get
    End Property
    Public ReadOnly Property NumberOfNodesCalculatingPressuresAndWellsCalculatingThpInThisTimeStep As Integer
        Get
            Return m_NumberOfNodesCalculatingPressuresAndWellsCalculatingThpInThisTimeStep
        End Get
    End Property

    Public ReadOnly Property ForecastProperties As NetworkProperties
        Get
            ' Bound on first read to this entity's properties in the model's first scenario,
            ' through the EntityInModel default indexer. That first result is kept for the
            ' object's life.
            If m_ForecastProperties Is Nothing Then
                m_ForecastProperties = CType(CType(Me, EntityInModel)(ParentModel.Scenarios(0)), NetworkProperties)
            End If
            Return m_ForecastProperties
        End Get
    End Property

    Friend Sub ApplyMaxWellCounts()
        ' Walks the ancestors-first order backwards, so each child has its well count capped
        ' before its parent does.
        For i = EnabledNonbaseNodesWithAncestorsPreceeding.Count - 1 To 0 Step -1
            Dim N As Node = EnabledNonbaseNodesWithAncestorsPreceeding(i)
            ' Any status at or above Enabled qualifies, not just Enabled itself.
            If N.ForecastProperties.Status >= NodeStates.Enabled Then
                N.ApplyMaxWellCount(N.ForecastProperties.MaxWellCount)
            End If
        Next
    End Sub

    Friend Sub ReopenShutinNodes()
        For Each N In Nodes
            N.ReopenIfShutIn()
        Next
    End Sub

    Friend Overrides Function AddNewScenarioEntity(ParentScenario As Scenario) As EntityInScenario
        Return New NetworkProperties(ParentScenario, Me)
    End Function

    Public Function IsEmpty() As Boolean
        ' Empty means the head node has no children. HeadNode must already be set, or this throws
        ' a NullReferenceException.
        If HeadNode.ChildNodes.Count = 0 Then
            IsEmpty = True
        Else
            IsEmpty = False
        End If
    End Function

    ''' <summary>
    ''' Default indexer: network(2) returns a new list of every node, wells included, whose
    ''' Generation is 2. A generation nobody has gives an empty list.
    ''' </summary>
    Default Public ReadOnly Property NodesInSpecifiedGeneration(Generation As Integer) As List(Of Node)
        Get
            Dim NodesInGeneration As New List(Of Node)
            For Each N In Nodes
                If N.Generation = Generation Then NodesInGeneration.Add(N)
            Next
            Return NodesInGeneration
        End Get
    End Property

    Friend ReadOnly Property Wells As List(Of Well)
        Get
            ' Both operands are evaluated. The cached list survives only while MeAsForecastRun is
            ' set; otherwise every read rescans Nodes.
            If m_Wells Is Nothing Or ParentModel.MeAsForecastRun Is Nothing Then
                m_Wells = GetWells()
            End If
            Return m_Wells
        End Get
    End Property

    Private Function GetWells() As List(Of Well)
        GetWells = New List(Of Well)
        For Each N In Nodes
            ' Base nodes are the wells, and each one is cast to Well.
            If N.NodeTypeIsBase Then GetWells.Add(CType(N, Well))
        Next
    End Function

    Friend ReadOnly Property EnabledNonbaseNodesWithAncestorsPreceeding As List(Of Node)
        Get
            ' Same caching rule as Wells: the order is reused only while MeAsForecastRun is set.
            If m_EnabledNodesWithAncestorsPreceeding Is Nothing Or ParentModel.MeAsForecastRun Is Nothing Then
                m_EnabledNodesWithAncestorsPreceeding = GetNodesWithAncestorsPreceeding()
            End If
            Return m_EnabledNodesWithAncestorsPreceeding
        End Get
    End Property

    Friend Sub RefreshRequiredForEnabledNodesWithAncestorsPreceeding()
        ' Clearing before dropping the reference also empties the list for any caller still
        ' holding it. The next read of EnabledNonbaseNodesWithAncestorsPreceeding rebuilds it.
        If m_EnabledNodesWithAncestorsPreceeding IsNot Nothing Then
            m_EnabledNodesWithAncestorsPreceeding.Clear()
            m_EnabledNodesWithAncestorsPreceeding = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds a topological order. A node is placed only after its parent, and after its
    ''' step-parent too when that step-parent is enabled.
    ''' </summary>
    Private Function GetNodesWithAncestorsPreceeding() As List(Of Node)
        Dim NodesPreceeding As New List(Of Node)
        Dim NodesPreceedingHashSet As New HashSet(Of Node)
        Dim RemainingNodes As New List(Of Node)
        For Each N In Nodes
            ' Wells and nodes at or below Disabled take no part, so they never appear in the
            ' result.
            If Not N.NodeTypeIsBase And N.ForecastProperties.Status > NodeStates.Disabled Then
                RemainingNodes.Add(N)
            End If
        Next
        ' Seeding from the head node places, depth first, every node whose ancestors are ready.
        ' Example: head H has children B and A, and B has step-parent A. If B is visited first it
        ' waits; A is then placed, and the next pass of the loop places B.
        AddToNodesPreceedingListIfPossible(HeadNode, NodesPreceeding, NodesPreceedingHashSet, RemainingNodes)
        While RemainingNodes.Count > 0
            Dim AnyAdded As Boolean = False
            ' The loop works on an array snapshot because adding a node removes it from
            ' RemainingNodes during the pass.
            For Each N In RemainingNodes.ToArray()
                AnyAdded = AddToNodesPreceedingListIfPossible(N, NodesPreceeding, NodesPreceedingHashSet, RemainingNodes) Or AnyAdded
            Next
            ' A pass that places nothing means no remaining node can ever qualify. This happens
            ' with a step-parent cycle or a node whose parent is disabled, so an exception is
            ' raised instead of looping forever.
            If Not AnyAdded Then
                Throw New FUTUREException("Unable to add remaining Nodes (e.g. " & RemainingNodes.First.Name & " ) to list with ancestors preceeding.Please contact Evvezo - tel +44 20 7946 0958 or email support@vendor.example. ")
            End If
        End While
        Return NodesPreceeding
    End Function

    Private Function AddToNodesPreceedingListIfPossible(NodeToAdd As Node, NodesPreceedingList As List(Of Node), NodesPreceedingHashSet As HashSet(Of Node), RemainingList As List(Of Node)) As Boolean
        ' A node that is already placed is only dropped from the remaining list, and the call
        ' reports success.
        If NodesPreceedingHashSet.Contains(NodeToAdd) Then
            RemainingList.Remove(NodeToAdd)
            Return True
        End If
        Dim Added As Boolean = False
        ' And binds tighter than OrElse, so the head node always qualifies. Any other node needs
        ' its parent placed and a step-parent that is absent, placed, or at or below Disabled.
        ' Such disabled step-parents never enter the list, so they must not block.
        If NodeToAdd.IsHeadNode OrElse NodesPreceedingHashSet.Contains(NodeToAdd.ParentNode) And (NodeToAdd.StepParentNode Is Nothing OrElse (NodesPreceedingHashSet.Contains(NodeToAdd.StepParentNode) Or NodeToAdd.StepParentNode.ForecastProperties.Status <= NodeStates.Disabled)) Then
            NodesPreceedingList.Add(NodeToAdd)
            NodesPreceedingHashSet.Add(NodeToAdd)
            RemainingList.Remove(NodeToAdd)
            Added = True
            ' Recursing into children places ready descendants at once, so a tree without
            ' step-parents is fully ordered by the single call from the head.
            For Each ChildNode In NodeToAdd.ChildNodes
                ' Same filter as the seeding loop, so disabled nodes and wells are never recursed
                ' into.
                If Not ChildNode.NodeTypeIsBase And ChildNode.ForecastProperties.Status > NodeStates.Disabled Then
                    AddToNodesPreceedingListIfPossible(ChildNode, NodesPreceedingList, NodesPreceedingHashSet, RemainingList)
                End If
            Next
        End If
        Return Added
    End Function

    Public ReadOnly Property MaximumGeneration As Integer
        Get
            ' Starts at 0, so an empty node list gives 0.
            Dim MaxGeneration As Integer
            For Each N In Nodes
                If N.Generation > MaxGeneration Then MaxGeneration = N.Generation
            Next
            Return MaxGeneration
        End Get
    End Property

#Region "Network_types"

    Enum NetworkTypeList
        ftProduction = 0
        ftWaterInjection = -1
        ftGasInjection = -2
        ' Kinds the callers test for that no network of this version is made as (so those tests stay False)
        MultiInflow = -3
        ConversionNetwork = -4
        Secondary = -5
    End Enum
    Sub New()
        MyBase.New()
    End Sub

    '  ------------------------------------------------------------------------- 'NetworkType' in 'Network'
    Public Overloads Property NetworkType() As NetworkTypeList
        Get
            Return m_NetworkType
        End Get
        Set(ByVal Value As NetworkTypeList)
            m_NetworkType = Value
            NotifyPropertyChanged("NetworkType")
        End Set
    End Property

    ''' <summary>
    ''' Production networks default pressure constraints to MoreThanOrEquals; every other type uses
    ''' LessThanOrEquals.
    ''' </summary>
    Friend ReadOnly Property DefaultRateLimitingTypeOfPressureConstraint As Constraint.ConstraintTypes
        Get
            If NetworkType = Network.NetworkTypeList.ftProduction Then Return Constraint.ConstraintTypes.MoreThanOrEquals
            Return Constraint.ConstraintTypes.LessThanOrEquals
        End Get
    End Property
#End Region

    Public ReadOnly Property ProducibleBaseNodes As List(Of Well)
        Get
            ' This is Nothing until UpdateProduciblesCollections first runs, and Nothing again
            ' after deletion.
            Return m_ProducibleBaseNodes
        End Get
    End Property
    Public Function GetActiveIncrementalWells() As List(Of Well)
        GetActiveIncrementalWells = New List(Of Well)
        For Each Res In ParentModel.Reservoirs
            For Each W In Res.WellSegments
                ' Scans every reservoir's well segments rather than this network's nodes, keeping
                ' those on an active incremental profile that belong to this network.
                If W.IsActiveIncrementalProfile And W.ParentNetwork Is Me Then GetActiveIncrementalWells.Add(W)
            Next
        Next
    End Function
    Public ReadOnly Property ProducibleNonbaseNodes As List(Of Node)
        Get
            Return m_ProducibleNonbaseNodes
        End Get
    End Property

    '  -----------------------------------------------------------------  'ProducibleNodes' in 'Network'
    Public Function GetProducibleNodes() As List(Of Node)
        GetProducibleNodes = New List(Of Node)
        ' Wells come first, then non-base nodes. AddRange throws if UpdateProduciblesCollections
        ' has not yet filled both lists.
        GetProducibleNodes.AddRange(ProducibleBaseNodes)
        GetProducibleNodes.AddRange(ProducibleNonbaseNodes)
    End Function

    Private ReadOnly Property IEntityWithMapGUI_Name As String Implements IEntityWithMapGUI.Name
        Get
            Return Name
        End Get
    End Property

    Public ReadOnly Property MapModel As EntityMapGUIModel Implements IEntityWithMapGUI.MapModel
        Get
            Return m_MapModel
        End Get
    End Property

    Private ReadOnly Property IEntityWithMapGUI_ParentModel As Model Implements IEntityWithMapGUI.ParentModel
        Get
            Return ParentModel
        End Get
    End Property

    Public ReadOnly Property DiagramMapType As DiagramUtilities.DiagramMapTypes Implements IEntityWithMapGUI.DiagramMapType
        Get
            ' Only the three enum values ftProduction, ftGasInjection and ftWaterInjection have
            ' diagram types. MultiInflow, ConversionNetwork, Secondary and any undefined stored
            ' number fall to Unknown.
            Select Case NetworkType
                Case NetworkTypeList.ftProduction
                    Return DiagramUtilities.DiagramMapTypes.ProductionNetwork
                Case NetworkTypeList.ftGasInjection
                    Return DiagramUtilities.DiagramMapTypes.GasInjectionNetwork
                Case NetworkTypeList.ftWaterInjection
                    Return DiagramUtilities.DiagramMapTypes.WaterInjectionNetwork
                Case Else
                    Return DiagramUtilities.DiagramMapTypes.Unknown
            End Select

        End Get
    End Property

    Public Overrides Property Name() As String
        Get
            Return MyBase.Name
        End Get
        Set(ByVal Value As String)
            MyBase.Name = Value
        End Set
    End Property

    Friend ReadOnly Property ActiveNodeOrWellElement As Node
        Get
            If ActiveWellElement Is Nothing Then Return ActiveNode
            Return ActiveWellElement
        End Get
    End Property

    Public Property ActiveNode As Node
        Get
            ' Falls back to the head node when the map's active entity is not a Node. A selected
            ' well resolves to its parent, so the getter gives a non-base node for a selected
            ' well.
            Dim AN As Node = TryCast(MapModel.ActiveEntityInModel, Node)
            If AN Is Nothing Then AN = HeadNode
            If AN.NodeTypeIsBase Then AN = AN.ParentNode
            Return AN
        End Get
        Set(ByVal Value As Node)
            ' Clearing the well first lets ActiveNodeOrWellElement report the newly set node.
            ActiveWellElement = Nothing
            MapModel.ActiveEntityInModel = Value
        End Set
    End Property

    '  ------------------------------------------------------------------------- 
    Public ReadOnly Property Nodes() As List(Of Node)
        Get
            Return m_Nodes
        End Get
    End Property

    '  ------------------------------------------------------------------------- 
    Public ReadOnly Property NonBaseNodes() As IEnumerable(Of Node)
        Get
            ' Deferred query: it is re-evaluated against m_Nodes each time it is enumerated.
            Return m_Nodes.Where(Function(x) Not x.NodeTypeIsBase)
        End Get
    End Property

    '  ---------------------------------------------------------- 'HeadNode' in 'Network'
    Public ReadOnly Property HeadNode() As Node
        Get
            Return m_HeadNode
        End Get
    End Property
    Friend Sub CreateHeadNode()
        ' Only a network with no nodes may get a generated head node.
        If Nodes.Count > 0 Then Throw New ApplicationException(Name & " already has nodes.")
        Dim NewHeadNode As New Node(ParentModel, Name & " head node", True)
        SetHeadNode(NewHeadNode)
        ' Every scenario's copy of the head node's properties is marked as a lift-gas supply.
        For Each hn_prop As NodeProperties In NewHeadNode.ScenarioEntities
            hn_prop.IsLiftGasSupply = True
        Next
    End Sub

    Friend Sub SetHeadNode(ByVal Head_Node As Node)
        ' Setting the same node again does nothing. A different node is rejected once a head
        ' exists, so a network's head node can't be replaced.
        If m_HeadNode Is Head_Node Then Exit Sub
        If m_HeadNode IsNot Nothing Then
            Throw New ApplicationException("Unable to set head node in network '" & Me.Name & "' since this network already has a head node.")
        Else
            m_HeadNode = Head_Node
            Call m_HeadNode.SetPropertiesForBeingHeadNode(Me)
        End If

    End Sub

    Protected Overrides Sub Delete_EntitySpecific()
        ' The head node is deleted first, passing on the user edit that is driving this deletion,
        ' before the node lists are dropped.
        m_HeadNode.Delete(m_UserEditSpecificallyForDeletingThisEntity)
        m_HeadNode = Nothing
        If m_Nodes IsNot Nothing Then
            m_Nodes.Clear()
            m_Nodes = Nothing
        End If
        If m_ProducibleBaseNodes IsNot Nothing Then
            m_ProducibleBaseNodes.Clear()
            m_ProducibleBaseNodes = Nothing
        End If
        If m_ProducibleNonbaseNodes IsNot Nothing Then
            m_ProducibleNonbaseNodes.Clear()
            m_ProducibleNonbaseNodes = Nothing
        End If
        ' If this network was active, the first network in the model's collection becomes active,
        ' or none if the collection is empty.
        If ParentModel.ActiveNetwork Is Me Then
            If ParentModel.Networks.Any Then
                ParentModel.ActiveNetwork = ParentModel.Networks(0)
            Else
                ParentModel.ActiveNetwork = Nothing
            End If
        End If

        m_MapModel.Delete()
        m_MapModel = Nothing
    End Sub

    Friend Sub Initialise()
        m_HeadNode.Initialise()
    End Sub

    Friend Sub IdentifyAndShutInLowestSingleNodeCausingCalculationException(Optional NodeKnownAsACause As Node = Nothing)
        ' The first search starts from the given node, or from the head node when none is given.
        Dim CauseSrch As New SearchForLowestCauseOfNoFeasibleSolution(NodeKnownAsACause)
        If NodeKnownAsACause IsNot Nothing Then
            CauseSrch.ExecuteTreeSearch(NodeKnownAsACause)
        Else
            CauseSrch.ExecuteTreeSearch(Me.HeadNode)
        End If


        ' If no well-related cause was found, each producible non-base node with enabled wells is
        ' searched in turn, stopping at the first that yields one.
        If Not CauseSrch.IsWithIdentifiedWellRelatedCause Then
            For Each n In ProducibleNonbaseNodes
                If n.ForecastProperties.EnabledWellCount > 0 Then
                    CauseSrch.ExecuteTreeSearch(n)
                    If CauseSrch.IsWithIdentifiedWellRelatedCause Then Exit For
                End If
            Next
        End If


        ' Exactly one element is shut in. The choice falls, in order, on the well element, then
        ' the first multi-completion branch end, then the last node-with-wells branch end, then
        ' the last higher-node branch end. If none was found an exception is raised.
        If CauseSrch.WellElementCause IsNot Nothing Then
            CauseSrch.WellElementCause.ShutInAsCauseOfNoFeasibleSolution()
        ElseIf CauseSrch.MultiCompletionWellBranchEnds.Count > 0 Then
            CauseSrch.MultiCompletionWellBranchEnds.First.ShutInAsCauseOfNoFeasibleSolution()
        ElseIf CauseSrch.NodesWithChildWellsBranchEnds.Count > 0 Then
            CauseSrch.NodesWithChildWellsBranchEnds.Last.ShutInAsCauseOfNoFeasibleSolution()
        ElseIf CauseSrch.HigherNodeBranchEnds.Count > 0 Then
            CauseSrch.HigherNodeBranchEnds.Last.ShutInAsCauseOfNoFeasibleSolution()
        Else
            Throw New FUTUREException("Failure in identification of cause of calculation problem. Please contact Evvezo - tel +44 20 7946 0958 or email support@vendor.example. ")
        End If

    End Sub
    Friend Sub UpdateNodeUptimes()
        'Uptimes can depend on producibility, so this needs to be done when calculating producibles
        For Each N In EnabledNonbaseNodesWithAncestorsPreceeding
            N.ForecastProperties.UpdateUptimeFactor()
        Next
        ' Wells are updated after all enabled non-base nodes.
        For Each w In Wells
            w.ForecastProperties.UpdateUptimeFactor()
        Next
    End Sub

    Friend Sub UpdateProduciblesCollections()
        m_ProducibleNonbaseNodes = New List(Of Node)
        m_ProducibleBaseNodes = New List(Of Well)
        Dim n As Node
        ' Every node, wells included, has its producible state reset, so flags from the previous
        ' timestep can't carry over.
        For Each n In Nodes
            n.ResetProducibleWellSegmentsList()
            n.m_IsProducible = False
            n.SetUp_IsCapableOfReceivingFlow()
        Next

        ' Non-base nodes are checked parents-first, and wells after them.
        For Each n In EnabledNonbaseNodesWithAncestorsPreceeding
            n.CheckProducibility()
        Next

        For Each w In Wells
            w.CheckProducibility()
        Next

        'Now check if any of the "involved" nodes (i.e. fully enabled, and with a choke or down-time) are not able to deliver to another producible node - and if so propagate the problem upwards towards the head node:
        For i = EnabledNonbaseNodesWithAncestorsPreceeding.Count - 1 To 0 Step -1
            ' Reverse order visits children before parents, so a problem found at a child is
            ' already set when its parent is checked.
            EnabledNonbaseNodesWithAncestorsPreceeding.Item(i).CheckForAProducibleLowerDestination()
        Next

        ' The counter and both lists are rebuilt from scratch on every call.
        m_NumberOfNodesCalculatingPressuresAndWellsCalculatingThpInThisTimeStep = 0
        For Each n In Nodes
            If n.IsProducible Then
                If n.ForecastProperties.IsCalculatingPressures Then m_NumberOfNodesCalculatingPressuresAndWellsCalculatingThpInThisTimeStep += 1
                If n.NodeTypeIsBase Then
                    ProducibleBaseNodes.Add(CType(n, Well))
                Else
                    ProducibleNonbaseNodes.Add(n)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Public constructor.
    ''' </summary>
    ''' <param name="ParentRun">The <see cref="Model">Run</see> in which the network exists.</param>
    ''' <param name="NameOfNetwork">The name of the network.</param>
    ''' <param name="NetworkType">Optional argument assigning the network type. The default value is ftProduction.</param>
    ''' <remarks></remarks>
    Public Sub New(ParentRun As Model, NameOfNetwork As String, Optional NetworkType As NetworkTypeList = NetworkTypeList.ftProduction)
        MyBase.New(ParentRun, NameOfNetwork)
        ' The map model is created before NetworkType is assigned.
        m_MapModel = New EntityMapGUIModel(Me)
        Me.NetworkType = NetworkType
        Me.Name = NameOfNetwork
        ' Creating a network makes it the parent model's active network.
        ParentRun.ActiveNetwork = Me
    End Sub

    Friend Overrides Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet, ByVal RunID As String, ByVal DatabaseToRead As FUTUREDatabase)
        ' Null Network and Remarks columns become empty strings.
        Name = Utilities.RemoveDBNullsFromString(RS.Fields("Network").Value, "")
        Id = Utilities.RemoveDBNullsFromIdString(RS.Fields("Id").Value)
        ' The stored number is cast to the enum without checking that it is a defined member.
        NetworkType = CType(RS.Fields("Type").Value, NetworkTypeList)

        MapModel.ReadMapPropertiesFromRecordSet(RS)
        Remarks = New System.Text.StringBuilder(Utilities.RemoveDBNullsFromString(RS.Fields("Remarks").Value, ""))
    End Sub


    Protected Overrides Sub WritePropertiesToSqlInsertion(SharedSqlInsertion As SqlInsertion)
        SharedSqlInsertion.ChangeValue("Network", Name)
        SharedSqlInsertion.ChangeValue("Id", Id)
        ' A VB conversion of an enum to String gives its number, e.g. "-2" for ftGasInjection.
        ' ReadPropertiesFromRecordSet casts that number back.
        SharedSqlInsertion.ChangeValue("Type", CType(NetworkType, String))
        SharedSqlInsertion.ChangeValue("Remarks", Remarks.ToString)
        MapModel.WriteMapPropertiesToSqlInsertion(SharedSqlInsertion)
    End Sub

    Friend Overrides Sub WritePropertiesToDatabase(ByVal Database As FUTUREDatabase, ByVal RunID As String)
        ' The base class writes the network row, and then the map's labels and containers are
        ' written.
        MyBase.WritePropertiesToDatabase(Database, RunID)
        MapModel.WriteLabelsAndContainersToDatabase(Database, RunID)
    End Sub

    Friend Overrides Function GetSqlInsertion(Database As FUTUREDatabase) As SqlInsertion
        GetSqlInsertion = New SqlInsertion(Database)
        With GetSqlInsertion
            ' The field names added here are the ones WritePropertiesToSqlInsertion fills through
            ' ChangeValue.
            .TableName = "GUINetworks"
            .AddField("Run")
            .AddField("Network")
            .AddField("Id")
            .AddField("Type")
            .AddField("Remarks", , FutureDataType.ftMemo)
            ' Map columns are appended by the shared map helper.
            EntityMapGUIModel.GetMapPropertiesForSQLInsertion(GetSqlInsertion)

        End With
    End Function

    '  ------------------------------------------------------------------ CopySettingsAndRelatedEntitiesTo() in Network
    Public Sub CopySettingsAndRelatedEntitiesTo(AnotherNetwork As Network)

        '"Me" is the Existing Network; copy FROM this
        'AnotherNetwork is created already and is blank, though the Names have been assigned (to anything)

        Dim NewNode As Node, NewWell As Well
        Dim ExistingNode As Node, ExistingWell As Well
        ' Network settings and head node settings are copied first, so the target's HeadNode is
        ' named before the tree is rebuilt under it.
        CopySettingsTo(AnotherNetwork)
        Call HeadNode.CopySettingsAndRelatedEntitiesTo(AnotherNetwork.HeadNode)
        ' The target head node is emptied of children before the tree is rebuilt.
        For Each ChildNode In AnotherNetwork.HeadNode.ChildNodes
            Call ChildNode.Delete(Nothing)
        Next

        ' First pass: every non-base node is created by name under the head. This lets the second
        ' pass find any parent or step-parent by name, whatever order Nodes is in.
        For Each n In Nodes
            If n.NodeTypeIsBase Or n.IsHeadNode Then Continue For
            NewNode = New Node(AnotherNetwork.ParentModel, n.Name, False)
            NewNode.ParentNode = AnotherNetwork.HeadNode
        Next

        For Each ExistingNode In Nodes
            If Not ExistingNode.NodeTypeIsBase Then
                If Not ExistingNode.IsHeadNode Then
                    ' Lookups go by name in the target model, so each node name must identify one
                    ' node there.
                    NewNode = AnotherNetwork.ParentModel.NodeFoundFromName(ExistingNode.Name, False, True)
                    NewNode.ParentNode = AnotherNetwork.ParentModel.NodeFoundFromName(ExistingNode.ParentNode.Name, False, True)
                    If ExistingNode.StepParentNode IsNot Nothing Then
                        NewNode.StepParentNode = AnotherNetwork.ParentModel.NodeFoundFromName(ExistingNode.StepParentNode.Name, False, True)
                    End If
                    ExistingNode.CopySettingsAndRelatedEntitiesTo(NewNode)
                End If
            Else
                ' Wells are created in the second pass under the looked-up parent node, in the
                ' same-named reservoir of the target model.
                ExistingWell = CType(ExistingNode, Well)
                NewNode = AnotherNetwork.ParentModel.NodeFoundFromName(ExistingWell.ParentNode.Name, False, True)
                Dim PReservoir As Reservoir = AnotherNetwork.ParentModel.ReservoirFoundFromName(ExistingWell.ParentReservoir.Name, True)

                NewWell = New Well(NewNode, PReservoir, ExistingWell.Name)
                ExistingWell.CopySettingsAndRelatedEntitiesTo(NewWell)
            End If
        Next

    End Sub

    Public Overrides Sub CopySettingsTo(AnotherEntity As Entity)
        Dim AnotherNetwork As Network = CType(AnotherEntity, Network)
        With AnotherNetwork
            .NetworkType = Me.NetworkType

            ' Within one model the copy's head node is named after the target network, e.g. "Head
            ' node for North". Across models it keeps the source head node's name.
            If AnotherNetwork.ParentModel Is Me.ParentModel Then
                .HeadNode.Name = "Head node for " & .Name
            Else
                .HeadNode.Name = Me.HeadNode.Name
            End If
            Me.MapModel.CopySettingsTo(.MapModel)
        End With

        ' Base entity settings are copied last.
        MyBase.CopySettingsTo(AnotherEntity)
    End Sub

    Friend Overrides Function DatabaseFieldHoldingName() As String
        Return "Network"
    End Function

    Friend Overrides Function DatabaseTableName() As String
        Return "GUINetworks"
    End Function
End Class
