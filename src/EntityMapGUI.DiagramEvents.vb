' Handles diagram events for the map control and keeps the model in step with them. Moved or
' resized nodes send their bounds back to the entities they show, and containers pass this on to
' the nodes inside them. Link edits rewire node parentage or reservoir ends, and deletions ask the
' user and the entity first. Clicks and double-clicks set the active primary entity, open editors
' or show a context menu. It also keeps the entity search list and the QuickView toolbar buttons
' in step with their stored views.
Imports System.ComponentModel
Imports MindFusion.Diagramming
Imports MindFusion.Diagramming.WinForms

Partial Public Class EntityMapGUI
    Inherits System.Windows.Forms.UserControl

#Region "Events"
    ''' <summary>
    ''' Runs after the user moves, resizes or rotates a node on the map.
    ''' </summary>
    Private Sub Diagram1_NodeModified(sender As Object, e As MindFusion.Diagramming.NodeEventArgs) _
        Handles SubMaps.NodeModified
        Try
            ' Overlaps are removed before the location is sent, so the entity gets the node's
            ' bounds after any adjustment, not the bounds the user dropped it at.
            If IsNodeOverlapRestricted Then
                RemoveOverlaps(e.Node, True)
            End If
            SendNewLocationToEntityWithGUI(e.Node)
        Catch ex As Exception
            ' The error is reported and not rethrown, so a failure does not escape the diagram's
            ' event call.
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the diagram's current bounds into the map model whenever they change.
    ''' </summary>
    Private Sub Diagram1_BoundsChanged(sender As Object, e As EventArgs) Handles SubMaps.BoundsChanged
        Try
            ' The null-conditional check skips the update when no entity is shown or the entity
            ' has no map model.
            If EntityRepresented?.MapModel IsNot Nothing Then
                EntityRepresented.MapModel.UpdateMapBounds(DisplayedMap.Bounds)
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Pushes a node's bounds and rotation to whatever it represents. Containers then repeat this
    ''' for every node inside them, so nested containers are covered by the recursion.
    ''' </summary>
    Private Sub SendNewLocationToEntityWithGUI(xNode As DiagramNode)
        ' For Map boundaries, sending a new location only works if the parent of the node is in Bounds Mode.
        ' If it is in User Specified Location mode, this will be ignored.
        Dim ncEntity As IEntityGUI
        ncEntity = TryCast(xNode, IEntityGUI)

        ' Entity pictograms update their own entity. The background image node is not an entity
        ' GUI, so it updates the map model directly. Any other node sends nothing.
        If ncEntity IsNot Nothing Then
            ncEntity.EntityRepresented.UpdateBoundsFromGUI(xNode.Bounds, xNode.RotationAngle)
        ElseIf xNode Is BackgroundImageNode Then
            EntityRepresented.MapModel.UpdateBackgroundImageBounds(xNode.Bounds, xNode.RotationAngle)
        End If

        Dim ncContainer As MapContainerPictogram
        ' ncEntity is Nothing for the background image, so TryCast gives Nothing here and no
        ' recursion happens.
        ncContainer = TryCast(ncEntity, MapContainerPictogram)

        If ncContainer IsNot Nothing Then
            For Each ncChildNode In GetContainerChildren(ncContainer)
                SendNewLocationToEntityWithGUI(ncChildNode)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Scans every node in the displayed map and keeps those that IsWithinContainedItems places in
    ''' the container. The result is lazy, so it is worked out while the caller loops over it.
    ''' </summary>
    Private Function GetContainerChildren(parentContainer As MapContainerPictogram) As IEnumerable(Of DiagramNode)
        Return DisplayedMap.Nodes.Where(Function(x) IsWithinContainedItems(parentContainer, x))
    End Function

    ''' <summary>
    ''' Runs before the diagram removes a link. Only links that represent an entity go through the
    ''' confirm-and-delete path; other links are deleted without asking.
    ''' </summary>
    Private Sub SubMaps_LinkDeleting(sender As Object, e As LinkValidationEventArgs) Handles SubMaps.LinkDeleting
        Try
            Dim linkRepresented As IEntityGUI
            linkRepresented = TryCast(e.Link, IEntityGUI)
            If linkRepresented IsNot Nothing Then
                ' Cancelling keeps the link on the diagram when the user declines, the entity
                ' refuses or the model delete fails.
                If Not DeleteGUIandEntity(linkRepresented) Then e.Cancel = True
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the diagram item may be removed. The order is: user confirmation,
    ''' then the entity's own AllowDelete check, then the model delete.
    ''' </summary>
    Private Function DeleteGUIandEntity(entityGUIforDeletion As IEntityGUI) As Boolean
        Dim strCannotDelete As String
        'Request confirmation for delete
        If EvvezoTaskDialog.EvvezoMessageBox.Show("Do you wish to delete '" & entityGUIforDeletion.EntityRepresented.Name & "'?", "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.No Then
            Return False

            'Ask the CurEntity to report if it can be deleted
        ElseIf Not entityGUIforDeletion.AllowDelete(strCannotDelete) Then
            'This should never happen as the GUI does not offer the option to delete contained shapes
            If Len(strCannotDelete) > 0 Then EvvezoTaskDialog.EvvezoMessageBox.Show(strCannotDelete, "Deletion Failed")
            Return False
        Else
            Dim entityInModelToDelete As EntityInModel
            entityInModelToDelete = TryCast(entityGUIforDeletion.EntityRepresented, EntityInModel)
            ' Entities that are not EntityInModel have nothing to remove from the model, so True
            ' lets the diagram delete only the GUI item.
            If entityInModelToDelete Is Nothing Then
                'Delete the Entity - no point in calling DeleteEntity as that just calls DeleteGUIandEntity
                Return True
            Else
                Dim newCursor As Cursor
                Try
                    newCursor = Cursors.WaitCursor
                    SetMicePointers(newCursor)
                    ' The model delete runs first, and the user-action event is raised only after
                    ' it succeeds. If Delete throws, the error is reported and False cancels the
                    ' diagram deletion.
                    entityInModelToDelete.Delete(Nothing)
                    m_parentModel.RaiseUserActionCompletedEvent(Me)
                    Return True
                Catch ex As Exception
                    ErrorsFromGUI(True, ex, "", Nothing)
                    Return False
                Finally
                    ' The Finally block puts back the default pointer whether the delete succeeded
                    ' or failed.
                    newCursor = Cursors.Default
                    SetMicePointers(newCursor)
                End Try

            End If
        End If
    End Function

    ''' <summary>
    ''' A node is a modification label only when its Tag is exactly a String equal to
    ''' "ModificationLabel". Null tags and tags of any other type give False.
    ''' </summary>
    Private Function IsModificationLabel(xNode As DiagramNode) As Boolean

        If xNode.Tag Is Nothing Then
            Return False
        ElseIf xNode.Tag.GetType IsNot GetType(String) Then
            Return False
        ElseIf xNode.Tag.ToString = "ModificationLabel" Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Uses the same test as IsModificationLabel, but matches the tag text "Caption".
    ''' </summary>
    Private Function IsCaptionLabel(xNode As DiagramNode) As Boolean
        If xNode.Tag Is Nothing Then
            Return False
        ElseIf xNode.Tag.GetType IsNot GetType(String) Then
            Return False
        ElseIf xNode.Tag.ToString = "Caption" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reads a connector from a link whose String tag holds lines of text. The first line must be
    ''' "Production-Injection Link", and the second line is the connector name looked up in the
    ''' parent model.
    ''' </summary>
    Private Function TryGetConnectorFromLink(xLink As DiagramLink, ByRef connectorRepresented As Connector) As Boolean
        ' When Tag is Nothing, the null-conditional gives Nothing, the type test fails, and the
        ' method falls through to return False.
        If xLink.Tag?.GetType Is GetType(String) Then
            Dim strLinkData As String()
            strLinkData = CStr(xLink.Tag).Split(Environment.NewLine)
            If strLinkData(0) = "Production-Injection Link" Then
                connectorRepresented = m_parentModel.ConnectorFoundFromName(strLinkData(1), False)
                If connectorRepresented IsNot Nothing Then Return True
            End If
        End If
        ' The ByRef output is cleared on every failure path, so callers never see a half-set
        ' value.
        connectorRepresented = Nothing
        Return False
    End Function

    Private Sub NetworkSubMaps_NodeDoubleClicked(sender As Object, e As NodeEventArgs) Handles SubMaps.NodeDoubleClicked
        Try
            Dim targetEntityGUI As IEntityGUI
            ' Double-clicking a caption label acts as if its group's main item had been
            ' double-clicked.
            If IsCaptionLabel(e.Node) Then
                targetEntityGUI = TryCast(e.Node.MasterGroup.MainItem, IEntityGUI)
            Else
                targetEntityGUI = TryCast(e.Node, IEntityGUI)
            End If
            If targetEntityGUI IsNot Nothing Then
                Dim pictEntity As EntityInModel
                pictEntity = TryCast(targetEntityGUI.EntityRepresented, EntityInModel)
                If pictEntity IsNot Nothing Then
                    ' Only entities in the model open an editor. Other IEntityGUI items are
                    ' skipped, and the ElseIf branches are not tried for them.
                    fMainForm.GUIEditSpecificEntity(pictEntity, False)
                End If
            ElseIf IsModificationLabel(e.Node) Then
                Dim theSiteP As NodePictogram
                theSiteP = TryCast(e.Node.MasterGroup.MainItem, NodePictogram)
                If theSiteP IsNot Nothing Then
                    ShowSelectModification(theSiteP.NodeRepresented)
                End If
            ElseIf e.Node.GetType Is GetType(OffPageNodeConnector) Then
                Dim thepict As OffPageNodeConnector
                thepict = TryCast(e.Node, OffPageNodeConnector)
                If thepict IsNot Nothing Then
                    If thepict.PairedNode IsNot Nothing Then
                        ' Switches the tabbed view to the page holding the paired connector, then
                        ' scrolls it into view. Nothing happens when no pair is set.
                        TabbedDiagramView1.CurrentPage = CType(thepict.PairedNode.Parent, DiagramPage)
                        TabbedDiagramView1.BringIntoView(thepict.PairedNode)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Links that represent an entity open that entity's editor. Plain links whose tag names a
    ''' connector open the connector's editor instead.
    ''' </summary>
    Private Sub NetworkSubMaps_LinkDoubleClicked(sender As Object, e As MindFusion.Diagramming.LinkEventArgs) Handles SubMaps.LinkDoubleClicked
        Dim targetEntityGUI As IEntityGUI
        Dim connectorRepresented As Connector

        Try
            targetEntityGUI = TryCast(e.Link, IEntityGUI)
            If targetEntityGUI IsNot Nothing Then
                Dim pictEntity As EntityInModel
                pictEntity = TryCast(targetEntityGUI.EntityRepresented, EntityInModel)
                If pictEntity IsNot Nothing Then
                    fMainForm.GUIEditSpecificEntity(pictEntity, False)
                End If
            ElseIf TryGetConnectorFromLink(e.Link, connectorRepresented) Then
                fMainForm.GUIEditSpecificEntity(connectorRepresented, False)
            End If

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the node as the active primary entity, then opens a selection form. Planned changes
    ''' take priority over curbs. When the node has neither, only the active entity changes.
    ''' </summary>
    Private Sub ShowSelectModification(selectedNode As Node)
        ActivePrimaryEntityOnMap = selectedNode
        If selectedNode.PlannedChanges.Count > 0 Then
            fMainForm.ShowSelectForm(GetType(PlannedChange), False, Nothing)
        ElseIf selectedNode.Curbs.Count > 0 Then
            fMainForm.ShowSelectForm(GetType(Curb), False, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Marks that a user drag of a link has begun. LinkModified reads this flag and clears it.
    ''' </summary>
    Private Sub SubMaps_LinkStartModifying(sender As Object, e As LinkValidationEventArgs) Handles SubMaps.LinkStartModifying
        m_IsLinkBeingModified = True
    End Sub

    Private Sub NetworkSubMaps_LinkModified(sender As Object, e As LinkEventArgs) Handles SubMaps.LinkModified
        Try
            'Check if this modification has been triggered by being modified
            If m_IsLinkBeingModified Then
                m_IsLinkBeingModified = False
            Else
                Exit Sub
            End If

            If e.Link.GetType Is GetType(InterTankFlowDiagram) Then
                ' Adjustment handle 0 is treated as the origin end. Any other handle is treated as
                ' the destination end.
                UpdateLinkBetweenReservoirs(e.Link, e.AdjustmentHandle = 0)
            End If

            'Ensure that it joins two pictograms
            Dim nodeP As NodePictogram
            nodeP = TryCast(e.Link.Origin, NodePictogram)
            Dim nodeP2 As NodePictogram
            nodeP2 = TryCast(e.Link.Destination, NodePictogram)
            ' Node parentage is updated only when both ends of the link are node pictograms.
            If nodeP IsNot Nothing AndAlso nodeP2 IsNot Nothing Then UpdateLinkBetweenFUTURENode(e.Link, nodeP, nodeP2)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Moves a node's parent or step-parent to the node at the new link end. An undo group is
    ''' submitted before the change so the edit can be undone.
    ''' </summary>
    Private Sub UpdateLinkBetweenFUTURENode(linkToUpdate As DiagramLink, linkOrigin As NodePictogram, newDestination As NodePictogram)
        Dim undoUserEdit As UserEdit = Nothing
        Try
            undoUserEdit = New UserEdit(linkOrigin.NodeRepresented)
            undoUserEdit.Description = "Changing Node parentage for " & linkOrigin.NodeRepresented.Name
            undoUserEdit.SubmitGroupToDbForUndoChanges()

            ' When the new target is already the other relation, the two are swapped instead, so
            ' the same node is not both parent and step-parent. A link that is neither line
            ' changes nothing.
            If linkToUpdate Is linkOrigin.LineToParent Then
                If newDestination.NodeRepresented IsNot linkOrigin.NodeRepresented.StepParentNode Then
                    linkOrigin.NodeRepresented.ParentNode = newDestination.NodeRepresented
                Else
                    linkOrigin.NodeRepresented.SwopParentAndStepParent()
                End If
            ElseIf linkToUpdate Is linkOrigin.LineToStepParent Then
                If newDestination.NodeRepresented IsNot linkOrigin.NodeRepresented.ParentNode Then
                    linkOrigin.NodeRepresented.StepParentNode = newDestination.NodeRepresented
                Else
                    linkOrigin.NodeRepresented.SwopParentAndStepParent()
                End If
            End If
        Catch ex As InvalidParentNodeException
            Try
                ' An invalid parent leaves the model unchanged, so the undo record just submitted
                ' is deleted. A failure while deleting it is ignored so the message can still be
                ' shown.
                If undoUserEdit IsNot Nothing Then undoUserEdit.Delete()
            Catch
                'Do nothing
            End Try
            EvvezoTaskDialog.EvvezoMessageBox.Show(ex.Message, "Invalid Parent Node")
        Catch
            ' Other exceptions go up to the event handler, but only after Finally has run.
            Throw
        Finally
            ' Always redraws the pictogram from the entity, so a rejected drag snaps back to the
            ' model's parentage.
            linkOrigin.RefreshPropertiesFromEntity()
        End Try

    End Sub

    ''' <summary>
    ''' Reassigns the source or end reservoir of the flow that the dragged link represents. Dropping
    ''' one end on the reservoir already at the other end swaps the two instead.
    ''' </summary>
    Private Sub UpdateLinkBetweenReservoirs(linkToUpdate As DiagramLink, sourceModified As Boolean)
        Dim connectorGUI As InterTankFlowDiagram = Nothing
        Try
            connectorGUI = TryCast(linkToUpdate, InterTankFlowDiagram)
            If connectorGUI Is Nothing Then Exit Sub

            Dim reservoirP As ReservoirPictogram
            If sourceModified Then
                ' If the end was dropped on something other than a reservoir pictogram, the flow
                ' is left as it was.
                reservoirP = TryCast(linkToUpdate.Origin, ReservoirPictogram)
                If reservoirP IsNot Nothing Then
                    If reservoirP.ReservoirRepresented IsNot connectorGUI.InterTankFlowRepresented.EndReservoir Then
                        connectorGUI.InterTankFlowRepresented.SourceReservoir = reservoirP.ReservoirRepresented
                    Else
                        connectorGUI.InterTankFlowRepresented.SwopSourceAndEndReservoirs()
                    End If
                End If
            Else
                reservoirP = TryCast(linkToUpdate.Destination, ReservoirPictogram)
                If reservoirP IsNot Nothing Then
                    If reservoirP.ReservoirRepresented IsNot connectorGUI.InterTankFlowRepresented.SourceReservoir Then
                        connectorGUI.InterTankFlowRepresented.EndReservoir = reservoirP.ReservoirRepresented
                    Else
                        connectorGUI.InterTankFlowRepresented.SwopSourceAndEndReservoirs()
                    End If
                End If
            End If
        Catch
            ' On failure the link is redrawn from the flow entity before the exception is
            ' rethrown, so the diagram does not keep showing an end the model rejected.
            If connectorGUI IsNot Nothing Then connectorGUI.RefreshPropertiesFromEntity()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Handles both activation and plain clicks. Caption labels are resolved to their group's main
    ''' item, as on double-click.
    ''' </summary>
    Private Sub NetworkSubMaps_NodeActivatedOrClicked(sender As Object, e As NodeEventArgs) Handles SubMaps.NodeActivated, SubMaps.NodeClicked
        Dim targetEntityGUI As IEntityGUI
        Try
            If IsCaptionLabel(e.Node) Then
                targetEntityGUI = TryCast(e.Node.MasterGroup.MainItem, IEntityGUI)
            Else
                targetEntityGUI = TryCast(e.Node, IEntityGUI)
            End If

            If targetEntityGUI IsNot Nothing Then NodeOrLinkClicked(targetEntityGUI, e.MouseButton)

        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub NetworkSubMaps_LinkActivated(sender As Object, e As LinkEventArgs) Handles SubMaps.LinkActivated, SubMaps.LinkClicked
        Dim targetEntityGUI As IEntityGUI
        Try
            targetEntityGUI = TryCast(e.Link, IEntityGUI)
            If targetEntityGUI IsNot Nothing Then NodeOrLinkClicked(targetEntityGUI, e.MouseButton)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Makes the clicked entity the active primary entity, or shows its details when it has no
    ''' primary diagram. A right click, when not panning, also selects the item and may open the
    ''' context menu.
    ''' </summary>
    Private Sub NodeOrLinkClicked(entityGUIClicked As IEntityGUI, mouseBtn As MindFusion.Diagramming.MouseButton)
        Dim entityInModelGUIS As EntityInModel
        entityInModelGUIS = TryCast(entityGUIClicked.EntityRepresented, EntityInModel)

        If entityInModelGUIS IsNot Nothing Then
            Dim primaryEntityGUI = TryCast(entityInModelGUIS, IEntityWithPrimaryDiagram)
            If primaryEntityGUI IsNot Nothing Then
                ' Assigns only when the entity changes, so clicking the active entity again does
                ' not reset it.
                If ActivePrimaryEntityOnMap IsNot primaryEntityGUI Then
                    ActivePrimaryEntityOnMap = primaryEntityGUI
                End If
            Else
                UpdateDetailsText(TryCast(entityInModelGUIS, IEntityWithGUI))
            End If

            ' No menu appears while panning, so a right-drag pan does not also open the context
            ' menu.
            If mouseBtn = MindFusion.Diagramming.MouseButton.Right AndAlso Not m_IsPanning Then
                ' Select the right-clicked item if it's not already selected. (This will also
                ' unregister any previously selected item.)
                Dim diagramItem As DiagramItem
                diagramItem = TryCast(entityGUIClicked, DiagramItem)
                If diagramItem IsNot Nothing AndAlso Not diagramItem.Selected Then
                    DisplayedMap.Selection.Clear()
                    DisplayedMap.Selection.AddItem(diagramItem)
                End If

                ' Only display context menu for edit-able entities - i.e. not Labels.
                Dim entityInModelType As Type = entityInModelGUIS.GetType
                ' The exact types are compared, so only MapLabel and MapContainerLabel are
                ' excluded from the menu, not their subclasses.
                If entityInModelType <> GetType(MapLabel) AndAlso
                    entityInModelType <> GetType(MapContainerLabel) Then

                    ' The merged context menu belongs to the parent ModelViewControl. If the
                    ' control is hosted elsewhere, no menu is shown.
                    Dim v As ModelViewControl = TryCast(Parent, ModelViewControl)
                    If v IsNot Nothing Then
                        v.MergedContextMenu.Show(Cursor.Position)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub SubMaps_NodeDeselected(sender As Object, e As NodeEventArgs) Handles SubMaps.NodeDeselected
        Try
            Dim pictPrimary As PrimaryEntityBasePictogram = TryCast(e.Node, PrimaryEntityBasePictogram)
            ' The active entity is cleared only when the deselected node is the one showing it, so
            ' deselecting other nodes keeps the current selection.
            If pictPrimary IsNot Nothing AndAlso pictPrimary.EntityRepresented Is ActivePrimaryEntityOnMap Then
                ActivePrimaryEntityOnMap = Nothing
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both fold and unfold. In each case the container pictogram's current Folded state is
    ''' passed to its label entity.
    ''' </summary>
    Private Sub SubMaps_ContainerFoldChanged(sender As Object, e As MindFusion.Diagramming.NodeEventArgs) _
                    Handles SubMaps.ContainerFolded, SubMaps.ContainerUnfolded
        Try
            Dim pict As MapContainerPictogram = TryCast(e.Node, MapContainerPictogram)

            If pict IsNot Nothing Then
                If pict.Folded Then
                    pict.Folded = True
                End If
                pict.MapContainerLabelRepresented.UpdateFoldedFromGUI(pict.Folded)
            End If
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

#End Region

#Region "Search list"
    ''' <summary>
    ''' Removing before adding keeps a single copy of each entity and moves an updated entity to the
    ''' end of the list.
    ''' </summary>
    Private Sub AddOrUpdateEntityToSearchList(entityToAddorUpdate As IEntityWithPrimaryDiagram)
        Dim entityItems As ComboBox.ObjectCollection = SearchEntityComboBox.Items
        If entityItems.Contains(entityToAddorUpdate) Then entityItems.Remove(entityToAddorUpdate)

        entityItems.Add(entityToAddorUpdate)
    End Sub

    Private Sub RemoveEntityFromSearchList(ByVal entityToRemove As IEntityWithPrimaryDiagram)
        Dim entityItems As ComboBox.ObjectCollection = SearchEntityComboBox.Items
        If entityItems.Contains(entityToRemove) Then entityItems.Remove(entityToRemove)
    End Sub


    Private Sub SearchEntityComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SearchEntityComboBox.SelectedIndexChanged
        Try
            ' SelectedIndex -1 means nothing is selected, which happens for typed text or when the
            ' list is cleared.
            If SearchEntityComboBox.SelectedIndex = -1 Then Exit Sub
            Dim primaryEntitySelected As IEntityWithPrimaryDiagram = TryCast(SearchEntityComboBox.SelectedItem, IEntityWithPrimaryDiagram)
            If primaryEntitySelected IsNot Nothing Then ActivePrimaryEntityOnMap = primaryEntitySelected
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try

    End Sub

    Private Sub SearchEntityComboBox_Leave(sender As Object, e As EventArgs) Handles SearchEntityComboBox.Leave
        ' When focus leaves, free text is cleared unless the selection is a model entity, so stale
        ' search text does not stay in the box.
        If SearchEntityComboBox.SelectedItem Is Nothing OrElse Not TypeOf SearchEntityComboBox.SelectedItem Is EntityInModel Then
            SearchEntityComboBox.Text = ""
        End If
    End Sub
#End Region

#Region "QuickView"
    Private Sub AddViewToolStripButton_Click(sender As Object, e As EventArgs) Handles AddViewToolStripButton.Click
        Try
            AddNewQVButton()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the toolbar button, wires its menu events to this control, and inserts it two places
    ''' after the view's index. For example, Index 0 goes to toolbar position 2.
    ''' </summary>
    Private Sub AddNewQVButton(newQuickView As QuickView)
        Dim newButtonQV As New QuickViewGUIButton(newQuickView)

        AddHandler newButtonQV.ButtonClick, AddressOf QVSplitButton_ButtonClick
        AddHandler newButtonQV.ReplaceViewMenuItemClicked, AddressOf ReplaceViewMenuItem_Click
        AddHandler newButtonQV.RenameViewMenuItemClicked, AddressOf RenameViewMenuItem_Click
        AddHandler newButtonQV.DeleteViewMenuItemClicked, AddressOf DeleteViewMenuItem_Click
        AddHandler newButtonQV.MoveUpMenuItemClicked, AddressOf MoveUpQVMenuItem_Click
        AddHandler newButtonQV.MoveDownMenuItemClicked, AddressOf MoveDownQVMenuItem_Click

        QuickViewToolStrip.Items.Insert(newQuickView.Index + 2, newButtonQV)
    End Sub

    ''' <summary>
    ''' Makes a view of the shown entity. If the user gives no name, StoreCurrentView returns False
    ''' and the new view is deleted again.
    ''' </summary>
    Private Sub AddNewQVButton()
        Dim newQuickView As New QuickView(EntityRepresented, "New QuickView")
        If Not StoreCurrentView(newQuickView) Then newQuickView.Delete()
    End Sub

    ''' <summary>
    ''' Finds the button by checking that its Tag is the same QuickView object. Returns Nothing when
    ''' there is no match, including on an empty toolbar.
    ''' </summary>
    Private Function FindQVButton(QVToFind As QuickView) As QuickViewGUIButton
        Dim toolStripQVButton As QuickViewGUIButton
        For Each tSBtn As ToolStripItem In QuickViewToolStrip.Items
            If tSBtn.Tag Is QVToFind Then
                toolStripQVButton = CType(tSBtn, QuickViewGUIButton)
                Exit For
            Else
                toolStripQVButton = Nothing
            End If
        Next
        Return toolStripQVButton
    End Function

    Private Sub RemoveQVButton(removedQuickView As QuickView)
        Dim btnToRemove As QuickViewGUIButton
        btnToRemove = FindQVButton(removedQuickView)
        If btnToRemove IsNot Nothing Then
            ' The stored view is released and every handler is removed before the button is taken
            ' off the toolbar and disposed, mirroring the wiring done in AddNewQVButton.
            With btnToRemove
                .RemoveStoredQV()
                RemoveHandler .ButtonClick, AddressOf QVSplitButton_ButtonClick
                RemoveHandler .ReplaceViewMenuItemClicked, AddressOf ReplaceViewMenuItem_Click
                RemoveHandler .RenameViewMenuItemClicked, AddressOf RenameViewMenuItem_Click
                RemoveHandler .DeleteViewMenuItemClicked, AddressOf DeleteViewMenuItem_Click
                RemoveHandler .MoveUpMenuItemClicked, AddressOf MoveUpQVMenuItem_Click
                RemoveHandler .MoveDownMenuItemClicked, AddressOf MoveDownQVMenuItem_Click
                QuickViewToolStrip.Items.Remove(btnToRemove)
                .Dispose()
            End With
        End If
    End Sub

    Private Sub QVSplitButton_ButtonClick(sender As Object, e As EventArgs)
        Try
            Dim buttonClicked As QuickViewGUIButton
            buttonClicked = TryCast(sender, QuickViewGUIButton)
            ' Zooms the tabbed view to the viewport stored in the clicked button's view.
            If buttonClicked IsNot Nothing Then TabbedDiagramView1.ZoomToRect(buttonClicked.myQuickView.ViewPort)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub ReplaceViewMenuItem_Click(QVtoUpdate As QuickView)
        Try
            StoreCurrentView(QVtoUpdate)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub RenameViewMenuItem_Click(QVtoUpdate As QuickView)
        Try
            PromptForQuickViewName(QVtoUpdate)
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub DeleteViewMenuItem_Click(QVtoUpdate As QuickView)
        Try
            QVtoUpdate.Delete()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub MoveUpQVMenuItem_Click(QVtoUpdate As QuickView)
        Try
            ' Moving a view changes its Index only. Errors are reported without the exception
            ' object.
            QVtoUpdate.Index -= 1
        Catch
            ErrorsFromGUI(True, Nothing, "", Nothing)
        End Try
    End Sub

    Private Sub MoveDownQVMenuItem_Click(QVtoUpdate As QuickView)
        Try
            QVtoUpdate.Index += 1
        Catch
            ErrorsFromGUI(True, Nothing, "", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The viewport is saved only after a name is accepted. Cancelling leaves the view's stored
    ''' area as it was.
    ''' </summary>
    Private Function StoreCurrentView(QVtoStoreTo As QuickView) As Boolean
        If PromptForQuickViewName(QVtoStoreTo) Then
            QVtoStoreTo.ViewPort = TabbedDiagramView1.Viewport
            Return True
        Else
            Return False
        End If
    End Function

    Private Function PromptForQuickViewName(QVtoUpdate As QuickView) As Boolean
        Dim strNewName As String
        ' The prompt starts with the current name. An empty reply, including Cancel, leaves the
        ' name unchanged and returns False.
        strNewName = InputBox("Please enter a name for this view:", "Store Current View", QVtoUpdate.Name)
        If Len(strNewName) > 0 Then
            QVtoUpdate.Name = strNewName
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub TraceNodePathToolStripMenuItem_DropDownOpening(sender As Object, e As EventArgs) Handles TraceNodePathToolStripMenuItem.DropDownOpening
        Try
            ' Labels and the cascading menus are rebuilt each time the drop-down opens, so they
            ' follow the current network and the active node.
            UpdateFlowDirectionLabels()
            PopulatePrimaryCascadingMenu()
        Catch ex As Exception
            ErrorsFromGUI(True, ex, "", Nothing)
        End Try
    End Sub

    Private Sub UpdateFlowDirectionLabels()
        Dim network As Network = TryCast(Me.EntityRepresented, Network)
        If network Is Nothing Then
            Exit Sub
        End If

        Dim strAncestorsText As String
        Dim strDescendantsText As String
        ' In production networks the direction labels are reversed: ancestors are shown as
        ' downstream and descendants as upstream.
        If network.NetworkType = FUTURE.Network.NetworkTypeList.ftProduction Then
            strAncestorsText = "Downstream Nodes"
            strDescendantsText = "Upstream Nodes"
        Else
            strAncestorsText = "Upstream Nodes"
            strDescendantsText = "Downstream Nodes"
        End If
        AncestorsToolStripMenuItem.Text = strAncestorsText
        DescendantsToolStripMenuItem.Text = strDescendantsText
    End Sub

    Private Sub PopulatePrimaryCascadingMenu()

        Dim selectedNode As Node = TryCast(ActivePrimaryEntityOnMap, Node)
        Dim nodeP As NodePictogram = Nothing
        If selectedNode IsNot Nothing Then
            ' Looks up the pictogram for the active node on the displayed map. If the active
            ' entity is not a Node, both menus are disabled.
            nodeP = CType(DisplayedMap.FindNode(selectedNode), NodePictogram)
        End If

        If nodeP IsNot Nothing Then
            'NODE PATH
            If selectedNode.IsHeadNode Then
                DisableMenuItem(AncestorsToolStripMenuItem, "Selected Node is head node")
            Else
                With AncestorsToolStripMenuItem
                    .Enabled = True
                    ' The node is stored in each item's Tag along with its submenu entries.
                    .Tag = selectedNode
                    .ToolTipText = "Click to select Parent Nodes"
                    AddParentsToMenu(selectedNode, AncestorsToolStripMenuItem)
                End With
            End If

            With DescendantsToolStripMenuItem
                .Enabled = True
                .Tag = selectedNode
                AddChildrenToMenu(selectedNode, DescendantsToolStripMenuItem)
            End With
        Else
            'No Entity selected as primary
            DisableMenuItem(AncestorsToolStripMenuItem, "No selected Node")
            DisableMenuItem(DescendantsToolStripMenuItem, "No selected Node")
        End If
    End Sub
#End Region

End Class
