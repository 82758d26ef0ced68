' Stand-in for Devart dotConnect for Oracle (Devart.Data.Oracle): no Oracle server or client can be had
' on this machine, so these classes hold their settings and parameters, and opening a connection says so plainly.
Imports System.Data
Imports System.Data.Common

Namespace Devart.Data.Oracle

    Public NotInheritable Class OracleConnection
        Inherits DbConnection

        Friend Const NotAvailable As String = "Oracle databases are not available on this machine: no Oracle engine or client is installed."
        Private m_ConnectionString As String = ""

        ''' <summary>
        ''' Unicode and Home are only stored and no connection ever uses them, where Devart applies
        ''' them when it connects.
        ''' </summary>
        Public Property Unicode As Boolean
        Public Property Home As String = ""

        ''' <summary>The Oracle client homes installed here: none.</summary>
        Public Shared ReadOnly Property Homes As OracleHomeCollection
            Get
                Return New OracleHomeCollection(New List(Of OracleHome))
            End Get
        End Property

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

        ''' <summary>
        ''' State is always Closed because Open below never succeeds, so code that checks State
        ''' before opening will always call Open and get its exception.
        ''' </summary>
        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return ConnectionState.Closed
            End Get
        End Property

        Public Overrides Sub ChangeDatabase(databaseName As String)
            Throw New NotSupportedException(NotAvailable)
        End Sub

        Public Overrides Sub Open()
            ' Open throws for any connection string, a valid one included, where Devart would
            ' connect to the server it names.
            Throw New NotSupportedException(NotAvailable)
        End Sub

        Public Overrides Sub Close()
        End Sub

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            Throw New InvalidOperationException("The Oracle connection is not open. " & NotAvailable)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OracleCommand With {.Connection = Me}
        End Function
    End Class

    Public Class OracleHome
        Public Property Name As String = ""
    End Class

    Public Class OracleHomeCollection
        Inherits System.Collections.ObjectModel.ReadOnlyCollection(Of OracleHome)
        Public Sub New(homes As IList(Of OracleHome))
            MyBase.New(homes)
        End Sub
    End Class

    ''' <summary>Never begun, since no Oracle connection opens here.</summary>
    Public NotInheritable Class OracleTransaction
        Inherits DbTransaction

        Private ReadOnly m_Connection As OracleConnection

        Friend Sub New(connection As OracleConnection)
            m_Connection = connection
        End Sub

        Protected Overrides ReadOnly Property DbConnection As DbConnection
            Get
                Return m_Connection
            End Get
        End Property

        Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
            Get
                Return IsolationLevel.ReadCommitted
            End Get
        End Property

        Public Overrides Sub Commit()
            Throw New InvalidOperationException(OracleConnection.NotAvailable)
        End Sub

        Public Overrides Sub Rollback()
            Throw New InvalidOperationException(OracleConnection.NotAvailable)
        End Sub
    End Class

    Public NotInheritable Class OracleParameter
        Inherits DbParameter

        Public Overrides Property DbType As DbType = DbType.String
        Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable As Boolean = True
        Public Overrides Property ParameterName As String = ""
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumn As String = ""
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property Value As Object

        Public Overrides Sub ResetDbType()
            DbType = DbType.String
        End Sub
    End Class

    Public NotInheritable Class OracleParameterCollection
        Inherits DbParameterCollection

        Private ReadOnly m_Items As New List(Of DbParameter)

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return m_Items
            End Get
        End Property

        Public Overrides Function Add(value As Object) As Integer
            m_Items.Add(CType(value, DbParameter))
            Return m_Items.Count - 1
        End Function

        Public Overrides Sub AddRange(values As Array)
            For Each v In values : Add(v) : Next
        End Sub

        Public Overrides Sub Clear()
            m_Items.Clear()
        End Sub

        Public Overrides Function Contains(value As Object) As Boolean
            Return m_Items.Contains(TryCast(value, DbParameter))
        End Function

        Public Overrides Function Contains(value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Sub CopyTo(array As Array, index As Integer)
            CType(m_Items, ICollection).CopyTo(array, index)
        End Sub

        Public Overrides Function GetEnumerator() As IEnumerator
            Return m_Items.GetEnumerator()
        End Function

        Public Overrides Function IndexOf(value As Object) As Integer
            Return m_Items.IndexOf(TryCast(value, DbParameter))
        End Function

        Public Overrides Function IndexOf(parameterName As String) As Integer
            Return m_Items.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Overrides Sub Insert(index As Integer, value As Object)
            m_Items.Insert(index, CType(value, DbParameter))
        End Sub

        Public Overrides Sub Remove(value As Object)
            m_Items.Remove(TryCast(value, DbParameter))
        End Sub

        Public Overrides Sub RemoveAt(index As Integer)
            m_Items.RemoveAt(index)
        End Sub

        Public Overrides Sub RemoveAt(parameterName As String)
            RemoveAt(IndexOf(parameterName))
        End Sub

        Protected Overrides Function GetParameter(index As Integer) As DbParameter
            Return m_Items(index)
        End Function

        Protected Overrides Function GetParameter(parameterName As String) As DbParameter
            Return m_Items(IndexOf(parameterName))
        End Function

        Protected Overrides Sub SetParameter(index As Integer, value As DbParameter)
            m_Items(index) = value
        End Sub

        Protected Overrides Sub SetParameter(parameterName As String, value As DbParameter)
            m_Items(IndexOf(parameterName)) = value
        End Sub
    End Class

    Public NotInheritable Class OracleCommand
        Inherits DbCommand

        Private m_Connection As OracleConnection
        Private m_Transaction As OracleTransaction
        Private ReadOnly m_Parameters As New OracleParameterCollection

        Public Overrides Property CommandText As String = ""
        Public Overrides Property CommandTimeout As Integer = 30
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource = UpdateRowSource.None

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return m_Connection
            End Get
            Set(value As DbConnection)
                m_Connection = CType(value, OracleConnection)
            End Set
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return m_Transaction
            End Get
            Set(value As DbTransaction)
                m_Transaction = CType(value, OracleTransaction)
            End Set
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return m_Parameters
            End Get
        End Property

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New OracleParameter
        End Function

        ''' <summary>Runs the command once for each of the first <paramref name="iters"/> entries of its array parameters.</summary>
        Public Function ExecuteArray(iters As Integer) As Integer
            ' ExecuteArray throws at once whatever iters and the parameters hold, as every execute
            ' method here does, since no connection can be open.
            Throw New InvalidOperationException(OracleConnection.NotAvailable)
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Throw New InvalidOperationException(OracleConnection.NotAvailable)
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Throw New InvalidOperationException(OracleConnection.NotAvailable)
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Throw New InvalidOperationException(OracleConnection.NotAvailable)
        End Function

        ''' <summary>
        ''' Prepare and Cancel do nothing here, where Devart prepares or cancels the statement on
        ''' the server.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub

        Public Overrides Sub Cancel()
        End Sub
    End Class
End Namespace
