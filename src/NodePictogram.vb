' Draws a network node as a diagram shape along with its satellite items: a line to its parent
' node, an optional line to a step-parent node, two small corner indicators for modifications and
' bottleneck status, and one short stub link for each production/injection connector. The
' constructor builds the indicators and the parent line. RefreshPropertiesFromEntity then
' re-derives the satellite items from the node's current state in a fixed order. Links that have
' no real target are pointed at invisible anchor shapes, which are created on first use and
' attached to the pictogram's subordinate group. Delete clears the fields, after which
' NodeRepresented throws.
Imports MindFusion.Diagramming
Imports MindFusion.Diagramming.Layout

''' <summary>
''' Nodes pictogram class
''' </summary>
Friend Class NodePictogram
    Inherits PrimaryEntityBasePictogram

#Region " Private variables for Node pictogram "
    ''' <summary>
    ''' Set in the constructor and cleared only by Delete; NodeRepresented throws while this is
    ''' Nothing.
    ''' </summary>
    Private m_node As Node                      'Reference to node being represented by pictogram
    ''' <summary>
    ''' Built on first use by NodeForUnattachedLinks as an invisible shape one unit wide whose right
    ''' edge sits 40 units left of the pictogram.
    ''' </summary>
    Private m_NodeForUnattachedLinks As ShapeNode 'Dummy node to attach to any link that has no parent or stepparent target
    ''' <summary>
    ''' Created in the constructor and then only retargeted by UpdateSpecifiedLink, either to the
    ''' parent's diagram node or to the hidden anchor.
    ''' </summary>
    Private m_LineToParent As DiagramLink       'Line representing link to parent node (if active)
    ''' <summary>
    ''' Nothing while the node has no active step-parent line; UpdateLineToStepParent creates it on
    ''' activation and removes it on deactivation.
    ''' </summary>
    Private m_LineToStepParent As DiagramLink   'Line representing link to step-parent node (if active)
    Private m_lineToParentExtension As DiagramLink
    Private m_lineToStepParentExtension As DiagramLink
    ''' <summary>
    ''' UpdateConnectorLabels writes "from"/"to" captions into whichever of these four connectors
    ''' are not Nothing.
    ''' </summary>
    Private m_ParentConnectorAtSource As OffPageNodeConnector
    Private m_ParentConnectorAtTarget As OffPageNodeConnector
    Private m_StepParentConnectorAtSource As OffPageNodeConnector
    Private m_StepParentConnectorAtTarget As OffPageNodeConnector
    ''' <summary>
    ''' Hidden anchor used as the destination of every connector stub link, placed 40 units right of
    ''' the pictogram.
    ''' </summary>
    Private m_NodeForProdInjConnectorIndicator As ShapeNode
    ''' <summary>
    ''' Entry i stands for NodeRepresented.Connectors(i); SyncNumberOfConnectorIndicators keeps the
    ''' two counts equal before any index-based access.
    ''' </summary>
    Private m_ProdInjConnectorIndicators As New List(Of DiagramLink)
    ''' <summary>
    ''' When True, links with a real destination get a middle arrow as well as the end arrow.
    ''' </summary>
    Private m_showMidArrow As Boolean = False
    Private m_ModificationsLabel As ShapeNode
    Private m_ConstraintsEffectLabel As ShapeNode
#End Region

