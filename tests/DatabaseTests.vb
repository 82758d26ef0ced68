Imports System.IO
Imports FUTURE

''' <summary>
''' The database jobs: a new .ftrs database and a model saved into it and opened again, the .ftrl
''' login file, databases whose engine is not here, and the licence read at start-up.
''' </summary>
Public Class DatabaseTests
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
    Public Sub ModelSavedInNewFtrsDatabaseOpensAgainWithItsEntities()
        TestProgram.Run(
            Sub()
                Dim Address As String = Path.Combine(Folder, "Fields.ftrs")
                FutureApp.CreateFtrsDatabase(Address)
                Assert.Equal("SQLite format 3", Text.Encoding.ASCII.GetString(File.ReadAllBytes(Address), 0, 15))
                Dim Db As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(Address)
                Dim Tables = Db.OpenDataTable("SELECT name FROM sqlite_master WHERE type = 'table'", Nothing).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToList
                Assert.Contains("Runs", Tables)
                Assert.ThrowsAny(Of Exception)(Sub() FutureApp.CreateFtrsDatabase(Address))

                ' A new model in that database with a node and a well added as the ribbon adds them, then Save.
                Dim Saved As Model = fMainForm.CreateNewModel("Field A", Db, "1")
                Dim NewNode As Node = fMainForm.GUIAddNewEntity(GetType(Node), Saved, False)
                Saved.ActiveNetwork.ActiveNode = NewNode
                Dim NewWell As Well = fMainForm.GUIAddNewEntity(GetType(Well), Saved, False)
                Dim NodeNames = Saved.NonBaseNodes.Select(Function(n) n.Name).ToList, WellNames = Saved.WellElements.Select(Function(w) w.Name).ToList
                Assert.Contains(NewNode.Name, NodeNames)
                Assert.Equal(2, WellNames.Count)
                Assert.True(Saved.FileSaveFromGUI(False, False))
                Assert.True(fMainForm.CloseModel(Saved, False))

                fMainForm.OpenDatabaseRun(Db.Folders("1").DatabaseRunFromName("Field A"), False)
                Dim Opened As Model = FutureApp.Models.Single(Function(m) m.Database Is Db)
                Assert.Equal("Field A", Opened.Name)
                Assert.Equal(NodeNames, Opened.NonBaseNodes.Select(Function(n) n.Name))
                Assert.Equal(WellNames, Opened.WellElements.Select(Function(w) w.Name))
                Assert.Equal(NewNode.Name, Opened.WellElements.Single(Function(w) w.Name = NewWell.Name).ParentNode.Name)
                ' Saved again, the opened model replaces its run without asking.
                Assert.True(Opened.FileSaveFromGUI(False, False))
                Assert.Equal({"Field A"}, Db.Folders("1").DbRuns.Where(Function(r) r.RunType = DatabaseRun.RunTypes.Model).Select(Function(r) r.Name))
                fMainForm.CloseModel(Opened, False)
            End Sub)
    End Sub

    <Fact>
    Public Sub FtrlLoginReadsBackOnlyWithItsPasswordAndFromItsPlace()
        ' As DbLoginSpecificationForm's OK button writes it, restricted to its location.
        Dim Address As String = Path.Combine(Folder, "Server.ftrl")
        Dim Written As New FtrlContent With {.FileAddress = Address, .FilePassword = GenericDatabase.FtrlFilePassword,
            .DatabaseType = DatabaseType.ftMicrosoftSQLServer, .ServerName = "127.0.0.1", .DatabaseName = "Fields",
            .UserName = "planner", .DatabasePassword = "s3<&>t;x", .Port = 1433}
        Written.RequiredFileUncName = Utilities.UNCPath(Address)
        Written.WriteToFile()

        Dim Read As New FtrlContent With {.FileAddress = Address, .FilePassword = GenericDatabase.FtrlFilePassword}
        Assert.True(Read.ReadFromFile())
        Assert.Equal({"127.0.0.1", "Fields", "planner", "s3<&>t;x"}, {Read.ServerName, Read.DatabaseName, Read.UserName, Read.DatabasePassword})
        Assert.Equal(1433, Read.Port)
        Assert.Equal(DatabaseType.ftMicrosoftSQLServer, Read.DatabaseType)

        Dim WrongKey As New FtrlContent With {.FileAddress = Address, .FilePassword = "not the password"}
        Dim Opened As Boolean = False
        Try
            Opened = WrongKey.ReadFromFile()
        Catch ex As ApplicationException
        End Try
        Assert.False(Opened)
        Assert.NotEqual("planner", WrongKey.UserName)

        Dim Moved As String = Path.Combine(Folder, "Moved.ftrl")
        File.Copy(Address, Moved)
        Dim ReadMoved As New FtrlContent With {.FileAddress = Moved, .FilePassword = GenericDatabase.FtrlFilePassword}
        Assert.Throws(Of ApplicationException)(Function() ReadMoved.ReadFromFile())
        Assert.Equal("", ReadMoved.DatabasePassword)
    End Sub

    <Fact>
    Public Sub FtrxAndOracleDatabasesSayTheyAreNotAvailable()
        Dim Ftrx As String = Path.Combine(Folder, "Old.ftrx")
        File.WriteAllBytes(Ftrx, {0})
        Dim ex = Assert.ThrowsAny(Of Exception)(Function() New GenericDatabase(Ftrx).CreateADONETConnection())
        Assert.Contains("not available", ex.Message)

        Dim Ftrl As String = Path.Combine(Folder, "Oracle.ftrl")
        Call New FtrlContent With {.FileAddress = Ftrl, .FilePassword = GenericDatabase.FtrlFilePassword,
            .DatabaseType = DatabaseType.ftOracle, .ServerName = "127.0.0.1", .DatabaseName = "ORCL", .Port = 1521}.WriteToFile()
        ex = Assert.ThrowsAny(Of Exception)(Function() New GenericDatabase(Ftrl).CreateADONETConnection())
        Assert.Contains("not available", ex.Message)
    End Sub

    <Fact>
    Public Sub MadeUpPinGrantsNoLevelWhileCommunityGrantsCommunity()
        Assert.Equal(FUTUREApplication.LicenceLevels.None, FutureApp.GetLicenceLevelFromPIN(123456789.0))
        MyFutureUserSettings.IsUsingCommunityLicence = True
        FutureApp.ReadLicenceLevelFromSettings()
        Assert.Equal(FUTUREApplication.LicenceLevels.Community, FutureApp.LicenceLevelHeld)
    End Sub

End Class
