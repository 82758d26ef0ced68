Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' The chart and map windows, run headless under Xvfb: a profile chart filled as the Results
''' ribbon fills it and shown as the well and table forms show it (the docked way needs the main
''' form on screen), and the network map of a model as its map tab shows it.
''' </summary>
<Collection("GUI")>
Public Class ChartMapTests

    <Fact>
    Public Sub ProfileChartHoldsTheProfileAndExportsAJpeg()
        RunInProgram(
            Sub(Folder)
                ' A monthly oil profile over three months, as read from a database run.
                Dim Profile As New DatabaseProductionProfile With {.EntityName = "W1", .EntityType = "Well", .ParentRun = New DatabaseRun(FutureApp.DBForNewRuns, "History")}
                Profile.DatesArray = {#1/1/2030#, #2/1/2030#, #3/1/2030#}
                Profile.Oil.Cumulative = {0, 3100, 5900}

                Dim Jpeg As String = Path.Combine(Folder, "chart.jpg")
                Dim Rates As Double() = Nothing, Problem As Exception = Nothing
                Using Chart As New frmFutureProfileChart With {.SingleTypeOfEntities = GetType(Well)}
                    Assert.True(Chart.AddProfilesForOneEntity(Profile))
                    ' Once on screen, the chart's values are read and it is exported and closed.
                    AddHandler Chart.Shown,
                        Sub()
                            Try
                                Dim RatesChart = Chart.ChartsInForm.Single(Function(c) c.Parent.Text = "Cal Day Rates")
                                Dim Oil = RatesChart.Series.Cast(Of Steema.TeeChart.Styles.Series).Single(Function(s) s.Title = "Oil")
                                Rates = Enumerable.Range(0, Oil.Count).Select(Function(i) Oil.YValues(i)).ToArray
                                RatesChart.Export.Image.JPEG.Save(Jpeg)
                            Catch ex As Exception
                                Problem = ex
                            Finally
                                Chart.Close()
                            End Try
                        End Sub
                    Chart.ShowAsModalDialog(fMainForm)
                End Using
                If Problem IsNot Nothing Then Throw Problem
                Assert.Equal({100.0, 100.0, 0.0}, Rates)
                Using Img = Drawing.Image.FromFile(Jpeg)
                    Assert.Equal(Drawing.Imaging.ImageFormat.Jpeg, Img.RawFormat)
                End Using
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