#Region " New and IEntityGUI "
    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Constructor that also creates the modification and constraint indicators
    ''' </summary>
    ''' <param name="nodeToRepresent">Node to display in pictogram</param>
    ''' <param name="parentMap">Map to which pictogram belongs</param>
    ''' --------------------------------------------------------------------------------
    Public Sub New(ByVal NodeToRepresent As Node, _
                   ByVal parentMap As EntityMapGUI)
        ' Assigned first so that NodeRepresented works in the refresh below.
        m_node = NodeToRepresent
        Initialize(NodeToRepresent, parentMap.GetSubMap(NodeToRepresent))
        ' Runs after Initialize because it reads Me.Bounds, Me.Parent and SubordinateGroup.
        CreateModificationAndConstraintsIndicators()
        ' The parent line must exist before the first refresh, because UpdateLineToParent and
        ' UpdateLineThicknesses use m_LineToParent without a Nothing check.
        m_LineToParent = DiagramUtilities.CreateNewLinkFromNode(Me, Nothing)
        RefreshPropertiesFromEntity()
    End Sub

    ''' <summary>
    ''' Both indicators are 7x7 squares cut from the pictogram bounds. Example: bounds at (100,50)
    ''' and 60 wide give a modifications square at (100,50) and a constraint square at (153,50),
    ''' since 100+60-7=153. Both are added to the diagram, attached to corners 0 and 1 of the
    ''' subordinate group so they follow the pictogram, and raised to the top of the Z order.
    ''' </summary>
    Private Sub CreateModificationAndConstraintsIndicators()
        m_ModificationsLabel = New ShapeNode
        Dim nRect As RectangleF = Me.Bounds
        nRect.Height = 7
        nRect.Width = 7
        With m_ModificationsLabel
            .Bounds = nRect
            ' A transparent pen leaves only the fill colour visible.
            .Pen = New MindFusion.Drawing.Pen(Color.Transparent)
            .Brush = New MindFusion.Drawing.SolidBrush(Color.Blue)
            ' Locked keeps the indicator from being edited interactively; it moves only through
            ' the group attachment.
            .Locked = True
            .ToolTip = "Node has Planned Change and/or Curb"
            .LayerIndex = 1
            .Tag = "ModificationLabel"
        End With
        Me.Parent.Nodes.Add(m_ModificationsLabel)
        Me.SubordinateGroup.AttachToCorner(m_ModificationsLabel, 0)
        m_ModificationsLabel.ZTop(True)

        ' No brush is set here; UpdateConstraintsEffectLabelStatus assigns the colour whenever the
        ' label is shown.
        m_ConstraintsEffectLabel = New ShapeNode
        ' Reuses the 7x7 size of nRect and moves only its location to the top-right corner.
        nRect.Location = New PointF(Me.Bounds.Right - 7, Me.Bounds.Top)
        With m_ConstraintsEffectLabel
            .Bounds = nRect
            .Pen = New MindFusion.Drawing.Pen(Color.Transparent)
            .Locked = True
            .ToolTip = "Indicates if node was a bottleneck during the last set of calculations"
            .LayerIndex = 1
            .Tag = "ConstraintLabel"
        End With
        Me.Parent.Nodes.Add(m_ConstraintsEffectLabel)
        Me.SubordinateGroup.AttachToCorner(m_ConstraintsEffectLabel, 1)
        m_ConstraintsEffectLabel.ZTop(True)
    End Sub

    ''' <summary>
    ''' Throws instead of returning Nothing, so a use after Delete fails with a clear message.
    ''' </summary>
    Public ReadOnly Property NodeRepresented() As Node
        Get
            If Not m_node Is Nothing Then Return m_node
            Throw New ApplicationException("Node pictogram has no associated Node.")
        End Get
    End Property
#End Region

#Region " Overridden highlighting "

    Protected Overrides Sub UpdateHighlighted()
        MyBase.UpdateHighlighted()
        ' When highlighting ends, each outgoing link is sent to the bottom of the Z order so that
        ' it draws behind the nodes.
        If m_IsHighlighted = False Then
            For Each link As DiagramLink In Me.OutgoingLinks
                link.ZBottom(True)
            Next
        End If
    End Sub
#End Region

#Region " Public pictogram update functions "

    Public Property DisplayMidArrows() As Boolean
        Get
            Return m_showMidArrow
        End Get
        Set(ByVal bShow As Boolean)
            ' The full refresh runs only on a real change, because it touches every satellite
            ' item.
            If m_showMidArrow <> bShow Then
                m_showMidArrow = bShow
                RefreshPropertiesFromEntity()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Not Nothing between construction and Delete.
    ''' </summary>
    ReadOnly Property LineToParent() As DiagramLink
        Get
            Return m_LineToParent
        End Get
    End Property

    ''' <summary>
    ''' May be Nothing when the step-parent line is inactive.
    ''' </summary>
    ReadOnly Property LineToStepParent() As DiagramLink
        Get
            Return m_LineToStepParent
        End Get
    End Property

    Public Overrides Sub RefreshPropertiesFromEntity()
        Try
            ' Without pictogram properties there is nothing to render yet, so the refresh is
            ' skipped.
            If PrimaryEntityRepresented.PictogramProps Is Nothing Then Exit Sub
            MyBase.RefreshPropertiesFromEntity()
            UpdateLineToParent()
            UpdateLineToStepParent()
            ' Runs after both line updates because it reads LineToStepParent, which
            ' UpdateLineToStepParent may have just created or cleared.
            UpdateLineThicknesses()
            ' Runs after the line updates, which may delete connectors; only the connectors still
            ' present get new captions.
            UpdateConnectorLabels()
            UpdateModificationLabelStatus()
            UpdateConstraintsEffectLabelStatus()
            UpdateAllProdInjConnectors()
            Me.UpdateParentContainerFromEntity(EntityRepresented.ParentContainer)
        Catch ex As Exception
            ' Wraps any failure with the node's name so the message shows which node broke the
            ' refresh.
            Throw New FUTUREException(String.Format("Errors encountered while updating diagram for node '{0}'", NodeRepresented.Name), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the indicators on the rotated corners with the same 7-unit offsets used at creation.
    ''' Example: with a rotated right edge of 160, the constraint label moves to x=153.
    ''' </summary>
    Protected Overrides Sub UpdateOtherAttachedItems()
        Dim rectNodeBounds As System.Drawing.RectangleF = Me.GetRotatedBounds
        m_ModificationsLabel.Move(rectNodeBounds.X, rectNodeBounds.Y)
        m_ConstraintsEffectLabel.Move(rectNodeBounds.Right - 7, rectNodeBounds.Top)
    End Sub

    ''' <summary>
    ''' Reduces an angle by whole turns. Example: 725 gives 5, and -30 gives -30 Mod 360 + 360 =
    ''' 330. Because VB Mod keeps the sign of the dividend, -360 gives 360 rather than 0.
    ''' </summary>
    Private Function SimplifiedAngle(ByVal angleToConvert As Single) As Single
        If angleToConvert < 0 Then
            Return angleToConvert Mod 360 + 360
        Else
            Return angleToConvert Mod 360
        End If
    End Function


    Protected Overrides Function GetDynamicFillColor() As System.Drawing.Color
        ' A node shut in for the current timestep is drawn hollow; every other state uses the base
        ' colour.
        If CType(NodeRepresented.EntityInActiveScenario, NodeProperties).Status = NodeStates.ShutInForCurrentTimestep Then Return Color.Transparent
        Return MyBase.GetDynamicFillColor()
    End Function

    ''' <summary>
    ''' Builds the caption as the name plus enabled/total well counts. Example: 3 of 5 wells gives
    ''' "Name" then "[3 / 5 wells]" on a second line. With no active scenario or zero wells, only
    ''' the name is returned.
    ''' </summary>
    Protected Overrides Function GetTextForCaptionLabel() As String
        With NodeRepresented
            Dim enabledWells As Double = 0
            Dim totalWells As Double = 0
            If Not .ParentModel.ActiveScenario Is Nothing Then
                totalWells = CType(.EntityInActiveScenario, NodeProperties).TotalWellCount
            End If
            If totalWells > 0 Then
                enabledWells = CType(.EntityInActiveScenario, NodeProperties).EnabledWellCount
                Return String.Format("{0}{3}[{1} / {2} wells]", .Name, enabledWells, totalWells, Environment.NewLine)
            Else
                Return .Name
            End If
        End With
    End Function

    ''' <summary>
    ''' A colour set on the pictogram's properties wins; otherwise the default line colour is used.
    ''' The dynamic variants below pass this colour through GetDynamicColor, the same step that is
    ''' applied to the indicator brushes.
    ''' </summary>
    Public Function GetEffectiveParentLineColor() As Color
        With PrimaryEntityRepresented.PictogramProps
            If .ParentLineColour.HasValue Then Return .ParentLineColour.Value
            Return GetDefaultLineColor()
        End With
    End Function

    Public Function GetEffectiveStepParentLineColor() As Color
        With PrimaryEntityRepresented.PictogramProps
            If .StepParentLineColour.HasValue Then Return .StepParentLineColour.Value
            Return GetDefaultLineColor()
        End With
    End Function

    Public Function GetDynamicParentLineColor() As Color
        Return GetDynamicColor(GetEffectiveParentLineColor)
    End Function


    Public Function GetDynamicStepParentLineColor() As Color
        Return GetDynamicColor(GetEffectiveStepParentLineColor)
    End Function


    ''' <summary>
    ''' A head node has no parent, so its line gets a fixed end aimed at the hidden anchor. A
    ''' sub-head node leaves the line exactly as it was. Any other node gets a draggable end aimed
    ''' at its parent's diagram node; if FindNode returns Nothing, UpdateSpecifiedLink falls back to
    ''' the anchor.
    ''' </summary>
    Private Sub UpdateLineToParent()
        With NodeRepresented
            If .IsHeadNode Then
                If m_LineToParent.AllowMoveEnd Then m_LineToParent.AllowMoveEnd = False
                UpdateSpecifiedLink(m_LineToParent, Nothing, _
                                    .PictogramProps.GetEffectiveParentLineWeight, _
                                    GetDynamicParentLineColor, _
                                    .ToolTipForLineToParent)
            ElseIf .IsSubHead Then
            Else
                If Not m_LineToParent.AllowMoveEnd Then m_LineToParent.AllowMoveEnd = True
                UpdateSpecifiedLink(m_LineToParent, Me.Parent.FindNode(.ParentNode), _
                                    .PictogramProps.GetEffectiveParentLineWeight, _
                                    GetDynamicParentLineColor, _
                                    .ToolTipForLineToParent)
                ' The direct line replaces the off-page representation, so the extension link and
                ' both parent connectors are removed.
                If Not m_lineToParentExtension Is Nothing Then DiagramUtilities.RemoveLink(m_lineToParentExtension)
                If Not m_ParentConnectorAtSource Is Nothing Then m_ParentConnectorAtSource.Delete()
                If Not m_ParentConnectorAtTarget Is Nothing Then m_ParentConnectorAtTarget.Delete()
            End If
        End With
    End Sub

    ''' <summary>
    ''' When the line is active, the off-page connectors are deleted, the line is created if
    ''' missing, and it is retargeted and restyled. When inactive, the line, its extension and both
    ''' connectors are removed, and the fields are reset so the next activation starts fresh.
    ''' </summary>
    Private Sub UpdateLineToStepParent()
        With NodeRepresented
            If .LineToStepParentIsActive Then
                If Me.Parent Is Me.Parent Then
                    ' A source connector is removed together with the line it belonged to.
                    If Not m_StepParentConnectorAtSource Is Nothing Then
                        m_StepParentConnectorAtSource.Delete()
                        m_StepParentConnectorAtSource = Nothing
                        DiagramUtilities.RemoveLink(m_LineToStepParent)
                    End If
                    If Not m_StepParentConnectorAtTarget Is Nothing Then
                        m_StepParentConnectorAtTarget.Delete()
                        m_StepParentConnectorAtTarget = Nothing
                        DiagramUtilities.RemoveLink(m_lineToStepParentExtension)
                    End If
                    ' Created lazily the first time the step-parent line becomes active.
                    If m_LineToStepParent Is Nothing Then m_LineToStepParent = DiagramUtilities.CreateNewLinkFromNode(Me, Me.Parent.FindNode(.StepParentNode))
                    If Not m_lineToStepParentExtension Is Nothing Then DiagramUtilities.RemoveLink(m_lineToStepParentExtension)
                    If Not m_LineToStepParent.AllowMoveEnd Then m_LineToStepParent.AllowMoveEnd = True
                    UpdateSpecifiedLink(m_LineToStepParent, Me.Parent.FindNode(.StepParentNode), _
                        .PictogramProps.GetEffectiveStepParentLineWeight(), _
                        GetDynamicStepParentLineColor, _
                        .ToolTipForLineToStepParent)
                End If
            Else
                If Not m_LineToStepParent Is Nothing Then
                    DiagramUtilities.RemoveLink(m_LineToStepParent)
                    m_LineToStepParent = Nothing
                End If
                If Not m_lineToStepParentExtension Is Nothing Then DiagramUtilities.RemoveLink(m_lineToStepParentExtension)
                If Not m_StepParentConnectorAtSource Is Nothing Then
                    m_StepParentConnectorAtSource.Delete()
                    m_StepParentConnectorAtSource = Nothing
                End If
                If Not m_StepParentConnectorAtTarget Is Nothing Then
                    m_StepParentConnectorAtTarget.Delete()
                    m_StepParentConnectorAtTarget = Nothing
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Each property is compared before it is assigned, so repeated refreshes write only the values
    ''' that differ. A real target gets the diagram's link shape and one segment. A Nothing target
    ''' is sent to the hidden anchor as a non-autorouted one-segment polyline. In gas-injection
    ''' networks the triangle goes at the destination end; in other networks it goes at the base
    ''' end. A middle arrow is drawn only with a real target and DisplayMidArrows on.
    ''' </summary>
    Private Sub UpdateSpecifiedLink(ByVal linkToModify As DiagramLink, _
                                    ByVal targetDiagramNode As DiagramNode, _
                                    ByVal lineThickness As Single, ByVal lineColor As Color, _
                                    ByVal toolTipText As String)
        If linkToModify.ToolTip <> toolTipText Then linkToModify.ToolTip = toolTipText
        If Not targetDiagramNode Is Nothing Then
            If linkToModify.Destination IsNot targetDiagramNode Then linkToModify.Destination = targetDiagramNode
            If linkToModify.Shape <> Me.Parent.LinkShape Then linkToModify.Shape = Me.Parent.LinkShape
            If linkToModify.SegmentCount <> 1 Then linkToModify.SegmentCount = 1
            ' Recomputed after the destination or shape may have changed.
            linkToModify.UpdateIntersections()
        Else
            If Not linkToModify.Destination Is NodeForUnattachedLinks Then linkToModify.Destination = NodeForUnattachedLinks
            If linkToModify.AutoRoute Then linkToModify.AutoRoute = False
            If linkToModify.Shape <> LinkShape.Polyline Then linkToModify.Shape = LinkShape.Polyline
            If linkToModify.SegmentCount <> 1 Then linkToModify.SegmentCount = 1
            linkToModify.UpdateIntersections()
        End If
        If NodeRepresented.ParentNetwork.NetworkType = Network.NetworkTypeList.ftGasInjection Then
            If linkToModify.HeadShape IsNot ArrowHeads.Triangle Then linkToModify.HeadShape = ArrowHeads.Triangle
            If Not linkToModify.BaseShape Is Nothing Then linkToModify.BaseShape = Nothing
            If Not targetDiagramNode Is Nothing AndAlso m_showMidArrow = True Then
                If linkToModify.IntermediateShape IsNot ArrowHeads.Arrow Then linkToModify.IntermediateShape = ArrowHeads.Arrow
            ElseIf Not linkToModify.IntermediateShape Is Nothing Then
                linkToModify.IntermediateShape = Nothing
            End If
        Else
            If Not linkToModify.HeadShape Is Nothing Then linkToModify.HeadShape = Nothing
            If linkToModify.BaseShape IsNot ArrowHeads.Triangle Then linkToModify.BaseShape = ArrowHeads.Triangle
            If Not targetDiagramNode Is Nothing AndAlso m_showMidArrow = True Then
                If linkToModify.IntermediateShape IsNot ArrowHeads.Reversed Then linkToModify.IntermediateShape = ArrowHeads.Reversed
            ElseIf Not linkToModify.IntermediateShape Is Nothing Then
                linkToModify.IntermediateShape = Nothing
            End If
        End If
        ' bExists records that the pen changed, so the pen and both brushes must be assigned back
        ' to the link. Example: same colour with width 2 changed to 3 marks it True and keeps the
        ' existing head brush; a colour change also builds a fresh brush in the new colour.
        Dim bExists As Boolean = False
        Dim pn As MindFusion.Drawing.Pen = linkToModify.Pen
        Dim sb As MindFusion.Drawing.SolidBrush
        If Not pn Is Nothing Then
            ' Keeps the current head brush when the colour is unchanged; TryCast gives Nothing for
            ' a brush that is not solid, which leads to a new one.
            sb = TryCast(linkToModify.HeadBrush, MindFusion.Drawing.SolidBrush)
            If sb Is Nothing Then sb = New MindFusion.Drawing.SolidBrush(lineColor)
            If pn.Color <> lineColor Then
                pn.Color = lineColor
                sb = New MindFusion.Drawing.SolidBrush(lineColor)
                bExists = True
            End If
            If pn.Width <> lineThickness Then
                pn.Width = lineThickness
                bExists = True
            End If
        Else
            ' A link without a pen gets a new pen and brush, and assignment is forced.
            pn = New MindFusion.Drawing.Pen(lineColor)
            sb = New MindFusion.Drawing.SolidBrush(lineColor)
            pn.Width = lineThickness
            bExists = True
        End If
        If bExists Then
            linkToModify.Pen = pn
            linkToModify.HeadPen = pn
            linkToModify.HeadBrush = sb
            linkToModify.BaseBrush = sb
        End If
    End Sub

    ''' <summary>
    ''' Gas-injection networks reverse the wording. Example: in other networks, node "N2" under
    ''' parent "N1" gets "from N1" on the source connector and "to N2" on the target connector;
    ''' under gas injection these read "to N1" and "from N2".
    ''' </summary>
    Private Sub UpdateConnectorLabels()
        Dim toFromString As String
        Dim fromToString As String
        With Me.NodeRepresented
            If .ParentNetwork.NetworkType = Network.NetworkTypeList.ftGasInjection Then
                fromToString = "to " : toFromString = "from "
            Else
                fromToString = "from " : toFromString = "to "
            End If
            Dim newText As String
            If Not m_ParentConnectorAtSource Is Nothing Then
                newText = fromToString + .ParentNodeAsString
                If m_ParentConnectorAtSource.Text <> newText Then m_ParentConnectorAtSource.Text = newText
            End If
            If Not m_ParentConnectorAtTarget Is Nothing Then
                newText = toFromString + .Name
                If m_ParentConnectorAtTarget.Text <> newText Then m_ParentConnectorAtTarget.Text = newText
            End If
            If Not m_StepParentConnectorAtSource Is Nothing Then
                newText = fromToString + .StepParentNodeAsString
                If m_StepParentConnectorAtSource.Text <> newText Then m_StepParentConnectorAtSource.Text = newText
            End If
            If Not m_StepParentConnectorAtTarget Is Nothing Then
                newText = toFromString + .Name
                If m_StepParentConnectorAtTarget.Text <> newText Then m_StepParentConnectorAtTarget.Text = newText
            End If
        End With
    End Sub

    Private Sub UpdateModificationLabelStatus()
        ' Visible exactly when the node has modifications.
        If Me.NodeRepresented.HasModifications Then
            If Not m_ModificationsLabel.Visible Then m_ModificationsLabel.Visible = True
        ElseIf m_ModificationsLabel.Visible Then
            m_ModificationsLabel.Visible = False
        End If
        If m_ModificationsLabel.Visible Then
            ' The brush is rebuilt on every call while visible, so GetDynamicColor is applied
            ' again to the base blue.
            m_ModificationsLabel.Brush = New MindFusion.Drawing.SolidBrush(GetDynamicColor(Color.Blue))
        End If
    End Sub

    Friend Sub UpdateConstraintsEffectLabelStatus()
        Dim visNow As Boolean
        Dim backcolor As System.Drawing.Color
        ' Unknown and None hide the label, a potential bottleneck shows orange and an actual
        ' bottleneck shows red. Any other value leaves visNow False, which also hides the label.
        Select Case NodeRepresented.ConstraintsEffect
            Case Node.ConstraintsEffects.Unknown, Node.ConstraintsEffects.None
                visNow = False
            Case Node.ConstraintsEffects.PotentialBottleneck
                visNow = True
                backcolor = Color.Orange
            Case Node.ConstraintsEffects.ActualBottleneck
                visNow = True
                backcolor = Color.Red
        End Select
        If Not m_ConstraintsEffectLabel.Visible = visNow Then m_ConstraintsEffectLabel.Visible = visNow
        If visNow Then
            backcolor = GetDynamicColor(backcolor)
            Dim brush As MindFusion.Drawing.SolidBrush = TryCast(m_ConstraintsEffectLabel.Brush, MindFusion.Drawing.SolidBrush)
            ' The brush is replaced only when the adjusted colour differs, or when the current
            ' brush is not a solid brush.
            If brush Is Nothing OrElse brush.Color <> backcolor Then
                m_ConstraintsEffectLabel.Brush = New MindFusion.Drawing.SolidBrush(backcolor)
            End If
        End If
    End Sub

    Private Sub UpdateAllProdInjConnectors()
        ' Counts are synced first, so the index loop below stays within both lists.
        SyncNumberOfConnectorIndicators()
        ' A node without connectors has no stubs to place or style.
        If m_ProdInjConnectorIndicators.Count = 0 Then Exit Sub
        UpdateProdInjAlignment()
        For i As Integer = 0 To m_ProdInjConnectorIndicators.Count - 1
            UpdateIndividualConnectorIndicator(m_ProdInjConnectorIndicators(i), NodeRepresented.Connectors(i))
        Next
    End Sub

    ''' <summary>
    ''' Example: rotated bounds with top 100, height 60 and right edge 200, holding 2 stubs, give a
    ''' spacing of 60/3=20. The stubs sit at y=120 and y=140 and run from x=200 to x=240. The caller
    ''' guarantees at least one stub, so the divisor is at least 2.
    ''' </summary>
    Private Sub UpdateProdInjAlignment()
        ' Evenly distributes links on right-hand side, each 40 pnts long
        Const distance As Single = 40
        Dim widthForEachLink As Single
        Dim rotBounds As RectangleF = Me.GetRotatedBounds
        Dim numLinks As Integer = m_ProdInjConnectorIndicators.Count
        Dim xStart As Single = rotBounds.Right
        Dim xEnd As Single = xStart + distance
        widthForEachLink = rotBounds.Height / (numLinks + 1)
        For i As Integer = 0 To m_ProdInjConnectorIndicators.Count - 1
            Dim y As Single = rotBounds.Top + widthForEachLink * (i + 1)
            With m_ProdInjConnectorIndicators(i)
                .StartPoint = New PointF(xStart, y)
                .EndPoint = New PointF(xEnd, y)
                .UpdateFromPoints()
            End With
        Next
    End Sub

    ''' <summary>
    ''' When this node is the connector's source, the stub gets the source tooltip and a triangle at
    ''' the head; otherwise it gets the end-node tooltip and a triangle at the base. Unlike
    ''' UpdateSpecifiedLink, the pen and brushes are replaced on every call.
    ''' </summary>
    Private Sub UpdateIndividualConnectorIndicator(ByVal linkToModify As DiagramLink, ByVal connectorToRepresent As Connector)
        Dim ci As ConnectorProperties = connectorToRepresent.EntityInActiveScenario
        If connectorToRepresent.SourceNode Is NodeRepresented Then
            Dim sTip As String = ci.ToolTipForGUISourceNode
            If linkToModify.ToolTip <> sTip Then linkToModify.ToolTip = sTip
            If linkToModify.HeadShape IsNot ArrowHeads.Triangle Then linkToModify.HeadShape = ArrowHeads.Triangle
            If Not linkToModify.BaseShape Is Nothing Then linkToModify.BaseShape = Nothing
        Else
            Dim sTip As String = ci.ToolTipForGUIEndNode
            If linkToModify.ToolTip <> sTip Then linkToModify.ToolTip = sTip
            If Not linkToModify.HeadShape Is Nothing Then linkToModify.HeadShape = Nothing
            If linkToModify.BaseShape IsNot ArrowHeads.Triangle Then linkToModify.BaseShape = ArrowHeads.Triangle
        End If
        Dim br As MindFusion.Drawing.Brush = GetDynamicBrushForConnector(ci)
        Dim pn As New MindFusion.Drawing.Pen(br, DiagramUtilities.DefaultProdInjLineWeight)
        linkToModify.Pen = pn
        linkToModify.HeadPen = pn
        linkToModify.HeadBrush = br
        linkToModify.BaseBrush = br
        ' The tag carries a fixed label plus the connector name on a second line.
        linkToModify.Tag = "Production-Injection Link" & Environment.NewLine & connectorToRepresent.Name
    End Sub

    ''' <summary>
    ''' The colour comes from the connector's roles. A power supply uses the power colour. An
    ''' injection supply uses the gas or water colour, chosen by the network type of the end node.
    ''' Both colours get alpha TransparencyAlphaValue. A connector with one role gets a solid brush;
    ''' one with both roles gets a gradient from the power colour to the injection colour.
    ''' </summary>
    Private Function GetDynamicBrushForConnector(ByVal connectorInScenario As ConnectorProperties) As MindFusion.Drawing.Brush
        Dim colorForPS As System.Drawing.Color
        If connectorInScenario.IsPowerSupply Then colorForPS = FUTUREApplication.ChartColorForPowerSupplied
        Dim colorForIS As System.Drawing.Color
        If connectorInScenario.IsInjectionSupply Then
            If connectorInScenario.Connector.EndNode.ParentNetwork.NetworkType = Network.NetworkTypeList.ftGasInjection Then
                colorForIS = FUTUREApplication.ChartColorForInjectionGas
            Else
                colorForIS = FUTUREApplication.ChartColorForInjectionWater
            End If
        End If
        Dim psEffective As Color = Color.FromArgb(TransparencyAlphaValue, colorForPS)
        Dim isEffective As Color = Color.FromArgb(TransparencyAlphaValue, colorForIS)

        ' The IsEmpty checks test the raw colours, because the alpha-adjusted copies are never
        ' Empty.
        If colorForPS.IsEmpty Then
            Return New MindFusion.Drawing.SolidBrush(isEffective)
        ElseIf colorForIS.IsEmpty Then
            Return New MindFusion.Drawing.SolidBrush(psEffective)
        Else
            Return New MindFusion.Drawing.LinearGradientBrush(psEffective, isEffective)
        End If
    End Function

    Private Sub SyncNumberOfConnectorIndicators()
        ' A positive difference appends new stubs that run from this node to the hidden anchor. A
        ' negative difference removes stubs from the front of the list and deletes them from the
        ' diagram. Example: 5 stubs and 3 connectors remove the first two. Which stubs survive
        ' does not matter, because every stub is restyled by index afterwards.
        Dim numIndicatorsToAdd As Integer = NodeRepresented.Connectors.Count - m_ProdInjConnectorIndicators.Count
        If numIndicatorsToAdd > 0 Then
            For i As Integer = 0 To numIndicatorsToAdd - 1
                m_ProdInjConnectorIndicators.Add(DiagramUtilities.CreateNewProdInjLink(Me, NodeForProdInjConnectorIndicator))
            Next
        ElseIf numIndicatorsToAdd < 0 Then
            For i As Integer = 0 To -numIndicatorsToAdd - 1
                Dim lnk As DiagramLink = m_ProdInjConnectorIndicators.First
                m_ProdInjConnectorIndicators.Remove(lnk)
                DiagramUtilities.RemoveLink(lnk)
            Next
        End If
    End Sub
