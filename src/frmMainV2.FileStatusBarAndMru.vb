' Handles the main form's file-opening, most-recently-used lists, status bar and a set of ribbon
' buttons that each show a modal dialog. Opening starts from a file dialog or an MRU entry, goes
' through FutureApp's database lookup, and ends in a run browser, a database explorer or a model
' GUI. Successful opens are added to the MRU lists, and failed ones remove their entry. Status
' text and progress can be sent from any thread: calls from other threads are queued on the thread
' pool and marshalled back with Invoke, and per-kind flags drop extra requests while one is
' pending. The FPR selection form and the profile form are kept in fields and reused until the
' user cancels them.
Imports FutureDB.Debugger
Imports Microsoft.VisualBasic.FileIO
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms
Partial Public Class frmMainV2
    Inherits Syncfusion.Windows.Forms.Tools.RibbonForm

    ''' <summary>
    ''' Opens one or more model runs. An empty FileToOpen makes the user pick a database file. Any
    ''' other value is used as the database address directly. The database must resolve through
    ''' FutureApp before the run browser is shown. Only the items picked in the browser that are
    ''' DatabaseRun instances are opened. The wait cursor set here is restored on every early exit
    ''' and at the end.
    ''' </summary>
    Private Sub FileOpen_Renamed(Optional ByRef FileToOpen As String = "")

        Dim fileAddress As String
        Dim fileNameAndDBExtension As String
        Dim FileOpenDialogFilterIndex As Integer

        Dim thisCursor As Cursor = Cursors.WaitCursor
        Utilities.SetMicePointers(thisCursor)

        Try
            Dim FPD As New FutureOpenFileDialog
            ' An empty string means no file was passed in, so the dialog decides the file. The
            ' optional default also lands here.
            If FileToOpen = "" Then
                With FPD.OFD
                    .FileName = ""
                    .Title = "Open"
                    FileOpenDialogFilterIndex = MyFutureUserSettings.FileOpenDialogFilterIndex
                    ' Only stored indexes 1 to 4 are applied. A stored 0 or 5 leaves the dialog's
                    ' own filter choice unchanged.
                    If FileOpenDialogFilterIndex > 0 And FileOpenDialogFilterIndex < 5 Then .FilterIndex = FileOpenDialogFilterIndex
                    .ShowDialog(Me)
                    ' A cancelled dialog leaves FileName empty. The cursor is reset before leaving
                    ' so it does not stay on wait.
                    If Len(.FileName) = 0 Then
                        thisCursor = Cursors.Default
                        Utilities.SetMicePointers(thisCursor)
                        Exit Sub
                    End If
                    fileNameAndDBExtension = .FileName
                    ' The filter the user ended on is remembered and restored by the next dialog
                    ' here or in PromptForDBFileName.
                    MyFutureUserSettings.FileOpenDialogFilterIndex = .FilterIndex
                End With
            Else
                fileNameAndDBExtension = FileToOpen
            End If

            ' When the lookup returns Nothing, the method stops quietly and no browser is shown.
            If FutureApp.FutureDatabaseFromAddress(fileNameAndDBExtension) Is Nothing Then
                thisCursor = Cursors.Default
                Utilities.SetMicePointers(thisCursor)
                Exit Sub
            End If

            ' The browser is told to use the OpenRun recent folder. OpenDatabaseRun updates that
            ' folder after each model opens, so the browser starts where the user last opened a
            ' run.
            Dim OpenRunExp As New OpenRunExplorer(fileNameAndDBExtension, FUTUREDatabase.RecentFolderTypes.OpenRun, EvvezoBrowser.TypesToOpen.Models, False)

            OpenRunExp.OpenRunEvvezoBrowser.SortListView(-1, SortOrder.Descending)

            OpenRunExp.ShowDialog(Me)

            If OpenRunExp.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
                thisCursor = Cursors.Default
                Utilities.SetMicePointers(thisCursor)
                OpenRunExp.Dispose()
                Exit Sub
            End If

            ' IsAssignableFrom also accepts subclasses of DatabaseRun. Any other kind of selected
            ' item, such as a folder, is skipped.
            For Each selectedItem As DatabaseItem In OpenRunExp.OpenRunEvvezoBrowser.SelectedDatabaseItems
                If GetType(DatabaseRun).IsAssignableFrom(selectedItem.GetType) Then
                    CType(selectedItem, DatabaseRun).Open()
                End If
            Next
            OpenRunExp.Dispose()
            OpenRunExp = Nothing

            thisCursor = Cursors.Default
            Utilities.SetMicePointers(thisCursor)

        Catch exc As Exception
            Utilities.ErrorsFromGUI(True, exc)
        End Try

    End Sub

    Private Sub HelpCreditsToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpCreditsToolStripButton.Click
        Try
            ' Using disposes the modal form as soon as ShowDialog returns. The same pattern is
            ' used by the other button handlers in this file. Exceptions go to the shared GUI
            ' error reporter.
            Using Credit As New frmCredits
                Credit.ShowDialog(Me)
            End Using
        Catch exc As Exception
            Utilities.ErrorsFromGUI(True, exc)
        End Try
    End Sub

    Private Sub ExportChartAsPictureToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportChartAsPictureToolStripButton.Click

        Try
            Using DP As New JPEGDeclinePlots
                DP.ShowDialog(Me)
            End Using

        Catch exc As Exception
            Utilities.ErrorsFromGUI(True, exc)
        End Try
    End Sub

    Private Sub UsersAndAdminsToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UsersAndAdminsToolStripButton.Click
        Try
            Using UandA As New frmUsersAndAdmins
                UandA.ShowDialog(Me)
            End Using

        Catch exc As Exception
            Utilities.ErrorsFromGUI(True, exc)
        End Try

    End Sub
    Private Sub ProdDataFromDatabaseToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProdDataFromDatabaseToolStripButton.Click
        Try
            Using LoadFDB As New LoadProductionTableFromDatabase
                LoadFDB.ShowDialog(Me)
            End Using


        Catch exc As Exception
            Utilities.ErrorsFromGUI(True, exc)
        End Try

    End Sub

    Private Sub ProdDataFromExcelToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProdDataFromExcelToolStripButton.Click
        Try
            Using HistoryProfile As New LoadProductionTableFromExcel
                HistoryProfile.ShowDialog(Me)
            End Using

        Catch exc As Exception
            Utilities.ErrorsFromGUI(True, exc)
        End Try

    End Sub

    Private Sub ProdDataFromRSMToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProdDataFromRSMToolStripButton.Click
        Try
            Using LoadR As New LoadRSMData
                LoadR.ShowDialog(Me)
            End Using

        Catch exc As Exception
            Utilities.ErrorsFromGUI(True, exc)
        End Try

    End Sub

    Private Sub ImportVFPTableToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportVFPTableToolStripButton.Click
        Try
            Using LoadVFP As New LoadVFPTables
                LoadVFP.ShowDialog(Me)
            End Using


        Catch exc As Exception
            Utilities.ErrorsFromGUI(True, exc)
        End Try

    End Sub

    Private Sub ImportImageToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportImageToolStripButton.Click
        Try
            Using LoadImg As New LoadImage
                LoadImg.ShowDialog(Me)
            End Using


        Catch exc As Exception
            Utilities.ErrorsFromGUI(True, exc)
        End Try

    End Sub
    Private Sub OptionsToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsToolStripButton.Click
        Try
            ShowOptions()

        Catch exc As Exception
            Utilities.ErrorsFromGUI(True, exc)
        End Try

    End Sub

    ''' <summary>
    ''' One handler serves the split button and both menu items. The sender decides whether the log
    ''' is filtered.
    ''' </summary>
    Private Sub ViewSessionLogToolStripSplitButton_Click(sender As Object, e As EventArgs) Handles ViewSessionLogToolStripSplitButton.ButtonClick,
        SessionLogToolStripMenuItem.Click,
        LogOfCurrentCalculationRunToolStripMenuItem.Click


        Try

            Dim OnlyCurrentCalcRun As Boolean

            ' Only the current-calculation-run menu item sets the filter. The split button face
            ' and the session-log item both show the whole session log.
            If sender Is LogOfCurrentCalculationRunToolStripMenuItem Then OnlyCurrentCalcRun = True Else OnlyCurrentCalcRun = False

            Using LookAtLogFile As New LogOfCurrentSession
                LookAtLogFile.ReadLog(OnlyCurrentCalcRun)
                LookAtLogFile.ShowDialog(Me)
            End Using

        Catch exc As Exception
            Utilities.ErrorsFromGUI(True, exc)
        End Try
    End Sub

    Private Sub ExportProfilesToExcelToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportProfilesToExcelToolStripButton.Click
        Try
            Using RD As New ResampleDataAndResultsForm
                RD.ShowDialog(Me)
            End Using
        Catch exc As Exception

            Utilities.ErrorsFromGUI(True, exc)
        End Try
    End Sub


    Public Sub SetPopUpItemsVisibility(Optional AddWell As Boolean = True, Optional AddNode As Boolean = True, Optional Copy As Boolean = True,
                                       Optional Paste As Boolean = True, Optional Delete As Boolean = True, Optional EditNode As Boolean = True,
                                       Optional EditRes As Boolean = True, Optional EditWells As Boolean = True, Optional EditChanges As Boolean = True,
                                       Optional EditNetwork As Boolean = True, Optional ViewPlot As Boolean = True)

    End Sub
    Private Sub RemoveUserLockToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveUserLockToolStripButton.Click

        Try
            Using LR As New LockedRunsForm
                LR.ShowDialog(Me)
            End Using

        Catch exc As Exception
            Utilities.ErrorsFromGUI(True, exc)
        End Try

    End Sub
    Private Sub ChangeDBItemNameToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeDBItemNameToolStripButton.Click
        Try
            ' The exception is thrown on purpose so the refusal reaches the user through the same
            ' error reporter as real failures.
            Throw New System.ApplicationException("Renaming of items prohibited by database security rules")

        Catch exc As Exception
            Utilities.ErrorsFromGUI(True, exc)
        End Try

    End Sub

    Private Sub RefreshAllDBConnectionsToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshAllDBConnectionsToolStripButton.Click
        Try
            ' Every database in use is disposed first. The forced, blocking, compacting collection
            ' that follows then reclaims the released objects straight away instead of waiting for
            ' a later collection.
            FutureApp.DisposeOfAllFutureDatabasesInUse()
            GC.Collect(GC.MaxGeneration, GCCollectionMode.Forced, True, True)

        Catch exc As Exception

            Utilities.ErrorsFromGUI(True, exc)

        End Try

    End Sub

    Private Sub ShowOptions()
        Using Options As New frmOptions
            Options.ShowDialog(Me)
        End Using
    End Sub

    Private Sub UndoListToolStripButton_Click(sender As Object, e As EventArgs) Handles UndoListToolStripButton.Click
        Try
            Using undoForm As New undo
                undoForm.ShowDialog(Me)
            End Using

        Catch exc As Exception
            Utilities.ErrorsFromGUI(True, exc)
        End Try

    End Sub

    Private Sub UndoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoToolStripButton.Click
        Try

            ' False is passed to GetActiveModel, and Nothing is handled on the next line. The
            ' button therefore does nothing when no model is active or its edit list is empty.
            Dim SelectedModel As Model = GetActiveModel(False)

            If SelectedModel Is Nothing OrElse SelectedModel.UserEdits.Count = 0 Then Exit Sub
            With SelectedModel
                ' The newest edit is the last item in UserEdits. The completion event lets
                ' listeners refresh after the undo.
                .UserEdits.Item(.UserEdits.Count - 1).Undo()
                .RaiseUserActionCompletedEvent(Me)
            End With

            Utilities.WriteToLog("Changes undone", True, SelectedModel, Utilities.LogEntry.EntryTypes.Information)

        Catch exc As Exception
            Utilities.ErrorsFromGUI(True, exc)
        End Try

    End Sub

    Private Sub RedoToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RedoToolStripButton.Click

        EvvezoTaskDialog.EvvezoMessageBox.Show("Feature not yet implemented")

    End Sub

    Private Sub UpdateLicenseKeyToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateLicenseKeyToolStripButton.Click
        Try
            Using lk As New EnterPinForm
                lk.ShowDialog(Me)
            End Using

        Catch exc As Exception
            Utilities.ErrorsFromGUI(True, exc)
        End Try

    End Sub


    ''' <summary>
    ''' Two buttons share this handler. The selection form is created once and kept in
    ''' m_FPRSelectionForm. Any close other than Cancel keeps it alive, so its state is reused the
    ''' next time it is shown.
    ''' </summary>
    Private Sub ViewFPRChartToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewFPRChartButton.Click, ViewFPRChartToolStripButton.Click
        Try
            'FPR vs Time plot
            If m_FPRSelectionForm Is Nothing Then
                m_FPRSelectionForm = New FPRSelectionForm
            End If
            m_FPRSelectionForm.ShowDialog(Me)
            ' Only a Cancel close drops the cached form. The next click then builds a fresh one.
            If m_FPRSelectionForm.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
                m_FPRSelectionForm.Dispose()
                m_FPRSelectionForm = Nothing
            End If


        Catch exc As Exception
            Utilities.ErrorsFromGUI(True, exc)
        End Try

    End Sub

    Private Sub ViewProfilesChartToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewForecastButton.Click, ViewProfilesChartToolStripButton.Click
        Dim NewCursor As System.Windows.Forms.Cursor


        ' The wait cursor is restored in Finally, so it resets whether the form opens normally or
        ' an exception is reported.
        Try
            NewCursor = Cursors.WaitCursor
            Utilities.SetMicePointers(NewCursor)

            ShowForecastSelectionForm(GetActiveModel(True), Nothing)

        Catch exc As Exception
            Utilities.ErrorsFromGUI(True, exc)
        Finally
            NewCursor = Cursors.Default
            Utilities.SetMicePointers(NewCursor)
        End Try

    End Sub
    ''' <summary>
    ''' Shows the forecast/profile selection form. The cached m_FrmProfileOnScreen is reused unless
    ''' preselected names are supplied, in which case the old form is disposed and a new one is
    ''' built. This way the names are applied by a fresh form load. Passing Nothing for both
    ''' arguments reuses the cached form and clears its preselections.
    ''' </summary>
    Friend Sub ShowForecastSelectionForm(Optional preselectedModel As Model = Nothing, Optional preselectedNames As System.Collections.Generic.SortedSet(Of String) = Nothing)
        If m_FrmProfileOnScreen Is Nothing Or preselectedNames IsNot Nothing Then
            If m_FrmProfileOnScreen IsNot Nothing Then m_FrmProfileOnScreen.Dispose()
            m_FrmProfileOnScreen = New frmProfileOnScreen
        End If

        With m_FrmProfileOnScreen
            .PreselectedModel = preselectedModel
            .NamesToBeSelectedAtFormLoad = preselectedNames
            .ShowDialog(Me)
            ' As with the FPR form, a Cancel close disposes the cached form, and any other result
            ' keeps it for the next call.
            If m_FrmProfileOnScreen.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
                m_FrmProfileOnScreen.Dispose()
                m_FrmProfileOnScreen = Nothing
            End If

        End With
    End Sub

    ''' <summary>
    ''' Must run on the UI thread. Clearing the queued flag first lets the next cross-thread text
    ''' update be queued while this one is being painted.
    ''' </summary>
    Private Sub UpdateStatusBarText_ThreadUnsafe(ByVal UpdateText As String)

        m_UpdateForStatusBarTextAlreadyInQueue = False

        ToolStripStatusLabel.Text = UpdateText


        ' Refresh repaints at once, so the text shows even when the UI thread is busy and messages
        ' are not being pumped.
        StatusStripEx1.Refresh()

    End Sub

    ''' <summary>
    ''' Callable from any thread. On the UI thread the label is set directly. From another thread at
    ''' most one update is queued at a time, and further calls are dropped until the queued one
    ''' runs, so the label shows the text of the call that got queued.
    ''' </summary>
    Public Sub UpdateStatusBarText(ByVal UpdateText As String)

        ' This code will be executed by any thread when called. Notice that it uses the .InvokeRequired property to detect if you are running on a different thread
        If Me.InvokeRequired Then
            Dim args(0) As Object
            args(0) = UpdateText
            ' The flag is set before queueing and cleared by UpdateStatusBarText_ThreadUnsafe. A
            ' burst of worker calls therefore produces one Invoke instead of one per call.
            If m_UpdateForStatusBarTextAlreadyInQueue = False Then
                m_UpdateForStatusBarTextAlreadyInQueue = True
                InvokeOnWorkerThread(DelegatetoUpdateStatusBarText, args)
            Else
                Exit Sub
            End If
        Else
            UpdateStatusBarText_ThreadUnsafe(UpdateText)
        End If
    End Sub

    ''' <summary>
    ''' Must run on the UI thread. A fraction at or near 1 ends progress display, and any other
    ''' value shows the bar with the text as both tooltip and status label.
    ''' </summary>
    Private Sub UpdateStatusStripProgressBar_ThreadUnsafe(ByVal ProgressFraction As Double, ByVal TextForToolTip As String)

        m_UpdateForStatusStripProgressBarAlreadyInQueue = False


        ' The 0.999999 threshold makes rounding errors count as complete. For example, 0.9999995
        ' hides the bar and sets the label to Ready.
        If ProgressFraction > 0.999999 Then

            ToolStripProgressBar.Visible = False

            ToolStripStatusLabel.Text = "Ready"
        Else

            ' Negative fractions are clamped to 0. There is no upper clamp because anything above
            ' 0.999999 took the other branch.
            If ProgressFraction < 0 Then ProgressFraction = 0

            With ToolStripProgressBar
                .Visible = True
                ' The fraction is scaled to a percentage. For example, 0.37 gives 37, and 0.4567
                ' gives CInt(45.67), which is 46.
                .Value = CInt(100 * ProgressFraction)
                .ToolTipText = TextForToolTip
            End With

            ToolStripStatusLabel.Text = TextForToolTip


            StatusStripEx1.Refresh()
        End If

    End Sub
    ''' <summary>
    ''' Callable from any thread. Cross-thread calls are dropped once the form is closing or
    ''' disposed. When OmitIfOtherUpdateAlreadyInQueue is True and an update is already pending,
    ''' intermediate values are skipped. A fraction of 1 or more is always queued, so the bar still
    ''' gets hidden at the end.
    ''' </summary>
    Public Sub UpdateStatusStripProgressBar(ByVal ProgressFraction As Double, ByVal TextForToolTip As String, ByVal OmitIfOtherUpdateAlreadyInQueue As Boolean)

        ' This code will be executed by any thread when called. Notice that it uses the .InvokeRequired property to detect if you are running on a different thread
        If Me.InvokeRequired Then 'Call the delegate to call the same function on the main GUI thread.
            Dim args(1) As Object
            args(0) = ProgressFraction
            args(1) = TextForToolTip

            If IsClosing Or Me.IsDisposed Then Exit Sub

            ' Skipping needs all three conditions. Callers that pass False for the omit flag
            ' always queue, even when another update is pending.
            If m_UpdateForStatusStripProgressBarAlreadyInQueue And OmitIfOtherUpdateAlreadyInQueue And ProgressFraction < 1 Then
                'other update already in queue => ignore
            Else
                m_UpdateForStatusStripProgressBarAlreadyInQueue = True
                InvokeOnWorkerThread(DelegatetoUpdateStatusStripProgressBar, args)
            End If
        Else
            UpdateStatusStripProgressBar_ThreadUnsafe(ProgressFraction, TextForToolTip)
        End If
    End Sub

    'http://www.vbforums.com/showthread.php?390490-Easy-way-to-call-a-subroutine-on-the-GUI-thread-from-a-worker-thread
    ''' <summary>
    ''' The caller returns at once. A thread-pool thread does the blocking Invoke, so a worker
    ''' thread never waits on the UI thread.
    ''' </summary>
    Private Sub InvokeOnWorkerThread(ByVal method As [Delegate], ByVal ParamArray args() As Object)
        ' Checked on the calling thread so nothing is queued once the form is going away.
        ' InvokeUsingCallState checks again because the form can close while the item waits in the
        ' pool.
        If Me.IsDisposed = True Or Me.Disposing = True Then Exit Sub
        ' This code will be executed by any thread when called. It passes the delegate and its arguments to .QueueUserWorkItem() as the call back state
        System.Threading.ThreadPool.QueueUserWorkItem(New System.Threading.WaitCallback _
           (AddressOf InvokeUsingCallState), New Object() {method, args})
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread. Invoke blocks this pool thread, not the original caller, until
    ''' the UI thread has run the delegate.
    ''' </summary>
    Private Sub InvokeUsingCallState(ByVal state As Object)
        ' This code will be executed from a thread obtained from the thread pool
        Try
            ' The form can start closing between queueing and running. Returning here avoids
            ' invoking onto a form that is being torn down.
            If IsClosing Or Me.IsDisposed Or Me.Disposing Then Exit Sub
            Dim callState As Object() = state
            Me.Invoke(CType(callState(0), [Delegate]), CType(callState(1), Object()))
        Catch ex As Exception
            'forget about error
        End Try

    End Sub

    Private Sub HelpAboutToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpAboutToolStripButton.Click
        Try
            Using ab As New frmAbout
                ab.ShowDialog(Me)
            End Using

        Catch exc As Exception
            Utilities.ErrorsFromGUI(True, exc)
        End Try
    End Sub


    ''' <summary>
    ''' Saves the active model, optionally into a new database or under a new name. The database's
    ''' GUI-update event and the model-changed event are then raised so open explorers and views
    ''' pick up the saved state. With no active model, the user gets a message instead.
    ''' </summary>
    Private Sub SaveActiveModel(ByVal IsNewDBNeeded As Boolean, ByVal IsNewNameNeeded As Boolean, Optional ByVal newDBAddress As String = "")
        Dim m As Model = GetActiveModel(True)


        If m IsNot Nothing Then
            m.FileSaveFromGUI(IsNewDBNeeded, IsNewNameNeeded, newDBAddress)
            m.Database.RaiseGuiNeedsUpdatingEvent(Me)
            RaiseModelChanged(New FutureEventArgs(m))
        Else
            EvvezoTaskDialog.ShowInformationMessage(Me, "There is no open Model to save.", "", My.Application.Info.ProductName, "")
        End If
    End Sub

    ''' <summary>
    ''' Shows the open-file dialog pre-filled with defaultDBFileName and returns the chosen path.
    ''' The stored filter index is read and written in the same way as in FileOpen_Renamed.
    ''' </summary>
    Private Function PromptForDBFileName(Optional ByVal defaultDBFileName As String = "") As String
        Dim FileOpenDialogFilterIndex As Integer, DBAddress As String

        Using FPD As New FutureOpenFileDialog
            With FPD.OFD
                .FileName = defaultDBFileName
                .Title = "Open Database Explorer"
                FileOpenDialogFilterIndex = MyFutureUserSettings.FileOpenDialogFilterIndex
                If FileOpenDialogFilterIndex > 0 And FileOpenDialogFilterIndex < 5 Then .FilterIndex = FileOpenDialogFilterIndex
                .ShowDialog(Me)
                Dim thisCursor1 As Cursor = Cursors.Default
                Utilities.SetMicePointers(thisCursor1)
                ' The filter choice is saved only when a file name came back, so a cancelled
                ' dialog does not overwrite the stored index.
                If Len(.FileName) > 0 Then MyFutureUserSettings.FileOpenDialogFilterIndex = .FilterIndex
                DBAddress = .FileName
            End With
        End Using
        Return DBAddress
    End Function
    Private Sub OpenDatabase()
        Try
            Dim DBAddress As String = PromptForDBFileName()
            ' Blank or whitespace-only results are treated as no choice and nothing is opened.
            If String.IsNullOrWhiteSpace(DBAddress) = False Then OpenDBExplorer(DBAddress)
        Catch exc As Exception
            Utilities.ErrorsFromGUI(True, exc)
        End Try
    End Sub

    ''' <summary>
    ''' Raised by the database MRU list. An exception while opening removes that entry so it is not
    ''' offered again, and is then reported.
    ''' </summary>
    Private Sub OpendDBFromMRU(ByVal DBAddress As String) Handles m_MRUDatabases.OpenFile
        Try
            OpenDBExplorer(DBAddress)
        Catch exc As Exception
            m_MRUDatabases.RemoveEntry(DBAddress)
            Utilities.ErrorsFromGUI(True, exc)
        End Try
    End Sub

    ''' <summary>
    ''' Finds or builds the explorer for DBAddress through FindExplorerInMDI. On success the address
    ''' moves into the database MRU list and the explorer becomes the active docked control. On
    ''' failure the user is told and the address is removed from the list.
    ''' </summary>
    Friend Sub OpenDBExplorer(ByVal DBAddress As String)
        Dim DBExplorer As Explorer = FindExplorerInMDI(DBAddress)

        If DBExplorer Is Nothing Then
            EvvezoTaskDialog.EvvezoMessageBox.Show("'" & DBAddress & "' could not be opened.",
                            "Open Database",
                            System.Windows.Forms.MessageBoxButtons.OK,
                            System.Windows.Forms.MessageBoxIcon.Exclamation)
            m_MRUDatabases.RemoveEntry(DBAddress)
            Exit Sub
        End If
        m_MRUDatabases.AddEntry(DBAddress)

        ActiveDockedControl = DBExplorer
    End Sub

    ''' <summary>
    ''' Records the run in the model MRU list, keyed by long name and database address, and records
    ''' its database in the database MRU list. Failures are ignored so a list problem never blocks
    ''' opening the run.
    ''' </summary>
    Friend Sub AddDBRunToMRU(ByVal dbRunToAdd As DatabaseRun)
        Try
            Dim DBAddress As String = dbRunToAdd.Database.Address
            m_MRUFutureModels.AddEntry(dbRunToAdd.LongName, DBAddress)
            m_MRUDatabases.AddEntry(DBAddress)
        Catch exc As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Raised by the model MRU list. As with databases, an exception while opening removes the
    ''' entry before it is reported.
    ''' </summary>
    Private Sub OpenDBRunFromMRU(ByVal runLongName As String, ByVal DBAddress As String) Handles m_MRUFutureModels.OpenFile
        Try
            OpenFutureModel(runLongName, DBAddress)
        Catch exc As Exception
            m_MRUFutureModels.RemoveEntry(runLongName, DBAddress)
            Utilities.ErrorsFromGUI(True, exc)
        End Try
    End Sub
    ''' <summary>
    ''' Resolves a model from its database file and run long name, then opens it. A missing file or
    ''' an unknown run name shows a message and removes the pair from the model MRU list.
    ''' </summary>
    Private Sub OpenFutureModel(ByVal RunLongName As String, ByVal DBAddress As String)

        ' The file is checked on disk first so a moved or deleted database gives a clear not-found
        ' message rather than a lookup error.
        If IO.File.Exists(DBAddress) Then
            Dim DB As FUTUREDatabase = FutureApp.FutureDatabaseFromAddress(DBAddress)
            If Not DB Is Nothing Then
                Dim dbRun As DatabaseRun = DB.DatabaseRunFromLongName(RunLongName)
                If Not dbRun Is Nothing Then
                    dbRun.Open()
                    Exit Sub
                End If

                EvvezoTaskDialog.EvvezoMessageBox.Show("The Model '" & RunLongName & "' could not be opened.",
                                "Open Model",
                                System.Windows.Forms.MessageBoxButtons.OK,
                                System.Windows.Forms.MessageBoxIcon.Exclamation)
                m_MRUFutureModels.RemoveEntry(RunLongName, DBAddress)
                Exit Sub
            End If
        Else

            EvvezoTaskDialog.EvvezoMessageBox.Show("The file '" & DBAddress & "' was not found.",
                            "Open Model",
                            System.Windows.Forms.MessageBoxButtons.OK,
                            System.Windows.Forms.MessageBoxIcon.Exclamation)
            m_MRUFutureModels.RemoveEntry(RunLongName, DBAddress)
        End If
    End Sub

    ''' <summary>
    ''' Opens a database run according to its type. Models are read into a new Model and added to
    ''' the GUI, scenarios are refused, and every other run type opens in a SpectreViewer on the
    ''' reports page. For models, newName and newFolderID are needed only when the run is a backup
    ''' copy, and IsDBRunReadOnly controls whether the run is opened writable.
    ''' </summary>
    Friend Sub OpenDatabaseRun(ByVal dbRunToOpen As DatabaseRun,
                               ByVal IsDBRunReadOnly As Boolean,
                               Optional ByVal newName As String = "",
                               Optional ByVal newFolderID As String = "")

        If dbRunToOpen IsNot Nothing Then
            Select Case dbRunToOpen.RunType
                Case DatabaseRun.RunTypes.Model
                    ' The license check comes before any reading, so an unlicensed run leaves no
                    ' Model behind.
                    If FutureApp.IsLicenseValidToOpenDatabaseRun(dbRunToOpen) = False Then Exit Sub
                    Dim newModel As New Model(True)
                    ' The second argument is the writable flag, so a read-only open passes False.
                    ' The returned count of read errors is checked below, after the missing-data
                    ' check.
                    Dim numberOfErrorsInRead As Integer = newModel.OpenAndReadDbRun(dbRunToOpen, Not IsDBRunReadOnly)

                    Dim missingData As String = newModel.GetListOfMissingData()
                    ' Missing data is logged first. The run decides whether to continue, and a
                    ' refusal deletes the half-built model so nothing is left in memory.
                    If String.IsNullOrWhiteSpace(missingData) = False Then
                        Utilities.WriteToLog("Problem - Missing data when opening Model '" & newModel.Name & "' - " & missingData, entrytype:=Utilities.LogEntry.EntryTypes.Input_Error)
                        If dbRunToOpen.CheckIfOkToContinueWithIncompleteData() = False Then
                            newModel.Delete()
                            Exit Sub
                        End If
                    End If

                    ' Read errors only prompt when the count is above zero. Cancel deletes the
                    ' model, and OK carries on with the data that was read.
                    If numberOfErrorsInRead > 0 AndAlso MsgBoxResult.Cancel = EvvezoTaskDialog.EvvezoMsgBox("Number of errors encounted on opening run = " & numberOfErrorsInRead.ToString & ". See session log for details." & vbLf & "Click 'OK' to continue or 'Cancel' to close the run.", vbOKCancel + vbCritical, "Errors when opening run") Then
                        newModel.Delete()
                        Exit Sub
                    End If


                    ' Remembers the run's parent folder as the recent OpenRun folder, which
                    ' FileOpen_Renamed passes to the run browser next time.
                    dbRunToOpen.Database.RecentFolderID(FUTUREDatabase.RecentFolderTypes.OpenRun) = dbRunToOpen.ParentFolderID

                    ' A backup copy must be saved under a new name and folder before use, and a
                    ' blank name or folder stops the open with an exception. The wait cursor
                    ' covers only the save.
                    If dbRunToOpen.IsBackupCopy Then
                        'if the run is a back-up copy from archives, save it with the new name and the database as the original run. 
                        If String.IsNullOrWhiteSpace(newName) Or String.IsNullOrWhiteSpace(newFolderID) Then Throw New System.ApplicationException("Attempt to open a back-up copy without providing a valid new name and folder. Please contact support - tel +00 00 0000 0000 or email support@vendor.example. ")

                        Dim thisCursor1 As New Cursor(Cursors.WaitCursor.Handle)
                        Utilities.SetMicePointers(thisCursor1)

                        newModel.Name = newName
                        newModel.FolderID = newFolderID
                        newModel.SaveRunToFile()

                        thisCursor1 = New Cursor(Cursors.Default.Handle)
                        Utilities.SetMicePointers(thisCursor1)

                    Else

                        ' A read-only open marks the model and renames it, so "Base" becomes
                        ' "Base_Copy". This keeps it from being mistaken for the stored run.
                        If IsDBRunReadOnly Then
                            newModel.OpenedReadOnly = True
                            newModel.Name = newModel.Name & "_Copy"
                        End If

                    End If

                    ' Reached only after all checks passed, so only runs that actually opened are
                    ' added to the MRU lists.
                    AddDBRunToMRU(dbRunToOpen)
                    AddModelGUI(newModel)

                ' Scenarios cannot be opened on their own. The message points the user to the
                ' parent model named in ParentRunName.
                Case DatabaseRun.RunTypes.Scenario
                    EvvezoTaskDialog.EvvezoMessageBox.Show("Cannot open the Scenario '" & dbRunToOpen.Name & "'. Please try to open the parent Model '" & dbRunToOpen.ParentRunName & "'",
                                                        "Errors when opening Scenario",
                                                        System.Windows.Forms.MessageBoxButtons.OK,
                                                        System.Windows.Forms.MessageBoxIcon.Error)

                Case Else
                    Dim NewSpectre As New SpectreViewer(dbRunToOpen)
                    NewSpectre.ShowOnMainForm(ReportsDockPage)
            End Select

        End If
    End Sub
    ''' <summary>
    ''' Shows the pipeline in a new viewer docked on the reports page. Each call creates a new
    ''' viewer.
    ''' </summary>
    Friend Sub OpenDBPipeline(ByVal DBPipelineToOpen As DatabasePipeline)
        Dim NewDBPipeLine As New DBPipelineViewer(DBPipelineToOpen)
        NewDBPipeLine.ShowOnMainForm(ReportsDockPage)
    End Sub
    ''' <summary>
    ''' Closes at most one model: the first one on the models dock page whose database is the
    ''' new-runs database and which has no unsaved changes. Models with unsaved work are never
    ''' closed here. Dock controls that are not model GUIs are skipped.
    ''' </summary>
    Friend Sub CloseDefaultSkeletonRun()
        Dim mostRecentOpenedRun As ModelMainGUIControl
        For Each gui As FutureGUIDockableControl In ModelsDockPage.GetDockedControls
            mostRecentOpenedRun = TryCast(gui, ModelMainGUIControl)
            If mostRecentOpenedRun Is Nothing Then Continue For
            With mostRecentOpenedRun.ModelRepresented
                ' Both conditions must hold. A new-runs model that the user has edited stays open.
                If .Database Is FutureApp.DBForNewRuns AndAlso .ChangesMadeButNotSaved = False Then
                    CloseModel(mostRecentOpenedRun.ModelRepresented, False)
                    Exit Sub
                End If
            End With
        Next
    End Sub
End Class
