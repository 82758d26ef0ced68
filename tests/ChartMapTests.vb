Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' The chart and map windows, run headless under Xvfb: a well's table profile charted from the
''' View Chart of its form, and the network map of a model as its map tab shows it.
''' </summary>
<Collection("GUI")>
Public Class ChartMapTests

    <Fact>
    Public Sub WellFormsViewChartShowsTheTableProfilesRates()
        RunInProgram(
            Sub(Folder)
                ' The well's oil, 3100 stb a month from January to April 2020, in a spectre of its database.
                Dim M As Model = NewModelInNewDatabase(Folder, "Charted")
                HistoricalSpectre(M.Database, ("NewWell_1", 3100))
                Dim Rates As Double() = Nothing
                ' The well's form as a double-click opens it: a table from the spectre, View Chart, Cancel.
                AsUser(Sub() fMainForm.GUIEditEntities(New List(Of EntityInModel) From {M.NodeFoundFromName("NewWell_1", True, True)}, False, False),
                    Sub(f)
                        If TypeOf f Is EditWellForm Then
                            With CType(f, EditWellForm)
                                .wf2_opt_table.PerformClick()
                                .SSTab1.SelectedTab = .TableTabPage
                                .tableRunNameBox.Text = "DB:\History"
                                .viewChartButton.PerformClick()
                                .Cancel_Button.PerformClick()
                            End With
                        Else
                            ' The chart, on screen: its calendar-day oil rates are read and it is closed.
                            Dim RatesChart = CType(f, frmFutureProfileChart).ChartsInForm.Single(Function(c) c.Parent.Text = "Cal Day Rates")
                            Dim Oil = RatesChart.Series.Cast(Of Steema.TeeChart.Styles.Series).Single(Function(s) s.Title = "Oil")
                            Rates = Enumerable.Range(0, Oil.Count).Select(Function(i) Oil.YValues(i)).ToArray
                            f.Close()
                        End If
                    End Sub)
                Assert.Equal({100.0, 3100 / 29, 100.0, 0.0}, Rates)
            End Sub)
    End Sub

    <Fact>
    Public Sub NetworkMapShowsEachNodeLinkedToItsParent()
        RunInProgram(
            Sub(Folder)
                ' The new model's network holds a head node and a well; a node goes under the head
                ' node and another under that one.
                Dim M As Model = fMainForm.CreateNewModel("MapModel")
                Dim Net As Network = M.ActiveNetwork
                Net.ActiveNode = Net.HeadNode
                Net.ActiveNode = CType(fMainForm.GUIAddNewEntity(GetType(Node), M, False), Node)
                fMainForm.GUIAddNewEntity(GetType(Node), M, False)

                Dim Page = MapOf(M).MainMap
                Assert.Equal(3, Net.NonBaseNodes.Count)
                Assert.Equal(Net.NonBaseNodes.Select(Function(n) n.Name).OrderBy(Function(n) n),
                             Page.Nodes.OfType(Of NodePictogram).Select(Function(p) p.PrimaryEntityRepresented.Name).OrderBy(Function(n) n))
                Assert.Equal(Net.NonBaseNodes.Where(Function(n) Not n.IsHeadNode).Select(Function(n) n.Name & ">" & n.ParentNode.Name).OrderBy(Function(n) n),
                             From L In Page.Links Let A = TryCast(L.Origin, NodePictogram), B = TryCast(L.Destination, NodePictogram)
                             Where A IsNot Nothing And B IsNot Nothing Let Pair = A.PrimaryEntityRepresented.Name & ">" & B.PrimaryEntityRepresented.Name Order By Pair Select Pair)
            End Sub)
    End Sub

End Class
