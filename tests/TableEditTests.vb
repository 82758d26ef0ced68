''' <summary>
''' The Table Edit jobs as the ribbon runs them (frmMainV2.GUIEditEntities with the table view):
''' the table opens modally, a user types into it and presses OK.
''' </summary>
Public Class TableEditTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder, named by a new GUID under the temp path, so no two
    ''' tests share files; Dispose hands the same folder to CloseWhatWasOpened.
    ''' </summary>
    Private ReadOnly m_Folder As String = IO.Path.Combine(IO.Path.GetTempPath, Guid.NewGuid.ToString)

    ''' <summary>
    ''' xUnit builds a new instance for each fact, so each test gets a fresh folder and a started
    ''' program before its body runs.
    ''' </summary>
    Public Sub New()
        IO.Directory.CreateDirectory(m_Folder)
        TestProgram.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TestProgram.CloseWhatWasOpened(m_Folder)
    End Sub

    <Fact>
    Public Sub AValueTypedInTheWellsTableIsKeptAfterOK()
        TestProgram.Run(
            Sub()
                Dim M = fMainForm.CreateNewModel("Wells table")
                Dim Well1 As Well = M.NodeFoundFromName("NewWell_1", True, True)
                ' The second well comes from GUIAddNewEntity with False, which adds it to the
                ' model without user interaction, next to the NewWell_1 that the new model already
                ' holds.
                Dim Well2 = DirectCast(fMainForm.GUIAddNewEntity(GetType(Well), M, False), Well)
                Dim Names As New List(Of String)
                ' The list passes Well2 before Well1, yet the names are expected back as Well1,
                ' Well2, so the table orders its rows itself and not by the list given.
                Dim Result = EditInTable(Of TableEditWellSegmentForm)(New List(Of EntityInModel) From {Well2, Well1},
                    Sub(Table)
                        For Each Row As Windows.Forms.DataGridViewRow In Table.DGVEditTable.Rows
                            Names.Add(CStr(Row.Cells("Well Name").Value))
                        Next
                        ' The row is found by Well2's index in the names just read, because the
                        ' rows' order is not the list's; "0.9" goes into its Well Uptime cell.
                        TypeIn(Table.DGVEditTable.Rows(Names.IndexOf(Well2.Name)).Cells("Well Uptime"), "0.9")
                        Table.btnOK.PerformClick()
                    End Sub)

                Assert.Equal(Windows.Forms.DialogResult.OK, Result)
                Assert.Equal({Well1.Name, Well2.Name}, Names)
                Assert.Equal(0.9, DirectCast(Well2(M.ActiveScenario), WellProperties).UptimeFactor)
                ' Well1 keeps an uptime of 1.0, so only the edited row is written back on OK.
                Assert.Equal(1.0, DirectCast(Well1(M.ActiveScenario), WellProperties).UptimeFactor)
            End Sub)
    End Sub

    <Fact>
    Public Sub TheNodesTableShowsEachNodeAndOKWithNoChangeChangesNothing()
        TestProgram.Run(
            Sub()
                Dim M = fMainForm.CreateNewModel("Nodes table")
                Dim Head As Node = M.ActiveNetwork.HeadNode
                Dim Manifold = DirectCast(fMainForm.GUIAddNewEntity(GetType(Node), M, False), Node)
                Dim ManifoldProps = DirectCast(Manifold(M.ActiveScenario), NodeProperties)
                ' A constraint as the node form takes it: 5000 stb/day of oil.
                ManifoldProps.OilConstraint = 5000
                ' The cells are read as strings while the modal table is still open, because
                ' pressing OK closes it.
                Dim Shown As New Dictionary(Of String, String)
                Dim Result = EditInTable(Of TableEditNodeForm)(New List(Of EntityInModel) From {Head, Manifold},
                    Sub(Table)
                        Dim Row = Table.DGVEditTable.Rows.Cast(Of Windows.Forms.DataGridViewRow).Single(Function(r) CStr(r.Cells("Node Name").Value) = Manifold.Name)
                        For Each Column In {"Parent Node", "Enabled", "Oil Rate Constraint", "Type of Rate Constraint", "Pressure Calculation"}
                            Shown(Column) = CStr(Row.Cells(Column).Value)
                        Next
                        Table.btnOK.PerformClick()
                    End Sub)

                ' Each shown value matches the model, and after an OK with nothing typed, the
                ' parent, both states and the 5000 constraint are unchanged.
                Assert.Equal(Windows.Forms.DialogResult.OK, Result)
                Assert.Equal("Head Node", Shown("Parent Node"))
                Assert.Equal("True", Shown("Enabled"))
                Assert.Equal("5000", Shown("Oil Rate Constraint"))
                Assert.Equal("Maximum", Shown("Type of Rate Constraint"))
                Assert.Equal("None", Shown("Pressure Calculation"))
                Assert.Same(Head, Manifold.ParentNode)
                Assert.Equal(NodeStates.Enabled, DirectCast(Head(M.ActiveScenario), NodeProperties).Status)
                Assert.Equal(NodeStates.Enabled, ManifoldProps.Status)
                Assert.Equal(5000.0, ManifoldProps.OilConstraint)
            End Sub)
    End Sub

    <Fact>
    Public Sub AMultiplierTypedAsAWordInThePlannedChangesTableKeepsItsValue()
        TestProgram.Run(
            Sub()
                Dim M = fMainForm.CreateNewModel("Planned changes table")
                Dim Well1 As Well = M.NodeFoundFromName("NewWell_1", True, True)
                Dim Change As New PlannedChange(M, "Workover") With {.EntityForModification = Well1}
                Dim ChangeProps = CType(Change(M.ActiveScenario), PlannedChangeProperties)
                ' The multipliers are set to 2 and 3 before the table opens, so the values it
                ' keeps can be told apart.
                ChangeProps.ReservesMultiplier = 2
                ChangeProps.ValueMultiplier = 3
                Dim Result = EditInTable(Of TableEditPlannedChangeForm)(New List(Of EntityInModel) From {Change},
                    Sub(Table)
                        Dim Row = Table.DGVEditTable.Rows.Cast(Of Windows.Forms.DataGridViewRow).Single(Function(r) CStr(r.Cells("Name").Value) = Change.Name)
                        ' The word "none" is typed where a number belongs, in both multiplier
                        ' cells; the asserts expect 2 and 3 afterwards, so a non-numeric entry
                        ' leaves the stored value as it was.
                        TypeIn(Row.Cells("ReservesMultiplier"), "none")
                        TypeIn(Row.Cells("ValueMultiplier"), "none")
                        Table.btnOK.PerformClick()
                    End Sub)

                Assert.Equal(Windows.Forms.DialogResult.OK, Result)
                Assert.Equal(2.0, ChangeProps.ReservesMultiplier)
                Assert.Equal(3.0, ChangeProps.ValueMultiplier)
            End Sub)
    End Sub

End Class
