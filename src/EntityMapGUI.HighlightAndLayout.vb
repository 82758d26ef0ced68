' Handles map highlighting, container membership on the sub-map diagram, and editing or layout of
' the selected diagram items. Highlighting works by giving every primary pictogram on DisplayedMap
' an alpha value: highlighted items get full opacity (255) and all others get the faded level from
' the track bar. The option controls, the track bar and selection changes all feed into
' UpdateHighlight, and its helper predicates compare each pictogram's entity with
' ActivePrimaryEntityOnMap. Editing actions first record one user undo point for the affected
' entities and then change their rotation, shape or fill colour. Overlap removal pushes
' neighbouring primary nodes apart on the diagram and then sends their new locations to the
' entities.
Imports System.Windows.Forms
Imports MindFusion.Diagramming.WinForms
Imports MindFusion.Diagramming
Imports MindFusion.Drawing
Imports System.ComponentModel
Imports Syncfusion.Windows.Forms.Spreadsheet
Imports SpreadsheetGear
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices.JavaScript.JSType
Imports System.Diagnostics.Eventing.Reader
Imports System.Runtime.Intrinsics.X86
Imports Syncfusion.Windows.Forms.PivotGrid
Imports Syncfusion.Windows.Forms
Imports System.Runtime.InteropServices.WindowsRuntime
Imports Syncfusion.Windows.Forms.Tools

