' Builds cascading popup-menu entries for walking from a node to its parents, step-parents,
' children and step-children. Each submenu is filled when it opens and reset when it closes, and
' clicking an entry selects that node and scrolls to it. Model add, remove and change events for
' entities whose parentEntity is the represented entity create, delete or refresh the matching
' diagram item, chosen by the entity's exact runtime type, and keep the search list current.
' Map-wide settings are copied from the MapModel only where they differ from cached fields.
' Sub-map pages are tracked in a dictionary keyed by sub-head node, with subMapsIsUpdating raised
' while pages are added or removed.
Imports FutureUtilities
Imports MindFusion.Diagramming
Imports MindFusion.Diagramming.Layout

Partial Public Class EntityMapGUI
    Inherits System.Windows.Forms.UserControl

#Region "Popupmenu"

#Region "Add Nodes To Menu"

    ''' <summary>
    ''' Clearing Tag as well as disabling means any click handler that reads Tag, as
    ''' SelectNodeMenuItem_Click does, finds no node to act on. The tooltip defaults to empty text.
    ''' </summary>
    Private Sub DisableMenuItem(ByRef ToolStripMenuItemToDisable As ToolStripMenuItem, Optional ToolTipTextString As String = "")
        With ToolStripMenuItemToDisable
            .Enabled = False
            .Tag = Nothing
            .ToolTipText = ToolTipTextString
        End With
    End Sub
    ''' <summary>
    ''' The label is disabled, so it works only as a greyed section heading and cannot be clicked.
    ''' </summary>
    Private Sub AddLabelToMenu(labelText As String, MenuToAddTo As ToolStripMenuItem)
        Dim lbl = New ToolStripLabel(labelText)
        lbl.Enabled = False
        MenuToAddTo.DropDownItems.Add(lbl)
    End Sub
    ''' <summary>
    ''' The submenu is rebuilt from scratch every time it opens, so it is cleared first. Both
    ''' headings are always added, so a node without a parent or step-parent shows only the labels.
    ''' Each added entry uses the ancestors handler, so opening it keeps climbing upward.
    ''' </summary>
    Private Sub AddParentsToMenu(currentNode As Node, currentMenuItem As ToolStripMenuItem)

        currentMenuItem.DropDownItems.Clear()

        AddLabelToMenu("Parent Node", currentMenuItem)
        If currentNode.ParentNode IsNot Nothing Then AddNodeToMenu(currentNode.ParentNode, currentMenuItem, AddressOf CascadeNodeAncestorsMenu_DropDownOpening)

        currentMenuItem.DropDownItems.Add(New ToolStripSeparator())
        AddLabelToMenu("Step-Parent Node", currentMenuItem)
        If currentNode.StepParentNode IsNot Nothing Then AddNodeToMenu(currentNode.StepParentNode, currentMenuItem, AddressOf CascadeNodeAncestorsMenu_DropDownOpening)

    End Sub

    ''' <summary>
    ''' Child and step-child entries whose NodeTypeIsBase is true are skipped. Each added entry uses
    ''' the descendants handler, so opening it goes one level further down.
    ''' </summary>
    Private Sub AddChildrenToMenu(currentNode As Node, currentMenuItem As ToolStripMenuItem)

        currentMenuItem.DropDownItems.Clear()

        AddLabelToMenu("Child Nodes", currentMenuItem)
        For Each subNode In currentNode.ChildNodes
            If Not subNode.NodeTypeIsBase Then
                AddNodeToMenu(subNode, currentMenuItem, AddressOf CascadeNodeDescendantsMenu_DropDownOpening)
            End If
        Next
        currentMenuItem.DropDownItems.Add(New ToolStripSeparator())

        AddLabelToMenu("Step-Child Nodes", currentMenuItem)
        For Each subNode In currentNode.StepChildNodes
            If Not subNode.NodeTypeIsBase Then
                AddNodeToMenu(subNode, currentMenuItem, AddressOf CascadeNodeDescendantsMenu_DropDownOpening)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The Tag carries the node for the click, opening and closing handlers. The caller chooses the
    ''' opening handler, and that choice fixes whether the cascade runs toward ancestors or
    ''' descendants.
    ''' </summary>
    Private Sub AddNodeToMenu(NodeToAdd As Node, currentMenuItem As ToolStripMenuItem, CascadeNodeMenu_DropDownOpening As EventHandler)

        Dim newNode = New ToolStripMenuItem(NodeToAdd.Name)
        newNode.Tag = NodeToAdd
        AddHandler newNode.Click, AddressOf SelectNodeMenuItem_Click
        AddHandler newNode.DropDownOpening, CascadeNodeMenu_DropDownOpening
        AddHandler newNode.DropDownClosed, AddressOf CascadeNodeMenu_DropDownClosed
        ' A placeholder gives the item a dropdown, so it shows as a submenu that can open; its
        ' opening handler then clears it and adds the real entries.
        newNode.DropDownItems.Add(New ToolStripSeparator())

        currentMenuItem.DropDownItems.Add(newNode)
    End Sub

    ''' <summary>
    ''' For example, the entry for node B whose parent is A lists A when it opens, and A's own entry
    ''' can then open to list A's parent.
    ''' </summary>
    Private Sub CascadeNodeAncestorsMenu_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim ParentCascadeNodeMenuItem = CType(sender, ToolStripMenuItem)
            Dim currentNode = CType(ParentCascadeNodeMenuItem.Tag, Node)

            AddParentsToMenu(currentNode, ParentCascadeNodeMenuItem)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Same as the ancestors handler, but it lists the Tag node's non-base children and
    ''' step-children.
    ''' </summary>
    Private Sub CascadeNodeDescendantsMenu_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim ParentCascadeNodeMenuItem = CType(sender, ToolStripMenuItem)
            Dim currentNode = CType(ParentCascadeNodeMenuItem.Tag, Node)

            AddChildrenToMenu(currentNode, ParentCascadeNodeMenuItem)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub CascadeNodeMenu_DropDownClosed(ByVal sender As Object, ByVal e As EventArgs)
        Try
            'clear all menu's items so next time the parents are sent from the last instance.
            Dim ParentCascadeNodeMenuItem = CType(sender, ToolStripMenuItem)

            ' Putting back exactly one separator returns the item to its state from AddNodeToMenu,
            ' so it still opens as a submenu next time.
            ParentCascadeNodeMenuItem.DropDownItems.Clear()
            ParentCascadeNodeMenuItem.DropDownItems.Add(New ToolStripSeparator())
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' TryCast on both the sender and its Tag makes the click do nothing when the sender is not a
    ''' menu item or its Tag is not a Node. A disabled item with a cleared Tag falls into that case.
    ''' </summary>
    Private Sub SelectNodeMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim selectedNode As Node = Nothing

            Dim clickedToolstripItem = TryCast(sender, ToolStripMenuItem)
            If clickedToolstripItem IsNot Nothing Then
                selectedNode = TryCast(clickedToolstripItem.Tag, Node)
            End If

            If selectedNode IsNot Nothing Then
                ' The selection is cleared before the found diagram item becomes the active item,
                ' and the tabbed view then scrolls it into sight.
                DisplayedMap.Selection.Clear()
                Dim DiagramNode = DisplayedMap.FindNode(selectedNode)
                DisplayedMap.ActiveItem = DiagramNode
                TabbedDiagramView1.BringIntoView(DiagramNode)
            End If

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
#End Region

#End Region

#Region "Add or delete entities from model"

    ''' <summary>
    ''' While SuspendRefresh is set, additions are ignored here, whereas removals are queued. Types
    ''' are compared with = on GetType, so a subclass of any listed type matches no branch.
    ''' </summary>
    Private Sub model_EntityAdded(e As FutureEventArgs) Handles m_parentModel.EntityAdded

        If SuspendRefresh Then
            Return
        End If

        Dim EntityGuiAdded = TryCast(e.Item, IEntityWithGUI)

        If EntityGuiAdded IsNot Nothing AndAlso
                EntityGuiAdded.parentEntity Is EntityRepresented Then

            Dim TargetType As Type = e.Item.GetType()

            If TargetType = GetType(QuickView) Then
                AddNewQVButton(DirectCast(EntityGuiAdded, QuickView))
            ElseIf TargetType = GetType(MapLabel) Then
                Dim NewNodePictogram = New MapLabelPictogram(CType(EntityGuiAdded, MapLabel), Me)
            ElseIf TargetType = GetType(MapContainerLabel) Then
                Dim MapContainerPictogram = New MapContainerPictogram(CType(EntityGuiAdded, MapContainerLabel), Me)
            ElseIf TargetType = GetType(Node) Then
                Dim NewNodePictogram = New NodePictogram(CType(EntityGuiAdded, Node), Me)
            ElseIf TargetType = GetType(Well) Then
            ElseIf TargetType = GetType(Reservoir) Then
                Dim NewNodePictogram = New ReservoirPictogram(CType(EntityGuiAdded, Reservoir), Me)
            ElseIf TargetType = GetType(InterTankFlow) Then
                Dim NewNodePictogram = New InterTankFlowDiagram(CType(EntityGuiAdded, InterTankFlow), Me)
            End If

            ' Wells are left out of the search list and of the active entity even when they
            ' implement IEntityWithPrimaryDiagram. Any other primary entity just added becomes
            ' ActivePrimaryEntityOnMap.
            Dim primaryEntity As IEntityWithPrimaryDiagram = TryCast(EntityGuiAdded, IEntityWithPrimaryDiagram)

            If primaryEntity IsNot Nothing AndAlso
                    primaryEntity.GetType IsNot GetType(Well) Then
                AddOrUpdateEntityToSearchList(primaryEntity)
                ActivePrimaryEntityOnMap = primaryEntity
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only entities parented by the represented entity are handled. During SuspendRefresh they are
    ''' stored in m_EntitiesForRemoval instead of being taken off the map at once.
    ''' </summary>
    Private Sub model_EntityRemoved(e As FutureEventArgs) Handles m_parentModel.EntityRemoved
        Dim EntityGuiRemoved = TryCast(e.Item, IEntityWithGUI)

        If EntityGuiRemoved IsNot Nothing AndAlso EntityGuiRemoved.parentEntity Is EntityRepresented Then
            If SuspendRefresh Then
                m_EntitiesForRemoval.Add(EntityGuiRemoved)
            Else
                RemoveEntityDiagramFromMap(EntityGuiRemoved)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Node-like types are removed through FindNode and InterTankFlow through FindLink. A Well has
    ''' no diagram item to remove, and Nothing is ignored entirely.
    ''' </summary>
    Private Sub RemoveEntityDiagramFromMap(entityRemoved As IEntityWithGUI)

        If entityRemoved IsNot Nothing Then
            Dim TargetType As Type = entityRemoved.GetType()

            If TargetType = GetType(QuickView) Then
                RemoveQVButton(DirectCast(entityRemoved, QuickView))
            ElseIf _
                TargetType = GetType(MapLabel) OrElse
            TargetType = GetType(MapContainerLabel) OrElse
            TargetType = GetType(Node) OrElse
            TargetType = GetType(Reservoir) Then
                RemoveDiagramNode(entityRemoved)
            ElseIf TargetType = GetType(InterTankFlow) Then
                RemoveDiagramLink(entityRemoved)
            ElseIf TargetType = GetType(Well) Then
            End If

            ' Wells were never added to the search list, so they are excluded here in the same
            ' way.
            Dim primaryEntity As IEntityWithPrimaryDiagram = TryCast(entityRemoved, IEntityWithPrimaryDiagram)

            If primaryEntity IsNot Nothing AndAlso
                primaryEntity.GetType IsNot GetType(Well) Then
                RemoveEntityFromSearchList(primaryEntity)
            End If
        End If
    End Sub

    ''' <summary>
    ''' If FindNode returns nothing, or an item that is not an IEntityGUI, nothing is deleted.
    ''' </summary>
    Private Sub RemoveDiagramNode(EntityRemoved As IEntityWithGUI)
        Dim diagramNode As IEntityGUI = TryCast(DisplayedMap.FindNode(EntityRemoved), IEntityGUI)
        If diagramNode IsNot Nothing Then diagramNode.Delete()

    End Sub

    Private Sub RemoveDiagramLink(EntityRemoved As IEntityWithGUI)
        Dim DiagramLink As IEntityGUI = TryCast(DisplayedMap.FindLink(EntityRemoved), IEntityGUI)
        If DiagramLink IsNot Nothing Then DiagramLink.Delete()
    End Sub

