''' <summary>
''' A database opened from its address by its kind: .ftrs through Devart.Data.SQLite, .ftrx through
''' SqlServerCe, .ftrl through the login held in FtrlContent (SQL Server or Oracle), and any other file
''' (.mdb, .dsn, .udl) through the login string of DatabaseLogin. Each thread reads through its own
''' main connection; worker threads close theirs with CloseMainConnectionIfNotMainThread.
''' </summary>
Public Class GenericDatabase
    Implements IDisposable

    ''' <summary>
    ''' The password that keys the encryption of .ftrl login files.
    ''' </summary>
    Friend Const FtrlFilePassword As String = "Evvezo FUTURES database login"

    Private ReadOnly m_Address As String
    Private m_DatabaseType As DatabaseType = DatabaseType.ftUnknown
    Private m_ConnectionFailed As Boolean = True
    Protected m_IsDisposed As Boolean = False
    Friend Ftrl_Content As FtrlContent
    Private ReadOnly m_MainThreadId As Integer
    Private m_MainThreadConnection As IDbConnection
    Private ReadOnly m_WorkerConnections As New Concurrent.ConcurrentDictionary(Of Integer, IDbConnection)

    Public Sub New(DatabaseAddress As String)
        m_Address = Trim(DatabaseAddress)
        m_MainThreadId = Threading.Thread.CurrentThread.ManagedThreadId
        m_DatabaseType = DatabaseTypeFromAddress(m_Address)
    End Sub

#Region "Properties"
    Public ReadOnly Property Address As String
        Get
            Return m_Address
        End Get
    End Property

    Friend ReadOnly Property DatabaseType As DatabaseType
        Get
            Return m_DatabaseType
        End Get
    End Property

    Public Overridable ReadOnly Property ConnectionFailed As Boolean
        Get
            Return m_ConnectionFailed
        End Get
    End Property

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return m_IsDisposed
        End Get
    End Property

    ''' <summary>
    ''' The open connection of the calling thread; a thread without one gets a new connection.
    ''' </summary>
    Public ReadOnly Property MainConnection As IDbConnection
        Get
            If m_IsDisposed Then Throw New ApplicationException("Database " & Address & " has already been closed.")
            If Threading.Thread.CurrentThread.ManagedThreadId = m_MainThreadId Then
                If m_MainThreadConnection Is Nothing OrElse m_MainThreadConnection.State <> ConnectionState.Open Then
                    If m_MainThreadConnection IsNot Nothing Then m_MainThreadConnection.Dispose()
                    m_MainThreadConnection = CreateADONETConnection()
                End If
                Return m_MainThreadConnection
            End If
            Return m_WorkerConnections.AddOrUpdate(Threading.Thread.CurrentThread.ManagedThreadId,
                                                   Function(id) CreateADONETConnection(),
                                                   Function(id, conn) If(conn.State = ConnectionState.Open, conn, ReplaceConnection(conn)))
        End Get
    End Property

    Private Function ReplaceConnection(OldConnection As IDbConnection) As IDbConnection
        OldConnection.Dispose()
        Return CreateADONETConnection()
    End Function
#End Region