#End Region

    Public Overrides Function AllowDelete(ByRef returnMessage As String) As Boolean
        ' Head nodes cannot be deleted; the reason is returned through the ByRef message.
        If NodeRepresented.IsHeadNode Then
            returnMessage = String.Format("'{0}' is a head node and cannot be deleted.", NodeRepresented.Name)
            Return False
        Else
            Return True
        End If
    End Function

    Public Overrides Sub Delete()
        ' The base deletion runs first; the off-page connectors are then deleted here, since they
        ' are held only by this class.
        MyBase.Delete()
        If Not m_ParentConnectorAtSource Is Nothing Then
            m_ParentConnectorAtSource.Delete()
        End If
        If Not m_ParentConnectorAtTarget Is Nothing Then
            m_ParentConnectorAtTarget.Delete()
        End If
        If Not m_StepParentConnectorAtSource Is Nothing Then
            m_StepParentConnectorAtSource.Delete()
        End If
        If Not m_StepParentConnectorAtTarget Is Nothing Then
            m_StepParentConnectorAtTarget.Delete()
        End If
        ' After this point NodeRepresented throws and the indicator list is Nothing, so the
        ' instance must not be refreshed again.
        m_node = Nothing
        m_NodeForUnattachedLinks = Nothing
        m_LineToParent = Nothing
        m_LineToStepParent = Nothing
        m_lineToParentExtension = Nothing
        m_lineToStepParentExtension = Nothing
        m_ModificationsLabel = Nothing
        m_ConstraintsEffectLabel = Nothing
        m_ParentConnectorAtSource = Nothing
        m_ParentConnectorAtTarget = Nothing
        m_StepParentConnectorAtSource = Nothing
        m_StepParentConnectorAtTarget = Nothing
        m_NodeForProdInjConnectorIndicator = Nothing
        m_ProdInjConnectorIndicators.Clear()
        m_ProdInjConnectorIndicators = Nothing
    End Sub

