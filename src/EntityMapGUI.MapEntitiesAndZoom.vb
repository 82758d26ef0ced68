' Keeps a tabbed diagram of model entities in step with the represented map entity, tracks which
' primary entity is active, and handles zooming, panning, drag and selection.
' InitializeOrRefreshMapEntities passes each model collection to AddOrRefreshEntitiesWithGUI,
' which looks up an existing pictogram on the displayed page or creates one, and then drops the
' entities queued in m_EntitiesForRemoval. The ActivePrimaryEntityOnMap setter moves the
' highlight, switches page if needed, and syncs the search combo box and details label. The mouse
' handlers share m_MouseDownPt and m_IsPanning: MouseDown resets them, MouseMove sets panning, and
' the context menu and MouseUp read them. The node-drag handlers share m_DragAlsoLowerNodes and
' m_selectedNodeToDrag, which NodeStartModifying sets before SelectionModified reads them.
Imports MindFusion.Common
Partial Public Class EntityMapGUI
    Inherits System.Windows.Forms.UserControl

#Region "Properties"
#End Region
#Region "Property Definitions"

#Region "Non-Serialized Properties"

#End Region
#Region "Serialized Properties"
#End Region

#End Region

#Region "Methods"
    ''' <summary>
    ''' Builds a borderless, transparent shape node on MainMap to carry the background image, then
    ''' applies the current lock state through UpdateBackgroundImageLock.
    ''' </summary>
    Private Sub CreateBackgroundImageNode()
        m_BackgroundImageNode = New MindFusion.Diagramming.ShapeNode
        MainMap.Nodes.Add(m_BackgroundImageNode)
        With (BackgroundImageNode)
            .RotateImage = True
            .Pen = New MindFusion.Drawing.Pen(Color.Transparent)
            .Brush = New MindFusion.Drawing.SolidBrush(Color.Transparent)
            .HandlesStyle = CType(6, MindFusion.Diagramming.HandlesStyle)
            ' A negative layer index together with ZBottom keeps this node beneath the entity
            ' pictograms added later.
            .LayerIndex = -1
            .ZBottom(False)
        End With
        UpdateBackgroundImageLock()
    End Sub
    ''' <summary>
    ''' Does nothing when no entity is represented or it has no map model. Labels and quick views
    ''' are refreshed first, then the primary entities for the map type, and removals run last. Only
    ''' primary entities are passed with the flag that registers them in the search list.
    ''' </summary>
    Public Sub InitializeOrRefreshMapEntities()
        If (Me.EntityRepresented IsNot Nothing) AndAlso (Me.EntityRepresented.MapModel IsNot Nothing) Then
            With Me.EntityRepresented.MapModel
                'The labels and quick views list
                AddOrRefreshEntitiesWithGUI(.QuickViews)
                AddOrRefreshEntitiesWithGUI(.MapLabels)
                AddOrRefreshEntitiesWithGUI(.MapContainerLabels)
                'The primary entities for the map
                If Me.EntityRepresented.DiagramMapType = DiagramUtilities.DiagramMapTypes.Reservoirs Then
                    'Must be displaying reservoirs
                    AddOrRefreshEntitiesWithGUI(m_parentModel.Reservoirs, True)
                    AddOrRefreshEntitiesWithGUI(m_parentModel.InterTankFlows)
                Else
                    ' For every map type other than reservoirs, the represented entity must be a
                    ' Network, or this cast throws.
                    AddOrRefreshEntitiesWithGUI(CType(Me.EntityRepresented, Network).NonBaseNodes, True)
                End If
            End With
            'Remove entities that should no longer be on the map
            For Each itemForRemoval As IEntityWithGUI In m_EntitiesForRemoval
                RemoveEntityDiagramFromMap(itemForRemoval)
            Next
            ' Clearing the queue keeps the same entities from being removed again on the next
            ' refresh.
            m_EntitiesForRemoval.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Dispatch uses the runtime type of the first item for the whole collection, so the collection
    ''' must hold a single concrete type. Types are matched exactly, so an item type that is not
    ''' listed is never created. An empty collection is skipped entirely.
    ''' </summary>
    Private Sub AddOrRefreshEntitiesWithGUI(ByVal entityListToRefresh As IEnumerable(Of IEntityWithGUI), Optional ByVal IsPrimaryEntity As Boolean = False)
        Dim entityTypeAssociatedWithItems As Type
        Dim iEntityGUI As IEntityGUI
        If entityListToRefresh.Any Then 'otherwise, no need to remove items for this collection as none are present
            Dim mustRefreshAfterFirstPass As Boolean = False
            'First pass do not add step parents
            entityTypeAssociatedWithItems = entityListToRefresh.First.GetType
            For Each itm As IEntityWithGUI In entityListToRefresh
                ' Quick views are found as buttons, inter-tank flows as diagram links, and
                ' everything else as nodes. Each lookup searches only the page currently
                ' displayed.
                Select Case entityTypeAssociatedWithItems
                    Case GetType(QuickView)
                        iEntityGUI = FindQVButton(CType(itm, QuickView))
                    Case GetType(InterTankFlow)
                        iEntityGUI = CType(DisplayedMap.FindLink(itm), InterTankFlowDiagram)
                    Case Else
                        iEntityGUI = CType(DisplayedMap.FindNode(itm), IEntityGUI)
                End Select
                ' No pictogram was found, so one is created for the entity. Quick views get a
                ' button, and the other types get a pictogram built with this control as owner.
                If iEntityGUI Is Nothing Then 'We add new items
                    Select Case entityTypeAssociatedWithItems
                        Case GetType(QuickView)
                            AddNewQVButton(CType(itm, QuickView))
                        Case GetType(InterTankFlow)
                            iEntityGUI = New InterTankFlowDiagram(CType(itm, InterTankFlow), Me)
                        Case GetType(MapLabel)
                            iEntityGUI = New MapLabelPictogram(CType(itm, MapLabel), Me)
                        Case GetType(MapContainerLabel)
                            iEntityGUI = New MapContainerPictogram(CType(itm, MapContainerLabel), Me)
                        Case GetType(Reservoir)
                            iEntityGUI = New ReservoirPictogram(CType(itm, Reservoir), Me)
                        Case GetType(Node)
                            iEntityGUI = New NodePictogram(CType(itm, Node), Me)
                            ' A new node pictogram may point to a step parent that has not been
                            ' created yet in this pass. This flag triggers a second pass once
                            ' every node in the collection exists.
                            mustRefreshAfterFirstPass = True
                    End Select
                Else
                    ' An existing pictogram is updated in place from its entity rather than
                    ' rebuilt.
                    iEntityGUI.RefreshPropertiesFromEntity()
                End If
                If IsPrimaryEntity Then
                    ' Runs for new and existing items alike, so search entries follow renamed or
                    ' changed entities.
                    AddOrUpdateEntityToSearchList(CType(itm, IEntityWithPrimaryDiagram))
                End If
            Next
            If mustRefreshAfterFirstPass Then 'Step parents have been added for all subnodes
                For Each item As IEntityWithGUI In entityListToRefresh
                    ' This pass runs only when a Node pictogram was created, which means the first
                    ' item was a Node. Every item is therefore cast to Node, and only nodes with a
                    ' step parent are refreshed.
                    If CType(item, Node).StepParentNode IsNot Nothing Then
                        iEntityGUI = CType(DisplayedMap.FindNode(item), IEntityGUI)
                        iEntityGUI.RefreshPropertiesFromEntity()
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets up the tabbed view that shows the SubMaps document and points the zoom control and the
    ''' overview at that same view. Zoom changes from any of them therefore act on one view. The
    ''' ruler measures in pixels with guides enabled and starts visible.
    ''' </summary>
    Private Sub InitializeDiagramProperties()
        With TabbedDiagramView1
            .Behavior = CType(0, MindFusion.Diagramming.Behavior)
            .DelKeyAction = CType(0, MindFusion.Diagramming.DelKeyAction)
            .RightButtonActions = CType(1, MindFusion.Diagramming.MouseButtonActions)
            .Document = SubMaps
            .TabAlignment = CType(0, MindFusion.Diagramming.WinForms.TabAlignment)
            .ShowCreateNewTab = False
            .ShowTabCloseButtons = False
            .ShowTabNavigationButtons = False
            .AllowRenamePages = False
            ' Caps tab width at 300 so long page titles do not crowd out other tabs.
            .MaxTabSize = 300
        End With
        ZoomControl1.Target = TabbedDiagramView1
        With Overview1
            .DiagramView = TabbedDiagramView1
            .FitAll = True
        End With
        With Ruler1
            .Unit = MindFusion.Diagramming.MeasureUnit.Pixel
            .EnableGuides = True
        End With
        IsRulerVisible = True
    End Sub

    ''' <summary>
    ''' Applies the standard settings to a page: pixel units, an initial 1000 by 750 area, multiple
    ''' selection, a tooltip naming the modifier keys, container defaults, theme styles, link
    ''' crossings and alignment. The closing Update calls run last, after these settings are in
    ''' place.
    ''' </summary>
    Private Sub SetupPage(ByVal pageToSetup As MindFusion.Diagramming.DiagramPage)
        With pageToSetup
            .MeasureUnit = MindFusion.Diagramming.MeasureUnit.Pixel
            .Bounds = New System.Drawing.RectangleF(0, 0, 1000, 750)
            .AutoResize = CType(2, MindFusion.Diagramming.AutoResize)
            .ShadowsStyle = CType(0, MindFusion.Diagramming.ShadowsStyle)
            .SelectionOnTop = True
            .SelectAfterCreate = True
            .Selection.AllowMultipleSelection = True
            .TextFormat = DiagramUtilities.CenteredStringFormat
            .RestrictItemsToBounds = CType(2, MindFusion.Diagramming.RestrictToBounds)
            .AdjustmentHandlesSize = 10
            .AutoSnapLinks = True
            ' The text lists the modifier keys that MouseUp (CTRL with drag) and
            ' NodeStartModifying (SHIFT) check.
            .ToolTip = "Press and hold ALT to pan" & Environment.NewLine & "press and hold CTRL to zoom" & Environment.NewLine & "press and hold SHIFT to move all lower nodes together"
            'Container nodes
            .ContainerCaptionHeight = 20
            .ContainerCaption = "New group"
            .DefaultShape = MindFusion.Diagramming.Shapes.Rectangle
            ' A new theme is created only when none exists, so styles already registered on an
            ' existing theme are kept and the two below are added to it.
            If .Theme Is Nothing Then .Theme = New MindFusion.Diagramming.Theme
            .Theme.RegisterStyle(GetType(MindFusion.Diagramming.ContainerNode), DiagramUtilities.FutureContainerStyle)
            .Theme.RegisterStyle(GetType(MindFusion.Diagramming.ShapeNode), DiagramUtilities.FutureLabelStyle)
            'Used for intertank flows, but for future applicability in case other links are included with varying crossings
            .LinkCrossings = CType(1, MindFusion.Diagramming.LinkCrossings)
            ' A crossing radius of 10 sets the size of the mark drawn where links cross.
            .CrossingRadius = 10
            'Autoaligning
            .AutoAlignNodes = True
            ' Nodes align to each other within 10 units and also snap to a 25 by 25 unit grid.
            .AutoAlignDistance = 10
            .AlignToGrid = True
            .GridSizeX = 25
            .GridSizeY = 25
            UpdateBackColor()
            UpdateBackgroundImage()
            UpdateMapLinkShapes()
        End With
    End Sub
#Region "Public Methods"
    ''' <summary>
    ''' Read-only. It returns the entity whose map this control shows, and much of the control does
    ''' nothing while it is Nothing.
    ''' </summary>
    Public ReadOnly Property EntityRepresented As IEntityWithMapGUI
        Get
            Return m_EntityWithMap
        End Get
    End Property

    ''' <summary>
    ''' The setter is skipped in the designer and while no entity is represented. The model's active
    ''' entity is always updated (to Nothing if the value is not an EntityInModel), but the diagram
    ''' work runs only when the value changes.
    ''' </summary>
    Public Property ActivePrimaryEntityOnMap As IEntityWithPrimaryDiagram
        Get
            Return m_ActivePrimaryEntity
        End Get
        Set(ByVal Value As IEntityWithPrimaryDiagram)
            If Not Me.DesignMode Then
                If EntityRepresented IsNot Nothing Then
                    ' This write happens before the change check, so the model is updated even
                    ' when the value is unchanged.
                    Me.EntityRepresented.MapModel.ActiveEntityInModel = TryCast(Value, EntityInModel)
                    'Only update if we have to
                    If m_ActivePrimaryEntity IsNot Value Then
                        'We have to change the active selected map entity on the diagram view 
                        Dim entityPictogram As PrimaryEntityBasePictogram
                        ' Removes the highlight from the previous entity's pictogram, if it is on
                        ' the current page.
                        If m_ActivePrimaryEntity IsNot Nothing Then
                            entityPictogram = TryCast(DisplayedMap.FindNode(m_ActivePrimaryEntity), PrimaryEntityBasePictogram)
                            If entityPictogram IsNot Nothing Then
                                entityPictogram.IsHighlighted = False
                            End If
                        End If
                        m_ActivePrimaryEntity = Value
                        ' The new entity is looked up on the current page. If it is not found
                        ' there, the else branch clears the active item, combo box and details,
                        ' although m_ActivePrimaryEntity still holds the new value.
                        entityPictogram = TryCast(DisplayedMap.FindNode(m_ActivePrimaryEntity), PrimaryEntityBasePictogram)
                        Dim nodeUsedAsDiagramItem As MindFusion.Diagramming.DiagramItem = TryCast(entityPictogram, MindFusion.Diagramming.DiagramItem)
                        If m_ActivePrimaryEntity IsNot Nothing AndAlso entityPictogram IsNot Nothing Then
                            entityPictogram.IsHighlighted = True
                            If nodeUsedAsDiagramItem IsNot Nothing Then
                                Dim nodeDisplayedMap As MindFusion.Diagramming.DiagramPage = TryCast(nodeUsedAsDiagramItem.Parent, MindFusion.Diagramming.DiagramPage)
                                If nodeDisplayedMap IsNot Nothing Then
                                    If DisplayedMap IsNot nodeDisplayedMap Then
                                        ' Switches tabs when the pictogram belongs to another
                                        ' page. This goes through the DisplayedMap setter, which
                                        ' accepts only SubMaps pages.
                                        DisplayedMap = nodeDisplayedMap
                                    End If
                                    If Not DisplayedMap.ActiveItem Is nodeUsedAsDiagramItem Then
                                        ' Activates and scrolls to the node only when it is not
                                        ' already active, so an unchanged selection does not move
                                        ' the view.
                                        DisplayedMap.ActiveItem = nodeUsedAsDiagramItem
                                        TabbedDiagramView1.BringIntoView(nodeUsedAsDiagramItem)
                                    End If
                                End If
                            End If
                            ' Keeps the search combo box pointing at the active entity.
                            If SearchEntityComboBox.SelectedItem IsNot m_ActivePrimaryEntity Then
                                SearchEntityComboBox.SelectedItem = m_ActivePrimaryEntity
                            End If
                            UpdateDetailsText(TryCast(m_ActivePrimaryEntity, IEntityWithGUI))
                        Else
                            DisplayedMap.ActiveItem = Nothing
                            SearchEntityComboBox.SelectedIndex = -1
                            UpdateDetailsText(Nothing)
                        End If

                    End If
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' With no entity the label shows a fixed message. Otherwise {1} is used twice, so the name and
    ''' the details are separated by a blank line; for example, name "R1" gives "R1", an empty line,
    ''' and then the entity's details text.
    ''' </summary>
    Private Sub UpdateDetailsText(ByVal selectedEntity As IEntityWithGUI)
        If selectedEntity Is Nothing Then
            DetailsLabel.Text = "Nothing Selected"
        Else
            Dim DetailsLabeltextcurrentEntity As String = selectedEntity.DetailsTextForGUI
            DetailsLabel.Text = String.Format("{0}{1}{1}{2}", selectedEntity.Name, Environment.NewLine, DetailsLabeltextcurrentEntity)
        End If
    End Sub
    ''' <summary>
    ''' Reads and sets the tab page on view. Setting the page already shown does nothing. Any page
    ''' not in SubMaps raises an ApplicationException naming its title.
    ''' </summary>
    Public Property DisplayedMap As MindFusion.Diagramming.DiagramPage
        Get
            Return TabbedDiagramView1.CurrentPage
        End Get
        Set(ByVal Value As MindFusion.Diagramming.DiagramPage)
            If Not Value Is TabbedDiagramView1.CurrentPage Then
                If SubMaps.Pages.Contains(Value) Then
                    TabbedDiagramView1.CurrentPage = Value
                Else
                    Throw New ApplicationException($"'{Value.Title}' is an unrecognized diagram page,")
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Plus and minus keys typed on the control zoom the view one step in or out. Errors are
    ''' reported through ErrorsFromGUI rather than thrown.
    ''' </summary>
    Private Sub Map_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Select Case e.KeyChar
                Case "+"c
                    TabbedDiagramView1.ZoomIn()
                Case "-"c
                    TabbedDiagramView1.ZoomOut()
            End Select
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Cancels the menu after a right-button pan, but the code below still adjusts the menu items.
    ''' Reservoir maps hide the edit item and show paste and the add items. The listed network types
    ''' hide them. Any other map type throws, and ErrorsFromGUI reports it.
    ''' </summary>
    Private Sub MapContextMenuStrip_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MapContextMenuStrip.Opening
        Try
            If m_IsPanning Then
                e.Cancel = True
            End If
            ' Reads m_EntityWithMap directly, so this handler assumes an entity is represented.
            If m_EntityWithMap.DiagramMapType = DiagramUtilities.DiagramMapTypes.Reservoirs Then
                Me.EditMapEntityToolStripMenuItem.Visible = False
            Else
                Me.EditMapEntityToolStripMenuItem.Visible = True
                Me.EditMapEntityToolStripMenuItem.Text = $"Edit '{m_EntityWithMap.Name}'"
            End If
            Select Case Me.EntityRepresented.DiagramMapType
                Case DiagramUtilities.DiagramMapTypes.Reservoirs
                    Me.PasteToolStripMenuItem.Visible = True
                    Me.ToolStripSeparator2.Visible = True
                    ' Paste is enabled only when the first clipboard entry is exactly a Reservoir.
                    ' Later entries are not checked.
                    If (fMainForm.EntitiesInClipboard.Count > 0) AndAlso (fMainForm.EntitiesInClipboard.Item(0).GetType Is GetType(Reservoir)) Then
                        Me.PasteToolStripMenuItem.Enabled = True
                    Else
                        Me.PasteToolStripMenuItem.Enabled = False
                    End If
                    Me.AddNewReservoirToolStripMenuItem.Visible = True
                    Me.AddNewInterTankFlowToolStripMenuItem.Visible = True
                Case DiagramUtilities.DiagramMapTypes.ProductionNetwork, DiagramUtilities.DiagramMapTypes.GasInjectionNetwork, DiagramUtilities.DiagramMapTypes.WaterInjectionNetwork, DiagramUtilities.DiagramMapTypes.PipeNetwork, DiagramUtilities.DiagramMapTypes.Towers, DiagramUtilities.DiagramMapTypes.WaterSystem
                    Me.PasteToolStripMenuItem.Visible = False
                    Me.ToolStripSeparator2.Visible = False
                    Me.AddNewReservoirToolStripMenuItem.Visible = False
                    Me.AddNewInterTankFlowToolStripMenuItem.Visible = False
                Case Else
                    Throw New NotImplementedException("Unrecognized map type")
            End Select
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    Private Sub EditMapEntityToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles EditMapEntityToolStripMenuItem.Click
        ShowEditEntityRepresented()
    End Sub
    ''' <summary>
    ''' Opens the editor only when the represented entity is an EntityInModel whose exact type is
    ''' not ReservoirsContainer. Otherwise it does nothing. The edit menu item and double-click both
    ''' use it.
    ''' </summary>
    Private Sub ShowEditEntityRepresented()
        Try
            Dim nonContainerEnetity As EntityInModel = TryCast(EntityRepresented, EntityInModel)
            If nonContainerEnetity IsNot Nothing AndAlso nonContainerEnetity.GetType IsNot GetType(ReservoirsContainer) Then
                fMainForm.GUIEditSpecificEntity(nonContainerEnetity, False)
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    Private Sub AddNewReservoirToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddNewReservoirToolStripMenuItem.Click
        Try
            ' Adds the new entity to m_parentModel through the main form. It appears on the map on
            ' a later refresh.
            fMainForm.GUIAddNewEntity(GetType(Reservoir), m_parentModel, True)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    Private Sub AddNewInterTankFlowToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddNewInterTankFlowToolStripMenuItem.Click
        Try
            fMainForm.GUIAddNewEntity(GetType(InterTankFlow), m_parentModel, True)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    Private Sub ZoomInToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZoomInToolStripMenuItem.Click
        Try
            TabbedDiagramView1.ZoomIn()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    Private Sub ZoomOutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZoomOutToolStripMenuItem.Click
        Try
            TabbedDiagramView1.ZoomOut()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    Private Sub ZoomToFitWindowToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZoomToFitWindowToolStripMenuItem.Click
        Try
            ZoomToFit(False)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' When the page auto-resizes, it is first shrunk or grown to its items with a margin of 20, so
    ''' the fit covers the items and not stale bounds. The result is capped at 100 percent unless
    ''' allowed; for example, a small map that would fit at 240 percent is shown at 100.
    ''' </summary>
    Public Sub ZoomToFit(ByVal IsBiggerThan100Allowed As Boolean)
        If DisplayedMap.AutoResize <> MindFusion.Diagramming.AutoResize.None Then
            DisplayedMap.ResizeToFitItems(20, True)
        End If
        TabbedDiagramView1.ZoomToFit()
        If Not IsBiggerThan100Allowed Then
            If TabbedDiagramView1.ZoomFactor > 100 Then
                TabbedDiagramView1.ZoomFactor = 100
            End If
        End If
    End Sub
    Private Sub ZoomTo100ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZoomTo100ToolStripMenuItem.Click
        Try
            TabbedDiagramView1.ZoomFactor = 100
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Stores the press point in client pixels and clears the panning flag. MouseMove, MouseUp and
    ''' the context menu all read these fields.
    ''' </summary>
    Private Sub DiagramView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TabbedDiagramView1.MouseDown
        Try
            m_MouseDownPt = e.Location
            m_IsPanning = False
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' A right-button drag of more than 5 pixels on either axis counts as panning, and the flag
    ''' stays set until the next mouse down. For example, a press at (100,100) and a move to
    ''' (103,107) gives dy = 7, so panning starts.
    ''' </summary>
    Private Sub DiagramView1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TabbedDiagramView1.MouseMove
        Try
            If Not m_IsPanning Then
                If e.Button = MouseButtons.Right Then
                    Dim dx As Integer = Math.Abs(e.X - m_MouseDownPt.X)
                    Dim dy As Integer = Math.Abs(e.Y - m_MouseDownPt.Y)
                    If (dx > 5) OrElse (dy > 5) Then
                        m_IsPanning = True
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' On a CTRL left-button release, the drag direction decides the action. Up-left by more than 5
    ''' pixels on both axes fits the whole map, capped at 100 percent. Down-right by more than 5
    ''' pixels on both axes zooms to the dragged box. Any other drag does nothing.
    ''' </summary>
    Private Sub DiagramView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TabbedDiagramView1.MouseUp
        Try
            If e.Button = MouseButtons.Left Then
                If My.Computer.Keyboard.CtrlKeyDown Then
                    Dim dx As Integer = e.X - m_MouseDownPt.X
                    Dim dy As Integer = e.Y - m_MouseDownPt.Y
                    ' dx and dy are signed here, unlike in MouseMove. For example, a press at
                    ' (300,200) and a release at (250,120) gives dx = -50 and dy = -80, which
                    ' selects fit-all.
                    If (dx < -5) AndAlso (dy < -5) Then
                        TabbedDiagramView1.ZoomToFit()
                        If TabbedDiagramView1.ZoomFactor > 100 Then
                            TabbedDiagramView1.ZoomFactor = 100
                        End If
                    ElseIf (dx > 5) AndAlso (dy > 5) Then
                        ' Both corners are converted from client pixels to document coordinates,
                        ' because ZoomToRect takes a rectangle in document space.
                        Dim zoomRect As System.Drawing.PointF = TabbedDiagramView1.ClientToDoc(m_MouseDownPt)
                        Dim zoomRect2 As System.Drawing.PointF = TabbedDiagramView1.ClientToDoc(New Point(e.X, e.Y))
                        Dim relativeRectangle As New System.Drawing.RectangleF
                        With relativeRectangle
                            .Location = zoomRect
                            .Height = zoomRect2.Y - zoomRect.Y
                            .Width = zoomRect2.X - zoomRect.X
                        End With
                        TabbedDiagramView1.ZoomToRect(relativeRectangle)
                        ' The selection is cleared after zooming to the box.
                        DisplayedMap.Selection.Clear()
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Zooms about the cursor. The document point under the mouse is recorded, the zoom changes,
    ''' and the view scrolls by however far that point drifted, so it stays under the cursor.
    ''' </summary>
    Private Sub diagramView1_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TabbedDiagramView1.MouseWheel
        Try
            Dim clientMousePos As Point = TabbedDiagramView1.PointToClient(Cursor.Position)
            Dim docMousePos As PointF = TabbedDiagramView1.ClientToDoc(clientMousePos)
            ' A standard wheel notch of 120 changes the zoom factor by 120 / 24 = 5 points, for
            ' example from 100 to 105, and a notch of -120 lowers it by 5.
            TabbedDiagramView1.ZoomFactor += CSng(e.Delta / 24.0F)
            Dim docUnderMouse As PointF = TabbedDiagramView1.ClientToDoc(TabbedDiagramView1.PointToClient(Cursor.Position))
            Dim shiftX As Single = docMousePos.X - docUnderMouse.X
            Dim shiftY As Single = docMousePos.Y - docUnderMouse.Y
            TabbedDiagramView1.ScrollTo(TabbedDiagramView1.ScrollX + shiftX, TabbedDiagramView1.ScrollY + shiftY)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Recursively adds every node reachable by following incoming links back to their origins.
    ''' This selects the whole upstream subtree of topNode.
    ''' </summary>
    Private Sub AddSubNodesToSelection(ByVal topNode As MindFusion.Diagramming.DiagramNode)
        For Each lowerLink As MindFusion.Diagramming.DiagramLink In topNode.IncomingLinks
            If lowerLink.Origin IsNot Nothing Then
                DisplayedMap.Selection.AddItem(lowerLink.Origin)
                AddSubNodesToSelection(lowerLink.Origin)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Holding SHIFT inverts the user's DragAlsoLowerNodes setting for this drag only. When the
    ''' result is on and the node is a NodePictogram, the node's lower nodes are selected, the node
    ''' is made active and the single-node modification is cancelled. Otherwise an undo point is
    ''' created for the node's entity before it changes.
    ''' </summary>
    Private Sub diagram_NodeStartModifying(ByVal sender As Object, ByVal e As MindFusion.Diagramming.NodeValidationEventArgs) Handles SubMaps.NodeStartModifying
        Try
            If My.Computer.Keyboard.ShiftKeyDown Then
                m_DragAlsoLowerNodes = Not MyFutureUserSettings.DragAlsoLowerNodes
            Else
                m_DragAlsoLowerNodes = MyFutureUserSettings.DragAlsoLowerNodes
            End If
            If m_DragAlsoLowerNodes AndAlso TypeOf e.Node Is NodePictogram Then
                m_selectedNodeToDrag = CType(e.Node, NodePictogram)
                AddSubNodesToSelection(m_selectedNodeToDrag)
                DisplayedMap.ActiveItem = m_selectedNodeToDrag
                e.Cancel = True
            Else
                Dim entityGUI As IEntityGUI = TryCast(e.Node, IEntityGUI)
                If entityGUI IsNot Nothing Then
                    ' The entity represented by the pictogram must be an EntityInModel, or this
                    ' cast throws and is reported through ErrorsFromGUI.
                    m_parentModel.CreateUserEditUndoPoint(CType(entityGUI.EntityRepresented, EntityInModel))
                End If
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Collects the model entities behind the selected nodes on the displayed page. When the flag
    ''' is False, only primary-entity pictograms count. Nodes without an IEntityGUI, such as the
    ''' background node, are skipped.
    ''' </summary>
    Public Function GetSelectedEntitiesInModel(Optional ByVal IsNonPrimaryEntityIncluded As Boolean = True) As List(Of EntityInModel)
        Dim entitySet As New List(Of EntityInModel)
        Dim mindFusionNodeUsedAsEntityGUI As IEntityGUI
        'Due to multiple maps there might be more than one node and link selected   
        For Each diagramNode As MindFusion.Diagramming.DiagramNode In DisplayedMap.Selection.Nodes
            mindFusionNodeUsedAsEntityGUI = TryCast(diagramNode, IEntityGUI)
            If mindFusionNodeUsedAsEntityGUI IsNot Nothing Then
                If IsNonPrimaryEntityIncluded OrElse TypeOf mindFusionNodeUsedAsEntityGUI Is PrimaryEntityBasePictogram Then
                    entitySet.Add(CType(mindFusionNodeUsedAsEntityGUI.EntityRepresented, EntityInModel))
                End If
            End If
        Next
        ' Links are not in Selection.Nodes, so an active inter-tank flow link is added on its own
        ' if it is an EntityInModel and not already in the set.
        If TypeOf (DisplayedMap.ActiveItem) Is InterTankFlowDiagram Then
            Dim singleEntityLink As IEntityWithGUI = CType(Me.DisplayedMap.ActiveItem, InterTankFlowDiagram).EntityRepresented
            If TypeOf singleEntityLink Is EntityInModel Then
                Dim entity As EntityInModel = CType(singleEntityLink, EntityInModel)
                If Not entitySet.Contains(entity) Then
                    entitySet.Add(entity)
                End If
            End If
        End If
        Return entitySet
    End Function
    ''' <summary>
    ''' Every selection change records an undo point for all selected entities, labelled with the
    ''' represented entity's name. When a lower-nodes drag is armed, the selection is then reset to
    ''' just the dragged node.
    ''' </summary>
    Private Sub Diagram1_SelectionModified(ByVal sender As Object, ByVal e As MindFusion.Diagramming.SelectionEventArgs) Handles SubMaps.SelectionModified
        Try
            'in case we do drag with "shift" held down 
            m_parentModel.CreateUserEditUndoPoint(GetSelectedEntitiesInModel(True), Me.EntityRepresented.Name & " - selection modified")
            'Mouse down and drag of the first seeelcted node when dragging the lower nodes is enabled automatically create a selection modofied before nodestart modifies is called
            If m_DragAlsoLowerNodes AndAlso m_selectedNodeToDrag IsNot Nothing Then
                'Reset the selection and set is to the main node
                With DisplayedMap
                    .Selection.Clear()
                    .ActiveItem = m_selectedNodeToDrag
                End With
            End If


        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A double-click anywhere on the diagram opens the editor for the represented entity, the same
    ''' as the edit menu item.
    ''' </summary>
    Private Sub Diagram1_DoubleClicked(ByVal sender As Object, ByVal e As MindFusion.Diagramming.DiagramEventArgs) Handles SubMaps.DoubleClicked
        ShowEditEntityRepresented()
    End Sub
#End Region
#End Region

End Class