#Region "Opening"
    ''' <summary>
    ''' Opens the main connection. A failure is reported and leaves ConnectionFailed True.
    ''' </summary>
    Friend Overridable Sub Initialise()
        Try
            Dim conn As IDbConnection = MainConnection
            m_ConnectionFailed = (conn.State <> ConnectionState.Open)
        Catch ex As Exception
            m_ConnectionFailed = True
            ErrorsFromGUI(True, ex, "Unable to open database '" & Address & "'. ", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A new open connection to this database.
    ''' </summary>
    Public Function CreateADONETConnection() As IDbConnection
        Dim conn As IDbConnection
        Select Case IO.Path.GetExtension(Address).ToLowerInvariant
            Case ".ftrl"
                Return CreateADONETConnectionWithFtrl()
            Case ".ftrs"
                conn = New Devart.Data.SQLite.SQLiteConnection("Data Source=" & Address & ";FailIfMissing=True;License Key=" & DevartSQLiteLicenseKey())
            Case ".ftrx"
                conn = New System.Data.SqlServerCe.SqlCeConnection("Data Source=" & Address)
            Case Else
                Dim Login As New DatabaseLogin With {.DBfile = Address, .UserName = "", .Password = "",
                    .fileIsDSN = Address.EndsWith(".dsn", StringComparison.OrdinalIgnoreCase),
                    .fileIsUDL = Address.EndsWith(".udl", StringComparison.OrdinalIgnoreCase)}
                If Login.fileIsDSN Then
                    conn = New System.Data.Odbc.OdbcConnection(Login.ADONETLoginString)
                Else
                    ' Mono has no OleDb: its connection throws from the constructor, and the half-built object
                    ' throws again from its finalizer, which ends the whole program. So it is not tried there.
                    If Type.GetType("Mono.Runtime") IsNot Nothing Then Throw New NotSupportedException("Access (.mdb) and .udl databases are not available on this machine: Mono has no OleDb.")
                    conn = New System.Data.OleDb.OleDbConnection(Login.ADONETLoginString)
                End If
        End Select
        conn.Open()
        Return conn
    End Function

    ''' <summary>
    ''' Reads the login of the .ftrl file at Address and opens a connection with it.
    ''' </summary>
    Protected Overridable Function CreateADONETConnectionWithFtrl() As IDbConnection
        If Ftrl_Content Is Nothing Then
            Dim Content As New FtrlContent With {.FileAddress = Address, .FilePassword = FtrlFilePassword}
            If Not Content.ReadFromFile() Then Throw New ApplicationException("The database login file '" & Address & "' holds no server name.")
            Ftrl_Content = Content
        End If
        m_DatabaseType = Ftrl_Content.DatabaseType
        Return Ftrl_Content.CreateConnection()
    End Function

    ''' <summary>
    ''' Called at the end of work on a worker thread: closes that thread's connection. On the main
    ''' thread nothing is closed.
    ''' </summary>
    Public Sub CloseMainConnectionIfNotMainThread()
        If Threading.Thread.CurrentThread.ManagedThreadId = m_MainThreadId Then Exit Sub
        Dim conn As IDbConnection = Nothing
        If m_WorkerConnections.TryRemove(Threading.Thread.CurrentThread.ManagedThreadId, conn) Then
            conn.Close()
            conn.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Closes the calling thread's main connection; the next use of MainConnection opens a new one.
    ''' </summary>
    Public Sub CloseMainConnection()
        If Threading.Thread.CurrentThread.ManagedThreadId <> m_MainThreadId Then
            CloseMainConnectionIfNotMainThread()
        ElseIf m_MainThreadConnection IsNot Nothing Then
            m_MainThreadConnection.Close()
            m_MainThreadConnection.Dispose()
            m_MainThreadConnection = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The id shown for licensing by database: made from the server name of a server database,
    ''' otherwise from the database address.
    ''' </summary>
    Friend ReadOnly Property DbOrServerId As Double
        Get
            If Ftrl_Content IsNot Nothing Then Return FutureApp.NameToID(Ftrl_Content.ServerName)
            Return FutureApp.NameToID(Address)
        End Get
    End Property

    Public Function IsSameDatabase(OtherDatabase As GenericDatabase) As Boolean
        If OtherDatabase Is Nothing Then Return False
        If OtherDatabase Is Me Then Return True
        Return String.Equals(IO.Path.GetFullPath(Address), IO.Path.GetFullPath(OtherDatabase.Address), StringComparison.OrdinalIgnoreCase)
    End Function
#End Region

