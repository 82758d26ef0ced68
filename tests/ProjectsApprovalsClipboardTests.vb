Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' The Projects and Assign to Project forms, the approvals table's menu and the ribbon's clipboard
''' items, each as the user presses them.
''' </summary>
Public Class ProjectsApprovalsClipboardTests
    Implements IDisposable

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)

    Public Sub New()
        IO.Directory.CreateDirectory(Folder)
        TestProgram.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TestProgram.CloseWhatWasOpened(Folder)
    End Sub

    <Fact>
    Public Sub ProjectsAddedAndAssignedAreSavedOnCloseAndReadOnReopen()
        TestProgram.Run(
            Sub()
                Dim M As Model = NewModelInNewDatabase(Folder, "Projects")
                Assert.True(M.FileSaveFromGUI(False, False))

                AsUser(AddressOf fMainForm.ProjectsToolStripButton.PerformClick,
                    Sub(f)
                        With CType(f, EditProjectsListForm)
                            For Each Name In {"Infill", "Gas lift"}
                                .NameTextBox.Text = Name
                                .AddButton.PerformClick()
                            Next
                            .Close_Button.PerformClick()
                        End With
                    End Sub)
                M = CloseSavingAndReopen(M)
                Assert.Equal({"Infill", "Gas lift"}, M.Projects.Select(Function(p) p.Name))

                AsUser(AddressOf fMainForm.AssignToProjectToolStripButton.PerformClick,
                    Sub(f)
                        With CType(f, AssignWellsAndModsToProjectsForm)
                            .AssignmentsGrid.Rows(0).Cells(.ProjectColumn.Index).Value = "Gas lift"
                            .OK_Button.PerformClick()
                        End With
                    End Sub)
                Assert.Equal("Gas lift", fMainForm.GetModelGUI(M).GetModelViews.OfType(Of MACTableForm).Single.WellsDGV.Rows(0).Cells("Project").Value)
                M = CloseSavingAndReopen(M)
                Assert.Equal("Gas lift", M.WellElements.First.Project.Name)
            End Sub)
    End Sub

    <Fact>
    Public Sub ApprovalStateSetFromTheTableMenuChangesTheWellAndOnlyItsRowColour()
        TestProgram.Run(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("Approvals")
                M.ActiveNetwork.ActiveNode = M.ActiveNetwork.HeadNode
                fMainForm.GUIAddNewEntity(GetType(Well), M, False)
                ' As the well's edit form does on OK.
                M.RaiseUserActionCompletedEvent(Nothing)
                Dim GUI As ModelMainGUIControl = fMainForm.GetModelGUI(M)
                Dim Grid As EvvezoDataGridView = GUI.GetModelViews.OfType(Of MACTableForm).Single.WellsDGV
                Assert.Equal(2, Grid.RowCount)

                ' The model's window, floated on screen, where the first well is right-clicked:
                ' the grid's menu offers the table's approval items, and Set to Submitted is pressed.
                AsUser(AddressOf GUI.DisplayDockedFormAsModalFloat,
                    Sub(f)
                        GUI.BaseModelContextMenuStrip.Show(SelectInApprovals(M, Grid.Rows(0).Tag), New Drawing.Point(5, 5))
                        GUI.BaseModelContextMenuStrip.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = "Set to Submitted").PerformClick()
                        GUI.BaseModelContextMenuStrip.Close()
                        Assert.Equal(EntityInModel.ApprovalStates.Submitted, CType(Grid.Rows(0).Tag, Well).ApprovalStatus)
                        Assert.Equal(EntityInModel.ApprovalStates.Working, CType(Grid.Rows(1).Tag, Well).ApprovalStatus)
                        Assert.Equal({EntityInModel.ApprovalColors.Submitted, EntityInModel.ApprovalColors.Working}, {Grid.Rows(0).DefaultCellStyle.BackColor, Grid.Rows(1).DefaultCellStyle.BackColor})
                        GUI.DialogResult = DialogResult.OK
                    End Sub)
                ' Closed, the float goes back to the models' dock as a child, and the model stays open.
                Assert.Equal("False|False|True", $"{GUI.IsDisposed}|{GUI.TopLevel}|{fMainForm.ModelsDockPage.GetDockedControls.Contains(GUI)}")
                Assert.Contains(M, FutureApp.Models)
            End Sub)
    End Sub

    <Fact>
    Public Sub RibbonCopyAndPasteTakeANodeWithItsWellIntoASecondModel()
        TestProgram.Run(
            Sub()
                Dim Source As Model = fMainForm.CreateNewModel("Source")
                Source.ActiveNetwork.ActiveNode = Source.ActiveNetwork.HeadNode
                Dim Manifold As Node = fMainForm.GUIAddNewEntity(GetType(Node), Source, False)
                Manifold.Name = "Manifold"
                Source.ActiveNetwork.ActiveNode = Manifold
                Dim Producer As Well = fMainForm.GUIAddNewEntity(GetType(Well), Source, False)
                Producer.Name = "Producer"
                ' As their edit forms do on OK.
                Source.RaiseUserActionCompletedEvent(Nothing)
                Dim Target As Model = fMainForm.CreateNewModel("Target")
                Assert.False(Target.ChangesMadeButNotSaved)

                ' In the source's approvals table the node is selected and the ribbon's Copy pressed.
                SelectInApprovals(Source, Manifold)
                fMainForm.CopyToolStripMenuItem.PerformClick()
                ' In the target's, the head node is selected and the ribbon's Paste pressed.
                SelectInApprovals(Target, Target.ActiveNetwork.HeadNode)
                fMainForm.PasteToolStripMenuItem.PerformClick()

                Dim Pasted As Node = Target.NodeFoundFromName("Manifold", False, False)
                Assert.NotNull(Pasted)
                Assert.Same(Target.ActiveNetwork.HeadNode, Pasted.ParentNode)
                Assert.Equal("Manifold", Target.WellElements.Single(Function(w) w.Name = "Producer").ParentNode.Name)
                ' Pasted into, the model asks to be saved when it is closed.
                Assert.True(Target.ChangesMadeButNotSaved)
            End Sub)
    End Sub

End Class
