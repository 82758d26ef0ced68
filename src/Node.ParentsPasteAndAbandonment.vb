Option Strict On

Partial Public Class Node
    Inherits Activity
    Implements IEntityWithGUI, IEntityWithPrimaryDiagram

#Region " Class-level Declarations "

#End Region ' Class-level Declarations

#Region " Methods To Get Count Of All Curbs Including Those Indirectly Specifed For Me "

    ''' <summary>
    ''' Counts direct curbs plus model curbs whose weighted nodes include this node. Curbs aimed at
    ''' a single Node are left out of the model-wide scan.
    ''' </summary>
    Public Function GetAllCurbsCount() As Integer

        Dim lCurbsCount As Integer = Me.Curbs.Count

        Dim lCurb As Curb
        For Each lCurb In ParentModel.Curbs
            'Ignore node-specific curbs created to allocate planned changes on a per day basis 
            If TypeOf lCurb.EntityForModification Is Node Then

            ElseIf lCurb.EntityForModification.WeightedNodes.InternalDictionary.Keys.Contains(Me) Then
                lCurbsCount += 1
            End If
        Next
        Return lCurbsCount

    End Function

#End Region ' GetAllCurbsCount

#Region " Method To Check If Curb Intended For Me Is Present(Over And Above Directly Setected Curbs - For Deletion Check) "

    ''' <summary>
    ''' Direct curbs settle the answer at once. Otherwise the scan stops at the first weighted-node
    ''' match.
    ''' </summary>
    Public Function IsCurbIntendedForMePresent() As Boolean

        Dim lIsPresent As Boolean

        If Me.Curbs.Any Then
            lIsPresent = True
        Else
            Dim lCurb As Curb
            For Each lCurb In ParentModel.Curbs
                'Ignore node-specific curbs created  on a per day basis
                If TypeOf lCurb.EntityForModification Is Node Then

                Else
                    Dim kvpWeight As KeyValuePair(Of FUTURE.Node, FUTURE.DoubleFluidSet)
                    For Each kvpWeight In lCurb.EntityForModification.WeightedNodes.InternalDictionary
                        If kvpWeight.Key Is Me Then
                            lIsPresent = True
                            Exit For
                        End If
                    Next
                End If
                If lIsPresent = True Then Exit For
            Next
        End If
        Return lIsPresent

    End Function

#End Region ' IsCurbIntendedForMePresnt Method 