#End Region


#Region "RefreshOrUpdate Entity on Map"


    ''' <summary>
    ''' Two independent checks run here. A change to the represented entity itself refreshes the map
    ''' settings, and a change to one of its child entities refreshes that entity's diagram item.
    ''' </summary>
    Private Sub model_EntityChanged(e As FutureEventArgs) Handles m_parentModel.EntityChanged
        If SuspendRefresh Then
            Return
        End If
        ' A VB local of reference type starts as Nothing, so a Well or an unlisted type leaves
        ' this Nothing and the refresh below is skipped.
        Dim DiagramItemToUpdate As IEntityGUI

        If TryCast(e.Item, IEntityWithMapGUI) Is EntityRepresented Then
            RefreshfromEntityProperties()
            ' Only NetworkType or MapContents changes rebuild every map entity; other property
            ' changes just re-copy the map settings.
            If e.PropertyName = "NetworkType" OrElse e.PropertyName = "MapContents" Then
                InitializeOrRefreshMapEntities()
            End If
        End If

        Dim entityChanged = TryCast(e.Item, IEntityWithGUI)

        If entityChanged IsNot Nothing AndAlso entityChanged.parentEntity Is EntityRepresented Then
            Dim TargetType As Type = e.Item.GetType()
            If TargetType = GetType(QuickView) Then
                DiagramItemToUpdate = FindQVButton(DirectCast(e.Item, QuickView))

            ElseIf TargetType = GetType(MapLabel) OrElse
                    TargetType = GetType(MapContainerLabel) OrElse
                    TargetType = GetType(Node) OrElse
                    TargetType = GetType(Reservoir) Then
                DiagramItemToUpdate = TryCast(DisplayedMap.FindNode(e.Item), IEntityGUI)

            ElseIf TargetType = GetType(InterTankFlow) Then
                DiagramItemToUpdate = TryCast(DisplayedMap.FindLink(e.Item), IEntityGUI)

            ElseIf TargetType = GetType(Well) Then

            End If

            If DiagramItemToUpdate IsNot Nothing Then
                DiagramItemToUpdate.RefreshPropertiesFromEntity()
            End If

            ' Only a rename updates the search-list entry; other property changes leave it
            ' untouched.
            If e.PropertyName = "Name" Then

                Dim EntityWithPrimaryDiagram As IEntityWithPrimaryDiagram = TryCast(entityChanged, IEntityWithPrimaryDiagram)
                If EntityWithPrimaryDiagram IsNot Nothing AndAlso
                    EntityWithPrimaryDiagram.GetType IsNot GetType(Well) Then
                    AddOrUpdateEntityToSearchList(EntityWithPrimaryDiagram)
                End If

            End If
        End If
    End Sub

