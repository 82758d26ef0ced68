''' <summary>
''' Builds a parameterised INSERT for one table from an ordered list of named, typed fields and
''' sends records singly or in groups. Fields are added once. Then, for each record, values are set
''' with ChangeValue and captured by SubmitCurrentValuesToGroup, which appends formatted values to
''' per-field lists when the database allows array inserts and otherwise queues a single-record
''' command. SubmitGroup flushes a group as a SQL Server DataTable write, one Oracle array command,
''' or the queued commands sent to a background queue. Adding a blob field lowers the group cap from
''' 1000 to 100 records. Subclasses fix table names and field order.
''' </summary>
Public Class SqlInsertion
    Public TableName As String
    Private m_Database As FUTUREDatabase
    Public Property Database As FUTUREDatabase
        Get
            Return m_Database
        End Get
        Set(value As FUTUREDatabase)
            m_Database = value
        End Set
    End Property

    ''' <summary>
    ''' Fields are keyed by name and also read by position. Position follows the order of AddField
    ''' calls and sets the column order, the parameter suffixes and the index that ChangeValue uses.
    ''' </summary>
    Private m_Fields As KeyedCollectionOfInsertFields

    ''' <summary>
    ''' Holds one command per record when array inserts are not available.
    ''' </summary>
    Private m_BatchForGroupOfSubmissions As List(Of IDbCommand)

    ''' <summary>
    ''' Maximum number of records collected before SubmitCurrentValuesToGroup flushes. It starts at
    ''' 1000 and drops to 100 once any blob field is added, and it never goes back.
    ''' </summary>
    Private m_MaxGroupRecordCount As Integer

    Private Const MaxGroupRecordCount_WithoutBlob As Integer = 1000
    Private Const MaxGroupRecordCount_WithBlob As Integer = 100
    Public ReadOnly Property MaxGroupRecordCount As Integer
        Get
            Return m_MaxGroupRecordCount
        End Get
    End Property


    ''' <summary>
    ''' The integer overload looks up a field by position in AddField order, and the string overload
    ''' looks it up by exact field name. Either one throws if no such field exists.
    ''' </summary>
    Public Sub ChangeValue(IndexOfExistingField As Integer, NewFieldValue As Object)
        m_Fields.Item(IndexOfExistingField).CurrentValue = NewFieldValue
    End Sub
    Public Sub ChangeValue(FieldName As String, NewFieldValue As Object)
        m_Fields.Item(FieldName).CurrentValue = NewFieldValue
    End Sub
    Friend ReadOnly Property Fields As KeyedCollectionOfInsertFields
        Get
            Return m_Fields
        End Get
    End Property
    ''' <summary>
    ''' Maps a property's .NET type to a database field type. Enums are stored as the constant's
    ''' name string and StringBuilders as memo text, both taking the current value from Instance.
    ''' The other supported types add an empty field whose value is set later. Int16, Integer and
    ''' Int64 all map to ftInteger. Any other type throws when ThrowExceptionIfNotWritten is True
    ''' and is otherwise skipped without adding a field.
    ''' </summary>
    Friend Sub AddField(PropertyToWrite As Reflection.PropertyInfo, Instance As Object, ThrowExceptionIfNotWritten As Boolean, index() As Object)
        Dim DataType = PropertyToWrite.PropertyType

        If DataType.IsEnum Then
            ' Enum.GetName returns Nothing for a value with no named constant, and a Nothing value
            ' leaves the field's value unset.
            AddField(PropertyToWrite.Name, System.Enum.GetName(DataType, PropertyToWrite.GetValue(Instance, index)), FutureDataType.ftString)
        ElseIf DataType Is GetType(System.Text.StringBuilder) Then
            AddField(PropertyToWrite.Name, PropertyToWrite.GetValue(Instance, index).ToString, FutureDataType.ftMemo)
        Else
            Dim AddedDataType As FutureDataType
            If DataType Is GetType(DateTime) Then
                AddedDataType = FutureDataType.ftDate
            ElseIf DataType Is GetType(String) Then
                AddedDataType = FutureDataType.ftString
            ElseIf DataType Is GetType(Double) Then
                AddedDataType = FutureDataType.ftdouble
            ElseIf DataType Is GetType(Boolean) Then
                AddedDataType = FutureDataType.ftBoolean
            ElseIf DataType Is GetType(Integer) Or DataType Is GetType(Int16) Or DataType Is GetType(Int64) Then
                AddedDataType = FutureDataType.ftInteger
            Else
                If ThrowExceptionIfNotWritten Then
                    Throw New ApplicationException("Unable to write the Property '" & PropertyToWrite.Name & "' since it is not Enum, DateTime, StringBuilder, String, Double, Boolean or Integer.")
                Else 'Do not add new field - it cannot be written.
                    Exit Sub
                End If
            End If
            AddField(PropertyToWrite.Name, Nothing, AddedDataType)
        End If

    End Sub


    Friend Sub AddField(FieldName As String, Optional FieldValue As Object = Nothing, Optional FieldDataType As FutureDataType = FutureDataType.ftString)
        ' Creating the SqlInsertField adds it to m_Fields and fixes its index, so no separate add
        ' is needed. A second field with the same name throws from the keyed collection. A Nothing
        ' value leaves CurrentValue unset.
        Dim NewField As New SqlInsertField(FieldName, Me)
        If Not IsNothing(FieldValue) Then
            NewField.CurrentValue = FieldValue
        End If
        NewField.DataType = FieldDataType
        ' The blob flag and the smaller group cap are one-way: later fields cannot restore the
        ' 1000 limit.
        If FieldDataType = FutureDataType.ftBinaryLargeObject Then
            m_ContainsBlob = True
            m_MaxGroupRecordCount = MaxGroupRecordCount_WithBlob
        End If
    End Sub

    Public ReadOnly Property FieldCount As Integer
        Get
            Return m_Fields.Count
        End Get
    End Property


    Public Sub SubmitGroup()
        ' Without array inserts, the queued single-record commands go to the database's background
        ' queue. With them, SQL Server gets a DataTable built row by row, where row i takes
        ' element i of each field's value list, and other databases get one Oracle command whose
        ' parameters are whole arrays. The per-field lists are cleared afterwards, so the next
        ' group starts from zero records.
        If Not Database.ArrayInsertsCanBeUsed Then
            Database.SubmitToBackgroundWritingQueueIfPossible(m_BatchForGroupOfSubmissions, Nothing, Nothing, 0)
        Else
            If Database.DatabaseType = DatabaseType.ftMicrosoftSQLServer Then
                Dim TempTable As DataTable = GetNewDataTable()
                For i = 0 To ArrayRecordCount - 1
                    Dim row As DataRow = TempTable.NewRow
                    With row
                        For j = 0 To m_Fields.Count - 1
                            row.Item(j) = m_Fields(j).ListOfFormattedValues(i)
                        Next
                    End With
                    TempTable.Rows.Add(row)
                Next
                Database.WriteDataTable(TempTable, True)
            Else
                Dim OracleArrayCommand As Devart.Data.Oracle.OracleCommand = CreateParameterisedCommandWithArraysOfValues()
                Database.WriteOracleArrayCommand(OracleArrayCommand, ArrayRecordCount, True)
            End If
            ClearArrays()
        End If
    End Sub
    ''' <summary>
    ''' Creates one column per field except auto-number fields; each column is named after its field
    ''' and typed by GetWindows_DataType.
    ''' </summary>
    Friend Function GetNewDataTable() As DataTable
        Dim NewTable As New DataTable(TableName)
        For Each Field In m_Fields
            If Field.DataType <> FutureDataType.ftAutoNumber Then
                NewTable.Columns.Add(Field.Name, Field.Windows_DataType)
            End If
        Next
        Return NewTable
    End Function

    Private Sub ClearArrays()
        For Each field In m_Fields
            field.ListOfFormattedValues.Clear()
        Next
    End Sub

    Private ReadOnly Property ArrayRecordCount As Integer
        Get
            ' Taken from the first field's list; all the lists grow together because
            ' SubmitCurrentValuesToGroup appends to every field in one pass. Reading it with no
            ' fields throws.
            Return m_Fields.Item(0).ListOfFormattedValues.Count
        End Get
    End Property

    Private m_ContainsBlob As Boolean
    Public Sub SubmitCurrentValuesToGroup()
        ' The cap is checked before the new record is added, so a full group is sent and the new
        ' record starts the next one. With the 1000 cap, record 1001 flushes the first 1000 and
        ' becomes record 1 of the new group. Values are formatted at capture time, so later
        ' ChangeValue calls do not alter records already added.
        If ArrayRecordCount >= MaxGroupRecordCount Then SubmitGroup()
        If Database.ArrayInsertsCanBeUsed Then
            For Each Field In m_Fields
                Field.AddCurrentValueToList()
            Next
        Else
            ' On this path the value lists stay empty and ArrayRecordCount stays 0, so only an
            ' explicit SubmitGroup sends the queued commands.
            m_BatchForGroupOfSubmissions.Add(CreateParameterisedCommandWithSingleRecordValue)
        End If

    End Sub

    ''' <summary>
    ''' Builds the record from the current values and appends it to a batch the caller owns; nothing
    ''' is sent here.
    ''' </summary>
    Public Sub SubmitSingleRecord(UsingBatch As List(Of IDbCommand))
        Dim SingleRecordCommand As IDbCommand = CreateParameterisedCommandWithSingleRecordValue()
        UsingBatch.Add(SingleRecordCommand)
    End Sub
    Public Sub SubmitSingleRecordImmediately()
        ' Runs the record on the database's main connection in its own transaction. It commits on
        ' success, rolls back and rethrows on any exception, and disposes the command and
        ' transaction either way.
        Dim SingleRecordCommand As IDbCommand = CreateParameterisedCommandWithSingleRecordValue()
        SingleRecordCommand.Connection = Database.MainConnection
        Dim Transaction As IDbTransaction = SingleRecordCommand.Connection.BeginTransaction
        Try
            SingleRecordCommand.Transaction = Transaction
            SingleRecordCommand.ExecuteNonQuery()
            Transaction.Commit()
        Catch
            Transaction.Rollback()
            Throw
        Finally
            SingleRecordCommand.Dispose()
            Transaction.Dispose()
        End Try

    End Sub

    Public Sub New(DatabaseToWriteTo As FUTUREDatabase)
        m_Fields = New KeyedCollectionOfInsertFields
        m_BatchForGroupOfSubmissions = New List(Of IDbCommand)
        m_MaxGroupRecordCount = MaxGroupRecordCount_WithoutBlob
        m_Database = DatabaseToWriteTo
    End Sub

    Public ReadOnly Property ContainsBlob As Boolean
        Get
            Return m_ContainsBlob
        End Get
    End Property

    ''' <summary>
    ''' Adds one parameter per field, in field order, each holding CurrentValue after
    ''' ValueFormattedForCommand; the parameter names match those in OutputWithParameters.
    ''' </summary>
    Public Function CreateParameterisedCommandWithSingleRecordValue() As IDbCommand
        Dim CommandToSubmit As IDbCommand = Database.CreateIDbCommand()
        CommandToSubmit.CommandText = OutputWithParameters

        For i = 0 To FieldCount - 1
            CommandToSubmit.Parameters.Add(m_Fields(i).CreateCommandParameterWithSingleRecordValue())
        Next
        Return CommandToSubmit
    End Function
    ''' <summary>
    ''' Each parameter's value is the whole array of a field's formatted values, so one execution
    ''' inserts every collected record. SubmitGroup passes the record count alongside the command.
    ''' </summary>
    Public Function CreateParameterisedCommandWithArraysOfValues() As Devart.Data.Oracle.OracleCommand
        ' The assignment to an OracleCommand works only when the database creates Oracle commands;
        ' SubmitGroup reaches this only from its non-SQL Server array branch.
        Dim CommandToSubmit As Devart.Data.Oracle.OracleCommand = Database.CreateIDbCommand()
        CommandToSubmit.CommandText = OutputWithParameters

        For i = 0 To FieldCount - 1
            CommandToSubmit.Parameters.Add(m_Fields(i).CreateCommandParameterWithArrayOfValues)
        Next
        Return CommandToSubmit
    End Function

    ''' <summary>
    ''' Builds the statement text from field names and parameter names in field order. For
    ''' SqlInsertionForPayments this gives INSERT INTO PaymentsMade (Run, PaymentName, DatePoint,
    ''' EntityName, CashFlow, CurrencyUnit, CashAmount) followed by VALUES and seven parameters,
    ''' Run_0 to CashAmount_6 before database formatting. The 1000 passed to each StringBuilder is
    ''' only an initial capacity; the text can still grow beyond it.
    ''' </summary>
    Public ReadOnly Property OutputWithParameters As String
        Get
            Dim FieldNameBuilder As New System.Text.StringBuilder(MaxGroupRecordCount_WithoutBlob)
            Dim FieldValueBuilder As New System.Text.StringBuilder(MaxGroupRecordCount_WithoutBlob)
            ' With no fields there is no column list to write, so error 7001 is raised before
            ' m_Fields(0) is read.
            If FieldCount < 1 Then Err.Raise(7001, "Future.SQL_INSERT_String",
                                             "There are no columns with entry values.")

            FieldNameBuilder.Append("INSERT INTO " & TableName & " (" & m_Fields(0).Name)
            FieldValueBuilder.Append("VALUES (" & m_Fields(0).ParameterName)

            For i = 1 To FieldCount - 1
                With m_Fields(i)
                    FieldNameBuilder.Append(", " & .Name)
                    FieldValueBuilder.Append(", " & .ParameterName)
                End With
            Next
            FieldNameBuilder.Append(") ")
            FieldValueBuilder.Append(")")
            FieldNameBuilder.Append(FieldValueBuilder)
            Return FieldNameBuilder.ToString
        End Get
    End Property
    ''' <summary>
    ''' Represents one column of the insert: its name, type and position, the value for the next
    ''' record, and the formatted values collected for the current group.
    ''' </summary>
    Friend Class SqlInsertField
        Private m_ParentInsertion As SqlInsertion
        Friend CurrentValue As Object
        Friend ListOfFormattedValues As New List(Of Object)
        Friend DataType As FutureDataType
        Private m_Index As Integer
        Private m_Name As String
        Public Sub New(FieldName As String, Parent_Insertion As SqlInsertion)
            Me.m_Name = FieldName
            m_ParentInsertion = Parent_Insertion
            ' Adding itself to the parent's collection is what registers the field. The index is
            ' its position at that moment and is not updated later.
            m_ParentInsertion.m_Fields.Add(Me)
            m_Index = m_ParentInsertion.m_Fields.Count - 1
        End Sub
        Friend Sub AddCurrentValueToList()
            ListOfFormattedValues.Add(GenericDatabase.ValueFormattedForCommand(CurrentValue, DataType))
        End Sub
        Friend ReadOnly Property ParentInsertion As SqlInsertion
            Get
                Return m_ParentInsertion
            End Get
        End Property
        Friend ReadOnly Property Index As Integer
            Get
                Return m_Index
            End Get
        End Property
        Friend ReadOnly Property Name As String
            Get
                Return m_Name
            End Get
        End Property

        Public Function ParameterName() As String
            ' Truncates the name to 25 characters and appends the field index, which keeps names
            ' distinct when truncation makes prefixes alike. For example, field 37 of the
            ' production table, InjectionWaterPerCalendarDay, becomes InjectionWaterPerCalendar_37
            ' before the database applies its own parameter formatting.
            Dim P_Name As String = Left(Me.Name, 25) & "_" & Index.ToString
            Return ParentInsertion.Database.FormattedParameterName(P_Name)
        End Function

        Public Function CreateCommandParameterWithSingleRecordValue() As IDataParameter
            Dim DataParameter As IDbDataParameter = ParentInsertion.Database.CreateIDbDataParameter(DataType)
            DataParameter.Value = GenericDatabase.ValueFormattedForCommand(CurrentValue, DataType)
            DataParameter.ParameterName = ParameterName()
            Return DataParameter
        End Function
        Public Function CreateCommandParameterWithArrayOfValues() As IDataParameter
            Dim DataParameter As IDbDataParameter = ParentInsertion.Database.CreateIDbDataParameter(DataType)
            DataParameter.Value = ListOfFormattedValues.ToArray
            DataParameter.ParameterName = ParameterName()
            Return DataParameter
        End Function

        Friend ReadOnly Property Windows_DataType As Type
            Get
                Return GetWindows_DataType(DataType)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Keys each field by its Name, which lets ChangeValue look fields up by name while integer
    ''' indexing stays positional.
    ''' </summary>
    Friend Class KeyedCollectionOfInsertFields
        Inherits System.Collections.ObjectModel.KeyedCollection(Of String, SqlInsertField)

        Protected Overrides Function GetKeyForItem(item As SqlInsertField) As String
            Return item.Name
        End Function
    End Class

End Class
''' <summary>
''' Fixes the CumulativesandPressures layout: 66 fields, indexed 0 to 65 in this order, which is the
''' column order of the INSERT and the positions ChangeValue uses with an index. Run, Name and
''' EntityId are strings and DatePoint is a date; all the rest are doubles.
''' </summary>
Class SqlInsertStringForProductionProfile
    Inherits SqlInsertion
    Public Sub New(DatabaseToWriteTo As FUTUREDatabase)
        MyBase.New(DatabaseToWriteTo)
        TableName = "CumulativesandPressures"
        AddField("Run", , FutureDataType.ftString)
        AddField("Name", , FutureDataType.ftString)
        AddField("EntityId", , FutureDataType.ftString)
        AddField("DatePoint", , FutureDataType.ftDate)
        AddField("Oil", , FutureDataType.ftdouble)
        AddField("Condensate", , FutureDataType.ftdouble)
        AddField("Gas", , FutureDataType.ftdouble)
        AddField("ProducedGas", , FutureDataType.ftdouble)
        AddField("SolutionGas", , FutureDataType.ftdouble)
        AddField("Water", , FutureDataType.ftdouble)
        AddField("LiftGas", , FutureDataType.ftdouble)
        AddField("LiftGasUsed", , FutureDataType.ftdouble)
        AddField("Voidage", , FutureDataType.ftdouble)
        AddField("Replacement", , FutureDataType.ftdouble)
        AddField("InjectionGas", , FutureDataType.ftdouble)
        AddField("InjectionWater", , FutureDataType.ftdouble)
        AddField("OperatingDays", , FutureDataType.ftdouble)
        AddField("ActiveWells2", , FutureDataType.ftdouble)
        AddField("AbandonedWells", , FutureDataType.ftdouble)
        AddField("FlowingWells", , FutureDataType.ftdouble)
        AddField("ProducingWells", , FutureDataType.ftdouble)
        AddField("InjectingWells", , FutureDataType.ftdouble)
        AddField("ShutInWells", , FutureDataType.ftdouble)
        AddField("LocalReservoirPressure", , FutureDataType.ftdouble)
        AddField("ReservoirOrInPressure", , FutureDataType.ftdouble)
        AddField("OutPressure", , FutureDataType.ftdouble)
        AddField("OilPerCalendarDay", , FutureDataType.ftdouble)
        AddField("CondensatePerCalendarDay", , FutureDataType.ftdouble)
        AddField("GasPerCalendarDay", , FutureDataType.ftdouble)
        AddField("ProducedGasPerCalendarDay", , FutureDataType.ftdouble)
        AddField("SolutionGasPerCalendarDay", , FutureDataType.ftdouble)
        AddField("WaterPerCalendarDay", , FutureDataType.ftdouble)
        AddField("LiftGasPerCalendarDay", , FutureDataType.ftdouble)
        AddField("LiftGasUsedPerCalendarDay", , FutureDataType.ftdouble)
        AddField("VoidagePerCalendarDay", , FutureDataType.ftdouble)
        AddField("ReplacementPerCalendarDay", , FutureDataType.ftdouble)
        AddField("InjectionGasPerCalendarDay", , FutureDataType.ftdouble)
        AddField("InjectionWaterPerCalendarDay", , FutureDataType.ftdouble)
        AddField("UptimeFraction", , FutureDataType.ftdouble)
        AddField("CalendarDaysInPeriod", , FutureDataType.ftdouble)
        AddField("OilCapacity", , FutureDataType.ftdouble)
        AddField("TotalGasCapacity", , FutureDataType.ftdouble)
        AddField("ProdGasCapacity", , FutureDataType.ftdouble)
        AddField("LiftGasCapacity", , FutureDataType.ftdouble)
        AddField("LiftGasUsedCapacity", , FutureDataType.ftdouble)
        AddField("VoidageCapacity", , FutureDataType.ftdouble)
        AddField("ReplacementCapacity", , FutureDataType.ftdouble)
        AddField("InjGasCapacity", , FutureDataType.ftdouble)
        AddField("WaterCapacity", , FutureDataType.ftdouble)
        AddField("InjWaterCapacity", , FutureDataType.ftdouble)
        AddField("LiquidCapacity", , FutureDataType.ftdouble)
        AddField("UserFluid", , FutureDataType.ftdouble)
        AddField("UserFluidPerCalendarDay", , FutureDataType.ftdouble)
        AddField("UserFluidCapacity", , FutureDataType.ftdouble)
        AddField("PowerSupplied", , FutureDataType.ftdouble)
        AddField("PowerSuppliedPerCalendarDay", , FutureDataType.ftdouble)
        AddField("PowerSuppliedCapacity", , FutureDataType.ftdouble)
        AddField("PowerUsed", , FutureDataType.ftdouble)
        AddField("PowerUsedPerCalendarDay", , FutureDataType.ftdouble)
        AddField("PowerUsedCapacity", , FutureDataType.ftdouble)
        AddField("PowerGenerated", , FutureDataType.ftdouble)
        AddField("PowerGeneratedPerCalendarDay", , FutureDataType.ftdouble)
        AddField("PowerGeneratedCapacity", , FutureDataType.ftdouble)
        AddField("GHG", , FutureDataType.ftdouble)
        AddField("GHGPerCalendarDay", , FutureDataType.ftdouble)
        AddField("GHGCapacity", , FutureDataType.ftdouble)

    End Sub
End Class

''' <summary>
''' Writes to the same table as its base and appends 13 composition fields after the 66 production
''' fields, at indices 66 to 78.
''' </summary>
Class SqlInsertStringForProductionAndCompositionProfile
    Inherits SqlInsertStringForProductionProfile
    Public Sub New(DatabaseToWriteTo As FUTUREDatabase)
        MyBase.New(DatabaseToWriteTo)
        ' Adds Gas_C1 through Gas_C7.
        For i = 1 To 7
            AddField("Gas_C" & CStr(i), , FutureDataType.ftdouble)
        Next
        AddField("Gas_CO2", , FutureDataType.ftdouble)
        AddField("Gas_N2", , FutureDataType.ftdouble)
        AddField("Gas_H2S", , FutureDataType.ftdouble)
        AddField("Gas_Other", , FutureDataType.ftdouble)
        AddField("Gas_SpecificGravity", , FutureDataType.ftdouble)
        AddField("OilDensity_API", , FutureDataType.ftdouble)
    End Sub
End Class

''' <summary>
''' Targets PaymentsMade with seven fields, where CashFlow and CurrencyUnit are strings and
''' CashAmount is the only double.
''' </summary>
Class SqlInsertionForPayments
    Inherits SqlInsertion
    Public Sub New(DatabaseToWriteTo As FUTUREDatabase)
        MyBase.New(DatabaseToWriteTo)
        TableName = "PaymentsMade"
        AddField("Run", , FutureDataType.ftString)
        AddField("PaymentName", , FutureDataType.ftString)
        AddField("DatePoint", , FutureDataType.ftDate)
        AddField("EntityName", , FutureDataType.ftString)
        AddField("CashFlow", , FutureDataType.ftString)
        AddField("CurrencyUnit", , FutureDataType.ftString)
        AddField("CashAmount", , FutureDataType.ftdouble)

    End Sub
End Class