#Region " Witin Model-Instance Properties "

    Public ReadOnly Property CurbsIndirectlySpecified() As List(Of Curb)
        Get
            Return m_CurbsIndirectlySpecfied
        End Get
    End Property

    Friend ReadOnly Property CurbsActiveThisCalculation() As List(Of Curb)
        Get
            Return m_CurbsActiveInThisCalculation
        End Get
    End Property

    Public ReadOnly Property ParentNetwork() As Network
        Get
            Return m_ParentNetwork
        End Get
    End Property

    Public ReadOnly Property ForecastProperties() As NodeProperties
        Get
            ' This assumes the first scenario entity is always a NodeProperties. DirectCast throws
            ' InvalidCastException if it is not.
            Return DirectCast(ScenarioEntities(0), NodeProperties)
        End Get
    End Property

    ''' <summary>
    ''' Do not call directly - call Model.AddToParentNetwork instead
    ''' </summary>
    Private Sub m_SetParentNetwork(ByVal NewParentNetwork As Network)
        'Takes care of all model-level relations 

        If Me.m_ParentNetwork IsNot NewParentNetwork Then 'Only apply if property is actually changed 
            'Remove from any previous model
            If m_ParentNetwork IsNot Nothing Then
                ' The node leaves the old network before the reference changes. If it was the
                ' active node, the head node becomes active, or no node if this was the head node
                ' itself.
                RemoveMeFromCollectionOfParentEntityWithMap()
                If m_ParentNetwork.ActiveNode Is Me Then
                    If m_ParentNetwork.HeadNode Is Me = False Then
                        m_ParentNetwork.MapModel.ActiveEntityInModel = m_ParentNetwork.HeadNode
                    Else
                        m_ParentNetwork.MapModel.ActiveEntityInModel = Nothing
                    End If
                End If
            End If

            ' The guard above stops the child recursion from redoing work for nodes already in the
            ' new network.
            Me.m_ParentNetwork = NewParentNetwork
            If NewParentNetwork IsNot Nothing Then
                AddMeToCollectionOfParentEntityWithMap()
            End If

            'If I'm no longer in the network set any references to me as a Step-Parent to null 
            Me.m_RemoveMeAsStepParent(False)

            Dim lChildNode As Node
            ' Every descendant moves with this node, so a subtree never spans two networks.
            For Each lChildNode In ChildNodes
                lChildNode.m_SetParentNetwork(NewParentNetwork)
            Next

        End If

    End Sub
    Public ReadOnly Property ParentNodeAsString As String
        Get
            ' Relies on every non-head node having a parent.
            If Me.IsHeadNode = True Then
                Return "<HEAD NODE>"
            Else
                Return Me.ParentNode.Name
            End If
        End Get
    End Property

    ''' <summary>
    ''' Immediate parent in Network Hierarchy ; returns Nothing if no parent i.e. Head Node or no Head Node defined
    ''' </summary>
    Public Property ParentNode() As Node
        Get
            Return Me.m_Parent
        End Get
        Set(ByVal Value As Node)
            ' The same checks as StepParentNode: no loop, and a head node takes no parent.
            If Value IsNot Nothing AndAlso (Value Is Me OrElse (Me.AllLowerNodes IsNot Nothing AndAlso Me.AllLowerNodes.Contains(Value))) Then
                Throw New InvalidParentNodeException(Value.Name & " is a descendant of " & Me.Name & " and so cannot be the latter's parent")
            ElseIf Value IsNot Nothing AndAlso Me.m_ParentNetwork IsNot Nothing AndAlso Me.m_ParentNetwork.HeadNode Is Me Then
                Throw New InvalidParentNodeException("FUTURES - " & Me.Name & " Set Node.ParentNode - This node is the head node and so cannot be given a parent.")
            End If

            If Value IsNot Me.m_Parent Then
                If Me.m_Parent IsNot Nothing Then
                    Me.m_Parent.ChildNodes.Remove(Me)
                    Me.m_Parent.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
                    Me.m_Parent.ResetNodesCollectionsBecauseDescendentChanged()
                    Me.m_Parent.NotifyPropertyChanged("ChildNodes")
                End If

                Me.m_Parent = Value

                If Me.m_Parent IsNot Nothing Then
                    ' The node and its subtree join the parent's network.
                    m_SetParentNetwork(Me.m_Parent.ParentNetwork)
                    Me.m_Parent.ChildNodes.Add(Me)
                    Me.m_Parent.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
                    Me.m_Parent.ResetNodesCollectionsBecauseDescendentChanged()
                    Me.m_Parent.NotifyPropertyChanged("ChildNodes")
                    For Each lProperties As NodeProperties In Me.ScenarioEntities
                        lProperties.UpdateStatusWithChangeInParentStatus()
                    Next
                End If
                Me.ResetUpperNodesCollectionsBecauseAncestorChanged()
                Me.NotifyPropertyChanged("ParentNode")

                For Each lProperties As NodeProperties In Me.ScenarioEntities
                    lProperties.UpdateUptimeFactorsForMeAndLowerNodes()
                Next
            End If
        End Set
    End Property
    Public Sub SwopParentAndStepParent()

        'Swop Parent and StepParent 

        If Me.StepParentNode IsNot Nothing Then
            Dim lNewParent As Node = Me.StepParentNode
            Dim lNewStepParent As Node = Me.ParentNode
            ' The step-parent is cleared first so the same node never holds both roles while the
            ' swap is in progress. A node without a parent ends with no step-parent.
            Me.StepParentNode = Nothing
            Me.ParentNode = lNewParent
            Me.StepParentNode = lNewStepParent
        End If

    End Sub

    ''' <summary>
    ''' For entities that must be "downstream" of a node, but which in hierarchy need to be placed under a specific node 
    ''' </summary>
    Public Property StepParentNode() As Node
        Get
            Return Me.m_StepParent
        End Get
        Set(ByVal Value As Node)

            'Check for creating a loop
            If Value IsNot Nothing AndAlso Me.AllLowerNodes IsNot Nothing AndAlso Me.AllLowerNodes.Contains(Value) Then
                ' Rejecting a descendant stops the hierarchy from forming a cycle through the
                ' step-parent link.
                Throw New InvalidParentNodeException(Value.Name & " is a descendant of " & Me.Name & " and so cannot be the latter's step-parent")
            ElseIf Me.m_ParentNetwork IsNot Nothing AndAlso Me.m_ParentNetwork.HeadNode Is Me Then
                Throw New InvalidParentNodeException("FUTURES - " & Me.Name & " Set Node.ParentNode - This node is the head node and so cannot be given a parent.")
            End If

            ' Both checks above run even when the value is unchanged, so a head node throws even
            ' when assigned Nothing.
            If Value IsNot Me.m_StepParent Then 'Only apply if property is actually changed 
                'Remove from the previous step-parent
                If Me.m_StepParent IsNot Nothing Then
                    ' The old step-parent drops this node, refreshes its weighted data and
                    ' invalidates its cached lower-node sets up its own ancestor chain before the
                    ' new link is made.
                    Me.m_StepParent.StepChildNodes.Remove(Me)
                    Me.m_StepParent.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
                    Me.m_StepParent.ResetNodesCollectionsBecauseDescendentChanged()
                    Me.ResetUpperNodesCollectionsBecauseAncestorChanged()
                    Me.m_StepParent.NotifyPropertyChanged("StepParentNode")
                End If

                Me.m_StepParent = Value

                'Update any references to this Node including any weighting and historical production, as well as recalculate the parent collection and notify of a change (only if it's changed) 
                If Me.m_StepParent IsNot Nothing Then
                    Me.m_StepParent.StepChildNodes.Add(Me)
                    Me.m_StepParent.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
                    Me.m_StepParent.ResetNodesCollectionsBecauseDescendentChanged()
                    ' The cached upper-node sets of this node and of all nodes below it are
                    ' invalidated, because a new ancestor has been added.
                    Me.ResetUpperNodesCollectionsBecauseAncestorChanged()
                    Me.m_StepParent.NotifyPropertyChanged("StepParentNode")
                End If

                Dim lProperties As NodeProperties
                ' Uptime factors are recalculated in every scenario, including when the
                ' step-parent is cleared.
                For Each lProperties In Me.ScenarioEntities
                    lProperties.UpdateUptimeFactorsForMeAndLowerNodes()
                Next

            End If
        End Set
    End Property
    Public ReadOnly Property StepParentNodeAsString As String
        Get
            If Me.StepParentNode Is Nothing Then
                Return String.Empty
            Else
                Return Me.StepParentNode.Name
            End If
        End Get
    End Property

#End Region

#Region " Copy and Paste Functions Including Step Parent View(Model-Level Properties) "

    Public Sub CopySettingsAndRelatedEntitiesTo(ByVal AnotherNode As Node)

        'Copy across core properties 
        Me.CopySettingsTo(AnotherNode)

        '---Plans
        'Sort out plans - may need existing ones in other model which match same name, new ones, or multiple instances of same plan (which don't need to be indepdnent copies)
        Dim lPlannedChange As PlannedChange

        Dim lPlannedChangeNewName As String
        For Each lPlannedChange In Me.PlannedChanges
            lPlannedChangeNewName = lPlannedChange.Name
            ' Every occurrence of this node's name is swapped, case-sensitively. For example,
            ' "Well A shut-in" copied to "Well B" becomes "Well B shut-in".
            lPlannedChangeNewName = lPlannedChangeNewName.Replace(Me.Name, AnotherNode.Name)
            Dim lExistingPlannedChange As PlannedChange = AnotherNode.ParentModel.PlannedChangeFoundFromName(lPlannedChangeNewName, False)
            ' An item found by the rewritten name is reused only if it already targets
            ' AnotherNode. Otherwise a new one is created under that name.
            If lExistingPlannedChange Is Nothing OrElse lExistingPlannedChange.EntityForModification Is AnotherNode = False Then
                'Check name
                AnotherNode.ParentModel.NameCheck(lPlannedChangeNewName, Nothing, True)
                'Create new planned change
                lExistingPlannedChange = New PlannedChange(AnotherNode.ParentModel, lPlannedChangeNewName)
                lExistingPlannedChange.EntityForModification = AnotherNode
            End If
            lPlannedChange.CopySettingsTo(lExistingPlannedChange)

        Next

        '---Curbs
        Dim lCurb As Curb
        Dim lCurbName As String

        ' GetRange iterates over a copy, so changes to Me.Curbs made while copying do not break
        ' the loop.
        For Each lCurb In Me.Curbs.GetRange(0, Me.Curbs.Count) 'Get new list to iterate through so that if tehre is an order of precedence change I can still iterate through all curbs
            'Determine new string
            lCurbName = lCurb.Name
            lCurbName = lCurbName.Replace(Me.Name, AnotherNode.Name)
            Dim lExistingCurb As Curb = AnotherNode.ParentModel.CurbFoundFromName(lCurbName, False)
            If lExistingCurb Is Nothing OrElse lExistingCurb.EntityForModification Is AnotherNode = False Then
                'Check name
                AnotherNode.ParentModel.NameCheck(lCurbName, Nothing, True)
                'Create new Curb
                lExistingCurb = New Curb(AnotherNode.ParentModel, lCurbName)
            End If
            'Copy the settings of this Curb to the other Curb. Should transfer weightings and impacts.
            lCurb.CopySettingsTo(lExistingCurb)
            ' This is set after CopySettingsTo, so the curb ends up targeting AnotherNode whatever
            ' the copied settings held.
            lExistingCurb.EntityForModification = AnotherNode

        Next


        '---Recurrent Payments
        Dim lRecurrentPayment As RecurrentPayment
        Dim lNewRecurrentPayment As RecurrentPayment
        For Each lRecurrentPayment In Me.RecurrentPayments.GetRange(0, Me.RecurrentPayments.Count) 'Get new list to iterate through so that if tehre is an order of precedence change I can still iterate through all payments
            ' Recurrent payment names are not rewritten. They are matched by the original name and
            ' must already belong to AnotherNode to be reused.
            Dim lName As String = lRecurrentPayment.Name
            lNewRecurrentPayment = AnotherNode.ParentModel.RecurrentPaymentFoundFromName(lRecurrentPayment.Name, False)
            If lNewRecurrentPayment Is Nothing OrElse lNewRecurrentPayment.ParentNode Is AnotherNode = False Then
                'Check name
                AnotherNode.ParentModel.NameCheck(lName, Nothing, True)
                'Create new recurrent payment
                lNewRecurrentPayment = New RecurrentPayment(AnotherNode.ParentModel, lName)
                lNewRecurrentPayment.ParentNode = AnotherNode
            End If
            'Copy the settings of this payment to the other payment
            lRecurrentPayment.CopySettingsTo(lNewRecurrentPayment)
        Next

    End Sub

    Public Overrides Sub CopySettingsTo(AnotherEntity As Entity)

        MyBase.CopySettingsTo(AnotherEntity)
        Dim lNewNode As Node = CType(AnotherEntity, Node)

        lNewNode.KeyNode = Me.KeyNode
        lNewNode.IsSalesPoint = Me.IsSalesPoint

        Dim lNewMainModel As Model = lNewNode.ParentModel
        lNewNode.SalesAllocationMethod = Me.SalesAllocationMethod

        'Test to see if CategoryForSalesAllocation is Nothing
        If Me.CategoryForSalesAllocation Is Nothing Then
            lNewNode.CategoryForSalesAllocation = Nothing
        Else
            'Assign value to Category Name
            lNewNode.CategoryForSalesAllocation = lNewMainModel.CategoryFoundFromName(Me.CategoryForSalesAllocation.Name, False)
        End If

        lNewNode.ReportFlowPressureRelationFlag = Me.ReportFlowPressureRelationFlag

        ' Coordinates and reporting groups are copied only to a different model. Within one model
        ' the node keeps its own position and memberships.
        If lNewMainModel IsNot Me.ParentModel Then

            'XLocation
            'YLocation
            lNewNode.XCoordinate = Me.XCoordinate
            lNewNode.YCoordinate = Me.YCoordinate

            'Reporting Groups
            'Only do if the other model is not a Forecast Run, since we can't be a member of a group on the Results sheet anyway
            If lNewMainModel.MeAsForecastRun Is Nothing Then 'Otherwise we will need to find the corresponding model entity in this model first
                Dim lMyReportingGroups As List(Of ReportingGroup) = Me.GetReportingGroupsContainingMeInDefinition 'Use function instead which does not duplicate coding
                Dim lAllReportingGroups As List(Of ReportingGroup) = lNewMainModel.ReportingGroups

                Dim lMyGroup, lOtherGroup As ReportingGroup
                For Each lMyGroup In lMyReportingGroups
                    For Each lOtherGroup In lAllReportingGroups
                        If lOtherGroup.Name = lMyGroup.Name Then
                            'Then we need to create a membership and copy the settings 
                            Dim lOriginalWeighting As Double
                            ' Base-type nodes are read as Wells, with their weighting in the
                            ' group's Wells dictionary. All other nodes use the Nodes dictionary.
                            If NodeTypeIsBase Then
                                lOriginalWeighting = lMyGroup.Wells(CType(Me, Well))
                            Else
                                lOriginalWeighting = lMyGroup.Nodes(Me)
                            End If
                            'Paste an entity, or update an existing entity, in this group
                            lOtherGroup.AddOrUpdateEntity(lNewNode, lOriginalWeighting)
                            ' Only the first destination group with a matching name receives the
                            ' membership.
                            Exit For
                        End If
                    Next
                Next
            End If
        End If


        If Me.PictogramProps IsNot Nothing And lNewNode.PictogramProps IsNot Nothing Then
            Me.PictogramProps.CopySettingsTo(lNewNode.PictogramProps)
        End If

#Region " Set Step Parent Node if possible "

        'Set StepParentNode - if possible - refers to the same model and cannot duplicate value of parent node, for example if subsea header node is moved from one pipeline to another
        If StepParentNode IsNot Nothing Then

            Dim lNewNodeStepParentNode As Node = lNewNode.ParentModel.NodeFoundFromName(StepParentNode.Name, False, False)

            Dim lCopySuccessful As Boolean = False

            ' The step-parent is matched by name and kept only if it is in the same network, is
            ' not a descendant of the new node (which would make a loop) and is not already its
            ' parent.
            If lNewNodeStepParentNode IsNot Nothing AndAlso (lNewNodeStepParentNode.ParentNetwork Is lNewNode.ParentNetwork And lNewNode.AllLowerNodes.Contains(lNewNodeStepParentNode) = False And lNewNodeStepParentNode IsNot lNewNode.ParentNode) Then
                'Only paste if connected in model and not a descendent of child node
                lNewNode.StepParentNode = lNewNodeStepParentNode
                lCopySuccessful = True

            End If

            ' A failed match is recorded in NodesMissingStepParentAfterPaste instead of throwing,
            ' so the rest of the paste goes on.
            If lCopySuccessful = False Then
                'for now - record a warning that a node was not pasted 
                Dim lMissingStepParent As New StepParentMissingDuringPaste
                lMissingStepParent.ForNode = lNewNode
                lMissingStepParent.NameMissed = StepParentNode.Name
                fMainForm.NodesMissingStepParentAfterPaste.Add(lMissingStepParent)

            End If

        End If

#End Region

    End Sub
    Public Overrides Function IsValidForPaste(Destination As EntityInModel) As Boolean

        If Destination Is Nothing Then
            Return False
        ElseIf Destination.GetType() Is GetType(Node) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' If you are pasting to a different model, then you need to look for the 'matching' parent node first and then paste it under that Node e.g. if the pipe was pasted
    ''' Note that descendent entities will not be pasted, since this cannot be known and if you want to paste subtrees you should only paste the head node of the subtree
    ''' </summary>
    Public Overrides Sub PasteToModel(ByVal DestinationModel As Model, ByVal CutOrCopy As DatabaseItem.CutCopyStates, ByVal Parent_Edit As UserEdit, Optional IncludeSubEntities As Boolean = True)

        Dim lDestinationNode As Node
        ' A head node pastes onto the destination's active head node. Any other node needs a
        ' parent with the same name in the destination, or it throws.
        If Me.IsHeadNode = True Then
            lDestinationNode = DestinationModel.ActiveNetwork.HeadNode
        Else
            lDestinationNode = DestinationModel.NodeFoundFromName(Me.ParentNode.Name, False, False)
        End If
        If lDestinationNode IsNot Nothing Then
            Me.PasteToEntity(lDestinationNode, CutOrCopy, Parent_Edit, IncludeSubEntities)
        Else
            Throw New ApplicationException("Unable to paste " & Me.Name & " since there is no matching destination Parent Node called " & Me.ParentNode.Name)
        End If
    End Sub

    Public Overrides Sub PasteToEntity(Destination As EntityInModel, CutOrCopy As DatabaseItem.CutCopyStates, Parent_Edit As UserEdit, Optional IncludeSubEntities As Boolean = True)
        Paste_INTERNAL(Destination, Nothing, CutOrCopy, Parent_Edit, IncludeSubEntities)
    End Sub

    ''' <summary>
    ''' Pastes this node under the destination node, with the nodes below it when asked. A cut within
    ''' the same model moves the node (and so its subtree). Otherwise a copy is made, or, in another
    ''' model, a same-named node is overwritten when the user so chooses; a cut then deletes the
    ''' source. NewTopNode is the node made at the top of this paste (Nothing there); it is skipped
    ''' among the children, so that a node pasted below itself does not copy its own copy.
    ''' </summary>
    Private Sub Paste_INTERNAL(Destination As EntityInModel, NewTopNode As Node, CutOrCopy As DatabaseItem.CutCopyStates, Parent_Edit As UserEdit, IncludeSubEntities As Boolean)
        Dim DestinationNode As Node = CType(Destination, Node)
        Dim DestinationModel As Model = DestinationNode.ParentModel
        If CutOrCopy = DatabaseItem.CutCopyStates.ftCut AndAlso DestinationModel Is ParentModel Then
            Dim EditObj As New UserEdit(Me, Parent_Edit)
            ParentNode = DestinationNode
            Exit Sub
        End If

        Dim NewName As String = Name
        Dim NewNode As Node = Nothing
        If DestinationModel IsNot ParentModel Then NewNode = DestinationModel.NodeFoundFromName(NewName, True, False)
        If NewNode IsNot Nothing AndAlso NewNode.GetType Is Me.GetType AndAlso Not IsNewCopyRequiredInPaste(DestinationModel) Then
            Dim EditObj As New UserEdit(NewNode, Parent_Edit)
            NewNode.ParentNode = DestinationNode
        Else
            DestinationModel.NameCheck(NewName, Nothing, True)
            If NodeTypeIsBase Then
                ' A well keeps its reservoir within the model; in another model it needs one of the same name.
                Dim ThisWell As Well = CType(Me, Well)
                Dim NewReservoir As Reservoir = If(DestinationModel Is ParentModel, ThisWell.ParentReservoir, DestinationModel.ReservoirFoundFromName(ThisWell.ParentReservoir.Name, True))
                NewNode = New Well(DestinationNode, NewReservoir, NewName)
            Else
                NewNode = New Node(DestinationModel, NewName, DestinationModel.UseGUIs)
                NewNode.ParentNode = DestinationNode
            End If
            Dim NewNodeEdit As New UserEdit(NewNode, Parent_Edit)
            NewNodeEdit.NewlyCreatedEntityFlag = True
        End If
        CopySettingsAndRelatedEntitiesTo(NewNode)

        If IncludeSubEntities Then
            If NewTopNode Is Nothing Then NewTopNode = NewNode
            For Each Child As Node In ChildNodes.GetRange(0, ChildNodes.Count)
                If Child IsNot NewTopNode Then Child.Paste_INTERNAL(NewNode, NewTopNode, CutOrCopy, Parent_Edit, True)
            Next
        End If
        If CutOrCopy = DatabaseItem.CutCopyStates.ftCut Then Delete(Nothing)
    End Sub

