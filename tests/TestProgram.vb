Imports System.IO
Imports System.Windows.Forms
Imports FUTURE

''' <summary>
''' The program as the test classes share it: started once, as frmMainV2 starts it (main form and
''' its settings, then FUTUREApplication) with the Community licence a user picks in EnterPinForm,
''' on one STA thread that keeps its message loop. Settings and utility files go to a temp folder.
''' </summary>
Friend Module TestProgram

    ' One folder per test process, deleted by the next start once that process has ended (the test
    ' host is stopped, not closed, so it cannot delete its own).
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath, "FUTURE.Tests", CStr(Process.GetCurrentProcess.Id))
    Private m_Thread As Control

    ''' <summary>
    ''' Runs Body on the program's thread; its failure fails the test, and so does a modal dialog
    ''' left open (by the time limit).
    ''' </summary>
    Friend Sub Run(Body As Action)
        Start()
        Dim Failure As Exception = Nothing
        Dim Done As IAsyncResult = m_Thread.BeginInvoke(New MethodInvoker(
            Sub()
                Try
                    ClearErrorBoxes()
                    Body()
                Catch ex As Exception
                    Failure = ex
                End Try
            End Sub))
        If Not Done.AsyncWaitHandle.WaitOne(60000) Then
            ' The forms left open, by type and text (a message box's by its message, which Mono keeps in msgbox_text).
            Dim Open = Application.OpenForms.Cast(Of Form).Select(Function(f) $"{f.GetType.Name} ""{f.Text}"" {f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)}")
            ' Closed, the modal dialogs leave the program's thread to the next test.
            m_Thread.BeginInvoke(New MethodInvoker(Sub() Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToList.ForEach(Sub(f) f.Close())))
            Assert.True(False, "Still running after a minute: a modal dialog is open. Open forms: " & String.Join("; ", Open))
        End If
        m_Thread.EndInvoke(Done)
        If Failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Failure).Throw()
    End Sub

    ''' <summary>As at the program's start, no error box was shown in the last 10 s (it shows at most three in 10 s).</summary>
    Friend Sub ClearErrorBoxes()
        Array.Clear(CType(GetType(Utilities).GetField("m_TimesOfLastThreeErrorsWithMsgBox", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), Array), 0, 3)
    End Sub

    ''' <summary>
    ''' Runs Body as Run does, with a temp folder for its files; the windows, models and databases
    ''' it left open are closed afterwards.
    ''' </summary>
    Friend Sub RunInProgram(Body As Action(Of String))
        Dim TestFolder As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)
        IO.Directory.CreateDirectory(TestFolder)
        Try
            Run(Sub() Body(TestFolder))
        Finally
            CloseWhatWasOpened(TestFolder)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the windows a test left open (tooltips), its models and the databases it opened in
    ''' TestFolder once their queued writes end, then deletes TestFolder.
    ''' </summary>
    Friend Sub CloseWhatWasOpened(TestFolder As String)
        Run(Sub()
                ' Forms embedded in another (a well form's charts) stay with it.
                For Each Left As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot fMainForm AndAlso Not f.InvokeRequired AndAlso f.TopLevel).ToList
                    Left.Dispose()
                Next
                ' Deleted first, a model closes without asking to be saved.
                For Each M As Model In FutureApp.Models.ToList
                    M.Delete()
                    fMainForm.CloseModel(M, False)
                    ' Read from its database, it reads its wells' historicals on a thread, which
                    ' ends once it is deleted; its database is closed after.
                    CType(GetType(Model).GetField("m_ThreadForReadingWellHistoricals", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(M), Threading.Thread)?.Join()
                Next
                For Each Db In FutureApp.FutureDatabasesInUse.Where(Function(d) d.Address.StartsWith(TestFolder)).ToList
                    Db.PauseUntilBackgroundTransactionsExecuted("")
                    Db.Dispose()
                Next
            End Sub)
        Try
            IO.Directory.Delete(TestFolder, True)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>A new .ftrs database Name in Folder, as File > New FTRS makes it.</summary>
    Friend Function NewDatabase(Folder As String, Name As String) As FUTUREDatabase
        Dim Address As String = Path.Combine(Folder, Name & ".ftrs")
        ' A new database is maintained at its first opening, on a thread of its own while batch writing is on; its removal of data
        ' whose model has no row in Runs yet would take the parts of a model whose first save came sooner than a user's does. With
        ' batch writing off it ends before the database is handed on.
        FutureApp.DisableBatchWritingToAllDatabases = True
        Try
            FutureApp.CreateFtrsDatabase(Address)
        Finally
            FutureApp.DisableBatchWritingToAllDatabases = False
        End Try
        Return FutureApp.FutureDatabaseFromAddress(Address)
    End Function

    ''' <summary>A new model Name in a new .ftrs database Name in Folder, as New FTRS and New Model make them.</summary>
    Friend Function NewModelInNewDatabase(Folder As String, Name As String) As Model
        Return fMainForm.CreateNewModel(Name, NewDatabase(Folder, Name), "1")
    End Function

    ''' <summary>
    ''' A new workbook Name in Folder, its one sheet Sheet1 holding Rows from A1: text, numbers,
    ''' dates as numbers, Nothing left empty. Returns its file.
    ''' </summary>
    Friend Function NewWorkbook(Folder As String, Name As String, ParamArray Rows As Object()()) As String
        Dim File As String = Path.Combine(Folder, Name & ".xlsx")
        Using Engine As New Syncfusion.XlsIO.ExcelEngine
            Dim Book = Engine.Excel.Workbooks.Create({"Sheet1"})
            For r = 0 To Rows.Length - 1
                For c = 0 To Rows(r).Length - 1
                    Dim Value As Object = Rows(r)(c)
                    If TypeOf Value Is String Then
                        Book.Worksheets(0).SetText(r + 1, c + 1, CStr(Value))
                    ElseIf TypeOf Value Is Date Then
                        Book.Worksheets(0).SetNumber(r + 1, c + 1, CDate(Value).ToOADate)
                    ElseIf Value IsNot Nothing Then
                        Book.Worksheets(0).SetNumber(r + 1, c + 1, CDbl(Value))
                    End If
                Next
            Next
            Book.SaveAs(File)
        End Using
        Return File
    End Function

    ''' <summary>
    ''' The explorer of the database at Address as Open Database shows it: its windows made, as on
    ''' screen, so that it reloads when its database changes.
    ''' </summary>
    Friend Function Explorer(Address As String) As EvvezoBrowser
        Dim Browser As EvvezoBrowser = fMainForm.FindExplorerInMDI(Address).ExplorerEvvezoBrowser
        Assert.All({Browser, Browser.TreeView, Browser.ListView}, Sub(c) Assert.NotEqual(IntPtr.Zero, c.Handle))
        Browser.ReloadData()
        Return Browser
    End Function

    ''' <summary>The names in the explorer's list, in order.</summary>
    Friend Function ListNames(Browser As EvvezoBrowser) As IEnumerable(Of String)
        Return Browser.ListView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(n) n)
    End Function

    ''' <summary>
    ''' Closes the model as the ribbon's Close does, answering Save when asked to save the
    ''' changes, and opens it again from its database as the explorer's Open does (which tells a
    ''' model still being written).
    ''' </summary>
    Friend Function CloseSavingAndReopen(M As Model) As Model
        Dim Db As FUTUREDatabase = M.Database, Name As String = M.Name
        AsUser(Sub()
                   Assert.True(fMainForm.CloseModel(M, False))
                   Db.Folders("1").DatabaseRunFromName(Name).Open()
               End Sub, Reply:="Save", Expected:={$"Do you want to save the changes to model '{Name}'?"})
        Return FutureApp.Models.Single(Function(x) x.Database Is Db)
    End Function

    ''' <summary>
    ''' Runs Act as a user at the dialogs it opens (modal ones, and the calculation's progress window
    ''' the main form owns), each met each time it is shown: a message box or task dialog (not an input box) has
    ''' its message noted and is answered with the button Reply names (a box without it fails the test), or if
    ''' none is named with No if it has one, else its default; another dialog
    ''' is posted to Answer, as a click is. A failure of Answer (or no Answer) closes its dialog and
    ''' fails the test, and so do messages other than Expected: each in turn holds the text expected in its
    ''' place. Returns the messages.
    ''' </summary>
    Friend Function AsUser(Act As Action, Optional Answer As Action(Of Form) = Nothing, Optional Reply As String = Nothing, Optional Expected As String() = Nothing) As List(Of String)
        Dim Met As New HashSet(Of Form), Messages As New List(Of String), Failure As Exception = Nothing
        Dim User As New Timer With {.Interval = 100}
        AddHandler User.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Visible AndAlso (x.Modal OrElse x.Owner Is fMainForm) AndAlso Met.Add(x)).ToList
                    ' Hidden, it is met again when shown again (the program keeps its edit forms).
                    AddHandler f.VisibleChanged, Sub() Met.Remove(f)
                    ' Mono's message box paints its text; the program's task dialogs hold theirs in labels.
                    Dim Painted = f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                    If Painted IsNot Nothing OrElse f.GetType Is GetType(Form) AndAlso GetControls(f, GetType(TextBox)).Count = 0 Then
                        Messages.Add(If(Painted?.GetValue(f), String.Join(" ", GetControls(f, GetType(Label)).Select(Function(l) l.Text))))
                        Dim Buttons = GetControls(f, GetType(Button)).Cast(Of Button)
                        Dim Pressed = Buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = If(Reply, "No"))
                        If Reply Is Nothing Then Pressed = If(Pressed, If(TryCast(f.AcceptButton, Button), Buttons.First))
                        If Pressed Is Nothing Then
                            Failure = If(Failure, New Xunit.Sdk.XunitException($"No {Reply} on the box: {Messages.Last}"))
                            f.Close()
                        Else
                            f.BeginInvoke(New MethodInvoker(AddressOf Pressed.PerformClick))
                        End If
                    Else
                        f.BeginInvoke(New MethodInvoker(
                            Sub()
                                Try
                                    Answer(f)
                                Catch ex As Exception
                                    Failure = If(Failure, ex)
                                    f.Close()
                                End Try
                            End Sub))
                    End If
                Next
            End Sub
        User.Start()
        Try
            Act()
        Finally
            User.Dispose()
        End Try
        If Failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Failure).Throw()
        Expected = If(Expected, {})
        Assert.True(Messages.Count = Expected.Length AndAlso Messages.Zip(Expected, Function(m, e) m.Contains(e)).All(Function(x) x),
                    $"Messages expected: {String.Join(" | ", Expected)}; shown: {String.Join(" | ", Messages)}")
        Return Messages
    End Function

    ''' <summary>Clicks the button of that text in the dialog.</summary>
    Friend Sub Press(Parent As Control, Text As String)
        CType(GetControls(Parent, GetType(Button)).First(Function(b) b.Text.Replace("&", "") = Text), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Types Text into Box as a user does: its tab page chosen, the box focused and typed into,
    ''' and left for the next box.
    ''' </summary>
    Friend Sub TypeIn(Box As Control, Text As String)
        Dim Page As Control = Box.Parent
        Do Until Page Is Nothing OrElse TypeOf Page Is TabPage
            Page = Page.Parent
        Loop
        If Page IsNot Nothing Then CType(Page.Parent, TabControl).SelectedTab = Page
        Assert.True(Box.Focus(), Box.Name & " can't be typed in")
        Box.Text = Text
        Box.FindForm.SelectNextControl(Box, True, True, True, True)
    End Sub

    ''' <summary>
    ''' Types Text into the grid's cell as a user does: the cell chosen, edited and left. Returns
    ''' whether the grid took it; one refused is given up.
    ''' </summary>
    Friend Function TypeIn(Cell As DataGridViewCell, Text As String) As Boolean
        Dim Grid = Cell.DataGridView
        Grid.CurrentCell = Cell
        Grid.BeginEdit(True)
        Grid.EditingControl.Text = Text
        TypeIn = Grid.EndEdit()
        Grid.CancelEdit()
    End Function

    ''' <summary>
    ''' The left button pressed on C at the first point (of its client area), the mouse moved
    ''' through the others and let go at the last.
    ''' </summary>
    Friend Sub DragMouse(C As Control, ParamArray Points As Drawing.Point())
        For i = 0 To Points.Length
            Dim At As Drawing.Point = Points(Math.Min(i, Points.Length - 1))
            GetType(Control).GetMethod(If(i = 0, "OnMouseDown", If(i < Points.Length, "OnMouseMove", "OnMouseUp")), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                Invoke(C, {New MouseEventArgs(MouseButtons.Left, 1, At.X, At.Y, 0)})
        Next
    End Sub

    ''' <summary>
    ''' Drags point 2 (the decline point) of the chart's first line 20 pixels left and up with the
    ''' mouse; returns where it was dropped, in the line's values.
    ''' </summary>
    Friend Function DragDeclinePoint(Chart As InteractiveChartForm) As (X As Double, Y As Double)
        Chart.Chart1.Refresh()
        Dim Points = Chart.AdjustableLines(0).AdjustablePointsSeries
        Dim X = CInt(Points.GetHorizAxis.CalcPosValue(Points.XValues(2))), Y = CInt(Points.GetVertAxis.CalcPosValue(Points.YValues(2)))
        DragMouse(Chart.Chart1, New Drawing.Point(X, Y), New Drawing.Point(X - 10, Y - 10), New Drawing.Point(X - 20, Y - 20))
        Return (Points.GetHorizAxis.CalcPosPoint(X - 20), Points.GetVertAxis.CalcPosPoint(Y - 20))
    End Function

    ''' <summary>
    ''' If f is a file dialog (Mono's is a form), names File there and presses its Save or Open.
    ''' Returns whether it was.
    ''' </summary>
    Friend Function NameFile(f As Form, File As String) As Boolean
        If f.GetType.DeclaringType IsNot GetType(CommonDialog) Then Return False
        f.Controls.OfType(Of ComboBox).First(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = File
        CType(f.AcceptButton, Button).PerformClick()
        Return True
    End Function

    ''' <summary>
    ''' Import > Prod Data from Excel: Range of Book into spectre RunName of the database at Address,
    ''' historical or not, read as the option Kind picks (the form's default, cumulatives, if none);
    ''' No to loading more.
    ''' </summary>
    Friend Sub ImportProdDataFromExcel(Address As String, RunName As String, Book As String, Range As String, Historical As Boolean, Optional Kind As Func(Of LoadProductionTableFromExcel, RadioButton) = Nothing)
        AsUser(AddressOf fMainForm.ProdDataFromExcelToolStripButton.PerformClick,
            Sub(f)
                With CType(f, LoadProductionTableFromExcel)
                    .DatabaseTextBox.Text = Address
                    .RunNameTextBox.Text = RunName
                    .ExcelFileTextBox.Text = Book
                    .ExcelRangeTextBox.Text = Range
                    .HistoricalCheckBox.Checked = Historical
                    If Kind IsNot Nothing Then Kind(CType(f, LoadProductionTableFromExcel)).Checked = True
                    .ImportButton.PerformClick()
                End With
            End Sub, Expected:={"Data successfully imported. Would you like to load more data?"})
    End Sub

    ''' <summary>
    ''' Adds a well to M as the ribbon's Add New > Well Element does: in its EditWellForm, Name (if
    ''' given) is typed into the name box and left, Edit runs, then OK. Returns the well's properties.
    ''' </summary>
    Friend Function AddWellThroughForm(M As Model, Edit As Action(Of EditWellForm), Optional Name As String = Nothing) As WellProperties
        Dim NewWell As Well = Nothing
        AsUser(Sub() NewWell = fMainForm.GUIAddNewEntity(GetType(Well), M, True),
               Sub(f)
                   With CType(f, EditWellForm)
                       If Name IsNot Nothing Then TypeIn(.wf1_name, Name)
                       Edit(CType(f, EditWellForm))
                       .OK_Button.PerformClick()
                   End With
               End Sub)
        If Name IsNot Nothing Then Assert.Equal(Name, NewWell.Name)
        Return NewWell(M.ActiveScenario)
    End Function

    ''' <summary>
    ''' A historical spectre "History" in Db of the wells, each producing its stb a month from
    ''' January to April 2020, as an import writes it.
    ''' </summary>
    Friend Function HistoricalSpectre(Db As FUTUREDatabase, ParamArray Wells As (Name As String, PerMonth As Double)()) As DatabaseRun
        Dim History As New DatabaseRun(Db, "History")
        History.SetRunTypetoHistoricalSpectre()
        For Each W In Wells
            Dim Profile As New DatabaseProductionProfile With {.EntityName = W.Name, .EntityType = "Well", .ParentRun = History}
            Profile.DatesArray = {#1/1/2020#, #2/1/2020#, #3/1/2020#, #4/1/2020#}
            Profile.Oil.Cumulative = {0, W.PerMonth, 2 * W.PerMonth, 3 * W.PerMonth}
            Profile.UpdateDatesOfFirstAndLastData()
            Profile.WriteToDatabaseRunWithTimeStepMerging(History, 0)
        Next
        History.SetStartDate(#1/1/2020#)
        History.SetEndDate(#4/1/2020#)
        History.WriteSpectrePropertiesToDB("Two wells", "Test")
        History.SubmitProfilesWriteCompleteCommand()
        Return History
    End Function

    ''' <summary>
    ''' M (a new model in the database for new runs if Nothing) given NewWell_2 beside NewWell_1
    ''' under its head node, the two on exponential declines of 20% a year from 500 and 800 stb/d
    ''' (or of PerYear1 from Rate1 and PerYear2 from Rate2).
    ''' </summary>
    Friend Function TwoWellModel(Optional M As Model = Nothing, Optional Rate1 As Double = 500, Optional PerYear1 As Double = 0.2, Optional Rate2 As Double = 800, Optional PerYear2 As Double = 0.2) As Model
        If M Is Nothing Then
            M = New Model(False)
            M.SetUpScenarioNetworkEtcForNewRun()
            M.SetDatabase(FutureApp.DBForNewRuns)
            M.FolderID = "1"
        End If
        Dim Well1 As Well = M.NodeFoundFromName("NewWell_1", True, True)
        For Each W In {(Well1, Rate1, PerYear1), (New Well(Well1.ParentNode, M.Reservoirs(0), "NewWell_2"), Rate2, PerYear2)}
            Dim Props As WellProperties = W.Item1(M.ActiveScenario)
            Props.ProductionModel.OilWaterDeclineModel.RateModel.SetParametersFrom_D_and_dQ_dX(W.Item3 / 365.25, Props.CumOilAtPredStart, W.Item2, Props.CumOilAtPredStart)
        Next
        Return M
    End Function

    ''' <summary>The map of the model's network, as its map tab shows it.</summary>
    Friend Function MapOf(M As Model) As EntityMapGUI
        Return fMainForm.GetModelGUI(M).GetModelViews.OfType(Of NetworkMap).Single.mapGUI
    End Function

    ''' <summary>
    ''' Home > Save with Calculation on M (a model not shown: the dialog the button opens, for M),
    ''' filled as a user does: monthly from 2030 for Years, to the database and memory, spreadsheet
    ''' exports ticked if Exports, OK; File named when the save asks for a database; Cancel pressed
    ''' in the progress window if Cancel. Uncancelled, a model shown ends with "Model calculations
    ''' completed.", and none has problems. Returns the forecast run of the first forecast.
    ''' </summary>
    Friend Function Calculate(M As Model, Years As Double, Optional File As String = "", Optional Exports As Boolean = False, Optional Cancel As Boolean = False) As ForecastRun
        AsUser(If(M Is FutureApp.ActiveModel, New Action(AddressOf fMainForm.SaveWithCalcOnHomeTabToolStripButton.PerformClick), Sub() fMainForm.ShowCalculateModelDialog(M)),
            Sub(f)
                If TypeOf f Is CalculationProgress Then
                    If Cancel Then Press(f, "Cancel")
                ElseIf Not NameFile(f, File) Then
                    With CType(f, finalform)
                        .StartDateTimePicker.Value = New Date(2030, 1, 1)
                        .EndDateTimePicker.Value = New Date(2030, 1, 1).AddMonths(CInt(Years * 12))
                        .ToDatabaseAndMemoryRadioButton.Checked = True
                        .SpreadsheetExportsCheckBox.Checked = Exports
                        .final_ok.PerformClick()
                    End With
                End If
            End Sub, Expected:=If(M.UseGUIs And Not Cancel, {"Model calculations completed. "}, {}))
        Assert.False(Not Cancel And (M.ErrorEncounteredDuringCalculation Or M.ProblemsEncounteredDuringCalculation Or M.MinorProblemsEncounteredDuringCalculations))
        M.Database.PauseUntilBackgroundTransactionsExecuted("")
        Return M.ForecastDefinitions(0).ForecastRun
    End Function

    Friend Sub Start()
        If m_Thread IsNot Nothing Then Return
        Dim Running = Process.GetProcesses.Select(Function(p) CStr(p.Id)).ToList
        For Each Old In If(IO.Directory.Exists(Path.GetDirectoryName(Folder)), IO.Directory.GetDirectories(Path.GetDirectoryName(Folder)), {})
            If Old = Folder OrElse Not Running.Contains(Path.GetFileName(Old)) Then IO.Directory.Delete(Old, True)
        Next
        Dim Ready As New Threading.ManualResetEvent(False), Failure As Exception = Nothing
        Dim GuiThread As New Threading.Thread(
            Sub()
                Try
                    IO.Directory.CreateDirectory(Folder)
                    ' Mono keeps the settings file under XDG_CONFIG_HOME: the tests get their own.
                    Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Folder)
                    ' Mono's file dialogs open first at the Desktop: one that is there, or they say it isn't.
                    File.WriteAllText(Path.Combine(Folder, "user-dirs.dirs"), $"XDG_DESKTOP_DIR=""{Folder}""")
                    fMainForm = New frmMainV2
                    MyFutureUserSettings.UtilityDirectory = Folder
                    MyFutureUserSettings.IsUsingCommunityLicence = True
                    FutureApp = New FUTUREApplication()
                    FutureApp.ReadLicenceLevelFromSettings()
                    ' As the main form's Load makes it: the list of recent databases that Open Database adds to.
                    GetType(frmMainV2).GetProperty("m_MRUDatabases", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(fMainForm, New MenuItemsMRUList(MyFutureUserSettings.GetMRU("Databases"), fMainForm.OpenDatabaseToolStripDropDownButton, False))
                    Dim Invoker As New Control
                    Invoker.CreateControl()
                    If Invoker.Handle <> IntPtr.Zero Then m_Thread = Invoker
                Catch ex As Exception
                    Failure = ex
                Finally
                    Ready.Set()
                End Try
                If Failure Is Nothing Then Application.Run()
            End Sub) With {.IsBackground = True}
        GuiThread.SetApartmentState(Threading.ApartmentState.STA)
        GuiThread.Start()
        Ready.WaitOne()
        If Failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Failure).Throw()
    End Sub

    ''' <summary>C clicked as a user clicks it, where it is not on screen (the docks and the ribbon's check boxes are not, in the tests).</summary>
    Friend Sub ClickOn(C As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(C, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' The entity edited in its form as a double-click opens it (frmMainV2.GUIEditEntities, which
    ''' keeps its forms for the next edit): Edit fills it and OK is pressed; the messages Expected
    ''' are shown on the way.
    ''' </summary>
    Friend Sub EditInForm(Of F As EditRunEntityForm)(Entity As EntityInModel, Edit As Action(Of F), ParamArray Expected As String())
        AsUser(Sub() fMainForm.GUIEditEntities(New List(Of EntityInModel) From {Entity}, False, False),
               Sub(Form)
                   Edit(CType(Form, F))
                   CType(Form, F).OK_Button.PerformClick()
               End Sub, Expected:=Expected)
    End Sub

    ''' <summary>Selects the explorer list's row of that name, as the user's click does.</summary>
    Friend Sub SelectRow(Browser As EvvezoBrowser, Name As String)
        Browser.ListView.SelectedItems.Clear()
        Dim Row As ListViewItem = Browser.GetItemByName(Name)
        Row.Selected = True
        Browser.ListView.FocusedItem = Row
    End Sub

    ''' <summary>The viewer in front in the reports dock, where a report or a database item opens.</summary>
    Friend Function Docked(Of T As FutureGUIDockableControl)() As T
        Return CType(fMainForm.ReportsDockPage.ActiveDockedControl, T)
    End Function

    ''' <summary>Dialog Edit's Select form met: every entity picked and Edit pressed. False for another form.</summary>
    Friend Function PickedAll(Form As Form) As Boolean
        Dim Selection = TryCast(Form, SelectEntityForm)
        If Selection Is Nothing Then Return False
        Selection.SelectAllButton.PerformClick()
        Selection.OKButton.PerformClick()
        Return True
    End Function

    ''' <summary>
    ''' A Create from Excel job, the ribbon's Item: a workbook in Folder of Rows and their range given,
    ''' OK (a list refused leaves the form open, and the user cancels it); it says the messages Expected.
    ''' </summary>
    Friend Sub CreateFromExcel(Item As ToolStripItem, Folder As String, Expected As String(), ParamArray Rows As Object()())
        Dim Book As String = NewWorkbook(Folder, "List", Rows)
        AsUser(AddressOf Item.PerformClick,
            Sub(f)
                With CType(f, CreateEntitiesFromExcel)
                    .TextWorkbook.Text = Book
                    .DataBox.Text = $"Sheet1!A1:{ChrW(AscW("A"c) + Rows(0).Length - 1)}{Rows.Length}"
                    .OKButton.PerformClick()
                    If .Visible Then .CancelButton_Renamed.PerformClick()
                End With
            End Sub, Expected:=Expected)
    End Sub

    ''' <summary>
    ''' M's window made the active one and Entity's name selected on its approvals table's Wells or
    ''' Nodes tab, as the user's click does. Returns the tab's grid.
    ''' </summary>
    Friend Function SelectInApprovals(M As Model, Entity As EntityInModel) As EvvezoDataGridView
        Dim GUI As ModelMainGUIControl = fMainForm.GetModelGUI(M)
        fMainForm.ActiveDockedControl = GUI
        GUI.DisplayApprovalsView()
        Dim Table As MACTableForm = GUI.GetModelViews.OfType(Of MACTableForm).Single
        Dim Grid = If(TypeOf Entity Is Well, Table.WellsDGV, Table.NodesDGV)
        Table.TabControl1.SelectedTab = If(TypeOf Entity Is Well, Table.WellsTabPage, Table.NodesTabPage)
        ' Its window made, as on screen, before the click.
        Assert.NotEqual(IntPtr.Zero, Grid.Handle)
        Grid.ClearSelection()
        Grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Tag Is Entity).Cells.Cast(Of DataGridViewCell).First(Function(c) CStr(c.Value) = Entity.Name).Selected = True
        Return Grid
    End Function

    ''' <summary>
    ''' The entities' table opened as the ribbon's Table Edit does (frmMainV2.GUIEditEntities with the
    ''' table view): once the table of type T is shown, User works in it and closes it; the messages
    ''' Expected are shown on the way. Returns the table's result.
    ''' </summary>
    Friend Function EditInTable(Of T As Form)(Entities As List(Of EntityInModel), User As Action(Of T), ParamArray Expected As String()) As DialogResult
        Dim Result As DialogResult
        AsUser(Sub() Result = fMainForm.GUIEditEntities(Entities, True, False), Sub(f) User(CType(f, T)), Expected:=Expected)
        Return Result
    End Function

End Module
