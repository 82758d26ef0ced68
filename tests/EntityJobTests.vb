Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' The entity jobs as a user does them: each kind added as Add New adds it and its edit form's OK
''' pressed, two reservoirs edited in one dialog from their Select form, an empty and a duplicate
''' name refused in an edit form, and a 26th well refused under the Community licence.
''' </summary>
<Collection("GUI")>
Public Class EntityJobTests

    Private Shared Function Box(Form As Form, Name As String) As Control
        Return Form.Controls.Find(Name, True).Single
    End Function

    ''' <summary>
    ''' Each kind added as Add New adds it: its edit form opens, the user names the entity in its
    ''' name box (planned changes and curbs keep theirs) and presses OK; the model then holds it.
    ''' </summary>
    <Theory>
    <InlineData(GetType(Well), "wf1_name")>
    <InlineData(GetType(Node), "pf1_name")>
    <InlineData(GetType(Reservoir), "res_name")>
    <InlineData(GetType(Network), "NetworkNameTextBox")>
    <InlineData(GetType(Connector), "LinkNameTextBox")>
    <InlineData(GetType(Categorisation), "CategorisationNameTextBox")>
    <InlineData(GetType(ActivityGroup), "NameOfChangeBox")>
    <InlineData(GetType(ReportingGroup), "GroupNameTextBox")>
    <InlineData(GetType(HCField), "HCFieldNameTextBox")>
    <InlineData(GetType(InterTankFlow), "FlowNameTextBox")>
    <InlineData(GetType(PlannedChange), Nothing)>
    <InlineData(GetType(Curb), Nothing)>
    <InlineData(GetType(RecurrentPayment), "PaymentNameTextBox")>
    <InlineData(GetType(SpreadsheetCalculation), "CalculationNameTextBox")>
    Public Sub EachKindIsAddedThroughItsEditForm(Kind As Type, NameBox As String)
        RunInProgram(
            Sub(Folder)
                Dim M As Model = fMainForm.CreateNewModel("Entities"), Shown As New List(Of String), Added As EntityInModel = Nothing
                ' An inter-tank flow joins two reservoirs; a link joins a production and an injection network.
                If Kind Is GetType(InterTankFlow) Then fMainForm.GUIAddNewEntity(GetType(Reservoir), M, False)
                If Kind Is GetType(Connector) Then CType(fMainForm.GUIAddNewEntity(GetType(Network), M, False), Network).NetworkType = Network.NetworkTypeList.ftWaterInjection
                AsUser(Sub() Added = fMainForm.GUIAddNewEntity(Kind, M),
                    Sub(f)
                        Shown.Add(f.GetType.Name)
                        If NameBox IsNot Nothing Then TypeIn(Box(f, NameBox), "Added " & Kind.Name)
                        CType(f, EditRunEntityForm).OK_Button.PerformClick()
                    End Sub)
                Assert.Equal(1, Shown.Count)
                Assert.IsType(Kind, Added)
                Assert.Same(Added, M.EntityFoundFromNameAndType(If(NameBox Is Nothing, Added.Name, "Added " & Kind.Name), Kind, False))
            End Sub)
    End Sub

    ''' <summary>
    ''' Edit > Reservoir: both reservoirs chosen in the Select form and Edit pressed; in the one
    ''' edit form the first is renamed, Next pressed, the second renamed, then OK.
    ''' </summary>
    <Fact>
    Public Sub TwoReservoirsAreEditedInOneDialogFromTheSelectForm()
        RunInProgram(
            Sub(Folder)
                Dim M As Model = fMainForm.CreateNewModel("Entities")
                fMainForm.GUIAddNewEntity(GetType(Reservoir), M, False)
                AsUser(AddressOf fMainForm.EditReservoirToolStripMenuItem.PerformClick,
                    Sub(f)
                        If PickedAll(f) Then Return
                        With DirectCast(f, EditReservoirForm)
                            TypeIn(.res_name, "North")
                            .NextEntityButton.PerformClick()
                            TypeIn(.res_name, "South")
                            .OK_Button.PerformClick()
                        End With
                    End Sub)
                Assert.Equal({"North", "South"}, M.Reservoirs.Select(Function(r) r.Name))
            End Sub)
    End Sub

    ''' <summary>
    ''' Edit > Reservoir: Edit pressed with no reservoir chosen, and No to choosing some: the
    ''' Select form closes and no edit form opens.
    ''' </summary>
    <Fact>
    Public Sub EditWithNothingChosenAndNoToChoosingOpensNoEditForm()
        RunInProgram(
            Sub(Folder)
                fMainForm.CreateNewModel("Entities")
                Dim Shown As New List(Of String)
                AsUser(AddressOf fMainForm.EditReservoirToolStripMenuItem.PerformClick,
                    Sub(f)
                        Shown.Add(f.GetType.Name)
                        With DirectCast(f, SelectEntityForm)
                            .EntitiesListBox.ClearSelected()
                            .OKButton.PerformClick()
                        End With
                    End Sub, Expected:={"You have not selected any items. Do you want to select some items for editing?"})
                Assert.Equal({NameOf(SelectReservoirForm)}, Shown)
            End Sub)
    End Sub

    ''' <summary>
    ''' In a new node's edit form an empty name and then the name of the model's well are typed:
    ''' each is refused with its message and the node keeps its name, the well its own.
    ''' </summary>
    <Fact>
    Public Sub EmptyAndDuplicateNamesAreRefused()
        RunInProgram(
            Sub(Folder)
                Dim M As Model = fMainForm.CreateNewModel("Entities"), Kept As New List(Of String)
                Dim NodeName As String = "NewNode_" & (M.ActiveNetwork.Nodes.Count + 1)
                AsUser(Sub() fMainForm.GUIAddNewEntity(GetType(Node), M),
                    Sub(f)
                        With DirectCast(f, EditNodeForm)
                            For Each Typed In {"", "NewWell_1"}
                                TypeIn(.pf1_name, Typed)
                                Kept.Add(.GUIEntities(0).Name)
                            Next
                            .OK_Button.PerformClick()
                        End With
                    End Sub, Expected:={"A name has been set to nothing", "The name 'NewWell_1' is already used by a Well"})
                Assert.Equal({NodeName, NodeName}, Kept)
                Assert.Single(M.ActiveNetwork.Nodes.Cast(Of Node).Where(Function(n) n.Name = "NewWell_1"))
            End Sub)
    End Sub

    ''' <summary>
    ''' A production-injection link given a source node in the injection network, an end node in the
    ''' production network, or its two ends swapped: each is refused and the link keeps both its
    ''' nodes, and each node the link.
    ''' </summary>
    <Fact>
    Public Sub RefusedLinkNodesLeaveTheLinkWithItsNodes()
        RunInProgram(
            Sub(Folder)
                Dim M As Model = fMainForm.CreateNewModel("Entities")
                Dim Production As Network = M.ActiveNetwork
                Dim Injection = CType(fMainForm.GUIAddNewEntity(GetType(Network), M, False), Network)
                Injection.NetworkType = Network.NetworkTypeList.ftWaterInjection
                Dim Link = CType(fMainForm.GUIAddNewEntity(GetType(Connector), M, False), Connector)
                For Each Refused As Action In {Sub() Link.SourceNodeName = Injection.HeadNode.Name, Sub() Link.EndNodeName = Production.HeadNode.Name, AddressOf Link.SwopSourceAndEndNodes}
                    Assert.Throws(Of ApplicationException)(Refused)
                    Assert.Same(Production.HeadNode, Link.SourceNode)
                    Assert.Same(Injection.HeadNode, Link.EndNode)
                    Assert.Equal({Link}, Production.HeadNode.Connectors)
                    Assert.Equal({Link}, Injection.HeadNode.Connectors)
                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' With 25 wells, Add New > Well Element under the Community licence is refused with the
    ''' licence's message: no edit form opens and the model keeps 25 wells.
    ''' </summary>
    <Fact>
    Public Sub TwentySixthWellIsRefusedUnderTheCommunityLicence()
        RunInProgram(
            Sub(Folder)
                Dim M As Model = fMainForm.CreateNewModel("Entities")
                Assert.Equal(FUTUREApplication.LicenceLevels.Community, FutureApp.LicenceLevelHeld)
                For i = 2 To 25
                    fMainForm.GUIAddNewEntity(GetType(Well), M, False)
                Next
                AsUser(AddressOf fMainForm.AddNewWellElementToolStripMenuItem.PerformClick, Expected:={"Unable to create 'NewWell_26', since FUTURES Community Edition is limited to a maximum of 25 Wells."})
                Assert.Equal(25, M.WellElements.Count)
                Assert.DoesNotContain("NewWell_26", M.WellElements.Select(Function(w) w.Name))
            End Sub)
    End Sub

End Class