#End Region ' Copy/Paste Methods

#Region " Methods To Check For Abandonment Changes In Forecast Run; Reopen, Abandon In Impacts And Rates Setting "

    ''' <summary>
    ''' If oil plus water plus total gas is within 1e-6 of zero, the rate and ratio tests are
    ''' skipped, but the variant-forecast check below still runs. Any abandonment that ends in Exit
    ''' Sub also skips that check.
    ''' </summary>
    Public Sub CheckForAbandonment()

        'Do not run this if rates in this time step are 0
        If Utilities.IsWithinTolerance(Me.RatesCD.Oil +
                                       Me.RatesCD.Water +
                                       Me.RatesCD.TotalGas, 0, 0.000001) = False Then
            'Check changes for Abandonment. Use Calculation values.
            'Base Entity Or Multi-Completion Well
            If Me.NodeTypeIsBase = True Or
                Me.ForecastProperties.IsMultiCompletionWell = True Then

                Dim lWellCompletion As PipelineTable_Calculation = Me.PipelineTableCalculation
                If lWellCompletion IsNot Nothing Then

                    'Check If Me Is Using RESULTS From an attached 'Base Case'
                    If Me.ParentModel.MeAsForecastRun.IsUsingResultsFromBaseForecastInCurrentTimeStep = True Then
                        'Use Results of Base Case In Rollup Forecast 
                        'Note The Time Shift between this and Parent
                        Dim lAttachedWellSegmentInBaseCase As Node = Me.ParentModel.MeAsForecastRun.BaseForecastRunInRollup.NodeFoundFromName(Me.Name, True, True)

                        ' The base case node is abandoned here for the same reason once its
                        ' abandonment date is on or before the start of the current time step.
                        If lAttachedWellSegmentInBaseCase.ForecastProperties.Status = NodeStates.Abandoned And
                            lAttachedWellSegmentInBaseCase.ForecastProperties.DateAbandoned <= Me.ParentModel.MeAsForecastRun.Date_StartOfCurrentTimeStep Then
                            'DUE TO TIME SHIFT EACH RUN
                            'This Node Has Been Abandoned Therefore get Reason and abandon Attached Forecast Run for the same date
                            Abandon(lAttachedWellSegmentInBaseCase.ForecastProperties.AbandonmentReason)
                        End If
                    Else
                        'My Results Are Calculated In This Run - Check Production Rates
                        With Me.PipelineTableCalculation
                            'Base Entities Abandonment Oil Rate
                            If .Oil_lm > 0 And .Oil_lm * Me.RateMultiplierInCurrentTimeStep < Me.ForecastProperties.TopChoke.AbandonmentOilRate Then
                                'Abandon It And Set Rates To Zero
                                Abandon("Below abandonment oil rate")
                                Exit Sub


                                'BaseEntity Abandonment Produced Gas Rate
                            ElseIf .Gas_lm > 0 And .Gas_lm * Me.RateMultiplierInCurrentTimeStep < Me.ForecastProperties.TopChoke.AbandonmentGasRate Then
                                'Abandon It And Set Rates To Zero
                                Abandon("Below abandonment produced gas rate")
                                Exit Sub

                            End If
                        End With
                    End If
                End If
            Else
                'Not A Base Entity 
                '---Test For Production

                'Oil Rate - Current Rate
                'Divide by Uptime
                If Me.RatesCD.Oil > 0 And Me.RatesCD.Oil / Me.ForecastProperties.Uptime < Me.ForecastProperties.TopChoke.AbandonmentOilRate Then
                    'Abandon It And Set Rates To Zero
                    Abandon("Below abandonment oil rate")
                    Exit Sub

                    'Gas Rate - Current Rate
                    'Divide by Uptime
                ElseIf Me.RatesCD.ProducedGas > 0 And Me.RatesCD.ProducedGas / Me.ForecastProperties.Uptime < Me.ForecastProperties.TopChoke.AbandonmentGasRate Then
                    'Abandon It And Set Rates To Zero
                    Abandon("Below abandonment produced gas rate")
                    Exit Sub

                End If
            End If

            '---Fluid Ratios. - Not Applicable For Base Entities
            If Me.NodeTypeIsBase = False Then
                'Water Cut - Current Values
                If Me.RatesCD.Water > 0 AndAlso Me.RatesCD.Water / (Me.RatesCD.Water + Me.RatesCD.Oil) > Me.ForecastProperties.TopChoke.AbandonmentWaterCut Then
                    'Abandon It And Set Rates To Zero
                    Abandon("Above abandonment water-cut")
                    Exit Sub

                    'PGOR Ratio
                ElseIf Me.RatesCD.ProducedGas > 0 And Me.RatesCD.Oil > 0 AndAlso Me.RatesCD.ProducedGas / Me.RatesCD.Oil > Me.ForecastProperties.TopChoke.AbandonmentPGOR Then
                    'Abandon It And Set Rates To Zero
                    Abandon("Above abandonment produced gas : oil ratio")
                    Exit Sub

                End If
            End If

        End If

        'In a variant forecast, abandon the node if it has been abandoned in the parent standard forecast
        If Me.ParentModel.MeAsForecastRun.Forecast.IsVariantForecast Then
            'Check Abandonment Status Against Parent Forecast
            Dim lMatchingNodeInParentForecastRun As Node = Me.ParentModel.MeAsForecastRun.Forecast.ParentStandardForecast.ForecastRun.NodeFoundFromName(Me.Name, True, True)
            If lMatchingNodeInParentForecastRun.ForecastProperties.Status = NodeStates.Abandoned And
                lMatchingNodeInParentForecastRun.ForecastProperties.DateAbandoned <= Me.ParentModel.MeAsForecastRun.Date_StartOfCurrentTimeStep Then
                'Abandon It ! So Variant Forecast Matches Parent Forecast
                Abandon("Abandoned in parent Standard Forecast (" & "reason = '" &
                        lMatchingNodeInParentForecastRun.ForecastProperties.AbandonmentReason & "'). ")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only statuses whose enum value is above 2 take a new abandonment, so an earlier abandonment
    ''' keeps its reason and date. The rates are zeroed on every call whatever the status.
    ''' </summary>
    Public Overridable Sub Abandon(ByVal Reason As String)
        'If this node has already been abandoned (or the flag has previously been set during a 3P calculation (and thus not overridden by) the impact calculation) then don't set a new one for the impact calculation 
        If CInt(ForecastProperties.Status) > 2 Then
            ' In an impact calculation no date, reason or log entry is written. The temporary
            ' status is set back to Enabled by ReopenIfAbandonedInImpactCalculation.
            If ParentModel.MeAsForecastRun.IsCalculatingImpacts = False Then
                'Normal
                ForecastProperties.SetAbandonment(Reason, ParentModel.MeAsForecastRun.Date_StartOfCurrentTimeStep)
                Dim lLogEntry As New Utilities.LogEntry
                lLogEntry.AboutEntity = Me
                lLogEntry.TextOfEntry = "Abandoned" & " - " & Reason
                lLogEntry.WriteAndClear()
            Else
                'In Impact Calculations Abandoned in Impacts Not Affect Reality But Show In Impact Results If Not Currently Abandoned
                ParentModel.MeAsForecastRun.HasNodesAbandonedInImpactCalculation = True
                ForecastProperties.Status = NodeStates.AbandonedInImpactCalculation
            End If
        End If

        'Abandonment may have taken place after LGRats and lift gas contracts have been populated. Therefore here - set rates to 0 

        SetRatesAndVolumesInTimeStepToZero()

    End Sub

    ''' <summary>
    ''' Clears rate terms, own rates, composition, the rates deferred to the parent and pressures,
    ''' so a node abandoned late in a time step passes nothing upstream.
    ''' </summary>
    Friend Overridable Sub SetRatesAndVolumesInTimeStepToZero()
        '[A] Reset a Node's Initial Calculated Exports To Zero
        SetAllRateTermsToNothing()

        'Reset Node Rates
        Me.RatesCD = New DoubleFluidSet

        'Reset Composition Rates
        If Me.ParentModel.TrackOilAndGasComposition = True Then
            Me.CO2CD = 0.0#
            Me.H2SCD = 0.0#
            Me.OtherCD = 0.0#
            Me.N2CDRate = 0.0#
            Me.SumOfGasComponentsCD = 0.0#
            Me.OilMassCDRate = 0.0#
            Me.GasMassCDRate = 0.0#
            Dim i As Integer
            ' Component rates occupy indices 1 to 7 of CiCDRate.
            For i = 1 To 7
                Me.CiCDRate(i) = 0.0#
            Next
        End If

        'Reset Deferred Parent Rates
        Me.RatesToParentCD = New DoubleFluidSet()
        LiftGasFromParentRateCD = 0

        'Reset Deferred Parent Composition Rates
        Me.CO2ToParentCD = 0.0#
        Me.H2SToParentCD = 0.0#

        'Reset CalCard Manifold And Outlet Pressures
        Me.ManifoldPressure = 0.0#
        Me.OutletPressure = 0.0#
    End Sub

    ''' <summary>
    ''' This differs from Abandon in three ways: it leaves rate terms and pressures untouched, it
    ''' recurses into direct children (not step-children), and ReopenIfShutIn later reverts the
    ''' status to Enabled.
    ''' </summary>
    Public Sub ShutInForCurrentTimeStep()

        If CInt(ForecastProperties.Status) > 2 Then
            ForecastProperties.Status = NodeStates.ShutInForCurrentTimestep
        End If

        'Reset Node Rates
        Me.RatesCD = New DoubleFluidSet

        'Reset Composition Rates
        If Me.ParentModel.TrackOilAndGasComposition = True Then
            Me.CO2CD = 0.0#
            Me.H2SCD = 0.0#
            Me.OtherCD = 0.0#
            Me.N2CDRate = 0.0#
            Me.SumOfGasComponentsCD = 0.0#
            Me.OilMassCDRate = 0.0#
            Me.GasMassCDRate = 0.0#
            Dim i As Integer
            For i = 1 To 7
                Me.CiCDRate(i) = 0.0#
            Next
        End If

        'Reset Deffered Parent Rates
        Me.RatesToParentCD = New DoubleFluidSet()
        LiftGasFromParentRateCD = 0

        'Reset Deffered Parent Composition Rates
        Me.CO2ToParentCD = 0.0#
        Me.H2SToParentCD = 0.0#

        ' Children are shut in whatever their own status is. Only those with a status above 2 get
        ' the ShutInForCurrentTimestep flag.
        For Each lChildNode As Node In m_ChildNodes
            lChildNode.ShutInForCurrentTimeStep()
        Next
    End Sub

    Friend Sub ReopenIfAbandonedInImpactCalculation()
        'AbandonedInImpactCalculation on Current Time Step But Not Affect Reality 
        If ForecastProperties.Status = NodeStates.AbandonedInImpactCalculation Then
            'In Impact Calculations Abandoned in Impacts Not Affect Reality Therefore Set To Initial 'Forecast - Property' Value
            ForecastProperties.Status = NodeStates.Enabled
        End If
    End Sub

    Friend Sub ReopenIfShutIn()

        If ForecastProperties.Status = NodeStates.ShutInForCurrentTimestep Then
            ForecastProperties.Status = NodeStates.Enabled
        End If

    End Sub

