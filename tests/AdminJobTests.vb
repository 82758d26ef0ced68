Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' The administration and tools jobs: a model's permission lists and a database item's
''' permissions written to the database, a model frozen, confirmed and unfrozen, a user's lock
''' removed, Tools > Options saved and used, and Help's release notes, about and credits.
''' </summary>
Public Class AdminJobTests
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
    ''' A model saved in a new .ftrs whose users alice and bob are known (rows of UserWindowsIDs,
    ''' as Users and Admins adds them).
    ''' </summary>
    Private Function SavedModel(Name As String) As Model
        Dim M As Model = NewModelInNewDatabase(Folder, Name)
        For Each User In {"alice", "bob"}
            M.Database.Execute($"INSERT INTO UserWindowsIDs (FutureUser) VALUES ('{User}')", True)
        Next
        Assert.True(M.FileSaveFromGUI(False, False))
        Return M
    End Function

    ''' <summary>The run's rows of a table, each as "column|column|..." of the columns given.</summary>
    Private Shared Function RowsOf(Run As DatabaseRun, Table As String, Columns As String) As List(Of String)
        Run.Database.PauseUntilBackgroundTransactionsExecuted("")
        Return Run.Database.OpenDataTable($"SELECT {Columns} FROM {Table} WHERE Run = '{Run.ID}' ORDER BY {Columns}", Nothing).Rows.Cast(Of DataRow).
            Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) If(IsDBNull(v), "", CStr(v))))).ToList
    End Function

    ''' <summary>Selects the list box's item of that text, as the user's click does.</summary>
    Private Shared Sub Pick(List As ListBox, Text As String)
        List.ClearSelected()
        List.SetSelected(List.Items.IndexOf(Text), True)
    End Sub

    ''' <summary>
    ''' Model > Permissions: alice moved to the read list and bob to the write list, both rules
    ''' by list, OK; saved, the model's access rows hold them (and the saving user).
    ''' </summary>
    <Fact>
    Public Sub ModelPermissionListsAreWrittenToTheDatabase()
        TestProgram.Run(
            Sub()
                Dim M As Model = SavedModel("Listed")
                AsUser(AddressOf fMainForm.PermissionsToolStripButton.PerformClick,
                    Sub(f)
                        With CType(f, frmPermissionLists)
                            .writeListOption.Checked = True
                            .readListOption.Checked = True
                            Pick(.noPermList, "alice") : .removeButton2.PerformClick()
                            Pick(.noPermList, "bob") : .removeButton2.PerformClick()
                            Pick(.readList, "bob") : .removeButton.PerformClick()
                            .okButton.PerformClick()
                        End With
                    End Sub)
                Assert.True(M.FileSaveFromGUI(False, False))
                Dim Run As DatabaseRun = M(False)
                Assert.Equal({"alice|0", "bob|-1", FutureApp.UserName & "|-1"}.OrderBy(Function(r) r), RowsOf(Run, "RunAccessLists", "FutureUser, WritePermission"))
                Assert.Equal({"List|List"}, RowsOf(Run, "Runs", "WritePermissionRule, ReadPermissionRule"))
            End Sub)
    End Sub

    ''' <summary>
    ''' The explorer's Run Privilege on a saved and closed model: alice given read permission by
    ''' list, OK; the run's access rows and its read rule are written.
    ''' </summary>
    <Fact>
    Public Sub ItemPermissionsAreWrittenToTheDatabase()
        TestProgram.Run(
            Sub()
                Dim M As Model = SavedModel("Shared")
                Dim Run As DatabaseRun = M(False)
                Assert.True(fMainForm.CloseModel(M, False))
                ' Its explorer, and the model's row selected.
                Dim Browser As EvvezoBrowser = Explorer(Run.Database.Address)
                SelectRow(Browser, "Shared")
                AsUser(AddressOf Browser.RunPrivilegeToolStripMenuItem.PerformClick,
                    Sub(f)
                        With CType(f, frmPermissionsForDbRun)
                            .writePrivateOption.Checked = True
                            .readListOption.Checked = True
                            Pick(.noPermList, "alice") : .removeButton2.PerformClick()
                            .okButton.PerformClick()
                        End With
                    End Sub)
                Assert.Equal({"alice|0", FutureApp.UserName & "|-1"}, RowsOf(Run, "RunAccessLists", "FutureUser, WritePermission"))
                Assert.Equal({"Private|List"}, RowsOf(Run, "Runs", "WritePermissionRule, ReadPermissionRule"))
            End Sub)
    End Sub

    ''' <summary>
    ''' Model > Approvals on the active model: frozen with a description, confirmed, unfrozen; the
    ''' run's row and the form's list show each state.
    ''' </summary>
    <Fact>
    Public Sub ModelIsFrozenConfirmedAndUnfrozen()
        TestProgram.Run(
            Sub()
                Dim M As Model = SavedModel("Approved")
                Dim Run As DatabaseRun = M(False)
                fMainForm.ActiveDockedControl = fMainForm.GetModelGUI(M)
                Dim States As New List(Of String)
                AsUser(AddressOf fMainForm.ModelApprovalsToolStripButton.PerformClick,
                    Sub(f)
                        With CType(f, frmFreezeRun)
                            .DescriptionTextBox.Text = "Reserves 2030"
                            For Each Action In {.FreezeButton, .ConfirmButton, .UnfreezeButton}
                                Action.PerformClick()
                                Dim Shown = .RunsListView.Items.Cast(Of ListViewItem).Single
                                States.Add(Shown.SubItems(1).Text & "|" & Shown.SubItems(2).Text & "|" & RowsOf(Run, "Runs", "FrozenFlag, ConfirmedFlag, DescriptionOfApproval").Single)
                            Next
                            .Close()
                        End With
                    End Sub)
                Dim User As String = FutureApp.UserName
                Assert.Equal({$"Frozen by {User}||-1|0|Reserves 2030", $"Frozen by {User}|{User}|-1|-1|Reserves 2030", "Not frozen||0|0|Reserves 2030"}, States)
            End Sub)
    End Sub

    ''' <summary>Tools > Remove User Lock: the saved model's lock ticked and removed.</summary>
    <Fact>
    Public Sub UsersLockIsRemoved()
        TestProgram.Run(
            Sub()
                Dim Run As DatabaseRun = SavedModel("Locked")(False)
                Assert.Equal({FutureApp.UserName}, RowsOf(Run, "Runs", "NameOfUserLockingRun"))
                Dim Listed As List(Of String) = Nothing
                AsUser(AddressOf fMainForm.RemoveUserLockToolStripButton.PerformClick,
                    Sub(f)
                        With CType(f, LockedRunsForm)
                            .RunsListView.Items.Cast(Of ListViewItem).Single(Function(i) i.Tag Is Run).Checked = True
                            .RemoveLockButton.PerformClick()
                            Listed = .RunsListView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToList
                            .Close()
                        End With
                    End Sub)
                Assert.Equal({""}, RowsOf(Run, "Runs", "NameOfUserLockingRun"))
                Assert.False(Run.Locked)
                Assert.DoesNotContain(Run.LongName, Listed)
            End Sub)
    End Sub

    ''' <summary>
    ''' Tools > Options: oil cut ticked for the decline charts, OK; the settings file read again
    ''' holds it, and a new well's form draws the oil cut on its BSW chart.
    ''' </summary>
    <Fact>
    Public Sub OptionIsSavedToTheSettingsFileAndUsed()
        TestProgram.Run(
            Sub()
                Try
                    AsUser(AddressOf fMainForm.OptionsToolStripButton.PerformClick,
                        Sub(f)
                            CType(f, frmOptions).OilCutCheckBox.Checked = True
                            CType(f, frmOptions).OK_Button.PerformClick()
                        End Sub)
                    Assert.True(FuturesUserSettings.ReadFromFile().UseOilCutInsteadOfWaterCutInDeclineChart)
                    Dim Titles As List(Of String) = Nothing
                    AddWellThroughForm(fMainForm.CreateNewModel("Cut"),
                        Sub(F)
                            F.SSTab1.SelectedTab = F.ChartsTabPage
                            Titles = CType(F.Controls.Find("InteractiveBSWCumChartForm", True).Single, InteractiveBSWCumChartForm).Chart1.Series.Cast(Of Steema.TeeChart.Styles.Series).Select(Function(s) s.Title).ToList
                        End Sub)
                    Assert.Contains("OC_Base", Titles)
                Finally
                    MyFutureUserSettings.UseOilCutInsteadOfWaterCutInDeclineChart = False
                    MyFutureUserSettings.Save()
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub ReleaseNotesShowTheInstalledChangeLog()
        TestProgram.Run(
            Sub()
                Dim ChangeLog As String = Path.Combine(Path.GetDirectoryName(GetType(ChangeLogForm).Assembly.Location), "ChangeLog.txt")
                File.WriteAllText(ChangeLog, "2.1: Payments exported to Excel")
                Dim Shown As String = Nothing
                Try
                    AsUser(AddressOf fMainForm.ReleaseNotesToolStripButton.PerformClick,
                        Sub(f)
                            Shown = CType(f, ChangeLogForm).InfoTextBox.Text
                            f.Close()
                        End Sub)
                Finally
                    File.Delete(ChangeLog)
                End Try
                Assert.Equal("2.1: Payments exported to Excel", Shown)
            End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsTheLicenceAndUser()
        TestProgram.Run(
            Sub()
                Dim Shown As String() = Nothing
                AsUser(AddressOf fMainForm.HelpAboutToolStripButton.PerformClick,
                    Sub(f)
                        Shown = CType(f, frmAbout).InfoTextBox.Lines
                        f.Close()
                    End Sub)
                Assert.Contains("Licence: Community", Shown)
                Assert.Contains("User: " & FutureApp.UserName, Shown)
                Assert.Contains("Program folder: " & Path.GetDirectoryName(GetType(frmAbout).Assembly.Location), Shown)
            End Sub)
    End Sub

    <Fact>
    Public Sub CreditsListTheLibrariesReferenced()
        TestProgram.Run(
            Sub()
                Dim Shown As String() = Nothing
                AsUser(AddressOf fMainForm.HelpCreditsToolStripButton.PerformClick,
                    Sub(f)
                        Shown = CType(f, frmCredits).InfoTextBox.Lines
                        f.Close()
                    End Sub)
                Assert.Contains("MathNet.Numerics  5.0.0.0", Shown)
                Assert.Contains(Shown, Function(l) l.StartsWith("MindFusion  "))
                Assert.DoesNotContain(Shown, Function(l) l.StartsWith("System"))
            End Sub)
    End Sub

End Class
