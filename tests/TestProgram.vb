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
                    Body()
                Catch ex As Exception
                    Failure = ex
                End Try
            End Sub))
        If Not Done.AsyncWaitHandle.WaitOne(60000) Then
            ' The forms left open, by type and text (a message box's by its message, which Mono keeps in msgbox_text).
            Dim Open = Application.OpenForms.Cast(Of Form).Select(Function(f) $"{f.GetType.Name} ""{f.Text}"" {f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)}")
            Assert.True(False, "Still running after a minute: a modal dialog is open. Open forms: " & String.Join("; ", Open))
        End If
        If Failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Failure).Throw()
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
                    fMainForm = New frmMainV2
                    MyFutureUserSettings.UtilityDirectory = Folder
                    MyFutureUserSettings.IsUsingCommunityLicence = True
                    FutureApp = New FUTUREApplication()
                    FutureApp.ReadLicenceLevelFromSettings()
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

End Module
