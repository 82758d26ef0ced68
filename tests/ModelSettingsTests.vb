Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' Home > Model Settings applied on one OK and left as they were on Cancel; Tools > Anonymize of a
''' saved two-well model with a historical spectre.
''' </summary>
Public Class ModelSettingsTests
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
    Public Sub ModelSettingsApplyOnOkAndNotOnCancel()
        TestProgram.Run(
            Sub()
                Dim M As Model = fMainForm.CreateNewModel("Settings")
                ' Name, currency and gas-to-BOE typed in, then OK; then another name, then Cancel.
                For Each Pressed In {"OK", "Cancel"}
                    AsUser(Sub() fMainForm.ModelSettingsToolStripButton.PerformClick(),
                           Sub(f)
                               With DirectCast(f, ModelSettingsForm)
                                   .start_name.Text = "Renamed by " & Pressed
                                   .CurrencyUnitsComboBox.SelectedItem = "GBP"
                                   .GasToOilEquivalentTextBox.Text = "5.5"
                                   Call If(Pressed = "OK", .start_ok, .start_cancel).PerformClick()
                               End With
                           End Sub)
                    Assert.Equal("Renamed by OK", M.Name)
                    Assert.Equal("GBP", M.CurrencyString)
                    Assert.Equal(5.5, M.KscfGasPerBoe, 6)
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub AnonymizeSavesARenamedScaledCopyOfATwoWellModel()
        TestProgram.Run(
            Sub()
                ' A saved model of two wells, and a historical spectre of 1000 and 2000 stb a month.
                Dim M As Model = fMainForm.CreateNewModel("Source")
                Dim Well1 As Well = M.WellElements.Single
                Dim Well2 As New Well(Well1.ParentNode, M.Reservoirs(0), "NewWell_2")
                Assert.True(M.FileSaveFromGUI(False, False, NewDatabase(Folder, "Anonymize").Address))
                Dim History As DatabaseRun = HistoricalSpectre(M.Database, (Well1.Name, 1000.0), (Well2.Name, 2000.0))
                M.HistoricalSpectreID = History.ID

                ' Tools > Anonymize Model, Yes.
                AsUser(Sub() fMainForm.AnonymizeModelToolStripButton.PerformClick(), Reply:="Yes", Expected:={"Anonymization applies random multipliers"})
                Assert.StartsWith("Anonymized Model ", M.Name)
                Assert.False(M.ChangesMadeButNotSaved)
                Assert.NotNull(M.Database.DatabaseRunFromLongName(M.LongName))
                Assert.Equal({"Well_1", "Well_2"}, M.WellElements.Select(Function(w) w.Name).OrderBy(Function(n) n))

                ' The new spectre holds each well under its new name, scaled by one factor a well.
                Assert.NotEqual(History.ID, M.HistoricalSpectreID)
                For Each W In {(Well1, 1000.0), (Well2, 2000.0)}
                    Dim Scaled As DatabaseProductionProfile = M.HistoricalSpectre.GetDatabaseProfile(W.Item1.Name)
                    Dim Factor As Double = Scaled.Oil.Cumulative(1) / W.Item2
                    Assert.InRange(Factor, 0.17, 5.7)
                    For i = 0 To 3
                        Assert.Equal(i * W.Item2 * Factor, Scaled.Oil.Cumulative(i), 6)
                    Next
                Next
            End Sub)
    End Sub

End Class
