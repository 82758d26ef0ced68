Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' The Results jobs on a calculated model of two wells and a planned change: a second chart
''' opened in the Charts tab, the session log, the reserves difference of two runs and the
''' impact-of-activities report.
''' </summary>
Public Class ResultsTests
    Implements IDisposable

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)

    Public Sub New()
        IO.Directory.CreateDirectory(Folder)
        TestProgram.Run(Sub() NewDatabase(Folder, "Results"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TestProgram.CloseWhatWasOpened(Folder)
    End Sub

    ''' <summary>
    ''' The two-well model, whose head node's uptime a planned change sets to Uptime from 2031,
    ''' saved in the test's .ftrs and calculated over three years.
    ''' </summary>
    Private Function CalculatedModel(Name As String, Uptime As Double) As Model
        Dim M As Model = TwoWellModel()
        M.Name = Name
        ' As EditModificationForm's grid sets them.
        Dim Change As New PlannedChange(M, "Facilities mod 1") With {.EntityForModification = M.ActiveNetwork.HeadNode}
        With CType(Change(M.ActiveScenario), PlannedChangeProperties)
            .TerminationDate = New Date(2031, 1, 1)
            .NewUptimeFactor = Uptime
        End With
        Calculate(M, 3, Path.Combine(Folder, "Results.ftrs"))
        Return M
    End Function

    ''' <summary>
    ''' Results > View Profiles Chart, each time while the Models tab is in front: the run and an
    ''' entity, OK. A chart loads as the dock shows it, and its legend filter shows its series only
    ''' if it is on screen then, so its own tab of the Charts tab must be in front by then. (The main
    ''' form is not on screen in the tests, so what is read is which control is in front as the dock
    ''' shows it.)
    ''' </summary>
    <Fact>
    Public Sub SecondChartIsInFrontOnItsOwnTabWhenShown()
        TestProgram.Run(
            Sub()
                Dim Run As DatabaseRun = CalculatedModel("Charted", 0.5).DatabaseRunOpenedFrom
                Dim Shown As New List(Of (Chart As Control, InFront As Boolean))
                ' The dock puts each chart in a new tab page and shows it there at once.
                Dim Tabs = fMainForm.ChartsDockPage.Controls.OfType(Of TabControl).Single
                Dim Added As ControlEventHandler = Sub(s, Page) AddHandler Page.Control.ControlAdded, Sub(p, Chart) Shown.Add((Chart.Control, fMainForm.ActiveDockedControl Is Chart.Control))
                AddHandler Tabs.ControlAdded, Added
                For Each Entity In {"NewWell_1", "NewWell_2"}
                    fMainForm.ActiveDock = fMainForm.ModelsDockPage
                    AsUser(AddressOf fMainForm.ViewProfilesChartToolStripButton.PerformClick,
                        Sub(f)
                            With CType(f, frmProfileOnScreen)
                                .DatabaseBrowseControl.Text = Run.Database.Address
                                .ModelBrowseControl.Text = Run.LongName
                                .EntityListTable1.ChooseListedItems({Entity})
                                .OKbutton.PerformClick()
                            End With
                        End Sub)
                Next
                RemoveHandler Tabs.ControlAdded, Added
                Assert.Equal({True, True}, Shown.Select(Function(c) c.InFront))
                Assert.Equal({"NewWell_1", "NewWell_2"}, Shown.Select(Function(c) CType(c.Chart, frmFutureProfileChart).ChartsInForm(0).ListOfLegendSeries(0).EntityName))
            End Sub)
    End Sub

    ''' <summary>
    ''' Tools > View Session Log > Session Log after a calculation: the log dialog read once on screen.
    ''' </summary>
    <Fact>
    Public Sub SessionLogListsTheEntriesOfACalculation()
        TestProgram.Run(
            Sub()
                CalculatedModel("Logged", 0.5)
                Dim Entries As List(Of (Text As String, Run As Object, Logged As Object, TimeStep As Object)) = Nothing
                AsUser(AddressOf fMainForm.SessionLogToolStripMenuItem.PerformClick,
                       Sub(Log)
                           Entries = CType(Log, LogOfCurrentSession).LogDataGridView.Rows.Cast(Of DataGridViewRow).Select(Function(r) (CStr(r.Cells("TextOfEntry").Value), r.Cells("RunName").Value, r.Cells("DateTimeOfEntry").Value, r.Cells("TimeStepStart").Value)).ToList
                           Log.Close()
                       End Sub)
                Dim Ended = Entries.Single(Function(e) e.Text = "Forecast 'Logged_BaseCase' calculation completed.")
                Assert.Equal("Logged_BaseCase", Ended.Run)
                ' Typed as the log's table gives them, so the grid's date formats apply.
                Assert.IsType(Of Date)(Ended.Logged)
                Assert.Equal(New Date(2032, 12, 1), Ended.TimeStep)
                Assert.Contains(Entries, Function(e) e.Text = "START Of CALCULATION For Forecast 'Logged_BaseCase'")
            End Sub)
    End Sub

    ''' <summary>
    ''' Results > Oil Reserves > Selection, the run picked with Model... and a second with Base...
    ''' (each: the database's file, then the run in its list): the difference of the two runs'
    ''' reserves for the chosen wells, in the reports dock.
    ''' </summary>
    <Fact>
    Public Sub ReservesDifferenceOfTwoRunsIsReportedForASelection()
        TestProgram.Run(
            Sub()
                Dim Base As Model = CalculatedModel("Base", 0.5), Head As Model = CalculatedModel("Head", 0.8)
                Dim Picks As New Queue(Of String)({"Head", "Base"})
                AsUser(AddressOf fMainForm.OilReservesSelectionToolStripMenuItem.PerformClick,
                    Sub(f)
                        If NameFile(f, Base.Database.Address) Then Return
                        If TypeOf f Is OpenRunExplorer Then
                            With CType(f, OpenRunExplorer)
                                SelectRow(.OpenRunEvvezoBrowser, Picks.Dequeue)
                                .OK_Button.PerformClick()
                            End With
                            Return
                        End If
                        With CType(f, ReservesReportSelectionForm)
                            .BrowseButton.PerformClick()
                            .BaseButton.PerformClick()
                            .EntitiesSelection.ChooseListedItems({"NewWell_1", "NewWell_2"})
                            .OK_Button.PerformClick()
                        End With
                    End Sub)
                Dim Viewer = Docked(Of ReportViewer)()
                Assert.EndsWith(", Base = " & Base.ForecastDefinitions(0).ForecastRun.Name, Viewer.Text)
                Dim Table = CType(Viewer.ReportDataGridView.DataSource, DataTable)
                Assert.Equal({"NewWell_1", "NewWell_2"}, Table.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
                For Each Row As DataRow In Table.Rows
                    Dim UR = Function(M As Model) M.ForecastDefinitions(0).ForecastRun.NodeFoundFromName(CStr(Row(0)), True, True).ReportingProfile.Oil.Cumulative.Last
                    ' Δ Oil UR to the end, Δ cum at the start and Δ reserves, in MM stb.
                    Assert.Equal((UR(Head) - UR(Base)) / 1000000.0, CDbl(Row(2)), 9)
                    Assert.Equal(0.0, CDbl(Row(3)), 9)
                    Assert.Equal(CDbl(Row(2)), CDbl(Row(4)), 9)
                Next
                Assert.True(CDbl(Table.Rows(0)(2)) > 0)
            End Sub)
    End Sub

    ''' <summary>
    ''' Results > Impact of Activity Report on the model, opened: the planned change halving the
    ''' head node's uptime takes off what the wells then give.
    ''' </summary>
    <Fact>
    Public Sub ImpactReportShowsTheInitialImpactOfAnActivity()
        TestProgram.Run(
            Sub()
                Dim M As Model = CalculatedModel("Impacts", 0.5)
                fMainForm.OpenDatabaseRun(M.DatabaseRunOpenedFrom, False)
                AsUser(AddressOf fMainForm.ImpactOfActivityReportToolStripButton.PerformClick)
                Dim Viewer = Docked(Of ReportViewer)()
                Dim Impact As DataRow = CType(Viewer.ReportDataGridView.DataSource, DataTable).Rows.Cast(Of DataRow).Single
                Assert.Equal({"Head Node", "Facilities mod 1", "PlannedChange"}, {Impact(0), Impact(1), Impact(2)})
                Assert.Equal(New Date(2031, 1, 1), Impact("Start Date"))
                ' At half uptime the head node gives half of what the wells could: the other half is lost.
                Dim Head As DatabaseProductionProfile = M.ForecastDefinitions(0).ForecastRun.NodeFoundFromName("Head Node", False, True).ReportingProfile
                Dim Step2031 As Integer = Array.IndexOf(Head.Dates, New Date(2031, 1, 1))
                Assert.Equal(-Head.Oil.RatePerCalendarDay(Step2031), CDbl(Impact(7)), 6)
            End Sub)
    End Sub

End Class
