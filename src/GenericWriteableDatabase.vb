Imports FUTURE.FutureDbFunctions

Partial Public Class GenericWriteableDatabase
  Inherits GenericDatabase

  ''' <summary>
  ''' Set by the individual retry after its first failure, and never cleared in this class.
  ''' </summary>
  Friend FinalFailureWarningAlreadyShown As Boolean = False

  'in database connections, unlike a file database, an open connection and transaction on the server uses memory.
  'If that connection/transaction then fails then the code writing to the database has to close the connection to allow any memory to be
  'freed up. When this type of failure occurs, parts of the code may not respond gracefully since they will mistakenly think that
  'the database has been corrupted. To handle this issue, we store the time that the last memory failure occurred. Subsequent attempts
  'to submit a background transaction will warn that a failure has occurred and not attempt to submit unril a reasonable period afterwards.
  Private m_TimeMemoryLastFoundToBeUnavailable As DateTime = DateTime.MinValue

  Private m_TerminateBackgroundSubmissionThreadFlag As Boolean
  Private m_TimeRemainingOnBackgroundQueue As TimeSpan
  Private m_TimeOfCurrentStart As DateTime

  Public Sub New(DatabaseAddress As String)
    MyBase.New(DatabaseAddress)
  End Sub

  Public ReadOnly Property TimeRemainingOnBackgroundQueue As TimeSpan
    Get
      Return m_TimeRemainingOnBackgroundQueue
    End Get
  End Property

  Friend ReadOnly Property NumberOfBackgroundThreadsToBeUsed As Integer
    Get
      Select Case DatabaseType

        Case DatabaseType.ftSIA4, DatabaseType.ftSqlServerCompact ' For SIA4, Redgate Compare-Sql SDK README says (Sept 2015): 
          'Warning: Turns out multi-threading Redgate compare targeting SqlServer databases doesn't work (or at least, doesn't. For SqlServer, don't set MaxThreads to greater than 1 as it'll just corrupt the internal comparison database.
          'Moreover, it appears that the SqlServer connection may have issues if used from multiple threads.
          'In light of this, the number is set to 1. It should work fine but be careful if changing this.
          Return 1

        Case DatabaseType.ftSQLite
          Return 1
        Case Else
          ' Set the number of background SQL threads for any writing threads and deleting:
          If Not (Ftrl_Content Is Nothing) AndAlso Ftrl_Content.ServerName.Contains(".database.windows.net") Then
            ' Servers whose name contains .database.windows.net get 10 workers. Other server
            ' databases get 5.
            Return 10 ' Azure -  10 parallel threads         
          Else ' Jet, SqlServer or Oracle
            Return 5
          End If
      End Select
    End Get
  End Property

  Private Sub UpdateBackgroundProgressBar()
    ' No updates after disposal or without a main form. The undo database never reports progress.
    If m_TerminateBackgroundSubmissionThreadFlag Or fMainForm Is Nothing Then Return
    If Me Is FutureApp.DBForUndoChanges Then Return

    Dim MyProportionComplete As Double
    If m_TotalTransactionCountInCurrentBlockOfWriting > 0 Then
      ' Items already dequeued count as done. For example, 200 submitted with 150 still queued
      ' gives 0.25.
      MyProportionComplete = 1 - m_QueueOfTransactionsForBackgroundWriting.Count / CType(m_TotalTransactionCountInCurrentBlockOfWriting, Double)
    Else
      MyProportionComplete = 0.0
    End If
    Dim MyString As String
    If MyProportionComplete > 0 Then
      ' Scales elapsed time by the fraction left. For example, 30 s elapsed at 0.25 complete gives
      ' 30 × (4 − 1) = 90 s.
      Dim MyTotalRemaining As Integer = CInt((DateAndTime.Now - m_TimeOfCurrentStart).TotalSeconds * (1 / MyProportionComplete - 1))
      m_TimeRemainingOnBackgroundQueue = TimeSpan.FromSeconds(MyTotalRemaining)

      ' Under 120 s the estimate is shown in seconds, otherwise in whole minutes. For example, 300
      ' s shows "Approx 5 mins".
      If MyTotalRemaining < 120 Then
        MyString = MyTotalRemaining.ToString & " secs remaining for background write to database " & Address
      Else
        MyString = "Approx " & Int(MyTotalRemaining / 60) & " mins remaining for background write to database " & Address
      End If
    Else
      MyString = "Starting background write to database " & Address
    End If
    fMainForm.UpdateStatusStripProgressBar(MyProportionComplete, MyString, True)
  End Sub


  Private ReadOnly Property IsMemoryAvailableForQueuedCommands As Boolean
    Get
      'If we have experienced a recent error through lack of insufficient memory, this property lets some other code know.
      If (DateAndTime.Now - m_TimeMemoryLastFoundToBeUnavailable).TotalSeconds < 5 Then Return False

      'Check if physical memory is available
      Dim MyMem As ULong = My.Computer.Info.AvailablePhysicalMemory
      'Check if virtual memory is available
      Dim MyVirtMem As ULong = My.Computer.Info.AvailableVirtualMemory

      ' Uses the smaller of free physical and free virtual memory, so both must exceed the
      ' threshold.
      If MyVirtMem < MyMem Then MyMem = MyVirtMem

      'If physical or virtual memory is available then perform requested action
      ' (Whilst there is a generic workaround to out of memory errors, in practice any failures can lead to errors in the logic for accessing data. To avoid
      '  this we limit the amount of simultaneous background commands to avoid running out of memory)
      If MyMem > 300000000L Then
        ' Reached only when the smaller figure is above 300,000,000 bytes.
        Return True
      Else
        ' Recording the time makes the property return False for the next 5 seconds without
        ' measuring again.
        m_TimeMemoryLastFoundToBeUnavailable = DateAndTime.Now
        Return False
      End If
    End Get
  End Property

  Friend ReadOnly Property OptimalNumberOfCommandsPerTransaction As Integer
    Get
      Select Case DatabaseType
        Case DatabaseType.ftMicrosoftSQLServer, DatabaseType.ftOracle
          ' The same constant is both the sleep in milliseconds and the commands per transaction
          ' for SQL Server and Oracle. Changing it changes both.
          Return DURATION_OF_PAUSE_FOR_EXECUTEAFTER
        Case DatabaseType.ftSqlServerCompact 'Doesn't seem to ever be executed now.
          Return 1000
        Case DatabaseType.ftSQLite
          Return 10000
        Case Else
          Return 100
      End Select
    End Get
  End Property

  ''' <summary>
  ''' Columns are mapped by name, so every source column name must exist in the destination table.
  ''' </summary>
  Friend Shared Sub SetupColumnMapping(FromDataTable As DataTable, ToSqlBulkCopy As Microsoft.Data.SqlClient.SqlBulkCopy)
    For Each MyColumn As DataColumn In FromDataTable.Columns
      Dim MyColName As String = MyColumn.ColumnName
      Dim sqlBulkCopyColumnMapping As New Microsoft.Data.SqlClient.SqlBulkCopyColumnMapping(MyColName, MyColName)
      ToSqlBulkCopy.ColumnMappings.Add(sqlBulkCopyColumnMapping)
    Next
  End Sub
  Friend Sub WriteDataTable(DataTableToWrite As DataTable, InBackground As Boolean)
    'See notes for both on which is faster for bulk inserts:
    'SqlBulkCopy can copy data from external files to a database more than 20 times faster than datareader or other inserts.
    'insert statement invoked within the Stored Procedure
    '
    'Rather than using table-valued parameter, you can pass a single string(comma separated or pipe separated) input parameter 
    'with Data from the application layer and pass on to the Stored Procedure. 
    'Within the Stored Procedure, you can read this string and parse the Values and Insert the same into the table.
    'This increases the performance than using Table-valued parameters through .Net coding.
    '
    'SQLBulkCopy - Best suited for immediate writing
    'Array inserts(devart)- best suited for writing background threads, because of problem of background threads closing connection before writing is 
    'complete for SQLBulkCopy
    '
    'We use smarter code for Sqlserver but it only makes sense with the data table having been constructed in the wrapper code.
    'More importantly  it would be good to see if the data table object created in both SQLServer and Oracle overrides the ADONET default
    'types to the specific database types. If it is, then it should be the same for both databases and
    'there would be only one function that doesn't depend on the database type. 
    'See http://www.microsoft.com/en-us/download/details.aspx?id=4931 for SQLServerCommunityEdition
    If DatabaseType = DatabaseType.ftMicrosoftSQLServer Then
      If InBackground Then
        ' The table is handed over to the queued transaction, which disposes it once executed. The
        ' caller should not refill it.
        SubmitToBackgroundWritingQueueIfPossible(Nothing, DataTableToWrite, Nothing, 0)
      Else
        Dim conn1 As Microsoft.Data.SqlClient.SqlConnection = CType(MainConnection, Microsoft.Data.SqlClient.SqlConnection)
        Using bulkCopy As New Microsoft.Data.SqlClient.SqlBulkCopy(conn1)
          bulkCopy.DestinationTableName = DataTableToWrite.TableName
          SetupColumnMapping(DataTableToWrite, bulkCopy)
          bulkCopy.WriteToServer(DataTableToWrite)
        End Using
        ' Clears the rows after the immediate write so the caller can refill the same table.
        DataTableToWrite.Clear()
      End If
    Else
      Throw New NotImplementedException("Unexpected error. Please contact Evvezo - tel +44 20 0000 0000 or email support@supplier.example. ")
    End If
  End Sub
  Friend Sub WriteOracleArrayCommand(ArrayCommand As Devart.Data.Oracle.OracleCommand, ArrayRecordCount As Integer, InBackground As Boolean)
    If DatabaseType = DatabaseType.ftOracle Then
      If InBackground Then
        SubmitToBackgroundWritingQueueIfPossible(Nothing, Nothing, ArrayCommand, ArrayRecordCount)
      Else
        ArrayCommand.Connection = CType(MainConnection, Devart.Data.Oracle.OracleConnection)
        ArrayCommand.ExecuteArray(ArrayRecordCount)
      End If
    Else
      Throw New NotImplementedException("Unexpected error. Please contact Evvezo - tel +44 20 0000 0000 or email support@supplier.example. ")
    End If
  End Sub


  ' Devart's OracleCommand.ExecuteAsync() method does not currently execute asynchronously.
  ' This function offers to execute in parallel, using separate connections for each separate 'batch'
  Friend Sub SubmitToBackgroundWritingQueueIfPossible(BatchOfCommands As List(Of IDbCommand), DataTableForBulkInsert As DataTable,
                                                      ArrayCommand As Devart.Data.Oracle.OracleCommand, ArrayRecordCount As Integer)
    If IsDisposed Then Throw (New ApplicationException("Unexpected error. Database " & [Address] & " has already been disposed. Please contact Evvezo - tel +44 20 0000 0000 or email support@supplier.example. "))

    Dim UseBackground As Boolean = True
    Dim MyQueueTrans As QueuedTransaction

    If BackgroundSqlThreadsToBeUsed Then
      'When writing background threads there sometimes emerges a problem where there is plenty of hard disc and physical RAM available but lack
      'of virtual memory. This commonly occurs on 32bit machines. Even if the user were to increase the page file size to a maximum (not necessarily
      'doing so produces an immediate increase) there is a possibility of failure. Hence, we check that virtual memory exists to store the proposed
      'Backgroughd transactions and if it doesn't we pause code execution until the running background transactions are over.
      If Not IsMemoryAvailableForQueuedCommands Then
        'We wait until all background transactions have completed. This frees memory for the code calling this function.
        'We only wait until physical RAM has been freed up if this function has been called as a result of a failure where code was trying to
        'get virtual memory. If lack of physical RAM is the problem, it should not be the cause of a failure if it has been forced to page.
        PauseUntilBackgroundTransactionsExecutedOrOptionallyMemoryBecamesAvailable("Insufficient memory available for background commands", True)
        ' If memory is still short after waiting, this and every later chunk of the call run
        ' synchronously on MainConnection instead of being queued.
        If Not IsMemoryAvailableForQueuedCommands Then
          'We have waited until RAM has become available but not worked. This may have be because there was a failure of many background transactions
          'at the same time. Or is it possible that with the current RAM / virtual memory it is not possible for a command to execute?
          'Write the command to the queue without executing it using the background thread. 
          UseBackground = False
        End If
      End If
    Else
      UseBackground = False
    End If


    'If it is OK to execute the command using the background thread then we first break into segments to avoid exceeding virtual memory for the execution thread and 
    'then write the command to the queue.
    Dim N_BatchCommandNo As Integer
    ' A missing or empty list queues nothing.
    If Not BatchOfCommands Is Nothing Then
      If BatchOfCommands.Count > 0 Then
        Dim MyBatchOfCommandsForTransaction As New List(Of IDbCommand)
        ' Splits the list into transactions of OptimalNumberOfCommandsPerTransaction commands. For
        ' example, 2500 SQL Server commands become transactions of 1000, 1000 and 500.
        For N_CommandNo As Integer = 1 To BatchOfCommands.Count
          N_BatchCommandNo = N_BatchCommandNo + 1
          MyBatchOfCommandsForTransaction.Add(BatchOfCommands.Item(N_CommandNo - 1))
          If N_BatchCommandNo = OptimalNumberOfCommandsPerTransaction Or N_CommandNo = BatchOfCommands.Count Then
            MyQueueTrans = New QueuedTransaction(MyBatchOfCommandsForTransaction, Me)
            SubmitQueuedTransactionToWritingQueue(MyQueueTrans, UseBackground)
            ' A new list is started only when commands remain. Each queued transaction keeps the
            ' list it was given, so that list must not be reused.
            If N_CommandNo < BatchOfCommands.Count Then
              N_BatchCommandNo = 0
              MyBatchOfCommandsForTransaction = New List(Of IDbCommand)
            End If
          End If
        Next N_CommandNo
        ' Empties the caller's list. The commands now belong to the queued transactions, which
        ' dispose them after execution.
        BatchOfCommands.Clear()
      End If
    End If
    If Not DataTableForBulkInsert Is Nothing Then
      If DataTableForBulkInsert.Rows.Count > 0 Then
        MyQueueTrans = New QueuedTransaction(DataTableForBulkInsert, Me)
        SubmitQueuedTransactionToWritingQueue(MyQueueTrans, UseBackground)
      End If
    End If
    If Not ArrayCommand Is Nothing And ArrayRecordCount > 0 Then
      MyQueueTrans = New QueuedTransaction(ArrayCommand, ArrayRecordCount, Me)
      SubmitQueuedTransactionToWritingQueue(MyQueueTrans, UseBackground)
    End If
  End Sub

  Private Sub SubmitQueuedTransactionToWritingQueue(MyQueueTrans As QueuedTransaction, UseBackground As Boolean)
    ' The synchronous path uses MainConnection. A failure is rolled back inside Execute and, as on
    ' the background path, retried command by command.
    If Not UseBackground Then
      MyQueueTrans.Execute(MainConnection)
      If MyQueueTrans.Completed = False Then MyQueueTrans.ExecuteCommandsInIndividualTransactions(MainConnection)
      Exit Sub
    End If
    ' Enqueue happens before a worker can start, so a new worker always finds at least this item.
    ' The total count is the denominator for the progress estimate.
    m_QueueOfTransactionsForBackgroundWriting.Enqueue(MyQueueTrans)
    Threading.Interlocked.Increment(m_TotalTransactionCountInCurrentBlockOfWriting)
    Dim MyTasksRunning As Integer = Threading.Interlocked.Increment(m_NumberOfBackgroundWritingTasksRunning)
    ' Caps the worker count at NumberOfBackgroundThreadsToBeUsed. The item is already enqueued, so
    ' when no slot is free it waits for a running worker, which keeps dequeuing until the queue is
    ' empty.
    If MyTasksRunning > NumberOfBackgroundThreadsToBeUsed Then
      Threading.Interlocked.Decrement(m_NumberOfBackgroundWritingTasksRunning)
      Exit Sub
    End If
    ' Only the first worker of a block resets the start time. Later workers join the same timing
    ' window.
    If MyTasksRunning = 1 Then
      m_TimeOfCurrentStart = DateAndTime.Now
    End If
    Task.Run(AddressOf ProcessBackgroundWritingQueue)
  End Sub

  Friend Class QueuedTransaction
    Private m_Commands As List(Of IDbCommand)
    Friend OracleArraysCommand As Devart.Data.Oracle.OracleCommand
    Private m_OracleArrayRecordCount As Integer
    Friend DataTableForBulkInsert As DataTable
    Private m_ParentDatabase As GenericWriteableDatabase
    Friend SubmissionIndex As Integer
    Friend SubsequentQueuedTransaction As QueuedTransaction
    Private m_Completed As Boolean = False

    Friend Sub New(CommandsToExecute As List(Of IDbCommand), Parent_Database As GenericWriteableDatabase)
      m_Commands = CommandsToExecute
      m_ParentDatabase = Parent_Database
    End Sub
    Friend Sub New(DataTableForInsert As DataTable, Parent_Database As GenericWriteableDatabase)
      DataTableForBulkInsert = DataTableForInsert
      m_ParentDatabase = Parent_Database
    End Sub
    Friend Sub New(Oracle_Arrays_Command As Devart.Data.Oracle.OracleCommand, Array_Record_Count As Integer, Parent_Database As GenericWriteableDatabase)
      OracleArraysCommand = Oracle_Arrays_Command
      m_OracleArrayRecordCount = Array_Record_Count
      m_ParentDatabase = Parent_Database
    End Sub

    Friend ReadOnly Property Commands As List(Of IDbCommand)
      Get
        Return m_Commands
      End Get
    End Property

    Friend ReadOnly Property Completed As Boolean
      Get
        Return m_Completed
      End Get
    End Property
    ''' <summary>
    ''' Builds a log summary of at most 100 characters of command text and the first 6 parameter
    ''' values.
    ''' </summary>
    Private Function GetShortContents(OfCommand As IDbCommand) As String
      If OfCommand Is Nothing Then Return "Missing database command. "
      'The below used to throw unhandled exceptions such as 'Object reference is not set for an instance of an object', meaning that the error reported in the log file
      ' was simply 'object reference ...', wihout indicating what was wrong in the database command which the log message was to report. The code below prevents this
      Dim sb As New Text.StringBuilder
      ' Math.Min keeps Substring from throwing on commands shorter than 100 characters.
      Dim MyCommandTextShortened As String = OfCommand.CommandText.Substring(0, Math.Min(OfCommand.CommandText.Length, 100))
      sb.Append("Command text = '" & MyCommandTextShortened & "'.... ")
      If Not (OfCommand.Parameters Is Nothing) Then
        If OfCommand.Parameters.Count > 0 Then
          sb.Append("Parameter values = (")
          Dim MyParam As Common.DbParameter
          For N_PositionInParameters As Integer = 0 To Math.Min(OfCommand.Parameters.Count, 6) - 1
            MyParam = CType(CType(OfCommand.Parameters, IList)(N_PositionInParameters), System.Data.Common.DbParameter)
            sb.Append(MyParam.Value.ToString & ", ")
          Next N_PositionInParameters
          sb.Append("...)")
        End If
      End If
      Return sb.ToString
    End Function

    ''' <summary>
    ''' Runs every payload this item holds in one transaction. Any exception rolls it back and is
    ''' swallowed, and Completed stays False. Callers must check Completed rather than rely on an
    ''' exception.
    ''' </summary>
    Friend Sub Execute(conn As IDbConnection)
      Dim MyVBTrans As IDbTransaction = Nothing
      Try
        MyVBTrans = conn.BeginTransaction()
        If Not Commands Is Nothing Then
          For Each MyCmd As IDbCommand In Commands
            MyCmd.Connection = conn
            MyCmd.Transaction = MyVBTrans
            MyCmd.ExecuteNonQuery()
          Next MyCmd
        End If
        If Not DataTableForBulkInsert Is Nothing Then
          'See notes for both on which is faster for bulk inserts:
          'SqlBulkCopy can copy data from external files to a database more than 20 times faster than datareader or other inserts.
          'Rather than using table-valued parameter, you can pass a single string(comma separated or pipe separated)
          'insert statement invoked within the Stored Procedure
          'input parameter with Data from the application layer and pass on to the Stored Procedure. 
          'Within the Stored Procedure, you can read this string and parse the Values and Insert the same into the table.
          'This increases the performance than using Table-valued parameters through .Net coding.
          Dim MySqlTrans As Microsoft.Data.SqlClient.SqlTransaction = CType(MyVBTrans, Microsoft.Data.SqlClient.SqlTransaction)
          ' A table payload needs a SqlConnection and SqlTransaction. On any other connection the
          ' cast throws and the whole transaction rolls back.
          Dim MySqlConn As Microsoft.Data.SqlClient.SqlConnection = CType(conn, Microsoft.Data.SqlClient.SqlConnection)
          Using bulkCopy As New Microsoft.Data.SqlClient.SqlBulkCopy(MySqlConn, Microsoft.Data.SqlClient.SqlBulkCopyOptions.Default, MySqlTrans)
            bulkCopy.DestinationTableName = DataTableForBulkInsert.TableName
            GenericWriteableDatabase.SetupColumnMapping(DataTableForBulkInsert, bulkCopy)
            bulkCopy.WriteToServer(DataTableForBulkInsert)
          End Using
        End If
        If Not OracleArraysCommand Is Nothing Then
          OracleArraysCommand.Connection = CType(conn, Devart.Data.Oracle.OracleConnection)
          OracleArraysCommand.Transaction = CType(MyVBTrans, Devart.Data.Oracle.OracleTransaction)
          OracleArraysCommand.ExecuteArray(m_OracleArrayRecordCount)
        End If
        MyVBTrans.Commit()
        ' Completed is set only after Commit succeeds. If a later Dispose throws, the catch block
        ' then skips the rollback of an already committed transaction.
        m_Completed = True
        ' Commands, the bulk table and the array command are disposed only after a successful
        ' commit. On failure they are kept, so ExecuteCommandsInIndividualTransactions can run
        ' them again on a fresh connection.
        MyVBTrans.Dispose()

        'Clear the memory used for this transaction:
        If Not Commands Is Nothing Then
          For Each MyCmd As IDbCommand In Commands
            MyCmd.Dispose()
          Next MyCmd
          Commands.Clear()
        End If
        If Not DataTableForBulkInsert Is Nothing Then
          DataTableForBulkInsert.Dispose()
          DataTableForBulkInsert = Nothing
        End If

        If Not OracleArraysCommand Is Nothing Then
          OracleArraysCommand.Dispose()
          OracleArraysCommand = Nothing
        End If
      Catch ex As Exception
        'Dropped this out, because replacing with Utilities.ErrorsFromGUI causes no end of problems.
        'The big question is how do we handle a failed transaction on a background thread?
        'I did once have code which re-ran a failed trans action but that caused the code to get very messy indeed.
        'So the below should just make as gracefil failure as possible. However the following might still be worth exploring:
        'The idea was that if we use background threads and the server has plently of memory free but no virtual memory then
        'we need to stop issuing command. However when the pagefile was increased in size the code still failed and it 'sort of worked' when the code was
        'slowed down by truning debug on. Possibly with more time to handle the giant pagefile things go OK. It would be interesting to see what really happens here.
        If Not m_Completed And Not MyVBTrans Is Nothing Then
          Try
            MyVBTrans.Rollback()
            MyVBTrans.Dispose()
          Catch ex2 As Exception
          End Try
        End If
      End Try
    End Sub
    ''' <summary>
    ''' Last-resort retry that gives each command its own transaction. A failing command is logged
    ''' and skipped, and the remaining commands still run.
    ''' </summary>
    Friend Sub ExecuteCommandsInIndividualTransactions(conn As IDbConnection)
      'In the rare event that before the last attempt to submit a string of database commands, reversing back the 
      'transaction occured, go to the terminus station of running each individually so they are not as lost as before
      Dim MyVBTrans As IDbTransaction = Nothing
      Dim AnyFailure As Boolean = False
      If Not Commands Is Nothing Then
        For Each MyCommand As IDbCommand In Me.Commands
          Try
            MyVBTrans = conn.BeginTransaction()

            MyCommand.Connection = conn
            MyCommand.Transaction = MyVBTrans
            MyCommand.ExecuteNonQuery()
            MyVBTrans.Commit()
            MyVBTrans.Dispose()
          Catch ex As Exception
            AnyFailure = True
            If Not MyVBTrans Is Nothing Then 'A rollback shouldn't be necessary but just in case there is in the future a gradual decrease in the time out ...
              Try 'it could be that we have to stop writing this thread if too many errors because generally it will mean that memory is running low
                MyVBTrans.Rollback()
                MyVBTrans.Dispose()
              Catch ex2 As Exception
              End Try
            End If
            ErrorsFromGUI(False, ex, "Terminal failure writing to database. " & GetShortContents(MyCommand), Nothing)
          End Try
          ' Each command is disposed whether or not it succeeded.
          If Not MyCommand Is Nothing Then MyCommand.Dispose()
        Next MyCommand
        Commands.Clear()
      End If

      If Not DataTableForBulkInsert Is Nothing Then
        If m_ParentDatabase.DatabaseType <> DatabaseType.ftMicrosoftSQLServer Then
          Throw New NotImplementedException("Datatable bulk insert is implemented only for Sqlserver. Please contact Evvezo - tel +44 20 0000 0000 or email support@supplier.example. ")
        End If
        Dim conn1 As Microsoft.Data.SqlClient.SqlConnection = CType(conn, Microsoft.Data.SqlClient.SqlConnection)
        Try
          Using bulkCopy As Microsoft.Data.SqlClient.SqlBulkCopy = New Microsoft.Data.SqlClient.SqlBulkCopy(conn1)
            bulkCopy.DestinationTableName = DataTableForBulkInsert.TableName
            GenericWriteableDatabase.SetupColumnMapping(DataTableForBulkInsert, bulkCopy)
            ' BatchSize 1 sends each row on its own with no outer transaction. Rows written before
            ' a failing row remain in the table.
            bulkCopy.BatchSize = 1
            bulkCopy.WriteToServer(DataTableForBulkInsert)
          End Using
        Catch ex As Exception
          AnyFailure = True
          ErrorsFromGUI(False, ex, "Terminal failure using SqlBulkCopy to write to database. ", Nothing)
        End Try
      End If


      ' An array insert cannot be split here. It is retried once as a whole in its own
      ' transaction.
      If Not OracleArraysCommand Is Nothing Then
        Try
          MyVBTrans = conn.BeginTransaction
          OracleArraysCommand.Connection = CType(conn, Devart.Data.Oracle.OracleConnection)
          OracleArraysCommand.Transaction = CType(MyVBTrans, Devart.Data.Oracle.OracleTransaction)
          OracleArraysCommand.ExecuteArray(m_OracleArrayRecordCount)
          MyVBTrans.Commit()
          MyVBTrans.Dispose()
        Catch ex As Exception
          AnyFailure = True
          If Not MyVBTrans Is Nothing Then
            Try 'it could be that we have to stop writing this thread if too many errors because generally it will mean that memory is running low
              MyVBTrans.Rollback()
              MyVBTrans.Dispose()
            Catch ex2 As Exception
            End Try
          End If

          ErrorsFromGUI(False, ex, "Terminal failure writing to database. " & GetShortContents(OracleArraysCommand), Nothing)
        End Try
      End If


      If Not DataTableForBulkInsert Is Nothing Then
        DataTableForBulkInsert.Dispose()
        DataTableForBulkInsert = Nothing
      End If
      If Not OracleArraysCommand Is Nothing Then
        OracleArraysCommand.Dispose()
        OracleArraysCommand = Nothing
      End If
      ' Marked complete even after failures, so the item is not retried again. Failures are only
      ' logged.
      m_Completed = True
      If AnyFailure Then
        ' The flag is never cleared in this class, so the message box appears at most once per
        ' database instance. Later failures go only to the log.
        If Not m_ParentDatabase.FinalFailureWarningAlreadyShown Then
          m_ParentDatabase.FinalFailureWarningAlreadyShown = True
          EvvezoTaskDialog.EvvezoMsgBox("Final failure of database commands - see session log for details.", MsgBoxStyle.Critical, "Evvezo FUTURES")
        End If
      End If

    End Sub
  End Class


  Friend Class InfoForDeleteInChunks
    Friend TableName As String
    Friend WhereClause As String
    Friend N_RowsInChunk As Integer
  End Class

  ''' <summary>
  ''' Used as milliseconds by the pause loop and as a batch size by
  ''' OptimalNumberOfCommandsPerTransaction.
  ''' </summary>
  Public Const DURATION_OF_PAUSE_FOR_EXECUTEAFTER As Integer = 1000
  Private m_TotalTransactionCountInCurrentBlockOfWriting As Integer = 0

  Private m_QueueOfInfoForBackgroundDeletion As New Concurrent.ConcurrentQueue(Of InfoForDeleteInChunks)
  Private m_RecordsDeletedInCurrentBatch As Integer = 0
  Private m_NumberOfBackgroundDeleteTasksRunning As Integer = 0
  Private m_QueueOfTransactionsForBackgroundWriting As New Concurrent.ConcurrentQueue(Of QueuedTransaction)
  Private m_NumberOfBackgroundWritingTasksRunning As Integer = 0

  Public Event GuiNeedsUpdating As GuiNeedsUpdatingEventHandler
  Public Delegate Sub GuiNeedsUpdatingEventHandler(sender As Object, e As FutureEventArgs)
  Public Sub RaiseGuiNeedsUpdatingEvent(Trigger As Object)
    Dim e As New FutureEventArgs With {.Trigger = Trigger}
    RaiseEvent GuiNeedsUpdating(Me, e)
  End Sub

  Private Sub ProcessBackgroundWritingQueue()
    Dim intMyCount As Integer
    Try
      Dim MyStart As DateTime = DateTime.Now
      Dim MyTrans As QueuedTransaction = Nothing 'ADONET
      Dim MyConnection As IDbConnection = CreateADONETConnection() 'ADONET

      ' Process the queue OK
      While m_QueueOfTransactionsForBackgroundWriting.TryDequeue(MyTrans)
        Try
          MyTrans.Execute(MyConnection)
          ' A failed first attempt gets a new connection before the retry. The old one is closed
          ' first so that any server memory held by the failed transaction is released.
          If MyTrans.Completed = False Then
            WriteToLog("Warning - Database '" & [Address] & "' - Failure (and roll-back) of first submission of background queue item #" & MyTrans.SubmissionIndex.ToString, False, Nothing, LogEntry.EntryTypes.Calculation_Warning)
            MyConnection.Close()
            MyConnection.Dispose()
            MyConnection = CreateADONETConnection()
            MyTrans.ExecuteCommandsInIndividualTransactions(MyConnection)
          End If

        Catch ex As Exception
          ErrorsFromGUI(True, ex, (Address & " - final failure (with no further resubmission) of background queue item #" & MyTrans.SubmissionIndex), Nothing)

        End Try
        Threading.Interlocked.Add(m_RecordsDeletedInCurrentBatch, intMyCount)

        UpdateBackgroundProgressBar()

      End While
      ' Only the last running worker resets the total, so the next block's progress starts from
      ' zero.
      If m_NumberOfBackgroundWritingTasksRunning = 1 Then m_TotalTransactionCountInCurrentBlockOfWriting = 0
      MyConnection.Close()
      MyConnection.Dispose()
    Catch ex As Exception
      WriteToLog("ERROR in background writing thread for database " & [Address] & ". Error message = " & ex.Message, False, Nothing, LogEntry.EntryTypes.Calculation_Error)
    Finally
      ' Decremented in Finally, so a worker that throws still frees its slot for new submissions.
      Threading.Interlocked.Decrement(m_NumberOfBackgroundWritingTasksRunning)

    End Try
    ' An item queued after the loop above ended, while this worker still held its slot, was left
    ' to it: a worker is started for it now.
    If Not m_QueueOfTransactionsForBackgroundWriting.IsEmpty Then
      If Threading.Interlocked.Increment(m_NumberOfBackgroundWritingTasksRunning) > NumberOfBackgroundThreadsToBeUsed Then Threading.Interlocked.Decrement(m_NumberOfBackgroundWritingTasksRunning) Else Task.Run(AddressOf ProcessBackgroundWritingQueue)
    End If
  End Sub

  Public ReadOnly Property BackgroundSqlThreadsToBeUsed As Boolean
    Get
      ' Jet databases and any database whose batch SQL has failed always run synchronously.
      If Me.BatchSqlFailed Or Me.DatabaseType = DatabaseType.ftMicrosoftJet Or FutureApp Is Nothing Then
        Return False
      Else
        Return Not (FutureApp.DisableBatchWritingToAllDatabases)
      End If
    End Get
  End Property

  Public ReadOnly Property ArrayInsertsCanBeUsed As Boolean
    Get
      If DatabaseType = DatabaseType.ftOracle Or DatabaseType = DatabaseType.ftMicrosoftSQLServer Then Return True
      Return False
    End Get
  End Property

  Friend Sub SubmitBackgroundDelete(TableName As String, WhereClause As String, N_RowsInChunk As Integer)
    Dim MyInfo As New InfoForDeleteInChunks With {.TableName = TableName, .WhereClause = WhereClause, .N_RowsInChunk = N_RowsInChunk}
    m_QueueOfInfoForBackgroundDeletion.Enqueue(MyInfo)
    ' Same worker cap as the writing queue. A surplus item waits for a running worker.
    If Threading.Interlocked.Increment(m_NumberOfBackgroundDeleteTasksRunning) > NumberOfBackgroundThreadsToBeUsed Then
      Threading.Interlocked.Decrement(m_NumberOfBackgroundDeleteTasksRunning)
      Exit Sub
    End If
    Task.Run(AddressOf ProcessBackgroundDeletionQueue)
  End Sub

  ''' <summary>
  ''' True only while items wait in the queue. An item a worker has already dequeued is not counted.
  ''' </summary>
  Friend ReadOnly Property IsProcessingBackgroundDeletionQueue As Boolean
    Get
      If m_QueueOfInfoForBackgroundDeletion.Count > 0 Then
        Return True
      Else
        Return False
      End If
    End Get
  End Property

  Private Sub ProcessBackgroundDeletionQueue()
    Try
      Dim CurrentRows As Integer
      Dim MyStart As DateTime = DateTime.Now
      Dim MyInfoToFinishDeleting As InfoForDeleteInChunks = Nothing
      Dim ConnectionToUse As IDbConnection = CreateADONETConnection()
      While m_QueueOfInfoForBackgroundDeletion.TryDequeue(MyInfoToFinishDeleting)
        CurrentRows = DeleteInChunks(MyInfoToFinishDeleting, ConnectionToUse)
        Threading.Interlocked.Add(m_RecordsDeletedInCurrentBatch, CurrentRows)
      End While
      ' Only the last running worker logs the total and resets the counter. Exchange reads and
      ' zeroes it in one atomic step.
      If m_NumberOfBackgroundDeleteTasksRunning = 1 Then
        Dim lngRecordsDeleted As Integer = Threading.Interlocked.Exchange(m_RecordsDeletedInCurrentBatch, 0)
        If FutureApp.WriteFullDebugInfo Then
          WriteToLog(lngRecordsDeleted.ToString & " records deleted in " & FutureApp.LongFormatTimeSpan(DateTime.Now - MyStart) & " in database " & Me.Address, False, Nothing, LogEntry.EntryTypes.Information)
        End If
      End If
      ConnectionToUse.Close()
      ConnectionToUse.Dispose()
    Catch ex As Exception
      WriteToLog("ERROR in background delete thread for database " & [Address] & ". Error message = " & ex.Message, False, Nothing, LogEntry.EntryTypes.Calculation_Error)
    Finally
      Threading.Interlocked.Decrement(m_NumberOfBackgroundDeleteTasksRunning)
    End Try
    ' As for the writing queue: an item queued while this worker still held its slot gets a worker.
    If Not m_QueueOfInfoForBackgroundDeletion.IsEmpty Then
      If Threading.Interlocked.Increment(m_NumberOfBackgroundDeleteTasksRunning) > NumberOfBackgroundThreadsToBeUsed Then Threading.Interlocked.Decrement(m_NumberOfBackgroundDeleteTasksRunning) Else Task.Run(AddressOf ProcessBackgroundDeletionQueue)
    End If
  End Sub
  ''' <summary>
  ''' Returns the total number of rows deleted across all passes.
  ''' </summary>
  Friend Function DeleteInChunks(DeleteInfo As InfoForDeleteInChunks, ConnectionToUse As IDbConnection) As Integer
    Dim SqlString As String
    Dim IterateInChunksToAvoidTransactionLog As Boolean = True
    Select Case DatabaseType
      Case DatabaseType.ftMicrosoftSQLServer
        ' TableName and WhereClause are inserted into the SQL text as given.
        SqlString = "DELETE TOP(" & DeleteInfo.N_RowsInChunk.ToString & ") FROM " & DeleteInfo.TableName & " " & DeleteInfo.WhereClause
      Case DatabaseType.ftOracle
        ' The chunk limit is appended with AND, so for Oracle WhereClause must be a non-empty
        ' clause starting with WHERE.
        SqlString = "DELETE FROM " & DeleteInfo.TableName & " " & DeleteInfo.WhereClause & " AND ROWNUM <= " & DeleteInfo.N_RowsInChunk.ToString
      Case Else
        IterateInChunksToAvoidTransactionLog = False
        SqlString = "DELETE FROM " & DeleteInfo.TableName & " " & DeleteInfo.WhereClause
    End Select
    Dim N_LastRowsDeleted As Integer, N_TotalRowsDeleted As Integer = 0
    Do
      N_LastRowsDeleted = Execute(SqlString, ConnectionToUse, False)
      N_TotalRowsDeleted += N_LastRowsDeleted
    Loop Until N_LastRowsDeleted <> DeleteInfo.N_RowsInChunk Or IterateInChunksToAvoidTransactionLog = False
    Return N_TotalRowsDeleted
  End Function


  ''' <summary>
  ''' Execute the SQL command either immediately or in the background, depending on whether BackgroundSqlThreadsToBeUsed is true
  ''' To guarantee execution, use "Immediately:=True", however note that immediate execution using Devart compoents makes use of extremely memory intensive
  ''' Transaction objects.
  ''' </summary>
  ''' <param name="SqlString"></param>
  ''' <param name="Immediately"></param>
  Public Function Execute(SqlString As String, Optional Immediately As Boolean = True) As Integer
    ' Background submission returns -1 because the row count is not known yet.
    If Immediately Or Not BackgroundSqlThreadsToBeUsed Then
      Return Execute(SqlString, MainConnection, True)

    Else
      Dim MyCommand As IDbCommand = CreateIDbCommand()
      MyCommand.CommandText = SqlString
      Dim MyList As New List(Of IDbCommand)
      MyList.Add(MyCommand)
      SubmitToBackgroundWritingQueueIfPossible(MyList, Nothing, Nothing, 0)
      Return -1
    End If
  End Function

  Protected Overrides Sub Dispose(disposing As Boolean)
    If Not m_IsDisposed Then
      ' The flag is read only by UpdateBackgroundProgressBar. Running workers still drain their
      ' queues.
      m_TerminateBackgroundSubmissionThreadFlag = True
    End If
    MyBase.Dispose(disposing)
  End Sub

  Friend Function FormatValueForSQL(ValueToBeFormatted As Object, dataType As FutureDataType) As String
    ' Null and DBNull become an empty string, not NULL, so callers must handle "".
    If IsDBNull(ValueToBeFormatted) Or IsNothing(ValueToBeFormatted) Then Return ""
    Select Case dataType
      Case FutureDataType.ftDate
        Return FormatDateForSQL(CDate(ValueToBeFormatted))
      Case FutureDataType.ftdouble
        Dim MyDouble As Double = CDbl(ValueToBeFormatted)
        ' NaN and infinity also become an empty string.
        If Double.IsNaN(MyDouble) Or Double.IsInfinity(MyDouble) Then Return "" 'This may look curious, but becasue the database only accepts the string representation of
        'a double, this is how we store not-a-number and infinity in a database
        Return MyDouble.ToString(System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
      Case FutureDataType.ftBoolean
        ' Booleans are written as -1 and 0.
        If CBool(ValueToBeFormatted) Then Return "-1" Else Return "0"
      Case FutureDataType.ftInteger
        Return (CInt(ValueToBeFormatted)).ToString(System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
      Case FutureDataType.ftBinaryLargeObject
        Select Case DatabaseType
          Case DatabaseType.ftOracle
            Throw New ApplicationException("Saving binary data to Oracle databases temporarily (April 2010) not working. Save to other type of database or contact Evvezo")
          Case Else
            ' Bytes become a hex literal. For example, {1, 171} gives 0x01AB.
            Return "0x" & BitConverter.ToString(CType(ValueToBeFormatted, Byte())).Replace("-", String.Empty)
        End Select
    End Select

    ' An empty string returns "" rather than ''.
    If ValueToBeFormatted.ToString = "" Then
      Return ""
    Else
      ' Single quotes are doubled, so it's becomes 'it''s'.
      Return "'" & Replace(CStr(ValueToBeFormatted).ToString(System.Globalization.CultureInfo.InvariantCulture), "'", "''") & "'"
    End If
  End Function

  ''' <summary> 'Pause execution until background transactions have all completed. This ensure thast before a 'et' is read then everything can be finished
  ''' Called by wrapper functions for the 'Get' functions in GenericDatabase and DefaultDatabase. 
  ''' </summary>
  Friend Sub PauseUntilBackgroundTransactionsExecuted(MessageForLog As String)
    PauseUntilBackgroundTransactionsExecutedOrOptionallyMemoryBecamesAvailable(MessageForLog, False)
  End Sub
  'We pause to give the in-memory database time to catch Up.
  Friend Sub PauseUntilBackgroundTransactionsExecutedOrOptionallyMemoryBecamesAvailable(MessageForLog As String, ContinueOnceMemoryAvailable As Boolean)
    If Not BackgroundSqlThreadsToBeUsed Then Exit Sub
    Dim myTime As DateTime = DateAndTime.Now

    ' Waits until the queue is empty and no worker is still executing the last item it took.
    ' With ContinueOnceMemoryAvailable it also stops as soon as the memory check passes.
    While (m_QueueOfTransactionsForBackgroundWriting.Count > 0 OrElse m_NumberOfBackgroundWritingTasksRunning > 0) AndAlso (ContinueOnceMemoryAvailable = False OrElse IsMemoryAvailableForQueuedCommands = False)
      ' The limit in milliseconds is 100 × StandardDatabaseTimeOut. For example, a setting of 600
      ' gives 60,000 ms.
      If (DateAndTime.Now - myTime).TotalMilliseconds > 100 * MyFutureUserSettings.StandardDatabaseTimeOut Then Throw New ApplicationException("Time-out exceeded for background SQL execution for database " & [Address] & vbCr & vbCr & "If you are in the middle of a 'Quick Save As..', this may have failed. It is recommended you try again after increasing the database command time-out limit (Main Menu > Tools > Options")
      Threading.Thread.Sleep(DURATION_OF_PAUSE_FOR_EXECUTEAFTER)
    End While

    Dim MyTimeTaken As TimeSpan = DateAndTime.Now - myTime
    ' Logs only when a message was given and the wait lasted longer than one sleep period.
    If MyTimeTaken.TotalMilliseconds > DURATION_OF_PAUSE_FOR_EXECUTEAFTER And MessageForLog <> "" Then
      WriteToLog(MessageForLog & " - waited " & (DateAndTime.Now - myTime).TotalSeconds.ToString & " secs for completion of background write to database " & [Address], False, Nothing, LogEntry.EntryTypes.Information)
    End If
  End Sub


End Class
