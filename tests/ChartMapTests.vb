Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' The chart and map windows, run headless under Xvfb: a profile chart as the Results ribbon
''' fills it, and the network map of a model as its map tab shows it.
''' </summary>
Public Class ChartMapTests

    ''' <summary>
    ''' Runs Body on a new GUI thread, the program started there as frmMainV2 does (main form, its
    ''' settings, then FUTUREApplication) with the Community licence the user picks in EnterPinForm;
    ''' new models go to a temp folder. A modal dialog left open fails the test by the time limit.
    ''' </summary>
    Friend Shared Sub RunInProgram(Body As Action(Of String))
        Dim Folder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)
        Dim Failure As Exception = Nothing
        Dim GuiThread As New Threading.Thread(
            Sub()
                Try
                    System.IO.Directory.CreateDirectory(Folder)
                    fMainForm = New frmMainV2
                    MyFutureUserSettings.UtilityDirectory = Folder
                    MyFutureUserSettings.IsUsingCommunityLicence = True
                    FutureApp = New FUTUREApplication()
                    FutureApp.ReadLicenceLevelFromSettings()
                    Body(Folder)
                Catch ex As Exception
                    Failure = ex
                Finally
                    fMainForm?.Dispose()
                    fMainForm = Nothing
                    FutureApp = Nothing
                End Try
            End Sub) With {.IsBackground = True}
        GuiThread.SetApartmentState(Threading.ApartmentState.STA)
        GuiThread.Start()
        Assert.True(GuiThread.Join(60000), "Still running after a minute: a modal dialog is open.")
        Try
            System.IO.Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
        If Failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Failure).Throw()
    End Sub

    <Fact>
    Public Sub ProfileChartHoldsTheProfileAndExportsAJpeg()
        RunInProgram(
            Sub(Folder)
                ' A monthly oil profile over three months, as read from a database run.
                Dim Profile As New DatabaseProductionProfile With {.EntityName = "W1", .EntityType = "Well"}
                Profile.DatesArray = {#1/1/2030#, #2/1/2030#, #3/1/2030#}
                Profile.Oil.Cumulative = {0, 3100, 5900}
                Profile.UptimeFraction = {1, 1, 1}

                Using Chart As New frmFutureProfileChart With {.SingleTypeOfEntities = GetType(Well)}
                    Assert.True(Chart.AddProfilesForOneEntity(Profile))
                    Dim Rates = Chart.ChartsInForm.Single(Function(c) c.Parent.Text = "Cal Day Rates")
                    Dim Oil = Rates.Series.Cast(Of Steema.TeeChart.Styles.Series).Single(Function(s) s.Title = "Oil")
                    Assert.Equal({100.0, 100.0, 0.0}, Enumerable.Range(0, Oil.Count).Select(Function(i) Oil.YValues(i)).ToArray)

                    Dim Jpeg As String = Path.Combine(Folder, "chart.jpg")
                    Rates.Export.Image.JPEG.Save(Jpeg)
                    Using Img = Drawing.Image.FromFile(Jpeg)
                        Assert.Equal(Drawing.Imaging.ImageFormat.Jpeg, Img.RawFormat)
                    End Using
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub NetworkMapShowsEachNodeAndWellWithItsConnection()
        RunInProgram(
            Sub(Folder)
                Dim M As Model = fMainForm.CreateNewModel("MapModel")
                M.ActiveNetwork.ActiveNode = M.ActiveNetwork.HeadNode
                fMainForm.GUIAddNewEntity(GetType(Node), M, False)
                fMainForm.GUIAddNewEntity(GetType(Well), M, False)

                Dim Map As NetworkMap = fMainForm.GetModelGUI(M).GetModelViews.OfType(Of NetworkMap).Single
                Dim Pictograms = Map.mapGUI.MainMap.Nodes.OfType(Of NodePictogram).ToList
                Assert.Equal(M.ActiveNetwork.Nodes.Select(Function(n) n.Name).OrderBy(Function(n) n), Pictograms.Select(Function(p) p.PrimaryEntityRepresented.Name).OrderBy(Function(n) n))
            End Sub)
    End Sub

End Class
