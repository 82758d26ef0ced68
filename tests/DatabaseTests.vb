Imports System.IO
Imports FUTURE

''' <summary>
''' The database jobs: a new .ftrs database and a model saved into it and opened again, the .ftrl
''' login file, databases whose engine is not here, and the licence read at start-up.
''' </summary>
Public Class DatabaseTests
    Implements IDisposable

    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)
    Private m_MainForm As frmMainV2
    Private m_Db As FUTUREDatabase

    ''' <summary>
    ''' FutureApp as GetFUTURESApp makes it, with the Community licence a user picks in EnterPinForm.
    ''' </summary>
    Public Sub New()
        IO.Directory.CreateDirectory(Folder)
        If MyFutureUserSettings Is Nothing Then MyFutureUserSettings = FuturesUserSettings.ReadFromFile(Path.Combine(Folder, "none.xml"))
        StartFutureApp()
    End Sub

    ' FUTUREApplication names the thread it is made on, which a thread allows once: it gets its own.
    Private Sub StartFutureApp()
        MyFutureUserSettings.UtilityDirectory = Path.Combine(Path.GetTempPath, "FutureTestsUtility")
        MyFutureUserSettings.IsUsingCommunityLicence = True
        If FutureApp Is Nothing Then
            Dim t As New Threading.Thread(Sub() FutureApp = New FUTUREApplication())
            t.Start()
            t.Join()
        End If
        FutureApp.ReadLicenceLevelFromSettings()
    End Sub

    ' As frmMainV2 starts the program: main form and its settings, then FUTUREApplication.
    Private Sub StartMainForm()
        m_MainForm = New frmMainV2
        fMainForm = m_MainForm
        StartFutureApp()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If m_Db IsNot Nothing Then m_Db.Dispose()
        If m_MainForm IsNot Nothing Then
            m_MainForm.Dispose()
            fMainForm = Nothing
        End If
        Try
            IO.Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub

    <Fact>
    Public Sub ModelSavedInNewFtrsDatabaseOpensAgainWithItsEntities()
        StartMainForm()
        Dim Address As String = Path.Combine(Folder, "Fields.ftrs")
        FutureApp.CreateFtrsDatabase(Address)
        Assert.Equal("SQLite format 3", Text.Encoding.ASCII.GetString(File.ReadAllBytes(Address), 0, 15))
        Dim Db As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(Address)
        m_Db = Db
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