#End Region

#Region "RefreshOrUpdate map Properties"

    ''' <summary>
    ''' Returns early if the entity, its MapModel or the displayed map is missing. Each setting is
    ''' compared with a cached field, so repeated calls with unchanged data do no work. For example,
    ''' the back colour is compared as an ARGB integer, so setting the same colour again builds no
    ''' new brush.
    ''' </summary>
    Protected Sub RefreshfromEntityProperties()
        If EntityRepresented Is Nothing OrElse EntityRepresented.MapModel Is Nothing OrElse DisplayedMap Is Nothing Then
            Return
        End If

        If m_mapBackColorARGB <> EntityRepresented.MapModel.MapBackColor.ToArgb Then
            m_mapBackBrush = New MindFusion.Drawing.SolidBrush(EntityRepresented.MapModel.MapBackColor)
            m_mapBackColorARGB = EntityRepresented.MapModel.MapBackColor.ToArgb
            UpdateBackColor()
        End If

        Dim backgroundImageChanged = False
        ' This is a reference comparison, so a different image object counts as a change even if
        ' its pixels are the same.
        If m_mapBackgroundImage IsNot EntityRepresented.MapModel.MapBackGroundImage Then
            m_mapBackgroundImage = EntityRepresented.MapModel.MapBackGroundImage
            backgroundImageChanged = True
        End If

        ' Aspect ratio, bounds and angle are only checked while an image is set. With no image,
        ' only a change of image object triggers the update.
        If m_mapBackgroundImage IsNot Nothing Then

            ' Fixed aspect ratio maps to Fit, otherwise to Stretch.
            If m_IsBackgroundImageFixedAspectRatio <> EntityRepresented.MapModel.IsBackgroundImageFixedAspectRatio Then
                m_IsBackgroundImageFixedAspectRatio = EntityRepresented.MapModel.IsBackgroundImageFixedAspectRatio
                If m_IsBackgroundImageFixedAspectRatio = True Then
                    BackgroundImageNode.ImageAlign = MindFusion.Drawing.ImageAlign.Fit
                Else
                    BackgroundImageNode.ImageAlign = MindFusion.Drawing.ImageAlign.Stretch
                End If

                backgroundImageChanged = True
            End If

            ' Bounds and angle differences only set the flag here; UpdateBackgroundImage applies
            ' the stored values.
            If Not BackgroundImageNode.Bounds.Equals(EntityRepresented.MapModel.BackgroundImageBounds) Then
                backgroundImageChanged = True
            End If

            If BackgroundImageNode.RotationAngle <> EntityRepresented.MapModel.BackgroundImageAngle Then
                backgroundImageChanged = True
            End If
        End If

        If backgroundImageChanged Then
            UpdateBackgroundImage()
        End If

        ' Straight lines map to Polyline and anything else to Cascading. The new shape is pushed
        ' to every page and link.
        If m_mapUseStraightLines <> EntityRepresented.MapModel.MapUsesStraightLines Then
            If EntityRepresented.MapModel.MapUsesStraightLines = True Then
                m_mapLinkShape = LinkShape.Polyline
                m_mapUseStraightLines = True
            Else
                m_mapLinkShape = LinkShape.Cascading
                m_mapUseStraightLines = False
            End If
            UpdateMapLinkShapes()
        End If

        ' Empty stored bounds leave the diagram's current bounds as they are.
        If Not EntityRepresented.MapModel.MapBounds.IsEmpty Then
            If Not DisplayedMap.Bounds.Equals(EntityRepresented.MapModel.MapBounds) Then
                DisplayedMap.Bounds = EntityRepresented.MapModel.MapBounds
            End If
        End If
        ' The overview control is updated on every call that gets past the early return, whether
        ' or not anything changed.
        Overview1.Update()
    End Sub

    ''' <summary>
    ''' The same cached brush object is assigned to every page.
    ''' </summary>
    Private Sub UpdateBackColor()
        For Each page In SubMaps.Pages
            page.BackBrush = m_mapBackBrush
        Next
    End Sub

    ''' <summary>
    ''' Only MainMap is arranged: a spring layout with 500 iterations and a node distance of 150.
    ''' Every node on it is then passed to SendNewLocationToEntityWithGUI, after the layout has
    ''' moved it.
    ''' </summary>
    Friend Sub ApplyAutoLayout()

        Dim myLayout As New SpringLayout
        myLayout.IterationCount = 500
        myLayout.NodeDistance = 150
        MainMap.Arrange(myLayout)
        For Each node In MainMap.Nodes
            SendNewLocationToEntityWithGUI(node)
        Next

    End Sub
