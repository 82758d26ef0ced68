''' <summary>
''' A user-defined group of wells and nodes, each with its share of production, whose profile is
''' reported as the weighted sum of its members. Stored in table ReportingGroup, one row per
''' member (GroupLabel, Entity, EntityType, ShareOfProduction); an empty group keeps one row with
''' no entity so that it opens again.
''' </summary>
Public Class ReportingGroup
    Inherits EntityInModelWithForecastProfile

    Public ReadOnly Wells As New Dictionary(Of Well, Double)
    Public ReadOnly Nodes As New Dictionary(Of Node, Double)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Parent_Model As Model, ByVal NameOfGroup As String)
        MyBase.New(Parent_Model, NameOfGroup)
    End Sub

    Friend Overrides ReadOnly Property CollectionOfParentModel As IList
        Get
            Return ParentModel.ReportingGroups
        End Get
    End Property

    Friend Overrides ReadOnly Property HasScenarioProperties As Boolean
        Get
            Return False
        End Get
    End Property

    Friend Overrides Function DatabaseTableName() As String
        Return "ReportingGroup"
    End Function

    Friend Overrides Function DatabaseFieldHoldingName() As String
        Return "GroupLabel"
    End Function

    Public ReadOnly Property IsEmpty As Boolean
        Get
            Return Wells.Count = 0 AndAlso Nodes.Count = 0
        End Get
    End Property

    Friend Function Contains(ByVal Entity As EntityInModel) As Boolean
        If TypeOf Entity Is Well AndAlso CType(Entity, Node).NodeTypeIsBase Then Return Wells.ContainsKey(CType(Entity, Well))
        If TypeOf Entity Is Node Then Return Nodes.ContainsKey(CType(Entity, Node))
        Return False
    End Function

    ''' <summary>
    ''' Adds a well (base node) or another node with the given share, or changes its share.
    ''' Other kinds of entity cannot be members and are ignored.
    ''' </summary>
    Public Sub AddOrUpdateEntity(ByVal Entity As EntityInModel, ByVal ShareOfProduction As Double)
        If TypeOf Entity Is Well AndAlso CType(Entity, Node).NodeTypeIsBase Then
            Wells(CType(Entity, Well)) = ShareOfProduction
        ElseIf TypeOf Entity Is Node Then
            Nodes(CType(Entity, Node)) = ShareOfProduction
        Else
            Exit Sub
        End If
        RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
        NotifyPropertyChanged("Members")
    End Sub

    Friend Sub RemoveEntity(ByVal Entity As EntityInModel)
        Dim Removed As Boolean = False
        If TypeOf Entity Is Well Then Removed = Wells.Remove(CType(Entity, Well))
        If TypeOf Entity Is Node Then Removed = Nodes.Remove(CType(Entity, Node)) Or Removed
        If Removed Then
            RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
            NotifyPropertyChanged("Members")
        End If
    End Sub

    ''' <summary>
    ''' Every well contributing to the group with its overall share: direct members with their own
    ''' share, and the wells under member nodes with the node's share times the well's oil share
    ''' in that node.
    ''' </summary>
    Public Function GetFullWellMembership() As Dictionary(Of Well, Double)
        Dim Membership As New Dictionary(Of Well, Double)
        For Each WellAndShare In Wells
            Membership(WellAndShare.Key) = WellAndShare.Value
        Next
        For Each NodeAndShare In Nodes
            For Each NodeAndWeight As KeyValuePair(Of Node, DoubleFluidSet) In NodeAndShare.Key.WeightedNodes.InternalDictionary
                If TypeOf NodeAndWeight.Key Is Well Then
                    Dim MemberWell As Well = CType(NodeAndWeight.Key, Well)
                    Dim Share As Double = NodeAndShare.Value * NodeAndWeight.Value.Oil
                    If Membership.ContainsKey(MemberWell) Then Membership(MemberWell) += Share Else Membership.Add(MemberWell, Share)
                End If
            Next
        Next
        Return Membership
    End Function

    Protected Overrides Function GetWeightedNodes() As WeightedSet(Of Node)
        Dim Result As New WeightedSet(Of Node)
        For Each WellAndShare In Wells
            Result.Add(New ItemWeightPair(Of Node)(WellAndShare.Key, New DoubleFluidSet(WellAndShare.Value)))
        Next
        For Each NodeAndShare In Nodes
            Result.Add(New ItemWeightPair(Of Node)(NodeAndShare.Key, New DoubleFluidSet(NodeAndShare.Value)))
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Members are matched by name and type in the other model; those not found there are left
    ''' out.
    ''' </summary>
    Public Overrides Sub CopySettingsTo(ByVal AnotherEntity As Entity)
        MyBase.CopySettingsTo(AnotherEntity)
        Dim OtherGroup As ReportingGroup = CType(AnotherEntity, ReportingGroup)
        OtherGroup.Wells.Clear()
        OtherGroup.Nodes.Clear()
        For Each WellAndShare In Wells
            Dim OtherWell As EntityInModel = OtherGroup.ParentModel.EntityFoundFromNameAndType(WellAndShare.Key.Name, WellAndShare.Key.GetType, False)
            If OtherWell IsNot Nothing Then OtherGroup.AddOrUpdateEntity(OtherWell, WellAndShare.Value)
        Next
        For Each NodeAndShare In Nodes
            Dim OtherNode As EntityInModel = OtherGroup.ParentModel.EntityFoundFromNameAndType(NodeAndShare.Key.Name, NodeAndShare.Key.GetType, False)
            If OtherNode IsNot Nothing Then OtherGroup.AddOrUpdateEntity(OtherNode, NodeAndShare.Value)
        Next
    End Sub

    Protected Overrides Sub Delete_EntitySpecific()
        MyBase.Delete_EntitySpecific()
        Wells.Clear()
        Nodes.Clear()
    End Sub

    Friend Overrides Function GetSqlInsertion(ByVal Database As FUTUREDatabase) As SqlInsertion
        Dim Insertion As New SqlInsertion(Database) With {.TableName = "ReportingGroup"}
        Insertion.AddField("Run", Nothing, FutureDataType.ftString)
        Insertion.AddField("Id", Nothing, FutureDataType.ftString)
        Insertion.AddField("GroupLabel", Nothing, FutureDataType.ftString)
        Insertion.AddField("Entity", Nothing, FutureDataType.ftString)
        Insertion.AddField("EntityType", Nothing, FutureDataType.ftString)
        Insertion.AddField("ShareOfProduction", Nothing, FutureDataType.ftdouble)
        Return Insertion
    End Function

    ''' <summary>
    ''' One row per member, all under this group's label and Id.
    ''' </summary>
    Friend Overrides Sub WritePropertiesToDatabase(ByVal Database As FUTUREDatabase, ByVal RunID As String)
        With Database(Me)
            .ChangeValue("Run", RunID)
            .ChangeValue("Id", Id)
            .ChangeValue("GroupLabel", Name)
            If IsEmpty Then
                .ChangeValue("Entity", Nothing)
                .ChangeValue("EntityType", Nothing)
                .ChangeValue("ShareOfProduction", Nothing)
                .SubmitCurrentValuesToGroup()
            End If
            For Each WellAndShare In Wells
                .ChangeValue("Entity", WellAndShare.Key.Name)
                .ChangeValue("EntityType", WellAndShare.Key.GetType.Name)
                .ChangeValue("ShareOfProduction", WellAndShare.Value)
                .SubmitCurrentValuesToGroup()
            Next
            For Each NodeAndShare In Nodes
                .ChangeValue("Entity", NodeAndShare.Key.Name)
                .ChangeValue("EntityType", NodeAndShare.Key.GetType.Name)
                .ChangeValue("ShareOfProduction", NodeAndShare.Value)
                .SubmitCurrentValuesToGroup()
            Next
        End With
        WriteWellMembershipToDatabase(Database, RunID)
    End Sub

    ''' <summary>
    ''' The record gives the group's label and Id; the members are read from all rows of the
    ''' group in that run. Wells and nodes are read before reporting groups.
    ''' </summary>
    Friend Overrides Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet, ByVal RunID As String, ByVal DatabaseToRead As FUTUREDatabase)
        Dim StoredId As String = RemoveDBNullsFromString(RS.Fields("Id").Value, "")
        If StoredId <> "" Then Id = StoredId
        Wells.Clear()
        Nodes.Clear()
        Dim Members As DataTable = Scenario.RowsOfRun(DatabaseToRead, "ReportingGroup", RunID, "GroupLabel", Name)
        For Each Row As DataRow In Members.Rows
            Dim MemberName As String = RemoveDBNullsFromString(Row("Entity"), "")
            If MemberName = "" Then Continue For
            Dim Member As Node = ParentModel.NodeFoundFromName(MemberName, True, False)
            If Member IsNot Nothing Then AddOrUpdateEntity(Member, RemoveDBNulls(Row("ShareOfProduction"), 1.0))
        Next
    End Sub

End Class
