''' <summary>
''' Conversions and checks on DataTables read from spreadsheets and databases.
''' </summary>
Public Module DataTableExtensions

    ''' <summary>
    ''' The table's values as a 2-D array (rows, columns), with the column names as a first row when
    ''' asked, and empty (DBNull) cells left Nothing when asked.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function To2DArray(Table As DataTable, IncludeColumnNames As Boolean, Optional DBNullAsNothing As Boolean = False) As Object(,)
        Dim Offset As Integer = If(IncludeColumnNames, 1, 0)
        Dim Result(Table.Rows.Count + Offset - 1, Table.Columns.Count - 1) As Object
        For c = 0 To Table.Columns.Count - 1
            If IncludeColumnNames Then Result(0, c) = Table.Columns(c).ColumnName
            For r = 0 To Table.Rows.Count - 1
                If Not (DBNullAsNothing AndAlso IsDBNull(Table.Rows(r)(c))) Then Result(r + Offset, c) = Table.Rows(r)(c)
            Next
        Next
        Return Result
    End Function

    ''' <summary>
    ''' The values of the named column converted to T; DBNull gives the default of T.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetColumnDataAsList(Of T)(Table As DataTable, ColumnName As String) As List(Of T)
        Dim Result As New List(Of T)(Table.Rows.Count)
        For Each Row As DataRow In Table.Rows
            Dim Value As Object = Row(ColumnName)
            Result.Add(If(IsDBNull(Value), Nothing, CType(Convert.ChangeType(Value, GetType(T), Globalization.CultureInfo.InvariantCulture), T)))
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Replaces the named column of OLE Automation dates (numbers) by a Date column in the same place.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub ConvertColumnOADateToDate(Table As DataTable, ColumnName As String)
        ConvertColumnOADateToDate(Table, Table.Columns(ColumnName).Ordinal)
    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub ConvertColumnOADateToDate(Table As DataTable, ColumnIndex As Integer)
        Dim OldColumn As DataColumn = Table.Columns(ColumnIndex)
        If OldColumn.DataType Is GetType(Date) Then Exit Sub
        Dim NewColumn As New DataColumn(OldColumn.ColumnName & "_AsDate", GetType(Date))
        Table.Columns.Add(NewColumn)
        For Each Row As DataRow In Table.Rows
            Dim Value As Object = Row(OldColumn)
            If IsDBNull(Value) OrElse Value Is Nothing OrElse (TypeOf Value Is String AndAlso CStr(Value).Trim = "") Then
                Row(NewColumn) = DBNull.Value
            ElseIf TypeOf Value Is Date Then
                Row(NewColumn) = Value
            Else
                Row(NewColumn) = Date.FromOADate(Convert.ToDouble(Value, Globalization.CultureInfo.InvariantCulture))
            End If
        Next
        Dim Name As String = OldColumn.ColumnName
        Table.Columns.Remove(OldColumn)
        NewColumn.ColumnName = Name
        NewColumn.SetOrdinal(ColumnIndex)
    End Sub

    ''' <summary>
    ''' True when the column holds two texts that differ only in upper/lower case.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function IsCaseSensitiveDuplicatePresent(Table As DataTable, ColumnIndex As Integer) As Boolean
        Dim FirstSpelling As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each Row As DataRow In Table.Rows
            If IsDBNull(Row(ColumnIndex)) Then Continue For
            Dim Value As String = CStr(Row(ColumnIndex))
            Dim Existing As String = Nothing
            If FirstSpelling.TryGetValue(Value, Existing) Then
                If Not String.Equals(Existing, Value, StringComparison.Ordinal) Then Return True
            Else
                FirstSpelling.Add(Value, Value)
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Swaps rows and columns. The values of column HeaderColumnIndex name the new columns; each
    ''' other column becomes a row, headed by its old name in a first column called FirstColumnName
    ''' when ColumnNamesAsFirstColumn is set.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function Transpose(Table As DataTable, ColumnNamesAsFirstColumn As Boolean, FirstColumnName As String, HeaderColumnIndex As Integer) As DataTable
        Dim Result As New DataTable(Table.TableName)
        If ColumnNamesAsFirstColumn Then Result.Columns.Add(FirstColumnName, GetType(String))
        For Each Row As DataRow In Table.Rows
            Dim Header As String = Convert.ToString(Row(HeaderColumnIndex), Globalization.CultureInfo.InvariantCulture)
            Dim UniqueHeader As String = Header
            Dim n As Integer = 1
            While Result.Columns.Contains(UniqueHeader)
                n += 1
                UniqueHeader = Header & " (" & n & ")"
            End While
            Result.Columns.Add(UniqueHeader, GetType(Object))
        Next
        For c = 0 To Table.Columns.Count - 1
            If c = HeaderColumnIndex Then Continue For
            Dim NewRow As DataRow = Result.NewRow()
            Dim Offset As Integer = 0
            If ColumnNamesAsFirstColumn Then NewRow(0) = Table.Columns(c).ColumnName : Offset = 1
            For r = 0 To Table.Rows.Count - 1
                NewRow(r + Offset) = Table.Rows(r)(c)
            Next
            Result.Rows.Add(NewRow)
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Removes the named column when the table has it; True when one was removed.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function TryRemoveColumn(Table As DataTable, ColumnName As String) As Boolean
        If Not Table.Columns.Contains(ColumnName) OrElse Not Table.Columns.CanRemove(Table.Columns(ColumnName)) Then Return False
        Table.Columns.Remove(ColumnName)
        Return True
    End Function

    ''' <summary>
    ''' The values of the named column converted to T, as an array; DBNull gives the default of T.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetColumnDataAsArray(Of T)(Table As DataTable, ColumnName As String) As T()
        Return GetColumnDataAsList(Of T)(Table, ColumnName).ToArray
    End Function

    ''' <summary>
    ''' The dictionary as a table of two columns, "KeysColumn" and "ValuesColumn", a row per entry.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToDataTable(Of TKey, TValue)(Dictionary As IDictionary(Of TKey, TValue)) As DataTable
        Dim Result As New DataTable
        Result.Columns.Add("KeysColumn", GetType(TKey))
        Result.Columns.Add("ValuesColumn", GetType(TValue))
        For Each Entry As KeyValuePair(Of TKey, TValue) In Dictionary
            Result.Rows.Add(Entry.Key, Entry.Value)
        Next
        Return Result
    End Function

End Module