#Region "Background Image"

    ''' <summary>
    ''' With no image, the node is hidden and its image released. Otherwise the angle is always
    ''' applied. Empty stored bounds size the node to the image and place it at the top-left corner
    ''' of the displayed map's bounds; non-empty bounds are copied only when they differ.
    ''' </summary>
    Private Sub UpdateBackgroundImage()
        If MainMap Is Nothing Then
            Return
        End If

        Dim mapBackgroundImageNode As ShapeNode = BackgroundImageNode
        If m_mapBackgroundImage Is Nothing Then
            mapBackgroundImageNode.Visible = False
            mapBackgroundImageNode.Image = Nothing
        Else
            mapBackgroundImageNode.Visible = True
            mapBackgroundImageNode.Image = m_mapBackgroundImage
            mapBackgroundImageNode.RotationAngle = EntityRepresented.MapModel.BackgroundImageAngle
            If EntityRepresented.MapModel.BackgroundImageBounds.IsEmpty Then
                mapBackgroundImageNode.ResizeToFitImage()
                mapBackgroundImageNode.Move(DisplayedMap.Bounds.X, DisplayedMap.Bounds.Y)
            ElseIf Not mapBackgroundImageNode.Bounds.Equals(EntityRepresented.MapModel.BackgroundImageBounds) Then
                mapBackgroundImageNode.Bounds = EntityRepresented.MapModel.BackgroundImageBounds
            End If
        End If
        mapBackgroundImageNode = Nothing
    End Sub

    ''' <summary>
    ''' The node is created on first access, so every later reader gets the same instance.
    ''' </summary>
    Public ReadOnly Property BackgroundImageNode() As ShapeNode
        Get
            If m_BackgroundImageNode Is Nothing Then
                CreateBackgroundImageNode()
            End If
            Return m_BackgroundImageNode
        End Get
    End Property


    ''' <summary>
    ''' Setting the flag applies it to the node immediately.
    ''' </summary>
    Public Property IsBackgroundImageLocked() As Boolean
        Get
            Return m_IsBackgroundImageLocked
        End Get
        Set(ByVal pValue As Boolean)
            m_IsBackgroundImageLocked = pValue
            UpdateBackgroundImageLock()
        End Set
    End Property
    ''' <summary>
    ''' When the background node is hidden, only the flag is stored and the node is left unchanged.
    ''' When it is visible, the flag drives both the node's Locked state and the diagram's
    ''' SelectionOnTop.
    ''' </summary>
    Private Sub UpdateBackgroundImageLock()
        If BackgroundImageNode.Visible = True Then
            BackgroundImageNode.Locked = IsBackgroundImageLocked
            DisplayedMap.SelectionOnTop = IsBackgroundImageLocked
        End If
    End Sub

    ''' <summary>
    ''' Each page's default shape for new links and every existing link are both set, each with a
    ''' single segment.
    ''' </summary>
    Private Sub UpdateMapLinkShapes()
        For Each page In SubMaps.Pages
            Dim m_page = page
            m_page.LinkShape = m_mapLinkShape
            m_page.LinkSegments = 1
            For Each link In m_page.Links
                link.Shape = m_mapLinkShape
                link.SegmentCount = 1
            Next
        Next
    End Sub