#End Region ' For Impact Calculations

#Region " Calculate Forecasts(Set Initial Stream Level )Pass 1a)"

    Friend Overrides Sub Initialise()

        ' The base initialisation runs first, then children depth-first, then the path profiles
        ' are rebuilt from scratch on each call.
        MyBase.Initialise()
        Dim lChildNode As Node
        For Each lChildNode In m_ChildNodes
            lChildNode.Initialise()
        Next

        If Me.IsUsingWellPathRatesForSalesAllocation = True Then
            'Set up the member wells and node collectors, plus any other collectors for use whenever PlanActualsAndRates is called
            m_PathProfilesForWellsInTranche = New System.Collections.Generic.Dictionary(Of Well, DatabaseProductionProfile)

            Dim lNode As Node
            ' Scans every node under the network's head node, not just this node's descendants, so
            ' the dictionary holds all forecast wells in the network, each with arrays sized to
            ' NumberOfCalculationSteps.
            For Each lNode In Me.ParentNetwork.HeadNode.AllLowerNodes
                If TypeOf (lNode) Is Well Then
                    Dim lWell As Well = CType(lNode, Well)
                    If lWell.IsIncludedInForecast = True Then
                        Dim lWellProfile As New DatabaseProductionProfile
                        lWellProfile.Entity = lWell
                        lWellProfile.DatesTakenFromParentForecastRunTimeStepArray = True
                        lWellProfile.ReDimArrays(ParentModel.MeAsForecastRun.NumberOfCalculationSteps, False)
                        Me.PathProfilesForWellsInTranche.Add(lWell, lWellProfile)
                    End If
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Copies the step-children first because setting StepParentNode to Nothing removes the child
    ''' from m_StepChildNodes, and changing a List during For Each throws InvalidOperationException.
    ''' </summary>
    Private Sub m_RemoveMeAsStepParent(ByVal isRecordingUserEditInfo As Boolean)

        'If I'm no longer in the network (or model) set any references to me as a Step-Parent to null 
        Dim lStepChildNodes As New List(Of Node)
        lStepChildNodes.AddRange(m_StepChildNodes)
        Dim lStepChildNode As Node
        For Each lStepChildNode In lStepChildNodes
            If isRecordingUserEditInfo = True Then
                Dim lUserEdit As New UserEdit(lStepChildNode, m_UserEditSpecificallyForDeletingThisEntity)
            End If

            lStepChildNode.StepParentNode = Nothing
            lStepChildNode.NotifyPropertyChanged("StepParent")
        Next

    End Sub

    ''' <summary>
    ''' The sub-nodes and wells go with the node, and so do its production-injection links, which
    ''' need both their ends, and its planned changes, curbs and recurrent payments, which need their
    ''' node; its step-children lose it as step-parent. The node then leaves its step-parent, its
    ''' parent and its network, and stops being the network's active node or well, as in
    ''' m_SetParentNetwork. A closing model, whose scenarios are already gone, drops its nodes with
    ''' their networks.
    ''' </summary>
    Protected Overrides Sub Delete_EntitySpecific()
        MyBase.Delete_EntitySpecific()
        If ParentModel.IsClosing Then Exit Sub
        For Each ChildNode As Node In ChildNodes.ToList
            ChildNode.Delete(m_UserEditSpecificallyForDeletingThisEntity)
        Next
        For Each Dependent As EntityInModel In Connectors.Cast(Of EntityInModel).Concat(PlannedChanges).Concat(Curbs).Concat(RecurrentPayments).ToList
            Dependent.Delete(m_UserEditSpecificallyForDeletingThisEntity)
        Next
        m_RemoveMeAsStepParent(m_UserEditSpecificallyForDeletingThisEntity IsNot Nothing)
        If m_StepParent IsNot Nothing Then StepParentNode = Nothing
        ' The parent is left as the ParentNode setter leaves it, without its uptime update, which
        ' needs a parent.
        If m_Parent IsNot Nothing Then
            m_Parent.ChildNodes.Remove(Me)
            m_Parent.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
            m_Parent.ResetNodesCollectionsBecauseDescendentChanged()
            m_Parent.NotifyPropertyChanged("ChildNodes")
        End If
        If m_ParentNetwork IsNot Nothing Then
            If m_ParentNetwork.MapModel.ActiveEntityInModel Is Me Then m_ParentNetwork.MapModel.ActiveEntityInModel = If(m_ParentNetwork.HeadNode Is Me, Nothing, m_ParentNetwork.HeadNode)
            If m_ParentNetwork.ActiveWellElement Is Me Then m_ParentNetwork.ActiveWellElement = Nothing
        End If
        RemoveMeFromCollectionOfParentEntityWithMap()
    End Sub

    ''' <summary>
    ''' Walks up through both the parent and the step-parent. It stops at the head node, and while
    ''' the model is closing only this node's caches are cleared.
    ''' </summary>
    Friend Sub ResetNodesCollectionsBecauseDescendentChanged()
        'This triggers the reset of all lower(lower meaning 'less upper') nodes
        Me.m_ProducibleWellSegments = Nothing
        Me.m_AllLowerNodes = Nothing
        Me.m_DirectLowerNodes = Nothing
        If Me.IsHeadNode = False AndAlso Me.ParentModel.IsClosing = False Then
            If Me.ParentNode IsNot Nothing Then
                Me.ParentNode.ResetNodesCollectionsBecauseDescendentChanged()
            End If
            If Me.StepParentNode IsNot Nothing Then
                Me.StepParentNode.ResetNodesCollectionsBecauseDescendentChanged()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks down through both children and step-children. While the model is closing only this
    ''' node's caches are cleared.
    ''' </summary>
    Friend Sub ResetUpperNodesCollectionsBecauseAncestorChanged()
        'This triggers the reset of all upper nodes
        Me.m_AllUpperNodes = Nothing
        Me.m_DirectUpperNodes = Nothing
        If Me.ParentModel.IsClosing = False Then
            Dim lNode As Node
            For Each lNode In Me.ChildNodes
                lNode.ResetUpperNodesCollectionsBecauseAncestorChanged()
            Next
            For Each lNode In Me.StepChildNodes
                lNode.ResetUpperNodesCollectionsBecauseAncestorChanged()
            Next
        End If
    End Sub

    Friend Sub ResetProducibleWellSegmentsList()
        Me.m_ProducibleWellSegments = Nothing
    End Sub