Partial Public Class EntityMapGUI
    Inherits UserControl


    ''' <summary>
    ''' Runs when a node is dropped into a container on the sub-map. If the entity is not already in
    ''' the container's label, it is moved there, and the container's current bounds and rotation
    ''' are written back to the container's own entity. Events for other node or container types are
    ''' ignored.
    ''' </summary>
    Private Sub SubMaps_ContainerChildAdded(sender As Object, e As ContainerChildEventArgs) Handles SubMaps.ContainerChildAdded
        Try
            Dim subMapContainer As MapContainerPictogram = TryCast(e.Container, MapContainerPictogram)
            Dim subEntityPictogram As IEntityGUI = TryCast(e.Node, IEntityGUI)
            If subMapContainer Is Nothing OrElse subEntityPictogram Is Nothing Then Exit Sub
            Dim selectedContainerOnMap As MapContainerLabel = subMapContainer.MapContainerLabelRepresented
            Dim linkedEntity As IEntityWithGUI = subEntityPictogram.EntityRepresented
            ' The reference check keeps the update from running again when the entity is already
            ' in this container.
            If linkedEntity.ParentContainer IsNot selectedContainerOnMap Then
                linkedEntity.updateContainerFromGUI(selectedContainerOnMap)
                ' The container entity is updated after the child's container changes, so the
                ' model records the diagram container's current bounds and rotation.
                subMapContainer.EntityRepresented.updateBoundsFromGUI(subMapContainer.Bounds, subMapContainer.RotationAngle)
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the entity's container only when the container being left is still the one recorded
    ''' on the entity. A removal that arrives after the entity has already been given a different
    ''' container therefore does not undo that assignment.
    ''' </summary>
    Private Sub SubMaps_ContainerChildRemoved(sender As Object, e As ContainerChildEventArgs) Handles SubMaps.ContainerChildRemoved
        Dim subMapContainer As MapContainerPictogram = TryCast(e.Container, MapContainerPictogram)
        Dim subEntityPictogram As IEntityGUI = TryCast(e.Node, IEntityGUI)
        If subMapContainer Is Nothing OrElse subEntityPictogram Is Nothing Then Exit Sub
        Dim selectedContainerOnMap As MapContainerLabel = subMapContainer.MapContainerLabelRepresented
        Dim linkedEntity As IEntityWithGUI = subEntityPictogram.EntityRepresented
        If linkedEntity.ParentContainer Is selectedContainerOnMap Then
            linkedEntity.updateContainerFromGUI(Nothing)
        End If
    End Sub
    Private Sub SubMaps_SelectionChanged(sender As Object, e As EventArgs) Handles SubMaps.SelectionChanged
        UpdateHighlight()
    End Sub
    ''' <summary>
    ''' Sets the alpha of every primary pictogram on the displayed map. It starts from the faded
    ''' base value and raises it to 255 when the active highlight mode matches the pictogram. The
    ''' radio options are tested in order. If none of them is checked, every pictogram stays at the
    ''' base value.
    ''' </summary>
    Private Sub UpdateHighlight()
        ' While the lock box is checked, the current alphas are kept no matter what changes in
        ' selection or options.
        If LockHighlightCheckBox.Checked OrElse DisplayedMap Is Nothing Then Exit Sub
        Dim primaryEntityPictogram As PrimaryEntityBasePictogram
        Dim baseTransparencyAlphaValue As Integer = m_transparencyAlphaValue
        Dim noTransparencyAlphaValue As Integer = 255
        For Each xDiagramNode As DiagramNode In DisplayedMap.Nodes
            primaryEntityPictogram = TryCast(xDiagramNode, PrimaryEntityBasePictogram)
            If primaryEntityPictogram IsNot Nothing Then
                ' Each pictogram starts at the faded value so that one left over from an earlier
                ' mode is faded again.
                Dim requiredTransparencyAlphaValue As Integer = baseTransparencyAlphaValue
                ' With no highlighting, every pictogram is fully opaque, so the track bar level
                ' has no visible effect.
                If NoHighlightOption.Checked Then
                    requiredTransparencyAlphaValue = noTransparencyAlphaValue
                ElseIf HighlightSelectionOption.Checked Then
                    If primaryEntityPictogram.Selected Then
                        requiredTransparencyAlphaValue = noTransparencyAlphaValue
                    End If
                ElseIf HighlightSameHCFieldOption.Checked Then
                    If IsThisSameHCFieldAsActiveEntity(primaryEntityPictogram) Then
                        requiredTransparencyAlphaValue = noTransparencyAlphaValue
                    End If
                ElseIf HighlightPathOption.Checked Then
                    If IsThisNodeOnActiveEntityFlowPath(primaryEntityPictogram, UpperNodesCheckBox.Checked, IncludeStepParentsCheckBox.Checked, LowerNodesCheckBox.Checked, IncludeStepChildrenCheckBox.Checked) Then
                        requiredTransparencyAlphaValue = noTransparencyAlphaValue
                    End If
                ElseIf HighlightCategorisationOption.Checked AndAlso IsThisSameCategoryAsActiveEntity(primaryEntityPictogram) Then
                    requiredTransparencyAlphaValue = noTransparencyAlphaValue
                End If
                ' Assigned on every pass, even when the value has not changed, so each pictogram
                ' ends up reflecting the current mode.
                primaryEntityPictogram.TransparencyAlphaValue = requiredTransparencyAlphaValue
            End If
        Next
    End Sub
    ''' <summary>
    ''' Compares the category the selected categorisation gives the active entity with the category
    ''' it gives this pictogram's entity. Entities that are not EntityInModelWithForecastProfile
    ''' never match.
    ''' </summary>
    Private Function IsThisSameCategoryAsActiveEntity(xPrimaryEntityPictogram As PrimaryEntityBasePictogram) As Boolean
        If xPrimaryEntityPictogram Is Nothing Then Return False
        Dim potentialCategorisation As Categorisation = TryCast(CategorisationListBox.SelectedItem, Categorisation)
        If potentialCategorisation Is Nothing Then Return False
        Dim activeHighlightElement As EntityInModelWithForecastProfile = TryCast(ActivePrimaryEntityOnMap, EntityInModelWithForecastProfile)
        Dim xEntityInModelWithForecastProfile As EntityInModelWithForecastProfile = TryCast(xPrimaryEntityPictogram.EntityRepresented, EntityInModelWithForecastProfile)
        If activeHighlightElement Is Nothing OrElse xEntityInModelWithForecastProfile Is Nothing Then
            Return False
        ElseIf activeHighlightElement.GetCategory(potentialCategorisation) Is xEntityInModelWithForecastProfile.GetCategory(potentialCategorisation) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Decides whether the pictogram's entity is the active node or lies above or below it in the
    ''' flow. The Include flags choose between the full ancestor or descendant sets (AllUpperNodes
    ''' and AllLowerNodes) and only the direct neighbours. Example: with upper checked, step parents
    ''' unchecked and lower unchecked, only the active node and its direct upper nodes are
    ''' highlighted.
    ''' </summary>
    Private Function IsThisNodeOnActiveEntityFlowPath(xPrimaryEntityPictogram As PrimaryEntityBasePictogram, checkUpperNodes As Boolean, includeStepParents As Boolean, checkLowerNodes As Boolean, includeStepChildNodes As Boolean) As Boolean
        If xPrimaryEntityPictogram Is Nothing Then Return False
        Dim activeHighlightElement As Node = TryCast(ActivePrimaryEntityOnMap, Node)
        Dim xCurrentPrimaryEntityBase As Node = TryCast(xPrimaryEntityPictogram.EntityRepresented, Node)
        If activeHighlightElement Is Nothing OrElse xCurrentPrimaryEntityBase Is Nothing Then
            Return False
        ElseIf activeHighlightElement Is xCurrentPrimaryEntityBase Then
            Return True
        Else
            Dim isOnFlowPath As Boolean = False
            If checkUpperNodes Then
                If includeStepParents Then
                    isOnFlowPath = activeHighlightElement.AllUpperNodes.Contains(xCurrentPrimaryEntityBase)
                Else
                    isOnFlowPath = activeHighlightElement.DirectUpperNodes.Contains(xCurrentPrimaryEntityBase)
                End If
            End If

            ' The lower nodes are searched only when the upper search found no match, because one
            ' match is enough.
            If Not isOnFlowPath Then
                If checkLowerNodes Then
                    If includeStepChildNodes Then
                        isOnFlowPath = activeHighlightElement.AllLowerNodes.Contains(xCurrentPrimaryEntityBase)
                    Else
                        isOnFlowPath = activeHighlightElement.DirectLowerNodes.Contains(xCurrentPrimaryEntityBase)
                    End If
                End If
            End If

            Return isOnFlowPath
        End If
    End Function
    ''' <summary>
    ''' Matches reservoirs that share the active reservoir's HCField reference. Any non-reservoir on
    ''' either side returns False. Two reservoirs whose HCField is Nothing also satisfy the Is test.
    ''' </summary>
    Private Function IsThisSameHCFieldAsActiveEntity(xPrimaryEntityPictogram As PrimaryEntityBasePictogram) As Boolean
        If xPrimaryEntityPictogram Is Nothing Then Return False
        Dim activeHighlightElement As Reservoir = TryCast(ActivePrimaryEntityOnMap, Reservoir)
        Dim xCurrentPrimaryEntityBase As Reservoir = TryCast(xPrimaryEntityPictogram.EntityRepresented, Reservoir)
        If activeHighlightElement Is Nothing OrElse xCurrentPrimaryEntityBase Is Nothing Then
            Return False
        ElseIf activeHighlightElement.HCField Is xCurrentPrimaryEntityBase.HCField Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Rebuilds the categorisation list so it shows only categorisations whose AppliesToType is
    ''' exactly Reservoir on reservoir maps, or exactly Node on other maps. Because the comparison
    ''' is by Type identity, a categorisation declared for a subtype is not listed.
    ''' </summary>
    Private Sub UpdateCategoriesListBox()
        ' A hidden list is not rebuilt. The handler calls this again when the categorisation
        ' option makes the list visible.
        If CategorisationListBox.Visible = False Then Exit Sub
        With CategorisationListBox
            ' The previous selection is captured before Items.Clear and reapplied afterwards, so a
            ' rebuild keeps the user's choice when it is still in the list.
            Dim valueToSelect As Object = .SelectedItem
            Dim flitteredCategorisations As New List(Of Categorisation)
            Dim selectedType As Type
            If EntityRepresented.DiagramMapType = DiagramUtilities.DiagramMapTypes.Reservoirs Then
                selectedType = GetType(Reservoir)
            Else
                selectedType = GetType(Node)
            End If
            For Each xCategorisation As Categorisation In m_parentModel.Categorisations
                If xCategorisation.AppliesToType Is selectedType Then
                    flitteredCategorisations.Add(xCategorisation)
                End If
            Next
            .Items.Clear()
            ' When no categorisation applies, the list is disabled and shows only a text item.
            ' That string is not a Categorisation, so IsThisSameCategoryAsActiveEntity returns
            ' False for every pictogram.
            If flitteredCategorisations.Any Then
                .Enabled = True
                .Items.AddRange(flitteredCategorisations.ToArray)
                .ValueMember = "Name"
                .DisplayMember = "Name"
                .SelectedItem = valueToSelect
            Else
                .Enabled = False
                .Items.Add("No Categorisations apply to " & selectedType.ToString)
                .SelectedItem = Nothing
            End If
        End With
    End Sub
    ''' <summary>
    ''' One handler serves every highlight control. It shows the flow path group or the
    ''' categorisation list only for the option that owns it, then refreshes the highlight.
    ''' </summary>
    Private Sub HighlightOption_CheckedChanged(sender As Object, e As EventArgs) Handles IncludeStepChildrenCheckBox.CheckedChanged, IncludeStepParentsCheckBox.CheckedChanged, UpperNodesCheckBox.CheckedChanged, LowerNodesCheckBox.CheckedChanged, CategorisationListBox.SelectedIndexChanged, HighlightSameHCFieldOption.CheckedChanged, NoHighlightOption.CheckedChanged, HighlightSelectionOption.CheckedChanged, HighlightPathOption.CheckedChanged, HighlightCategorisationOption.CheckedChanged
        Try
            If sender Is HighlightPathOption Then
                FlowPathsGroupBox.Visible = HighlightPathOption.Checked
            End If
            If sender Is HighlightCategorisationOption Then
                CategorisationListBox.Visible = HighlightCategorisationOption.Checked
                If CategorisationListBox.Visible Then UpdateCategoriesListBox()
            End If
            ' A radio button raises CheckedChanged once for the button being unchecked and once
            ' for the one being checked, so only the checked one triggers a refresh. Check boxes
            ' and the list box are not RadioButtons and always refresh.
            Dim butt As RadioButton = TryCast(sender, RadioButton)
            If butt Is Nothing Then
                UpdateHighlight()
            ElseIf butt.Checked Then
                UpdateHighlight()
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Converts the track bar position into the faded alpha used for pictograms that are not
    ''' highlighted, then reapplies the highlight.
    ''' </summary>
    Private Sub HighlightLevelTrackBar_ValueChanged(sender As Object, e As EventArgs) Handles HighlightLevelTrackBar.ValueChanged
        Try
            ' Higher track bar values fade more strongly. For example, a value of 40 gives 255 -
            ' 2.55 × 40 = 153, and a value of 0 leaves the faded alpha at the full 255.
            m_transparencyAlphaValue = 255 - 2.55 * HighlightLevelTrackBar.Value
            UpdateHighlight()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lets callers batch changes without a refresh after each one. Setting it to False always
    ''' calls InitializeOrRefreshMapEntities, even when it was already False.
    ''' </summary>
    Friend Property SuspendRefresh As Boolean
        Get
            Return m_SuspendRefresh
        End Get
        Set
            m_SuspendRefresh = Value
            If Not m_SuspendRefresh Then InitializeOrRefreshMapEntities()
        End Set
    End Property
    ''' <summary>
    ''' Adds the increment to the RotationAngle of each selected entity that implements
    ''' IEntityWithGUI. The undo point is created before any angle changes, and only when something
    ''' is selected. An empty selection does nothing and shows no message.
    ''' </summary>
    Friend Sub RotateSelectedItems(incrementalRotation_degrees As Single)
        Dim selectedEntitiesInModel As List(Of EntityInModel) = GetSelectedEntitiesInModel(True)
        If selectedEntitiesInModel.Count > 0 Then
            m_parentModel.CreateUserEditUndoPoint(selectedEntitiesInModel, EntityRepresented.Name & " - Selection rotated")
            For Each possibleIEntityWithGUI As EntityInModel In selectedEntitiesInModel
                Dim xIEntityWithGUI As IEntityWithGUI = TryCast(possibleIEntityWithGUI, IEntityWithGUI)
                If xIEntityWithGUI IsNot Nothing Then
                    xIEntityWithGUI.RotationAngle += incrementalRotation_degrees
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Sets the pictogram ShapeID on the selected entities that have a primary diagram, recording
    ''' one undo point first. With no selection, the user is told instead of the call doing nothing
    ''' silently.
    ''' </summary>
    Friend Sub ApplyShapeToSelectedItems(newShapeID As String)
        Dim selectedEntitiesInModel As List(Of EntityInModel) = GetSelectedEntitiesInModel(False)
        If selectedEntitiesInModel.Count > 0 Then
            m_parentModel.CreateUserEditUndoPoint(selectedEntitiesInModel, EntityRepresented.Name & " - selection Shape modified")
            For Each possibleIEntityWithGUI As EntityInModel In selectedEntitiesInModel
                Dim xIEntityWithGUI As IEntityWithPrimaryDiagram = TryCast(possibleIEntityWithGUI, IEntityWithPrimaryDiagram)
                If xIEntityWithGUI IsNot Nothing Then
                    xIEntityWithGUI.PictogramProps.ShapeID = newShapeID
                End If
            Next
        Else
            ' Reached when nothing is selected. This also happens after the shape dialog closes
            ' with OK, since the dialog opens even with an empty selection.
            EvvezoTaskDialog.ShowInformationMessage(fMainForm, "No diagram items selected.")
        End If
    End Sub
    Friend Sub ApplyFillColorToSelectedItems(newColor As Color)
        Dim selectedEntitiesInModel As List(Of EntityInModel) = GetSelectedEntitiesInModel(False)
        If selectedEntitiesInModel.Count > 0 Then
            m_parentModel.CreateUserEditUndoPoint(selectedEntitiesInModel, EntityRepresented.Name & " - selection Fill Color modified")
            For Each possibleIEntityWithGUI As EntityInModel In selectedEntitiesInModel
                Dim xIEntityWithPrimaryDiagram As IEntityWithPrimaryDiagram = TryCast(possibleIEntityWithGUI, IEntityWithPrimaryDiagram)
                If xIEntityWithPrimaryDiagram IsNot Nothing Then
                    xIEntityWithPrimaryDiagram.PictogramProps.FillColor = newColor
                End If
            Next
        Else
            EvvezoTaskDialog.ShowInformationMessage(fMainForm, "No diagram items selected.")
        End If
    End Sub
    Private Sub RotateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RotateRightToolStripMenuItem.Click, RotateLeftToolStripMenuItem.Click
        Try
            If sender Is RotateRightToolStripMenuItem Then
                Me.RotateSelectedItems(90)
            Else
                Me.RotateSelectedItems(-90)
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Private Sub ItemShapeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ItemShapeToolStripMenuItem.Click
        Try
            GUIUpdateSelectedItemsShape()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Private Sub FillColorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FillColorToolStripMenuItem.Click
        Try
            GUIUpdateSelectedItemsFillColor()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the shape picker with the first selected item's effective fill colour as a preview
    ''' colour. If the first selected item has no primary diagram, the dialog keeps its own default
    ''' colour. Only OK applies the chosen shape, through ApplyShapeToSelectedItems.
    ''' </summary>
    Public Sub GUIUpdateSelectedItemsShape()
        Dim xPrimaryEntity As IEntityWithPrimaryDiagram = TryCast(GetSelectedEntitiesInModel(False).FirstOrDefault(), IEntityWithPrimaryDiagram)

        Using fDialog As New ShapeDialog()
            If xPrimaryEntity IsNot Nothing Then
                fDialog.ShapeColor = xPrimaryEntity.PictogramProps.GetEffectiveFillColor
            End If
            If fDialog.ShowDialog(fMainForm) = DialogResult.OK Then
                Me.ApplyShapeToSelectedItems(fDialog.SelectedShapeID)
            End If
        End Using
    End Sub
    Public Sub GUIUpdateSelectedItemsFillColor()
        Dim xPrimaryEntity As IEntityWithPrimaryDiagram = TryCast(GetSelectedEntitiesInModel(False).FirstOrDefault(), IEntityWithPrimaryDiagram)

        Using fColorDialog As New EvvezoExtendedColorDialog
            If xPrimaryEntity IsNot Nothing Then
                fColorDialog.SelectedColor = xPrimaryEntity.PictogramProps.GetEffectiveFillColor
            End If
            If fColorDialog.ShowDialog(Me) = DialogResult.OK Then
                Me.ApplyFillColorToSelectedItems(fColorDialog.SelectedColor)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The ruler is bound to TabbedDiagramView1 only while it is visible, and unbound when hidden.
    ''' The getter reports only the ruler's Visible flag.
    ''' </summary>
    Public Property IsRulerVisible As Boolean
        Get
            Return Me.Ruler1.Visible
        End Get
        Set(value As Boolean)
            If value Then
                Me.Ruler1.DiagramView = TabbedDiagramView1
                Me.Ruler1.Visible = True
            Else
                Me.Ruler1.DiagramView = Nothing
                Me.Ruler1.Visible = False
            End If
        End Set
    End Property

    Public Property IsNodeOverlapRestricted As Boolean
        Get
            Return Me.m_IsNodeOverlapRestricted
        End Get
        Set(value As Boolean)
            Me.m_IsNodeOverlapRestricted = value
        End Set
    End Property
    Public Property MinimumNodeSpacing As Single
        Get
            Return Me.m_MinNodeSpacing
        End Get
        Set(value As Single)
            Me.m_MinNodeSpacing = value
        End Set
    End Property
    ''' <summary>
    ''' Collects the PrimaryEntityBasePictogram nodes of DisplayedMap, skipping other node types
    ''' such as the background image or containers of another type. It needs DisplayedMap to be set.
    ''' </summary>
    Private Function GetListOfPrimaryNodes() As List(Of PrimaryEntityBasePictogram)
        Dim allPrimaryNodes As New List(Of PrimaryEntityBasePictogram)
        Dim xPrimaryEntityBasePictogram As PrimaryEntityBasePictogram
        For Each xDiagramNode As DiagramNode In DisplayedMap.Nodes
            xPrimaryEntityBasePictogram = TryCast(xDiagramNode, PrimaryEntityBasePictogram)
            If xPrimaryEntityBasePictogram IsNot Nothing Then
                allPrimaryNodes.Add(xPrimaryEntityBasePictogram)
            End If
        Next
        Return allPrimaryNodes
    End Function
    ''' <summary>
    ''' Runs overlap removal from every primary node under a single undo point covering all of their
    ''' entities. It passes False to RemoveOverlaps so that each node does not add its own undo
    ''' point.
    ''' </summary>
    Friend Sub RemoveAllOverlaps()
        ' The current restriction setting is saved here and restored after the loop, so this
        ' command does not change the user's setting.
        Dim levelIsNodeOverlapRestricted As Boolean = IsNodeOverlapRestricted
        IsNodeOverlapRestricted = True
        Dim allPrimaryNodes As List(Of PrimaryEntityBasePictogram) = GetListOfPrimaryNodes()
        m_parentModel.CreateUserEditUndoPoint(allPrimaryNodes.Select(Function(x) DirectCast(x.PrimaryEntityRepresented, EntityInModel)), EntityRepresented.Name & " - Overlapping diagrams removed")
        For Each xPrimaryEntityBasePictogram As PrimaryEntityBasePictogram In allPrimaryNodes
            Me.RemoveOverlaps(xPrimaryEntityBasePictogram, False)
        Next
        IsNodeOverlapRestricted = levelIsNodeOverlapRestricted
    End Sub
    ''' <summary>
    ''' Breadth-first push-apart. Starting from referenceNode, every primary node closer than
    ''' MinimumNodeSpacing is moved out along the axis where its centre lies furthest from the
    ''' pushing node. It is then queued, so it can push its own neighbours in turn. After the loop,
    ''' one undo point can be recorded, and the new bounds of each moved node are sent to its
    ''' entity.
    ''' </summary>
    Private Sub RemoveOverlaps(referenceNode As DiagramNode, Optional IsUndoRequired As Boolean = True)

        ' The background image covers the map, so using it as the reference would treat every node
        ' as overlapping.
        If referenceNode Is BackgroundImageNode Then Exit Sub

        Dim minDist As Single = Me.MinimumNodeSpacing
        Dim affectedNodes As New List(Of DiagramNode)

        Dim unexploredNodes As Queue(Of DiagramNode) = New Queue(Of DiagramNode)
        unexploredNodes.Enqueue(referenceNode)

        While unexploredNodes.Count > 0

            Dim unexploredNode As DiagramNode = unexploredNodes.Dequeue()
            Dim unexploredCentre As PointF = unexploredNode.GetCenter

            ' FindOverlaps returns only nodes other than the one being explored, so a node never
            ' pushes itself.
            Dim nodes As List(Of DiagramNode) = FindOverlaps(unexploredNode, minDist)
            affectedNodes.AddRange(nodes)

            For Each foundNode As DiagramNode In nodes
                Dim foundNodeCenter As PointF = foundNode.GetCenter
                Dim foundNodeBounds As RectangleF = foundNode.Bounds

                Dim dx As Single = foundNodeCenter.X - unexploredCentre.X
                Dim dy As Single = foundNodeCenter.Y - unexploredCentre.Y

                ' The dominant axis decides the direction of the push. Example: with a centre
                ' offset of dx = 30 and dy = 5, the node moves horizontally. When |dx| equals
                ' |dy|, it moves vertically.
                If Math.Abs(dx) > Math.Abs(dy) Then
                    If dx < 0 Then
                        ' The found node lies to the left, so its right edge is placed minDist to
                        ' the left of the pushing node's left edge.
                        foundNodeBounds.X = unexploredNode.Bounds.Left - foundNodeBounds.Width - minDist
                    Else
                        ' Example: if the pushing node spans X 0 to 100 and minDist is 10, the
                        ' found node's left edge moves to 110. Only X changes, and Y stays where
                        ' it was.
                        foundNodeBounds.X = unexploredNode.Bounds.Right + minDist
                    End If
                Else
                    If dy < 0 Then
                        foundNodeBounds.Y = unexploredNode.Bounds.Top - foundNodeBounds.Height - minDist
                    Else
                        foundNodeBounds.Y = unexploredNode.Bounds.Bottom + minDist
                    End If
                End If

                foundNode.Bounds = foundNodeBounds

                ' The moved node is explored next, so nodes it now overlaps are pushed further out
                ' in a chain.
                unexploredNodes.Enqueue(foundNode)
            Next

        End While

        If affectedNodes.Any Then

            ' A node can be found from several explored nodes, so duplicates are removed before
            ' the undo point is recorded and before locations are sent.
            affectedNodes = affectedNodes.Distinct().ToList()
            If IsUndoRequired Then
                Dim xIEntityGUI As IEntityGUI = TryCast(referenceNode, IEntityGUI)
                Dim highlevelUndoText As String
                If xIEntityGUI IsNot Nothing Then
                    highlevelUndoText = xIEntityGUI.EntityRepresented.Name & " - Overlapping diagrams moved"
                Else
                    highlevelUndoText = "Overlapping diagrams moved"
                End If
                ' Each node's Tag supplies the EntityInModel for the undo point. The undo point is
                ' created before the new locations are sent to the entities in the loop below.
                m_parentModel.CreateUserEditUndoPoint(affectedNodes.Select(Of EntityInModel)(Function(x) x.Tag), highlevelUndoText)
            End If
            For Each finalAffectedNode As DiagramNode In affectedNodes
                SendNewLocationToEntityWithGUI(finalAffectedNode)
            Next

        End If

    End Sub
    ''' <summary>
    ''' Returns the primary pictograms whose bounds intersect the reference bounds grown by minDist
    ''' - 1 on every side.
    ''' </summary>
    Private Function FindOverlaps(referenceNode As DiagramNode, minDist As Single) As List(Of DiagramNode)
        Dim result As New List(Of DiagramNode)

        Dim inflateBounds As RectangleF = referenceNode.Bounds
        ' Growing the bounds by one unit less than minDist means that a node pushed exactly
        ' minDist away is not found again. RectangleF.IntersectsWith uses strict comparisons, so
        ' the 1-unit gap left between the grown edge and the moved node does not count as an
        ' intersection.
        inflateBounds.Inflate(minDist - 1, minDist - 1)

        For Each node As DiagramNode In DisplayedMap.Nodes
            If node IsNot referenceNode AndAlso TypeOf node Is PrimaryEntityBasePictogram AndAlso inflateBounds.IntersectsWith(node.Bounds) Then
                result.Add(node)
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Works out map and background bounds for a map loaded from the older storage format. It fits
    ''' the diagram to its items, saves those bounds in the map model, and aligns the background
    ''' image with the map's top-left corner. At the end it clears the model's old-format flag.
    ''' </summary>
    Public Sub GenerateBoundsForOlderFormats()
        With DisplayedMap

            ' The background is hidden while fitting, so its size does not count towards the
            ' bounds of the items.
            m_BackgroundImageNode.Visible = False
            .AutoResize = AutoResize.RightAndDown
            ' Growth only to the right and down keeps the top-left origin fixed while the diagram
            ' fits its items with a margin of 20.
            .ResizeToFitItems(20, True)
            EntityRepresented.MapModel.UpdateMapBounds(.Bounds)

            ' Growth in all directions is restored once the bounds have been stored.
            .AutoResize = AutoResize.AllDirections

            ' The background image node is only resized, moved and shown again when a background
            ' image exists.
            If m_mapBackgroundImage IsNot Nothing Then
                Me.m_BackgroundImageNode.ResizeToFitImage()
                Me.m_BackgroundImageNode.Move(.Bounds.X, .Bounds.Y)
                Me.m_BackgroundImageNode.Visible = True
                EntityRepresented.MapModel.UpdateBackgroundImageBounds(m_BackgroundImageNode.Bounds, m_BackgroundImageNode.RotationAngle)
            End If
        End With
        EntityRepresented.MapModel.IsLoadedFromOldDBFormat = False
    End Sub

    ''' <summary>
    ''' The first time the control becomes visible, the map is zoomed to fit. The flag then stops
    ''' later visibility changes from resetting the user's zoom.
    ''' </summary>
    Private Sub EntityMapGUI_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If m_IsMapUnshown AndAlso Visible Then
            ZoomToFit(False)
            m_IsMapUnshown = False
        End If
    End Sub


    Private Sub m_parentModel_ActiveScenarioChanged(sender As Object, e As EventArgs) Handles m_parentModel.ActiveScenarioChanged
        Try
            If Not SuspendRefresh Then InitializeOrRefreshMapEntities() ' hopefully this is the only part of the user interface that needs refreshing when scenario change occurs.
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Private Sub LockHighlightCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles LockHighlightCheckBox.CheckedChanged
        Try
            ' The level can be adjusted only while highlighting is unlocked.
            HighlightLevelTrackBar.Enabled = Not LockHighlightCheckBox.Checked
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Widens Panel2 so the quick view tool strip fits, with 70 units of extra room. The width is
    ''' capped so Panel1 keeps its minimum size. Panel2 is only ever grown, never shrunk. Any
    ''' exception is ignored here without being reported.
    ''' </summary>
    Private Sub QuickViewToolStrip_SizeChanged(sender As Object, e As EventArgs) Handles QuickViewToolStrip.SizeChanged
        Try
            ' Example: with a container 800 wide, Panel1MinSize 200 and SplitterWidth 4, the cap
            ' is 800 - 200 - 4 = 596. A tool strip 300 wide gives 370. If Panel2 is 250 wide, the
            ' splitter moves to 800 - 4 - 370 = 426.
            Dim suggestedSplitterPos As Integer = QuickViewToolStrip.Width + 70
            Dim xSplitContainer As EvvezoCollapsibleSplitContainer = SplitContainer1
            Dim xSplitMinWidth As Integer = xSplitContainer.Width - xSplitContainer.Panel1MinSize - xSplitContainer.SplitterWidth
            If suggestedSplitterPos > xSplitMinWidth Then
                suggestedSplitterPos = xSplitMinWidth
            End If
            If xSplitContainer.Panel2.Width < suggestedSplitterPos Then
                Dim newSplitterPos As Integer = xSplitContainer.Width - xSplitContainer.SplitterWidth - suggestedSplitterPos
                ' A collapsed container is expanded briefly so the new splitter distance is
                ' stored, then collapsed again so the user still sees it collapsed.
                If xSplitContainer.IsCollapsed Then
                    xSplitContainer.IsCollapsed = False
                    xSplitContainer.SplitterDistance = newSplitterPos
                    xSplitContainer.IsCollapsed = True
                Else
                    xSplitContainer.SplitterDistance = newSplitterPos
                End If
                xSplitContainer.Panel2MinSize = suggestedSplitterPos
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The lock maps onto the diagram view's behaviour. TransformationLock is used while checked,
    ''' and Idle restores the default interaction when unchecked.
    ''' </summary>
    Private Sub LockPositionsCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles LockPositionsCheckBox.CheckedChanged
        Try
            If LockPositionsCheckBox.Checked Then
                Me.TabbedDiagramView1.Behavior = Behavior.TransformationLock
            Else
                Me.TabbedDiagramView1.Behavior = Behavior.Idle
            End If
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for a PNG file name, then renders either the whole diagram or only the visible viewport
    ''' and saves it. Cancelling the dialog does nothing. Any failure, including a failed save, is
    ''' reported through ErrorsFromGUI.
    ''' </summary>
    Public Sub ExportToImageFile(Optional currentViewOnly As Boolean = False)
        Try
            Using xSaveFileDialog As New SaveFileDialog()
                xSaveFileDialog.Title = "Export Map to Image File"
                xSaveFileDialog.DefaultExt = "png"
                xSaveFileDialog.Filter = "PNG files|*.png"
                xSaveFileDialog.AddExtension = True
                ' .NET Framework's SaveFileDialog always checks that the file can be created (CheckWriteAccess = True of .NET 5+).
                xSaveFileDialog.OverwritePrompt = True
                If xSaveFileDialog.ShowDialog(fMainForm) = DialogResult.OK Then
                    Dim diagramImage As System.Drawing.Image
                    ' The viewport image is rendered at a scale of 100, so the export does not
                    ' follow the view's current zoom level.
                    If currentViewOnly Then
                        diagramImage = MainMap.CreateImage(TabbedDiagramView1.Viewport, 100) ' This at least with default method captures ZoomFactor 100%
                    Else
                        diagramImage = MainMap.CreateImage()
                    End If
                    Try
                        diagramImage.Save(xSaveFileDialog.FileName)
                        EvvezoTaskDialog.ShowInformationMessage(fMainForm,
                                                                 String.Format("'{0}' map successfully exported to '{1}'", EntityRepresented.Name, xSaveFileDialog.FileName))
                    Finally
                        ' The image is released after the success message has been shown, or when saving fails.
                        diagramImage.Dispose()
                    End Try
                End If
            End Using
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex)
        End Try
    End Sub
    Private Sub ExportMapToImageFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportMapToImageFileToolStripMenuItem.Click
        Try
            ExportToImageFile()
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex)
        End Try
    End Sub

    Private Sub ExportCurrentViewToImageFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportCurrentViewToImageFileToolStripMenuItem.Click
        Try
            ExportToImageFile(True)
        Catch ex As Exception
            Utilities.ErrorsFromGUI(True, ex)
        End Try
    End Sub
End Class
