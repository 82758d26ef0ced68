Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' The program's start as a new user meets it: the main form starts FUTUREApplication, which asks for
''' a licence; the user picks Community and accepts the terms; then a new .ftrs database and a model
''' saved in it from the ribbon.
''' </summary>
<Collection("GUI")>
Public Class StartPathTests

    <Fact>
    Public Sub NewUserPicksCommunityLicenceThenSavesANewModelInANewFtrsDatabase()
        ' The program's thread is started first, as the program's own start makes its first control on the thread
        ' that keeps its windows: Mono's Windows Forms SynchronizationContext posts each Await's continuation to the
        ' thread of the process's first control, and this test's thread ends (the chat bot's answer never came back).
        TestProgram.Start()
        Dim Folder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)
        Dim OldConfig As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Dim OldSettings = MyFutureUserSettings, OldApp = FutureApp, OldMain = fMainForm
        Dim Failure As Exception = Nothing, PinFormShown As Boolean
        Dim Address As String = Path.Combine(Folder, "Start.ftrs")
        ' Mono keeps the user's application data (the settings file) under XDG_CONFIG_HOME: a new user has
        ' none, only a Desktop (where Mono's file dialogs open).
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Folder)
        IO.Directory.CreateDirectory(Folder)
        File.WriteAllText(Path.Combine(Folder, "user-dirs.dirs"), $"XDG_DESKTOP_DIR=""{Folder}""")
        Dim GuiThread As New Threading.Thread(
            Sub()
                Dim Main As frmMainV2 = Nothing
                ' Answers EnterPinForm and New FTRS's file dialog as the user does; any other dialog or a message fails the test.
                Try
                    ClearErrorBoxes()
                    AsUser(
                        Sub()
                            Main = New frmMainV2
                            Main.Show()
                            Assert.True(PinFormShown)
                            Assert.Equal(FUTUREApplication.LicenceLevels.Community, FutureApp.LicenceLevelHeld)
                            Assert.NotEmpty(IO.Directory.GetFiles(Folder, "FuturesUserSettings.xml", SearchOption.AllDirectories))
                            Assert.Same(Main, fMainForm)
                            Assert.True(Main.Visible)
                            Assert.Equal({"File", "Home", "Map Layout", "Results", "Import", "Tools", "Help"}, Main.RibbonControlAdv1.Header.MainItems.Cast(Of ToolStripItem).Select(Function(t) t.Text))

                            ' New FTRS, the address named in its file dialog.
                            Main.NewFTRSToolStripButton.PerformClick()
                            Dim Db As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(Address)
                            Dim Made As Model = Main.CreateNewModel("Start Model", Db, "1")
                            Assert.Same(Made, Main.GetActiveModel(True))
                            Main.QuickSaveToolStripButton.PerformClick()

                            Assert.Equal("SQLite format 3", Text.Encoding.ASCII.GetString(File.ReadAllBytes(Address), 0, 15))
                            Dim Runs = Db.OpenDataTable("SELECT RunName FROM Runs", Nothing).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)))
                            Assert.Contains("Start Model", Runs)
                        End Sub,
                        Sub(f)
                            If NameFile(f, Address) Then Return
                            PinFormShown = True
                            With DirectCast(f, EnterPinForm)
                                .CommunityLicenceRadioButton.Checked = True
                                .LicenceTermsCheckBox.Checked = True
                                .OkButton.PerformClick()
                            End With
                        End Sub)
                Catch ex As Exception
                    Failure = ex
                Finally
                    Main?.Close()
                    FutureApp?.ShutDown()
                    Main?.Dispose()
                End Try
            End Sub) With {.IsBackground = True}
        GuiThread.SetApartmentState(Threading.ApartmentState.STA)
        GuiThread.Start()
        Dim Ended As Boolean = GuiThread.Join(60000)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", OldConfig)
        MyFutureUserSettings = OldSettings : FutureApp = OldApp : fMainForm = OldMain
        Try
            IO.Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
        Assert.True(Ended, "Still running after a minute.")
        If Failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Failure).Throw()
    End Sub

End Class