#Region "Commands and reading"
    Public Function CreateIDbCommand() As IDbCommand
        Dim cmd As IDbCommand = MainConnection.CreateCommand()
        If MyFutureUserSettings.StandardDatabaseTimeOut > 0 Then cmd.CommandTimeout = MyFutureUserSettings.StandardDatabaseTimeOut
        Return cmd
    End Function

    ''' <summary>
    ''' The name of a command parameter as it stands in this database's SQL: ":name" for Oracle,
    ''' "@name" for the others.
    ''' </summary>
    Friend Function FormattedParameterName(Name As String) As String
        If DatabaseType = DatabaseType.ftOracle Then Return ":" & Name
        Return "@" & Name
    End Function

    ''' <summary>
    ''' A parameter of the main connection's kind, typed for the given FUTURE data type.
    ''' </summary>
    Friend Function CreateIDbDataParameter(DataType As FutureDataType) As IDbDataParameter
        Dim Parameter As IDbDataParameter
        Using cmd As IDbCommand = MainConnection.CreateCommand()
            Parameter = cmd.CreateParameter()
        End Using
        Select Case DataType
            Case FutureDataType.ftdouble
                Parameter.DbType = DbType.Double
            Case FutureDataType.ftBoolean
                Parameter.DbType = DbType.Int16
            Case FutureDataType.ftInteger, FutureDataType.ftAutoNumber
                Parameter.DbType = DbType.Int32
            Case FutureDataType.ftDate
                Parameter.DbType = DbType.DateTime
            Case FutureDataType.ftBinaryLargeObject
                Parameter.DbType = DbType.Binary
            Case Else
                Parameter.DbType = DbType.String
        End Select
        Return Parameter
    End Function

    ''' <summary>
    ''' The value as a command parameter holds it: Nothing, NaN and infinity become DBNull, Booleans
    ''' -1 or 0.
    ''' </summary>
    Friend Shared Function ValueFormattedForCommand(Value As Object, DataType As FutureDataType) As Object
        If Value Is Nothing OrElse IsDBNull(Value) Then Return DBNull.Value
        Select Case DataType
            Case FutureDataType.ftdouble
                Dim d As Double = CDbl(Value)
                If Double.IsNaN(d) OrElse Double.IsInfinity(d) Then Return DBNull.Value
                Return d
            Case FutureDataType.ftBoolean
                Return If(CBool(Value), CShort(-1), CShort(0))
            Case FutureDataType.ftInteger, FutureDataType.ftAutoNumber
                Return CInt(Value)
            Case FutureDataType.ftDate
                Return CDate(Value)
            Case FutureDataType.ftBinaryLargeObject
                Return CType(Value, Byte())
            Case Else
                Return CStr(Value)
        End Select
    End Function

    ''' <summary>
    ''' A date literal in the SQL of this kind of database.
    ''' </summary>
    Public Function FormatDateForSQL(DateToFormat As Date) As String
        Dim Invariant = Globalization.CultureInfo.InvariantCulture
        Select Case DatabaseType
            Case DatabaseType.ftSQLite
                Return "'" & DateToFormat.ToString("yyyy-MM-dd HH:mm:ss.FFFFFFF", Invariant) & "'"
            Case DatabaseType.ftOracle
                Return "TO_DATE('" & DateToFormat.ToString("yyyy-MM-dd HH:mm:ss", Invariant) & "', 'YYYY-MM-DD HH24:MI:SS')"
            Case DatabaseType.ftMicrosoftSQLServer, DatabaseType.ftSqlServerCompact
                Return "CONVERT(DATETIME, '" & DateToFormat.ToString("yyyy-MM-ddTHH:mm:ss.fff", Invariant) & "', 126)"
            Case Else
                Return "#" & DateToFormat.ToString("MM/dd/yyyy HH:mm:ss", Invariant) & "#"
        End Select
    End Function

    ''' <summary>
    ''' Runs the query on the main connection, after any background writes of this database have
    ''' finished. The rows fill TemplateTable when one is given (its columns named as the query's,
    ''' each value converted to its column's type), or else a new table.
    ''' </summary>
    Public Function OpenDataTable(Sql As String, TemplateTable As DataTable) As DataTable
        Dim Writeable = TryCast(Me, GenericWriteableDatabase)
        If Writeable IsNot Nothing Then Writeable.PauseUntilBackgroundTransactionsExecuted("")
        Using cmd As IDbCommand = MainConnection.CreateCommand()
            cmd.CommandText = Sql
            If MyFutureUserSettings.StandardDatabaseTimeOut > 0 Then cmd.CommandTimeout = MyFutureUserSettings.StandardDatabaseTimeOut
            Using Reader As IDataReader = cmd.ExecuteReader()
                If TemplateTable Is Nothing Then Return TableFromReader(Reader)
                TemplateTable.Load(Reader)
                Return TemplateTable
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The reader's rows as a table. Filled row by row rather than by DataTable.Load, which would
    ''' add the key constraints the reader reports for table columns and so reject joins that
    ''' repeat a key; a repeated column name gets a number.
    ''' </summary>
    Friend Shared Function TableFromReader(ByVal Reader As IDataReader) As DataTable
        Dim Table As New DataTable
        For i = 0 To Reader.FieldCount - 1
            Dim ColumnName As String = Reader.GetName(i), UniqueName As String = ColumnName, n As Integer = 0
            While Table.Columns.Contains(UniqueName)
                n += 1
                UniqueName = ColumnName & n.ToString
            End While
            Table.Columns.Add(UniqueName, Reader.GetFieldType(i))
        Next
        Dim Values(Reader.FieldCount - 1) As Object
        While Reader.Read()
            Reader.GetValues(Values)
            Table.Rows.Add(Values)
        End While
        Return Table
    End Function

    Public Function OpenReadOnlyRecordSet(Sql As String) As FutureRecordSet
        Return New FutureRecordSet(OpenDataTable(Sql, Nothing))
    End Function
#End Region

#Region "SqlServerCe and licences"
    Public Shared Function AddressAppearsToBeOfSqlServerCe(DatabaseAddress As String) As Boolean
        Return DatabaseAddress IsNot Nothing AndAlso DatabaseAddress.Trim.EndsWith(".ftrx", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Verifies the .ftrx file and repairs it in place when the check fails.
    ''' </summary>
    Public Shared Sub EnsureSqlServerCeUncorrupt(DatabaseAddress As String)
        Dim ConnectionString As String = "Data Source=" & DatabaseAddress
        Using Engine As New System.Data.SqlServerCe.SqlCeEngine(ConnectionString)
            If Not Engine.Verify() Then
                WriteToLog("Database '" & DatabaseAddress & "' failed verification and is being repaired.", False, Nothing, LogEntry.EntryTypes.Information)
                Engine.Repair(ConnectionString, System.Data.SqlServerCe.RepairOption.RecoverAllOrFail)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' The Devart SQLite licence key; the SQLite provider in use needs none.
    ''' </summary>
    Public Shared Function DevartSQLiteLicenseKey() As String
        Return ""
    End Function

    ''' <summary>
    ''' The Devart Oracle licence key; none is held here.
    ''' </summary>
    Public Shared Function DevartOracleLicenseKey() As String
        Return ""
    End Function
#End Region

#Region "IDisposable"
    Protected Overridable Sub Dispose(disposing As Boolean)
        If m_IsDisposed Then Exit Sub
        m_IsDisposed = True
        If disposing Then
            If m_MainThreadConnection IsNot Nothing Then m_MainThreadConnection.Dispose()
            m_MainThreadConnection = Nothing
            For Each conn In m_WorkerConnections.Values
                conn.Dispose()
            Next
            m_WorkerConnections.Clear()
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
