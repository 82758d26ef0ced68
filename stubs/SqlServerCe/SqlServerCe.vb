' Stand-in for Microsoft SQL Server Compact (System.Data.SqlServerCe): the engine cannot be had on this
' machine, so a connection keeps its connection string and opening it, or working on the file, says so plainly.
Imports System.Data
Imports System.Data.Common

Namespace System.Data.SqlServerCe

    Public NotInheritable Class SqlCeConnection
        Inherits DbConnection

        Friend Const NotAvailable As String = "SQL Server Compact (.ftrx) databases are not available on this machine: the SQL Server Compact engine is not installed."
        Private m_ConnectionString As String = ""

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            m_ConnectionString = If(connectionString, "")
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return m_ConnectionString
            End Get
            Set(value As String)
                m_ConnectionString = If(value, "")
            End Set
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return ConnectionState.Closed
            End Get
        End Property

        Public Overrides Sub ChangeDatabase(databaseName As String)
            Throw New NotSupportedException(NotAvailable)
        End Sub

        ''' <summary>
        ''' Always throws, so State stays Closed. The real SqlCeConnection opens the database file
        ''' named in the connection string.
        ''' </summary>
        Public Overrides Sub Open()
            Throw New NotSupportedException(NotAvailable)
        End Sub

        Public Overrides Sub Close()
        End Sub

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            Throw New InvalidOperationException(NotAvailable)
        End Function

        ''' <summary>
        ''' Throws even before Open, so CreateCommand always fails here. The real connection returns
        ''' a new SqlCeCommand tied to itself.
        ''' </summary>
        Protected Overrides Function CreateDbCommand() As DbCommand
            Throw New NotSupportedException(NotAvailable)
        End Function
    End Class

    Public Enum RepairOption
        DeleteCorruptedRows = 0
        RecoverCorruptedRows = 1
        RecoverAllPossibleRows = 2
        RecoverAllOrFail = 3
    End Enum

    ''' <summary>Maintenance of a .ftrx file: verify, repair, shrink.</summary>
    Public NotInheritable Class SqlCeEngine
        Implements IDisposable

        Private ReadOnly m_ConnectionString As String

        Public Sub New(connectionString As String)
            m_ConnectionString = connectionString
        End Sub

        ''' <summary>
        ''' Verify, Repair and Shrink all throw in this stub. The real SqlCeEngine checks, repairs
        ''' or compacts the database file.
        ''' </summary>
        Public Function Verify() As Boolean
            Throw New NotSupportedException(SqlCeConnection.NotAvailable)
        End Function

        Public Sub Repair(connectionString As String, options As RepairOption)
            Throw New NotSupportedException(SqlCeConnection.NotAvailable)
        End Sub

        Public Sub Shrink()
            Throw New NotSupportedException(SqlCeConnection.NotAvailable)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
