' Stand-in for Devart dotConnect for SQLite (Devart.Data.SQLite): the connection, command and transaction
' classes FUTURE uses hand every call on to Mono.Data.Sqlite (Mono's ADO.NET provider over the system libsqlite3).
Imports System.Data
Imports System.Data.Common
Imports System.Runtime.InteropServices

Namespace Devart.Data.SQLite

    Public NotInheritable Class SQLiteConnection
        Inherits DbConnection

        Friend ReadOnly Inner As New Mono.Data.Sqlite.SqliteConnection()
        Private m_ConnectionString As String = ""

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        <DllImport("sqlite3", EntryPoint:="sqlite3_enable_shared_cache")>
        Private Shared Function sqlite3_enable_shared_cache(enable As Integer) As Integer
        End Function

        ''' <summary>Connections opened from now on share one cache per database file.</summary>
        Public Shared Sub EnableSharedCache()
            sqlite3_enable_shared_cache(1)
        End Sub

        ''' <summary>Devart keys are kept; only its licence key, which SQLite has no use for, is left out.</summary>
        Public Overrides Property ConnectionString As String
            Get
                Return m_ConnectionString
            End Get
            Set(value As String)
                m_ConnectionString = If(value, "")
                Dim builder As New DbConnectionStringBuilder() With {.ConnectionString = m_ConnectionString}
                builder.Remove("License Key")
                Inner.ConnectionString = builder.ConnectionString
            End Set
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return Inner.Database
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return Inner.DataSource
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return Inner.ServerVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return Inner.State
            End Get
        End Property

        Public Overrides Sub ChangeDatabase(databaseName As String)
            Inner.ChangeDatabase(databaseName)
        End Sub

        Public Overrides Sub Open()
            Inner.Open()
        End Sub

        Public Overrides Sub Close()
            Inner.Close()
        End Sub

        ''' <summary>
        ''' The isolationLevel asked for is not passed on, so the transaction always begins at
        ''' Mono.Data.Sqlite's default level, whereas Devart begins it at the level requested.
        ''' </summary>
        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            Return New SQLiteTransaction(Me, Inner.BeginTransaction())
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New SQLiteCommand With {.Connection = Me}
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Inner.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public NotInheritable Class SQLiteTransaction
        Inherits DbTransaction

        Private ReadOnly m_Connection As SQLiteConnection
        Friend ReadOnly Inner As Mono.Data.Sqlite.SqliteTransaction

        Friend Sub New(connection As SQLiteConnection, transaction As Mono.Data.Sqlite.SqliteTransaction)
            m_Connection = connection
            Inner = transaction
        End Sub

        Protected Overrides ReadOnly Property DbConnection As DbConnection
            Get
                Return m_Connection
            End Get
        End Property

        Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
            Get
                Return Inner.IsolationLevel
            End Get
        End Property

        Public Overrides Sub Commit()
            Inner.Commit()
        End Sub

        Public Overrides Sub Rollback()
            Inner.Rollback()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Inner.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public NotInheritable Class SQLiteCommand
        Inherits DbCommand

        Friend ReadOnly Inner As New Mono.Data.Sqlite.SqliteCommand()
        Private m_Connection As SQLiteConnection
        Private m_Transaction As SQLiteTransaction

        Public Overrides Property CommandText As String
            Get
                Return Inner.CommandText
            End Get
            Set(value As String)
                Inner.CommandText = value
            End Set
        End Property

        Public Overrides Property CommandTimeout As Integer
            Get
                Return Inner.CommandTimeout
            End Get
            Set(value As Integer)
                Inner.CommandTimeout = value
            End Set
        End Property

        Public Overrides Property CommandType As CommandType
            Get
                Return Inner.CommandType
            End Get
            Set(value As CommandType)
                Inner.CommandType = value
            End Set
        End Property

        Public Overrides Property DesignTimeVisible As Boolean
            Get
                Return Inner.DesignTimeVisible
            End Get
            Set(value As Boolean)
                Inner.DesignTimeVisible = value
            End Set
        End Property

        Public Overrides Property UpdatedRowSource As UpdateRowSource
            Get
                Return Inner.UpdatedRowSource
            End Get
            Set(value As UpdateRowSource)
                Inner.UpdatedRowSource = value
            End Set
        End Property

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return m_Connection
            End Get
            Set(value As DbConnection)
                m_Connection = CType(value, SQLiteConnection)
                Inner.Connection = If(m_Connection Is Nothing, Nothing, m_Connection.Inner)
            End Set
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return m_Transaction
            End Get
            Set(value As DbTransaction)
                m_Transaction = CType(value, SQLiteTransaction)
                Inner.Transaction = If(m_Transaction Is Nothing, Nothing, m_Transaction.Inner)
            End Set
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return Inner.Parameters
            End Get
        End Property

        ''' <summary>
        ''' Parameters come from Mono.Data.Sqlite, so they are SqliteParameter objects and not
        ''' Devart's SQLiteParameter, and a cast to the Devart type fails. The collection behind
        ''' Parameters is Mono's as well.
        ''' </summary>
        Protected Overrides Function CreateDbParameter() As DbParameter
            Return Inner.CreateParameter()
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Return New SQLiteDataReader(Inner.ExecuteReader(behavior))
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Return Inner.ExecuteNonQuery()
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Return Inner.ExecuteScalar()
        End Function

        Public Overrides Sub Prepare()
            Inner.Prepare()
        End Sub

        Public Overrides Sub Cancel()
            Inner.Cancel()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Inner.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
