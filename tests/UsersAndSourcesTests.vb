Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' Tools > Users and Admins writing and reading back the privileges of a .ftrs database, and
''' sources that can't be opened here (a SQL Server .ftrl, an Access .mdb) leaving the program
''' running.
''' </summary>
Public Class UsersAndSourcesTests
    Implements IDisposable

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)

    Public Sub New()
        IO.Directory.CreateDirectory(Folder)
        TestProgram.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TestProgram.CloseWhatWasOpened(Folder)
    End Sub

    ' The grid's privilege columns, in the order of the table's columns.
    Private Shared ReadOnly Columns As String() = {"clmAdministrator", "clmApprover", "clmEndorser", "clmSubmitWells", "clmSubmitNodes", "clmSubmitMods", "clmCalculate"}

    ''' <summary>
    ''' Tools > Users and Admins, the database's address typed: returns the check boxes each user's
    ''' row shows; Edit (if given) then changes the grid and OK is pressed, else Cancel.
    ''' </summary>
    Private Shared Function Shown(Address As String, Optional Edit As Action(Of DataGridView) = Nothing) As Dictionary(Of String, Object())
        Dim Ticks As Dictionary(Of String, Object()) = Nothing
        AsUser(AddressOf fMainForm.UsersAndAdminsToolStripButton.PerformClick,
               Sub(f)
                   With CType(f, frmUsersAndAdmins)
                       TypeIn(.dbBox, Address)
                       Ticks = .dgvUsers.Rows.Cast(Of DataGridViewRow).ToDictionary(Function(r) CStr(r.Cells("clmUserName").Value),
                                                                                   Function(r) Columns.Select(Function(c) r.Cells(c).FormattedValue).ToArray)
                       Edit?.Invoke(.dgvUsers)
                       If Edit Is Nothing Then .cancelButton_Renamed.PerformClick() Else .okButton.PerformClick()
                   End With
               End Sub)
        Return Ticks
    End Function

    <Fact>
    Public Sub PrivilegesWrittenAreReadBackAsStored()
        TestProgram.Run(
            Sub()
                Dim Address = NewDatabase(Folder, "Users").Address
                ' The user's own row made administrator; alice and bob added as New user... adds them, with ticks.
                Shown(Address,
                    Sub(Grid)
                        With Grid
                            .Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("clmUserName").Value) = FutureApp.UserName).Cells("clmAdministrator").Value = True
                            For Each U In {("alice", "clmApprover", "clmSubmitWells"), ("bob", "clmEndorser", "clmCalculate")}
                                Dim Row = .Rows.Add()
                                .Item("clmUserName", Row).Value = U.Item1
                                .Item(U.Item2, Row).Value = True
                                .Item(U.Item3, Row).Value = True
                            Next
                        End With
                    End Sub)
                Dim Db = FutureApp.FutureDatabaseFromAddress(Address)
                Dim Stored = Db.OpenDataTable("SELECT * FROM UserWindowsIDs ORDER BY FutureUser", Nothing).Rows.Cast(Of DataRow).ToDictionary(Function(r) CStr(r("FutureUser")))
                Assert.Equal(-1L, CLng(Stored("alice")("Approver")))

                ' Opened again, the form shows them ticked; bob's Calculate unticked keeps the rest.
                Dim Ticks = Shown(Address, Sub(Grid) Grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("clmUserName").Value) = "bob").Cells("clmCalculate").Value = False)
                Assert.Equal(New Object() {False, True, False, True, False, False, False}, Ticks("alice"))
                Assert.Equal(New Object() {False, False, True, False, False, False, True}, Ticks("bob"))
                Assert.Equal(True, Ticks(FutureApp.UserName)(0))
                Ticks = Shown(Address)
                Assert.Equal(New Object() {False, True, False, True, False, False, False}, Ticks("alice"))
                Assert.Equal(New Object() {False, False, True, False, False, False, False}, Ticks("bob"))
            End Sub)
    End Sub

    ''' <summary>
    ''' Tools > Users and Admins, a database's address typed and a user added, then the address
    ''' changed to a file that isn't there and OK pressed: the missing database is named, and the
    ''' first one keeps its users.
    ''' </summary>
    <Fact>
    Public Sub OkAfterAddressOfMissingFileLeavesTheFirstDatabase()
        TestProgram.Run(
            Sub()
                Dim Address = NewDatabase(Folder, "Users").Address
                Dim Missing = Path.Combine(Folder, "Missing.ftrs")
                AsUser(AddressOf fMainForm.UsersAndAdminsToolStripButton.PerformClick,
                       Sub(f)
                           With CType(f, frmUsersAndAdmins)
                               TypeIn(.dbBox, Address)
                               .dgvUsers.Item("clmUserName", .dgvUsers.Rows.Add()).Value = "carol"
                               TypeIn(.dbBox, Missing)
                               .okButton.PerformClick()
                               .cancelButton_Renamed.PerformClick()
                           End With
                       End Sub, Expected:={$"Unable to find database '{Missing}'"})
                Dim Db = FutureApp.FutureDatabaseFromAddress(Address)
                Assert.DoesNotContain("carol", Db.OpenDataTable("SELECT FutureUser FROM UserWindowsIDs", Nothing).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
            End Sub)
    End Sub

    <Theory>
    <InlineData("Server.ftrl", "SQL Server databases are not available on this machine")>
    <InlineData("Production.mdb", ".udl databases are not available on this machine")>
    Public Sub FailedFtrlAndMdbOpensLogThatTheSourceIsNotAvailableHere(Name As String, NotAvailable As String)
        TestProgram.Run(
            Sub()
                Dim Source = Path.Combine(Folder, Name)
                If Name.EndsWith(".ftrl") Then
                    Call New FtrlContent With {.FileAddress = Source, .FilePassword = GenericDatabase.FtrlFilePassword,
                        .DatabaseType = DatabaseType.ftMicrosoftSQLServer, .ServerName = "127.0.0.1", .DatabaseName = "Fields",
                        .UserName = "planner", .DatabasePassword = "x", .Port = 1}.WriteToFile()
                Else
                    File.WriteAllText(Source, "")
                End If

                ' Opened with File > Open Database, its messages answered: the error, the explorer's
                ' and that it could not be opened. The message logged says plainly the source can't be
                ' opened here: no connection was tried. Read are the entries logged since: background
                ' maintenance of a database closed earlier may log its own at any time.
                Dim Logged = Function()
                                 FutureApp.DBForUndoChanges.PauseUntilBackgroundTransactionsExecuted("")
                                 Return FutureApp.DBForUndoChanges.OpenDataTable("SELECT TextOfEntry FROM LogEntries ORDER BY rowid", Nothing).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToList
                             End Function
                Dim Seen = Logged().Count
                AsUser(AddressOf fMainForm.OpenDatabaseBrowseToolStripMenuItem.PerformClick, Sub(f) Assert.True(NameFile(f, Source)),
                       Expected:={NotAvailable, $"Unable to open database '{Source}'", $"'{Source}' could not be opened."})
                Assert.Contains(NotAvailable, String.Join(vbLf, Logged().Skip(Seen)))
            End Sub)
    End Sub

End Class
