''' <summary>
''' Deleting wells and nodes as a user does: from the approval table's context menu, from the edit
''' form Dialog Edit opens, and with Home > Delete Empty Entities, answering Yes to each question the
''' program asks.
''' </summary>
<Collection("GUI")>
Public Class DeleteEntityTests

    ''' <summary>
    ''' Runs Body in the shared program as a user answering Yes to each question, which must be the
    ''' ones Asked, and OK to each edit form.
    ''' </summary>
    Private Shared Sub RunAnsweringYes(Body As Action, ParamArray Asked As String())
        RunInProgram(Sub() AsUser(Body, Sub(f) CType(f, EditRunEntityForm).OK_Button.PerformClick(), "Yes", Asked))
    End Sub

    ''' <summary>
    ''' Right-clicks the entity's name in the approval table, which opens the table's menu for it
    ''' (and makes a node the network's active node), and presses Delete.
    ''' </summary>
    Private Shared Sub DeleteFromTable(M As Model, Entity As EntityInModel)
        Dim ModelGUI As ModelMainGUIControl = fMainForm.GetModelGUI(M)
        ModelGUI.BaseModelContextMenuStrip.Show(SelectInApprovals(M, Entity), New Drawing.Point(5, 5))
        ModelGUI.DeleteMenuItem.PerformClick()
    End Sub

    ''' <summary>
    ''' Node B under node A, holding node D, step-parent of node C and step-child of the head node,
    ''' and a well under node A (added through its edit form, which keeps the well's charts) are
    ''' deleted from the approval table's context menu. D goes with B; B and the well leave A, C,
    ''' the head node and the network; A's delete prompt counts nothing below it, its edit form
    ''' opens, and the table and the charts refresh without an error.
    ''' </summary>
    <Fact>
    Public Sub DeletedWellAndNodeLeaveTheirParentStepParentAndNetwork()
        RunAnsweringYes(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("DeleteModel")
                Dim Net As Network = M.ActiveNetwork
                Net.ActiveNode = Net.HeadNode
                Dim NodeA = CType(fMainForm.GUIAddNewEntity(GetType(Node), M), Node)
                Net.ActiveNode = NodeA
                Dim NodeB = CType(fMainForm.GUIAddNewEntity(GetType(Node), M), Node)
                Net.ActiveNode = NodeB
                Dim NodeD = CType(fMainForm.GUIAddNewEntity(GetType(Node), M), Node)
                Net.ActiveNode = NodeA
                Dim W = CType(fMainForm.GUIAddNewEntity(GetType(Well), M), Well)
                Net.ActiveNode = Net.HeadNode
                Dim NodeC = CType(fMainForm.GUIAddNewEntity(GetType(Node), M), Node)
                NodeC.StepParentNode = NodeB
                NodeB.StepParentNode = Net.HeadNode

                DeleteFromTable(M, NodeB)
                DeleteFromTable(M, W)

                Assert.True(NodeB.IsDeleted And NodeD.IsDeleted And W.IsDeleted)
                Assert.Empty(NodeA.ChildNodes)
                Assert.Null(NodeC.StepParentNode)
                Assert.Empty(Net.HeadNode.StepChildNodes)
                Assert.Equal({Net.HeadNode.Name, "NewWell_1", NodeA.Name, NodeC.Name}, Net.Nodes.Select(Function(n) n.Name))
                Assert.Equal(0, Utilities.GetSubEntitiesCount(New List(Of EntityInModel) From {NodeA}))
                Assert.Equal(Windows.Forms.DialogResult.OK, fMainForm.GUIEditSpecificEntity(NodeA, False))
                Assert.DoesNotContain(W, CType(fMainForm.GetModelGUI(M).ActiveView, MACTableForm).WellsDGV.Rows.Cast(Of Windows.Forms.DataGridViewRow).Select(Function(r) r.Tag))
            End Sub, "Do you wish to delete 1 Node(s) with 1 sub-node(s) or well(s)?", "Do you wish to delete 1 Well(s)?")
    End Sub

    ''' <summary>
    ''' Dialog Edit > Well Element, both wells picked in the Select form and Edit pressed: the edit
    ''' form's Delete deletes the first well and shows the second, and Delete again deletes the last
    ''' and closes the form with OK.
    ''' </summary>
    <Fact>
    Public Sub DeleteInTheEditFormMovesToTheNextWellAndClosesAfterTheLast()
        RunInProgram(
            Sub(Folder)
                Dim M As Model = fMainForm.CreateNewModel("DialogModel")
                fMainForm.GUIAddNewEntity(GetType(Well), M, False)
                AsUser(AddressOf fMainForm.EditWellElementToolStripMenuItem.PerformClick,
                    Sub(f)
                        If PickedAll(f) Then Return
                        With CType(f, EditWellForm)
                            .DeleteButton.PerformClick()
                            Assert.True(.Visible)
                            Assert.Equal("NewWell_2", .GUIEntities.Single.Name)
                            .DeleteButton.PerformClick()
                            Assert.Equal(Windows.Forms.DialogResult.OK, .DialogResult)
                        End With
                    End Sub, "Yes", {"Do you wish to delete 'NewWell_1'?", "Do you wish to delete 'NewWell_2'?"})
                Assert.Equal({"Head Node"}, M.ActiveNetwork.Nodes.Select(Function(n) n.Name))
            End Sub)
    End Sub

    ''' <summary>
    ''' Delete Empty Entities on a model with an empty reservoir and an empty node holding another:
    ''' the reservoir goes, then both nodes, over passes that each read the network again.
    ''' </summary>
    <Fact>
    Public Sub DeleteEmptyEntitiesDeletesTheEmptyReservoirAndNodes()
        RunAnsweringYes(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("EmptyModel")
                Dim Net As Network = M.ActiveNetwork
                fMainForm.GUIAddNewEntity(GetType(Reservoir), M)
                Net.ActiveNode = Net.HeadNode
                Dim Empty = CType(fMainForm.GUIAddNewEntity(GetType(Node), M), Node)
                Net.ActiveNode = Empty
                fMainForm.GUIAddNewEntity(GetType(Node), M)

                fMainForm.DeleteEmptyEntitiesToolStripButton.PerformClick()

                Assert.Equal({"Reservoir 1"}, M.Reservoirs.Select(Function(r) r.Name))
                Assert.Equal({Net.HeadNode.Name, "NewWell_1"}, Net.Nodes.Select(Function(n) n.Name))
                Assert.Equal({"NewWell_1"}, Net.HeadNode.ChildNodes.Select(Function(n) n.Name))
                Assert.True(Empty.IsDeleted)
            End Sub, "There are 1 Reservoirs with no WellSegments. Do you wish to delete them all?", "There are at least 2 Nodes with no lower WellSegments. Do you wish to delete them all?")
    End Sub

    ''' <summary>
    ''' A production-injection link from node A to the head node of a water injection network, and a
    ''' planned change on A, go with node A when A is deleted from the approval table, and the link
    ''' leaves that head node; Undo brings A back with its planned change.
    ''' </summary>
    <Fact>
    Public Sub DeletedNodeTakesItsLinkWithIt()
        RunAnsweringYes(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("LinkModel")
                Dim Production As Network = M.ActiveNetwork
                Dim NodeA = CType(fMainForm.GUIAddNewEntity(GetType(Node), M), Node)
                Dim Injection = CType(fMainForm.GUIAddNewEntity(GetType(Network), M, False), Network)
                Injection.NetworkType = Network.NetworkTypeList.ftWaterInjection
                M.ActiveNetwork = Production
                Production.ActiveNode = NodeA
                Dim Link = CType(fMainForm.GUIAddNewEntity(GetType(Connector), M), Connector)
                Dim Change = fMainForm.GUIAddNewEntity(GetType(PlannedChange), M)

                DeleteFromTable(M, NodeA)

                Assert.True(Link.IsDeleted And Change.IsDeleted)
                Assert.Empty(M.Connectors)
                Assert.Empty(M.PlannedChanges)
                Assert.Empty(Injection.HeadNode.Connectors)
                fMainForm.UndoToolStripButton.PerformClick()
                Assert.Equal({Change.Name}, M.NodeFoundFromName(NodeA.Name, False).PlannedChanges.Select(Function(c) c.Name))
            End Sub, "Do you wish to delete 1 Node(s)?")
    End Sub

    ''' <summary>
    ''' Node B under node A are deleted from the approval table, B first (which leaves the map no
    ''' active node to clear), then A, then a well (which makes it the network's active well).
    ''' Add New > Planned Change then modifies the head node, and Add New > Well Element and Add
    ''' New > Node open their edit forms and add both under the head node.
    ''' </summary>
    <Fact>
    Public Sub AddNewAfterDeletingTheActiveNodeAddsUnderTheHeadNode()
        RunAnsweringYes(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("ActiveModel")
                Dim Net As Network = M.ActiveNetwork
                Dim NodeA = CType(fMainForm.GUIAddNewEntity(GetType(Node), M), Node)
                Net.ActiveNode = NodeA
                Dim NodeB = CType(fMainForm.GUIAddNewEntity(GetType(Node), M), Node)
                DeleteFromTable(M, NodeB)
                DeleteFromTable(M, NodeA)
                DeleteFromTable(M, CType(fMainForm.GUIAddNewEntity(GetType(Well), M), Well))

                fMainForm.AddNewPlannedChangeToolStripMenuItem.PerformClick()
                fMainForm.AddNewWellElementToolStripMenuItem.PerformClick()
                fMainForm.AddNewNodeToolStripMenuItem.PerformClick()

                Assert.Equal({"Head Node", "Head Node"}, Net.Nodes.Skip(2).Select(Function(n) n.ParentNode.Name))
                Assert.Equal("Head Node", CType(M.PlannedChanges.Single, PlannedChange).EntityForModification.Name)
            End Sub, "Do you wish to delete 1 Node(s)?", "Do you wish to delete 1 Node(s)?", "Do you wish to delete 1 Well(s)?")
    End Sub

End Class
