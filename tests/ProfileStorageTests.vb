Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' Profiles kept in the table the run's flag names (ProfileArrays compressed, CumulativesandPressures
''' uncompressed): an uncompressed forecast read back and exported to VOLTS, and a spectre keeping
''' its profiles when its GUID is changed.
''' </summary>
Public Class ProfileStorageTests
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
    ''' The two-well model and a node with none, the profile format as Model Settings sets it, saved
    ''' in a new .ftrs and calculated over two years: the forecast run.
    ''' </summary>
    Private Function CalculatedForecast(Compressed As Boolean) As DatabaseRun
        Dim M As Model = TwoWellModel()
        M.UseCompressedProfiles = Compressed
        Dim Empty As New Node(M, "Manifold", True) With {.ParentNode = M.ActiveNetwork.HeadNode}
        Calculate(M, 2, NewDatabase(Folder, "Profiles").Address)
        Return M.Database.DatabaseRunFromId(M.ForecastDefinitions(0).ForecastRun.ID)
    End Function

    <Fact>
    Public Sub UncompressedForecastIsReadBackAndExportedToVOLTS()
        TestProgram.Run(
            Sub()
                Dim Forecast As DatabaseRun = CalculatedForecast(False)
                Assert.False(Forecast.UseCompressedProfiles)
                ' Read back from its rows, dates as dates: January 2030 at 500 stb/d, and no rate at the
                ' last date (no period starts there), as a compressed run reads it.
                Dim W1 As DatabaseProductionProfile = Forecast.GetDatabaseProfile("NewWell_1")
                Assert.Equal(25, W1.Dates.Length)
                Assert.Equal({New Date(2030, 1, 1), New Date(2030, 2, 1)}, W1.Dates.Take(2))
                Assert.Equal(500.0, W1.Oil.RatePerCalendarDay(0), 6)
                Assert.Equal(0.0, W1.Oil.RatePerCalendarDay(24))

                ' Export > VOLTS: the database, the forecast and the VOLTS run name, then OK.
                AsUser(Sub() fMainForm.VOLTSToolStripMenuItem.PerformClick(),
                       Sub(f)
                           With DirectCast(f, ExportForVOLTS)
                               .dbBox.Text = Forecast.Database.Address
                               .futureRunBox.Text = Forecast.LongName
                               .voltsRunBox.Text = "Base"
                               .okbutton.PerformClick()
                           End With
                       End Sub, Expected:={"Data successfully written to ExportForVOLTS table"})
                Dim Rows = Forecast.Database.OpenDataTable("SELECT * FROM ExportForVOLTS ORDER BY EntityName, DateAtStartOfMonth", Nothing).Rows.Cast(Of DataRow)
                ' A row a month for each well, January's oil being its rate times 31 days.
                For Each W In {("NewWell_1", 500.0), ("NewWell_2", 800.0)}
                    Dim OfWell = Rows.Where(Function(r) CStr(r("EntityName")) = W.Item1).ToList
                    Assert.Equal(24, OfWell.Count)
                    Assert.Equal("Base", CStr(OfWell(0)("RunNameForVOLTS")))
                    Assert.Equal(W.Item2 * 31, CDbl(OfWell(0)("Oil")), 6)
                Next
                ' The well-less node, after the Head Node by name, has nothing: not the Head Node's last month.
                Assert.Equal(Enumerable.Repeat(0.0, 24), Rows.Where(Function(r) CStr(r("EntityName")) = "Manifold").Select(Function(r) CDbl(r("Oil"))))

                ' NewWell_2 moved under the node, Save As Moved, calculated: the difference of the forecast and Moved's
                ' gives the node its own 0 minus NewWell_2's oil, not with the Head Node's last month added in.
                Dim M As Model = FutureApp.Models.Single
                M.NodeFoundFromName("NewWell_2", True, True).ParentNode = M.NodeFoundFromName("Manifold", True, True)
                AsUser(Sub() Assert.True(M.FileSaveFromGUI(False, True)),
                       Sub(f)
                           DirectCast(f, frmSaveAsExplorer).NameTextBox.Text = "Moved"
                           DirectCast(f, frmSaveAsExplorer).OK_Button.PerformClick()
                       End Sub)
                Dim Moved As DatabaseRun = M.Database.DatabaseRunFromId(Calculate(M, 2).ID)
                AsUser(Sub() fMainForm.VOLTSToolStripMenuItem.PerformClick(),
                       Sub(f)
                           With DirectCast(f, ExportForVOLTS)
                               .dbBox.Text = Forecast.Database.Address
                               .differenceOption.Checked = True
                               .futureRunBox.Text = Forecast.LongName
                               .futureRunBox2.Text = Moved.LongName
                               .voltsRunBox.Text = "Moved"
                               .okbutton.PerformClick()
                           End With
                       End Sub, Expected:={"Data successfully written to ExportForVOLTS table"})
                Assert.Equal(-800.0 * 31, CDbl(Forecast.Database.OpenDataTable("SELECT Oil FROM ExportForVOLTS WHERE EntityName = 'Manifold' ORDER BY DateAtStartOfMonth", Nothing).Rows(0)("Oil")), 6)
            End Sub)
    End Sub

    <Fact>
    Public Sub SpectreKeepsItsProfilesAfterAGuidChange()
        TestProgram.Run(
            Sub()
                ' A compressed spectre of the forecast's profiles, as Merge Spectre Time Steps makes one.
                Dim Spectre As DatabaseRun = CalculatedForecast(True).SaveProfilesAsNewSpectreWithTimeStepsMergedAsRequired("DB:\Declines", 0)
                Spectre.Database.PauseUntilBackgroundTransactionsExecuted("")
                Dim OldGuid As String = Spectre.ID

                ' Tools > Change Spectre GUID: the database and the spectre, the GUID offered, OK.
                AsUser(Sub() fMainForm.ChangeSpectreGUIDToolStripButton.PerformClick(),
                       Sub(f)
                           With DirectCast(f, ChangeDbItemGUID)
                               .DatabaseComboBox.SelectedItem = Spectre.Database
                               .SpectreTextBox.Text = Spectre.LongName
                               .OK_Button.PerformClick()
                           End With
                       End Sub, Expected:={$"The GUID of 'DB:\Declines' has been changed from {OldGuid} to "})
                Assert.NotEqual(OldGuid, Spectre.ID)
                ' Opened, its viewer lists its entities in the reports dock, and their profiles read back under the new GUID.
                fMainForm.OpenDatabaseRun(Spectre, False)
                Assert.Contains("NewWell_2", Docked(Of SpectreViewer).EntitiesListBox.Items.Cast(Of Object).Select(Function(i) CStr(i)))
                Assert.Equal(800.0, Spectre.GetDatabaseProfile("NewWell_2").Oil.RatePerCalendarDay(0), 6)
            End Sub)
    End Sub

End Class