#End Region
#End Region

#Region "SubMaps handling"

    Public ReadOnly Property MainMap As DiagramPage
        Get
            Return m_MainMap
        End Get
    End Property

    ''' <summary>
    ''' Maps each sub-head node to the page that shows its branch; AddSubMap adds entries and
    ''' RemoveSubMap removes them.
    ''' </summary>
    Public ReadOnly Property SubHeadsMapping As Generic.Dictionary(Of Node, DiagramPage)
        Get
            Return m_SubHeadsMapping
        End Get
    End Property

    ''' <summary>
    ''' With no argument, a new main page is always created and made current, and the alignment
    ''' defaults and map settings are applied to it. With a sub head, an existing page for that node
    ''' is returned instead of a duplicate. The Finally block resets subMapsIsUpdating even when an
    ''' exception is rethrown.
    ''' </summary>
    Public Function AddSubMap(Optional newSubHead As Node = Nothing) As DiagramPage

        Try
            subMapsIsUpdating = True

            If newSubHead Is Nothing Then 'add MainPage
                Dim newpage = New DiagramPage()
                SubMaps.Pages.Add(newpage)
                m_MainMap = newpage
                newpage.Title = "Main Diagram"
                SetupPage(newpage)
                TabbedDiagramView1.CurrentPage = newpage

                If fMainForm IsNot Nothing AndAlso fMainForm.DefaultMapAlignmentSettings IsNot Nothing Then
                    fMainForm.DefaultMapAlignmentSettings.ApplyToMapGUI(Me)
                End If

                RefreshfromEntityProperties()

                Return newpage
            Else
                Dim submapToSelect As DiagramPage = Nothing
                If SubHeadsMapping.TryGetValue(newSubHead, submapToSelect) Then
                    Return submapToSelect
                Else
                    ' A sub head without a parent becomes the main map. For example, a sub head
                    ' named B1 that has a parent gets the title "Branch from B1".
                    Dim parentNode As Node = newSubHead.ParentNode
                    Dim MapTitle As String
                    If parentNode Is Nothing Then
                        MapTitle = "Main " & EntityRepresented.Name & " Diagram"
                    Else
                        Dim parentMap As DiagramPage = GetSubMap(parentNode)
                        MapTitle = "Branch from " & newSubHead.Name
                    End If

                    submapToSelect = New DiagramPage
                    SubMaps.Pages.Add(submapToSelect)

                    If parentNode Is Nothing Then m_MainMap = submapToSelect

                    submapToSelect.Title = MapTitle
                    SetupPage(submapToSelect)

                    SubHeadsMapping.Add(newSubHead, submapToSelect)

                    TabbedDiagramView1.CurrentPage = submapToSelect
                    Return submapToSelect
                End If

            End If

        Catch ex As Exception
            Throw
        Finally
            subMapsIsUpdating = False
        End Try

    End Function

    ''' <summary>
    ''' Every path returns Nothing. A node with no mapped page is ignored, and the current page is
    ''' cleared first if it is the one being removed.
    ''' </summary>
    Public Function RemoveSubMap(subHeadToRemove As Node) As DiagramPage
        Try
            subMapsIsUpdating = True

            If Not SubHeadsMapping.ContainsKey(subHeadToRemove) Then
                Return Nothing
            End If

            Dim pageToRemove = SubHeadsMapping(subHeadToRemove)

            If TabbedDiagramView1.CurrentPage Is pageToRemove Then
                TabbedDiagramView1.CurrentPage = Nothing
            End If
            SubMaps.Pages.Remove(pageToRemove)
            SubHeadsMapping.Remove(subHeadToRemove)

            Return Nothing

        Catch ex As Exception
            Throw
        Finally
            subMapsIsUpdating = False
        End Try
    End Function

    ''' <summary>
    ''' When there is only one page, every node belongs to MainMap. Otherwise the method climbs
    ''' ParentNode until it reaches a sub head. For example, node C under B under sub head A returns
    ''' SubHeadsMapping(A). A sub head with no entry in the dictionary makes the indexer throw.
    ''' </summary>
    Public Function GetSubMap(nodeToFind As Node) As DiagramPage
        If SubMaps.Pages.Count = 1 Then
            Return MainMap
        Else
            If nodeToFind.IsSubHead Then
                Return SubHeadsMapping(nodeToFind)
            Else
                Return GetSubMap(nodeToFind.ParentNode)
            End If
        End If
    End Function

    ''' <summary>
    ''' This toggles IsSubHead on the active node. It does nothing for head nodes or when the active
    ''' primary entity is not a Node.
    ''' </summary>
    Private Sub DisplayBranchSeparatelyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DisplayBranchSeparatelyToolStripMenuItem.Click

        Try
            Dim selectedNode = TryCast(ActivePrimaryEntityOnMap, Node)
            If selectedNode IsNot Nothing Then
                If selectedNode.IsHeadNode Then Return
                If selectedNode.IsSubHead Then
                    selectedNode.IsSubHead = False
                Else
                    selectedNode.IsSubHead = True
                End If
            End If

        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' CheckedChanged fires on the button being unchecked as well as on the one being checked. Only
    ''' the checked button passes, so one switch sets the behaviour once. Buttons are matched by
    ''' Name.
    ''' </summary>
    Private Sub DrawOptions_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectOption.CheckedChanged, DrawGroupOption.CheckedChanged, DrawLabelOption.CheckedChanged
        Try
            If DesignMode Then
                Return
            End If

            Dim rdoDraw = DirectCast(sender, RadioButton)
            If Not rdoDraw.Checked Then
                Return
            End If

            Select Case rdoDraw.Name
                Case SelectOption.Name
                    TabbedDiagramView1.Behavior = Behavior.Modify

                Case DrawGroupOption.Name
                    TabbedDiagramView1.Behavior = Behavior.DrawContainers

                Case DrawLabelOption.Name
                    TabbedDiagramView1.Behavior = Behavior.DrawShapes
            End Select
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The user-drawn node is hidden and taken off the diagram right away, and only its bounds are
    ''' kept. The main form is then asked to add a model entity of the matching type: a ShapeNode
    ''' becomes a MapLabel and a ContainerNode a MapContainerLabel. Any other node type is just
    ''' removed.
    ''' </summary>
    Private Sub NetworkSubMaps_NodeCreated(sender As Object, e As NodeEventArgs) Handles SubMaps.NodeCreated
        Try
            If e.Node Is Nothing Then Return
            Dim newSizeAndLocation = e.Node.Bounds
            e.Node.Visible = False
            DisplayedMap.Nodes.Remove(e.Node)

            Dim TargetType As Type = e.Node.GetType()
            If TargetType = GetType(ShapeNode) Then
                fMainForm.GUIAddNewMapEntity(GetType(MapLabel), EntityRepresented, newSizeAndLocation)
            ElseIf TargetType = GetType(ContainerNode) Then
                fMainForm.GUIAddNewMapEntity(GetType(MapContainerLabel), EntityRepresented, newSizeAndLocation)
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' These four items are always shown or hidden together.
    ''' </summary>
    Private Sub UpdateVisibilityForMenuItemsSpecificForNetworks(isVisible As Boolean)
        DisplayBranchSeparatelyToolStripMenuItem.Visible = isVisible
        BranchAndNodeToolStripSeparator.Visible = isVisible
        TraceNodePathToolStripMenuItem.Visible = isVisible
        BranchAndNodeToolStripSeparator2.Visible = isVisible
    End Sub

    ''' <summary>
    ''' Reservoir maps get one set of popup visibilities and hide the network-only items; every
    ''' other map type gets the other set and shows them.
    ''' </summary>
    Private Sub EntityMapGUI_Enter(sender As Object, e As EventArgs) Handles Me.Enter
        Try
            If DesignMode Then Return

            If EntityRepresented.DiagramMapType = DiagramUtilities.DiagramMapTypes.Reservoirs Then
                fMainForm.SetPopUpItemsVisibility(True, False, True, True, True, False, True, True, False, False, True)

                UpdateVisibilityForMenuItemsSpecificForNetworks(False)
            Else
                fMainForm.SetPopUpItemsVisibility(True, True, True, True, True, True, False, True, True, True, True)

                UpdateVisibilityForMenuItemsSpecificForNetworks(True)
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub EntityMapGUI_Leave(sender As Object, e As EventArgs) Handles Me.Leave
        Try
            If DesignMode Then Return
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The paste is handed to the main form, and any failure is reported through ErrorsFromGUI.
    ''' </summary>
    Private Sub PasteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteToolStripMenuItem.Click
        Try
            fMainForm.PasteToSelected(sender, e)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Same as Paste, but it calls the main form's paste-without-child-nodes handler.
    ''' </summary>
    Private Sub PasteWithoutSubentitiesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteWithoutSubentitiesToolStripMenuItem.Click
        Try
            fMainForm.PasteWithoutChildNodesToolStripMenuItem_Click(sender, e)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
End Class