#Region " Support nodes for link to no parent set yet / to no step parent set yet / node for prod inj connector indicator "
    ''' <summary>
    ''' Created on first request, when a link first needs a placeholder destination.
    ''' </summary>
    Private ReadOnly Property NodeForUnattachedLinks() As ShapeNode
        Get
            If m_NodeForUnattachedLinks Is Nothing Then CreateNodeForUnattachedLinks()
            Return m_NodeForUnattachedLinks
        End Get
    End Property

    Private Sub CreateNodeForUnattachedLinks()
        Dim rect As RectangleF = Me.Bounds
        ' x = left - 41 with width 1 puts the anchor's right edge 40 units left of the pictogram.
        ' Example: bounds at X=100 give an anchor from x=59 to x=60, as tall as the node.
        m_NodeForUnattachedLinks = Parent.Factory.CreateShapeNode(rect.X - 40 - 1, rect.Y, 1, rect.Height, Shapes.Rectangle)
        With m_NodeForUnattachedLinks
            .Transparent = True
            .Locked = True
        End With
        Me.SubordinateGroup.AttachToSideMiddle(m_NodeForUnattachedLinks, 3)
    End Sub

    Private ReadOnly Property NodeForProdInjConnectorIndicator() As ShapeNode
        Get
            If m_NodeForProdInjConnectorIndicator Is Nothing Then CreateNodeForProdInjConnectoIndicator()
            Return m_NodeForProdInjConnectorIndicator
        End Get
    End Property
    Private Sub CreateNodeForProdInjConnectoIndicator()
        Dim rect As RectangleF = Me.Bounds
        ' Starts 40 units right of the pictogram, matching the 40-unit stub length in
        ' UpdateProdInjAlignment. Example: a right edge at 160 gives x=200.
        m_NodeForProdInjConnectorIndicator = Parent.Factory.CreateShapeNode(rect.Right + 40, rect.Y, 1, rect.Height, Shapes.Rectangle)
        With m_NodeForProdInjConnectorIndicator
            .Transparent = True
            .Locked = True
        End With
        Me.SubordinateGroup.AttachToSideMiddle(m_NodeForProdInjConnectorIndicator, 1)
    End Sub
#End Region

    Protected Overrides Sub UpdateLineThicknesses()
        ' Replaces the raw weight set by UpdateSpecifiedLink with weight times
        ' LineThicknessMultiplier. Example: weight 2 with multiplier 1.5 gives a width of 3.
        LineToParent.EffectivePen.Width = NodeRepresented.PictogramProps.GetEffectiveParentLineWeight * LineThicknessMultiplier
        ' The step-parent line may be Nothing, but the parent line exists from construction
        ' onward.
        If Not LineToStepParent Is Nothing Then
            LineToStepParent.EffectivePen.Width = NodeRepresented.PictogramProps.GetEffectiveStepParentLineWeight * LineThicknessMultiplier
        End If
    End Sub

    ''' <summary>
    ''' Re-runs every update whose colours pass through GetDynamicColor or TransparencyAlphaValue,
    ''' so the lines, indicators and stubs pick up the new transparency.
    ''' </summary>
    Protected Overrides Sub UpdatesAfterTransparencyChanged()
        MyBase.UpdatesAfterTransparencyChanged()
        UpdateLineToParent()
        UpdateLineToStepParent()
        UpdateModificationLabelStatus()
        UpdateConstraintsEffectLabelStatus()
        UpdateAllProdInjConnectors()
    End Sub


End Class
