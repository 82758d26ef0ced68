Imports System.IO
Imports FUTURE

''' <summary>
''' The .ftrl login file, a made-up PIN at start-up, and a group of rows written with batch writing off.
''' </summary>
Public Class DatabaseTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own temporary folder, named by a GUID, which is created by the
    ''' constructor and closed by Dispose.
    ''' </summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)

    Public Sub New()
        IO.Directory.CreateDirectory(Folder)
        TestProgram.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        TestProgram.CloseWhatWasOpened(Folder)
    End Sub

    <Fact>
    Public Sub FtrlLoginReadsBackOnlyWithItsPasswordAndFromItsPlace()
        ' File > New FTRL: the file named, the login typed in, restricted to its location, OK; No to the Database Explorer.
        Dim Address As String = Path.Combine(Folder, "Server.ftrl")
        ' The handler receives each dialog in turn. The file dialog is answered by NameFile and
        ' ends the call early, and the login form is filled in next. Expected is the question
        ' answered with No.
        TestProgram.Run(Sub() AsUser(AddressOf fMainForm.NewFTRLToolStripButton.PerformClick,
                                     Sub(f)
                                         If NameFile(f, Address) Then Return
                                         With CType(f, DbLoginSpecificationForm)
                                             TypeIn(.ServerTextBox, "127.0.0.1")
                                             TypeIn(.PortTextBox, "1433")
                                             TypeIn(.DatabaseTextBox, "Fields")
                                             TypeIn(.UserTextBox, "planner")
                                             ' The password contains <, &, > and ;, all of which
                                             ' the read-back must return unchanged.
                                             TypeIn(.PasswordTextBox, "s3<&>t;x")
                                             ' The file is restricted to its location, which the
                                             ' copy to another path tests below.
                                             .RestrictLocationCheckBox.Checked = True
                                             .OK_Button.PerformClick()
                                         End With
                                     End Sub, Expected:={"Is this a FUTURES database?"}))

        ' Read with the same file key the program uses, so every login field must come back.
        Dim Read As New FtrlContent With {.FileAddress = Address, .FilePassword = GenericDatabase.FtrlFilePassword}
        Assert.True(Read.ReadFromFile())
        Assert.Equal({"127.0.0.1", "Fields", "planner", "s3<&>t;x"}, {Read.ServerName, Read.DatabaseName, Read.UserName, Read.DatabasePassword})
        Assert.Equal(1433, Read.Port)
        ' The type is not typed in, so this checks the kind the form records on its own.
        Assert.Equal(DatabaseType.ftMicrosoftSQLServer, Read.DatabaseType)

        Dim WrongKey As New FtrlContent With {.FileAddress = Address, .FilePassword = "not the password"}
        Dim Opened As Boolean = False
        ' A wrong key may either throw ApplicationException or return False. Both count as not
        ' opened, and the user name must not have been read.
        Try
            Opened = WrongKey.ReadFromFile()
        Catch ex As ApplicationException
        End Try
        Assert.False(Opened)
        Assert.NotEqual("planner", WrongKey.UserName)

        Dim Moved As String = Path.Combine(Folder, "Moved.ftrl")
        ' A byte copy of the file at another path, with the right key.
        File.Copy(Address, Moved)
        Dim ReadMoved As New FtrlContent With {.FileAddress = Moved, .FilePassword = GenericDatabase.FtrlFilePassword}
        ' The restricted file refuses to open away from where it was written, and the database
        ' password is left empty.
        Assert.Throws(Of ApplicationException)(Function() ReadMoved.ReadFromFile())
        Assert.Equal("", ReadMoved.DatabasePassword)
    End Sub

    <Fact>
    Public Sub GroupWrittenWithBatchWritingOffKeepsTheRowsThatDoNotFail()
        ' With batch writing off, as low memory turns it off, a group of two folder rows, the second
        ' taking the head folder's FolderID, is written at once: the first row stays and the failure is shown.
        TestProgram.Run(
            Sub()
                Dim Db As FUTUREDatabase = NewDatabase(Folder, "Fields")
                ' Each value set below becomes one FutureFolders row when it is submitted to the
                ' group.
                Dim Insert As New SqlInsertion(Db) With {.TableName = "FutureFolders"}
                Insert.AddField("FolderID", , FutureDataType.ftInteger)
                Insert.AddField("FolderName", , FutureDataType.ftString)
                Insert.AddField("FolderParent", , FutureDataType.ftdouble)
                ' Set inside Try, so that Finally turns batch writing back on even if an assertion
                ' fails, leaving later tests unaffected.
                FutureApp.DisableBatchWritingToAllDatabases = True
                Try
                    ' The second row reuses the head folder's FolderID, so only that row's insert
                    ' fails.
                    For Each Row In {(50, "Archive"), (CInt(Db.HeadFolder.ID), "Head again")}
                        Insert.ChangeValue("FolderID", Row.Item1)
                        Insert.ChangeValue("FolderName", Row.Item2)
                        Insert.ChangeValue("FolderParent", CDbl(Db.HeadFolder.ID))
                        ' Each row is only queued here; nothing is written until SubmitGroup.
                        Insert.SubmitCurrentValuesToGroup()
                    Next
                    ' The group's failure must be shown to the user with this message.
                    AsUser(AddressOf Insert.SubmitGroup, Expected:={"Final failure of database commands"})
                Finally
                    FutureApp.DisableBatchWritingToAllDatabases = False
                    ' Clears the flag that the failed write sets, so later tests do not find a
                    ' reported error.
                    FutureApp.ErrorEncounteredAndReportedOnlyToLog = False
                End Try
                ' The first row survives the second row's failure.
                Assert.Equal({"Archive"}, Db.OpenDataTable("SELECT FolderName FROM FutureFolders WHERE FolderID = 50", Nothing).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
            End Sub)
    End Sub

    <Fact>
    Public Sub MadeUpPinGrantsNoLevel()
        ' An arbitrary PIN maps to no licence level.
        Assert.Equal(FUTUREApplication.LicenceLevels.None, FutureApp.GetLicenceLevelFromPIN(123456789.0))
    End Sub

End Class
