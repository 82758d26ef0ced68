Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' A model's history reaching the wells it already has: a historical spectre chosen in Model
''' Settings, and a well renamed to another well of the spectre in its edit form.
''' </summary>
Public Class FollowUpHistoryTests
    Implements IDisposable

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)

    Public Sub New()
        IO.Directory.CreateDirectory(Folder)
        TestProgram.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TestProgram.CloseWhatWasOpened(Folder)
    End Sub

    ''' <summary>
    ''' A saved model starting 1 Jun 2020 with its well named WF_1, and a historical spectre
    ''' "History" of WF_1 and WF_2 producing 1000 and 600 stb a month from January 2020.
    ''' </summary>
    Private Function ModelAndHistory() As (Model, DatabaseRun)
        Dim M As Model = fMainForm.CreateNewModel("Hist")
        M.TimeSteps.StartDate = #6/1/2020#
        M.TimeSteps.EndDate = #6/1/2025#
        M.WellElements.Single.Name = "WF_1"
        Assert.True(M.FileSaveFromGUI(False, False, NewDatabase(Folder, "Hist").Address))
        Return (M, HistoricalSpectre(M.Database, ("WF_1", 1000.0), ("WF_2", 600.0)))
    End Function

    <Fact>
    Public Sub HistoricalSpectreChosenInModelSettingsReachesAnExistingWell()
        TestProgram.Run(
            Sub()
                Dim M As Model = ModelAndHistory().Item1
                Dim W As Well = M.WellElements.Single
                ' Without history the well starts at its own date.
                Assert.False(W.HistoricalProductionExistsAtRunStart)
                AsUser(Sub() fMainForm.ModelSettingsToolStripButton.PerformClick(),
                       Sub(f)
                           With DirectCast(f, ModelSettingsForm)
                               .HistSpectreNameTextBox.Text = "DB:\History"
                               .start_ok.PerformClick()
                           End With
                       End Sub)
                Assert.Equal("History", M.HistoricalSpectre.Name)
                ' The well now produced before the start: it starts at its first history.
                Assert.True(W.HistoricalProductionExistsAtRunStart)
                Dim Props As WellProperties = W(M.ActiveScenario)
                Assert.Equal(#2/1/2020#, Props.TerminationDate)
                Assert.Equal(3000.0, W.CumOilAtPredStart, 6)
            End Sub)
    End Sub

    <Fact>
    Public Sub WellRenamedInItsFormChangesItsReservoirsHistory()
        TestProgram.Run(
            Sub()
                Dim MH = ModelAndHistory()
                Dim M As Model = MH.Item1
                M.HistoricalSpectreID = MH.Item2.ID
                Dim W As Well = M.WellElements.Single
                Assert.Equal(3000.0, W.ParentReservoir.HistoricalProductionProfile.Oil.Cumulative(3), 6)
                ' WF_1 renamed WF_2 in its edit form, and OK.
                EditInForm(Of EditWellForm)(W, Sub(F) TypeIn(F.wf1_name, "WF_2"))
                Assert.Equal("WF_2", W.Name)
                Assert.Equal(1800.0, W.CumOilAtPredStart, 6)
                Assert.Equal(1800.0, W.ParentReservoir.HistoricalProductionProfile.Oil.Cumulative(3), 6)
            End Sub)
    End Sub

End Class
