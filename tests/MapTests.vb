Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' A model's network map worked as a user works it: its option buttons and the mouse on its view,
''' the ribbon's Map Layout check boxes, and the map items' shape.
''' </summary>
<Collection("GUI")>
Public Class MapTests

    ''' <summary>The left button pressed at From (a point of the page), dragged and let go at [To].</summary>
    Private Shared Sub Drag(Map As EntityMapGUI, From As Drawing.PointF, [To] As Drawing.PointF)
        DragMouse(Map.TabbedDiagramView1, Map.TabbedDiagramView1.DocToClient(From), Map.TabbedDiagramView1.DocToClient([To]))
    End Sub

    <Fact>
    Public Sub LabelIsDrawnThroughTheMapsOptionButtons()
        RunInProgram(
            Sub(Folder)
                Dim M As Model = fMainForm.CreateNewModel("MapLabel")
                Dim Map As EntityMapGUI = MapOf(M)
                ' The label's form opens once the box is drawn: the user names the label and presses OK.
                Map.DrawLabelOption.Checked = True
                AsUser(Sub() Drag(Map, New Drawing.PointF(300, 300), New Drawing.PointF(400, 340)),
                    Sub(f)
                        With CType(f, EditMapLabelOrContainerForm)
                            .LabelTextBox.Text = "Gathering"
                            .ValidateChildren()
                            .OK_Button.PerformClick()
                        End With
                    End Sub)

                Dim Label As MapLabel = M.ActiveNetwork.MapModel.MapLabels.Single
                Assert.Equal("Gathering", Label.Name)
                Dim Drawn = Map.DisplayedMap.Nodes.OfType(Of MapLabelPictogram).Single
                Assert.Same(Label, Drawn.EntityRepresented)
                Assert.Equal(New Drawing.RectangleF(300, 300, 100, 40), Drawn.Bounds)
            End Sub)
    End Sub

    <Fact>
    Public Sub RibbonCheckBoxReachesTheMap()
        RunInProgram(
            Sub(Folder)
                Dim M As Model = fMainForm.CreateNewModel("MapGrid")
                fMainForm.GetModelGUI(M).DisplayMapView(M.ActiveNetwork)
                Dim Map As EntityMapGUI = MapOf(M)
                Assert.False(Map.DisplayedMap.ShowGrid)
                ' The user's click on the box in Map Layout: the check box ticks itself and is clicked.
                Dim Box As CheckBox = CType(fMainForm.ShowGridlinesToolStripCheckBox.Control, CheckBox)
                ClickOn(Box)
                Assert.True(fMainForm.ShowGridlinesToolStripCheckBox.Checked)
                Assert.True(Map.DisplayedMap.ShowGrid)
            End Sub)
    End Sub

    <Fact>
    Public Sub ShapeChangeReachesTheDrawnNode()
        RunInProgram(
            Sub(Folder)
                Dim M As Model = fMainForm.CreateNewModel("MapShape")
                M.ActiveNetwork.ActiveNode = M.ActiveNetwork.HeadNode
                Dim N As Node = CType(fMainForm.GUIAddNewEntity(GetType(Node), M, False), Node)
                Dim Map As EntityMapGUI = MapOf(M)
                Dim Drawn = Map.DisplayedMap.Nodes.OfType(Of NodePictogram).Single(Function(p) p.NodeRepresented Is N)
                Map.DisplayedMap.Selection.Clear()
                Map.DisplayedMap.Selection.AddItem(Drawn)

                ' The map item's menu, Item Shape: the ellipse picked (as its swatch's click picks it), OK.
                AsUser(AddressOf Map.ItemShapeToolStripMenuItem.PerformClick,
                    Sub(f)
                        CType(f, ShapeDialog).SelectedShapeID = "Ellipse"
                        Press(f, "OK")
                    End Sub)
                Assert.Equal("Ellipse", N.PictogramProps.ShapeID)
                Assert.Equal("Ellipse", Drawn.Shape.Id)
            End Sub)
    End Sub

    <Fact>
    Public Sub DraggingALinksEndOntoAnotherNodeReparentsTheNode()
        RunInProgram(
            Sub(Folder)
                ' NodeA and NodeB under the head node; NodeB is drawn above the head node, so its
                ' line to its parent ends on the head node's top edge, inside the head node.
                Dim M As Model = fMainForm.CreateNewModel("MapLink")
                Dim Net As Network = M.ActiveNetwork
                Net.ActiveNode = Net.HeadNode
                Dim A As Node = CType(fMainForm.GUIAddNewEntity(GetType(Node), M, False), Node)
                Net.ActiveNode = Net.HeadNode
                Dim B As Node = CType(fMainForm.GUIAddNewEntity(GetType(Node), M, False), Node)
                Dim Map As EntityMapGUI = MapOf(M)
                Dim Drawn = Function(N As Node) Map.DisplayedMap.Nodes.OfType(Of NodePictogram).Single(Function(p) p.NodeRepresented Is N)
                Drawn(Net.HeadNode).Move(200, 300)
                Drawn(A).Move(400, 300)
                Drawn(B).Move(200, 150)
                Dim Head As Drawing.RectangleF = Drawn(Net.HeadNode).Bounds
                Dim LinkEnd As New Drawing.PointF(Head.X + Head.Width / 2, Head.Top)

                ' A click on the line selects it; its end is then dragged from the head node onto NodeA.
                Drag(Map, New Drawing.PointF(LinkEnd.X, LinkEnd.Y - 40), New Drawing.PointF(LinkEnd.X, LinkEnd.Y - 40))
                Assert.True(Drawn(B).LineToParent.Selected)
                Drag(Map, LinkEnd, Drawn(A).GetCenter)

                Assert.Same(A, B.ParentNode)
                Assert.Same(Drawn(A), Drawn(B).LineToParent.Destination)
            End Sub)
    End Sub

    <Fact>
    Public Sub MapMenuEditsTheNetworkItShows()
        RunInProgram(
            Sub(Folder)
                Dim M As Model = fMainForm.CreateNewModel("MapMenu")
                Dim Map As EntityMapGUI = MapOf(M)
                ' The right click on the map: the menu opens for this network map.
                Map.MapContextMenuStrip.Show(Map.TabbedDiagramView1, New Drawing.Point(5, 5))
                Assert.Equal($"Edit '{M.ActiveNetwork.Name}'", Map.EditMapEntityToolStripMenuItem.Text)
                Assert.False(Map.AddNewReservoirToolStripMenuItem.Available)
                ' The network's form opens: the user renames it and presses OK.
                AsUser(AddressOf Map.EditMapEntityToolStripMenuItem.PerformClick,
                    Sub(f)
                        With CType(f, EditNetworkForm)
                            .NetworkNameTextBox.Text = "Gathering"
                            .ValidateChildren()
                            .OK_Button.PerformClick()
                        End With
                    End Sub)
                Assert.Equal("Gathering", M.ActiveNetwork.Name)
            End Sub)
    End Sub

    <Fact>
    Public Sub HighlightLevelCanBeSetOnlyWhileTheFilterIsUnlocked()
        RunInProgram(
            Sub(Folder)
                Dim M As Model = fMainForm.CreateNewModel("MapHighlight")
                Dim Map As EntityMapGUI = MapOf(M)
                ' Lock Current Filter ticked: the level slider is locked with it; unticked: it moves again.
                ClickOn(Map.LockHighlightCheckBox)
                Assert.True(Map.LockHighlightCheckBox.Checked)
                Assert.False(Map.HighlightLevelTrackBar.Enabled)
                ClickOn(Map.LockHighlightCheckBox)
                Assert.False(Map.LockHighlightCheckBox.Checked)
                Assert.True(Map.HighlightLevelTrackBar.Enabled)
            End Sub)
    End Sub

End Class
