' Stand-in for Devart dotConnect for SQLite (Devart.Data.SQLite): the data reader. It reads through
' Mono.Data.Sqlite's reader, which types columns declared REAL as Single; SQLite REAL values are
' 8-byte doubles, so those columns are read and reported as Double.
Imports System.Data
Imports System.Data.Common

Namespace Devart.Data.SQLite

    Public NotInheritable Class SQLiteDataReader
        Inherits DbDataReader

        Private ReadOnly Inner As DbDataReader

        Friend Sub New(reader As DbDataReader)
            Inner = reader
        End Sub

        Private Function IsSingle(ordinal As Integer) As Boolean
            Return Inner.GetFieldType(ordinal) Is GetType(Single)
        End Function

        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            Return If(IsSingle(ordinal), GetType(Double), Inner.GetFieldType(ordinal))
        End Function

        Public Overrides Function GetValue(ordinal As Integer) As Object
            If IsSingle(ordinal) AndAlso Not Inner.IsDBNull(ordinal) Then Return Inner.GetDouble(ordinal)
            Return Inner.GetValue(ordinal)
        End Function

        Public Overrides Function GetValues(values As Object()) As Integer
            Dim n = Math.Min(values.Length, FieldCount)
            For i = 0 To n - 1 : values(i) = GetValue(i) : Next
            Return n
        End Function

        Public Overrides Function GetSchemaTable() As DataTable
            Dim schema = Inner.GetSchemaTable()
            If schema IsNot Nothing AndAlso schema.Columns.Contains("DataType") Then
                For Each row As DataRow In schema.Rows
                    If row("DataType") Is GetType(Single) Then row("DataType") = GetType(Double)
                Next
            End If
            Return schema
        End Function

        Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return GetValue(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return Inner.Depth
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return Inner.FieldCount
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return Inner.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return Inner.IsClosed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return Inner.RecordsAffected
            End Get
        End Property

        Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
            Return Inner.GetBoolean(ordinal)
        End Function

        Public Overrides Function GetByte(ordinal As Integer) As Byte
            Return Inner.GetByte(ordinal)
        End Function

        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return Inner.GetChar(ordinal)
        End Function

        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            Return Inner.GetDataTypeName(ordinal)
        End Function

        Public Overrides Function GetDateTime(ordinal As Integer) As Date
            Return Inner.GetDateTime(ordinal)
        End Function

        Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
            Return Inner.GetDecimal(ordinal)
        End Function

        Public Overrides Function GetDouble(ordinal As Integer) As Double
            Return Inner.GetDouble(ordinal)
        End Function

        Public Overrides Function GetFloat(ordinal As Integer) As Single
            Return Inner.GetFloat(ordinal)
        End Function

        Public Overrides Function GetGuid(ordinal As Integer) As Guid
            Return Inner.GetGuid(ordinal)
        End Function

        Public Overrides Function GetInt16(ordinal As Integer) As Short
            Return Inner.GetInt16(ordinal)
        End Function

        Public Overrides Function GetInt32(ordinal As Integer) As Integer
            Return Inner.GetInt32(ordinal)
        End Function

        Public Overrides Function GetInt64(ordinal As Integer) As Long
            Return Inner.GetInt64(ordinal)
        End Function

        Public Overrides Function GetName(ordinal As Integer) As String
            Return Inner.GetName(ordinal)
        End Function

        Public Overrides Function GetString(ordinal As Integer) As String
            Return Inner.GetString(ordinal)
        End Function

        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            Return Inner.IsDBNull(ordinal)
        End Function

        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer As Byte(), bufferOffset As Integer, length As Integer) As Long
            Return Inner.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer As Char(), bufferOffset As Integer, length As Integer) As Long
            Return Inner.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetOrdinal(name As String) As Integer
            Return Inner.GetOrdinal(name)
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function

        Public Overrides Function NextResult() As Boolean
            Return Inner.NextResult()
        End Function

        Public Overrides Function Read() As Boolean
            Return Inner.Read()
        End Function

        Public Overrides Sub Close()
            Inner.Close()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Inner.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