#End Region '(1A)

#Region " Collections Of Planned Changes, Recurrent Payments(For Curbs) - Internal Model Relationship "


    ''' <summary>
    ''' Planned changes applicable to this node (or perhaps to any of its child wells)
    ''' </summary>
    Public ReadOnly Property PlannedChanges() As List(Of PlannedChange)
        Get
            Return m_PlannedChanges
        End Get
    End Property


    ''' <summary>
    ''' Recurring Payments applicable to this node
    ''' </summary>
    Public ReadOnly Property RecurrentPayments() As List(Of RecurrentPayment)
        Get
            Return m_RecurrentPayments
        End Get
    End Property

#End Region

#Region " Populate Profile Capacity Fields Every Time Step For Carry Forward "

    ''' <summary>
    ''' Each call fills the capacities of the previous step (TimeIndex - 1), so TimeIndex 0 writes
    ''' nothing.
    ''' </summary>
    Protected Overridable Sub UpdateResultsProfileCapacities(ByVal TimeIndex As Integer)
        If TimeIndex <> 0 Then

            'Get factor for Uptime and Constraint Pressure - required to convert to Pre-Constraint Capacity Used in the ReadyToFlow calculations.
            Dim lScalingFactor As Double
            ' Zero uptime gives a factor of 0, avoiding division by zero. Otherwise, for example,
            ' uptime 0.8 with pressure factor 1.0 gives 1.25, so a maximum oil rate of 800 becomes
            ' a capacity of 1000.
            If Me.ForecastProperties.Uptime = 0.0# Then
                lScalingFactor = 0.0#
            Else
                lScalingFactor = 1 / Me.ForecastProperties.Uptime
            End If

            lScalingFactor *= Me.ConstraintPressureScalingFactor

            'Set the Oil, Gas and Water Rate Capacities 
            Me.ResultsProfile.Condensate.RateCapacity(TimeIndex - 1) = Double.NaN
            Me.ResultsProfile.SolutionGas.RateCapacity(TimeIndex - 1) = Double.NaN
            With Me.ResultsProfile
                .PowerSupplied.RateCapacity(TimeIndex - 1) = Me.MaxPowerSuppliedInCalculations * lScalingFactor
                .InjectionGas.RateCapacity(TimeIndex - 1) = Me.MaxInjectionGasRateInCalculations * lScalingFactor
                .InjectionWater.RateCapacity(TimeIndex - 1) = Me.MaxInjectionWaterRateInCalculations * lScalingFactor

                ' Outside Forecast networks, the production capacities are NaN rather than 0.
                If Me.ParentNetwork.NetworkType = FUTURE.Network.NetworkTypeList.ftProduction Then
                    .Oil.RateCapacity(TimeIndex - 1) = Me.MaxOilRateInCalculations * lScalingFactor
                    .TotalGas.RateCapacity(TimeIndex - 1) = Me.MaxTotalGasRateInCalculations * lScalingFactor
                    .ProdGas.RateCapacity(TimeIndex - 1) = Me.MaxProdGasRateInCalculations * lScalingFactor
                    .UserDefinedFluid.RateCapacity(TimeIndex - 1) = Me.MaxUdfRateInCalculations * lScalingFactor
                    .LiftGas.RateCapacity(TimeIndex - 1) = Me.MaxLiftGasRateInCalculations(False) * lScalingFactor
                    .Water.RateCapacity(TimeIndex - 1) = Me.MaxWaterRateInCalculations * lScalingFactor
                    .Liquid.RateCapacity(TimeIndex - 1) = Me.MaxLiquidRateInCalculations * lScalingFactor
                    .GHG.RateCapacity(TimeIndex - 1) = Me.MaxGhgRateInCalculations * lScalingFactor
                Else 'Network Is Simulation - Set Values To NaN
                    'Set the Oil, Gas and Water Rate Capacities 
                    .Oil.RateCapacity(TimeIndex - 1) = Double.NaN
                    .TotalGas.RateCapacity(TimeIndex - 1) = Double.NaN
                    .ProdGas.RateCapacity(TimeIndex - 1) = Double.NaN
                    .UserDefinedFluid.RateCapacity(TimeIndex - 1) = Double.NaN
                    .LiftGas.RateCapacity(TimeIndex - 1) = Double.NaN
                    .Water.RateCapacity(TimeIndex - 1) = Double.NaN
                    .Liquid.RateCapacity(TimeIndex - 1) = Double.NaN
                    .GHG.RateCapacity(TimeIndex - 1) = Double.NaN
                End If
            End With
        End If
    End Sub

#End Region

#Region " Calculate All Lower Nodes from Their On/Off State and Immediate Lower Nodes "
    ''' <summary>
    ''' The step-parent is refreshed like the parent, since it counts as an upstream node in that
    ''' hierarchy.
    ''' </summary>
    Protected Overrides Sub RequireRefreshOfDependentHistoricalProfilesAndWeightedNodesLists()

        MyBase.RequireRefreshOfDependentHistoricalProfilesAndWeightedNodesLists()

        If Me.ParentNode IsNot Nothing Then
            Me.ParentNode.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
        End If

        'Also need to pass down sigal to step-parent i.e. treat it like a parent node in that hierarchy 
        If Me.StepParentNode IsNot Nothing Then
            Me.StepParentNode.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
        End If

    End Sub

#End Region

End Class
