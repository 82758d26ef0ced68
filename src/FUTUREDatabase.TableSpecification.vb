' Keeps a database's table layout in step with table and column specifications declared in code,
' and prunes old backup runs. A caller builds a DatabaseTableSpecification, which registers itself
' in the parent's TableSpecifications. It then builds ColumnSpecification objects, which add
' themselves to that table, and sets their IndexRequirements before calling UpdateDatabase.
' UpdateDatabase checks the live schema and either creates the whole table or adds, renames and
' indexes columns one by one, using SQL syntax that depends on DatabaseType. Any DDL statement
' whose Execute returns -999 sets ProblemsEncounteredInUpdatingFormat on the parent instead of
' throwing.
Imports System.Data.Common
Imports Devart.Data.Oracle
Imports System.Data.SqlServerCe
Imports Devart.Data.SQLite
Imports FUTUREthemeWinForms
Imports SpreadsheetGear
Imports System.Linq
Imports MathNet.Numerics
Imports SpreadsheetGear.Advanced.Cells
Imports OpenAI
Imports System.Collections.Specialized

Partial Public Class FUTUREDatabase
    Inherits GenericWriteableDatabase

    ''' <summary>
    ''' Delete backup runs that are no longer referenced as previous versions of active runs and are older than DaysToKeepUnreferencedBackUps.
    ''' </summary>
    Private Sub RemoveUnreferencedBackupRuns()

        ' Each engine branch below fills this with a query that returns the same four aliased
        ' columns, so the loop after the Select Case can read BackupRun the same way whatever the
        ' engine.
        Dim SQL As String

        Select Case DatabaseType

            ' The LEFT JOIN with an IS NULL test keeps only backup runs that no non-backup run
            ' lists as its PreviousVersion. For example, if backup B is a previous version of
            ' active run A, B is excluded. If B is referenced only by another backup C, the
            ' subquery drops C, so B is still selected.
            Case DatabaseType.ftMicrosoftSQLServer, DatabaseType.ftSqlServerCompact, DatabaseType.ftVistaDb, DatabaseType.ftSQLite

                SQL = "SELECT Runs.Run AS BackupRun, Runs.BackupCopy AS BackupRunIsBackup, Runs.RunName AS BackupRunName, Runs.RunType AS BackupRunType " _
                & "FROM Runs LEFT JOIN (SELECT PreviousVersionsOfRuns.PreviousVersion, PreviousVersionsOfRuns.Run AS ActiveRun " _
                & " FROM PreviousVersionsOfRuns INNER JOIN Runs ON Runs.Run = PreviousVersionsOfRuns.Run WHERE (Runs.BackupCopy = 0 OR Runs.BackupCopy IS NULL) ) AS PrevVersionsOfActiveRuns" _
                & " ON Runs.Run = PrevVersionsOfActiveRuns.PreviousVersion WHERE (NOT Runs.BackupCopy = 0) AND (PrevVersionsOfActiveRuns.PreviousVersion IS NULL) " _
                & "AND (Runs.RunType = 'MultiScenario Forecast Run' OR Runs.RunType = 'Production Forecast Run' OR Runs.RunType = 'Model') "

            ' This is the same logic as the query above, but the derived table has no AS alias
            ' because Oracle does not accept AS before a table alias, so PreviousVersion is
            ' referenced without a qualifier.
            Case DatabaseType.ftOracle
                SQL = "SELECT Runs.Run AS BackupRun, Runs.BackupCopy AS BackupRunIsBackup, Runs.RunName AS BackupRunName, Runs.RunType AS BackupRunType " _
                & "FROM Runs LEFT JOIN (SELECT PreviousVersionsOfRuns.PreviousVersion, PreviousVersionsOfRuns.Run AS ActiveRun " _
                & " FROM PreviousVersionsOfRuns INNER JOIN Runs ON Runs.Run = PreviousVersionsOfRuns.Run WHERE (Runs.BackupCopy = 0 OR Runs.BackupCopy IS NULL) ) " _
                & "ON Runs.Run = PreviousVersion WHERE (NOT Runs.BackupCopy = 0) AND (PreviousVersion IS NULL) " _
                & "AND (Runs.RunType = 'MultiScenario Forecast Run' OR Runs.RunType = 'Production Forecast Run' OR Runs.RunType = 'Model') "

            ' Jet gets the same result in two steps: it reads the previous versions still used by
            ' active runs, then excludes them with a literal NOT IN list.
            Case DatabaseType.ftMicrosoftJet

                ' For Access the SQL statement is broken up into two queries.

                SQL = "SELECT PreviousVersion, PreviousVersionsOfRuns.Run AS ActiveRun " _
                & " FROM PreviousVersionsOfRuns INNER JOIN Runs ON Runs.Run = PreviousVersionsOfRuns.Run WHERE (Runs.BackupCopy = 0 OR Runs.BackupCopy IS NULL) "

                ' Identify previous versions that are still 'active'

                Dim PrevVersionsInUse As FutureRecordSet = OpenReadOnlyRecordSet(SQL)

                SQL = "SELECT Runs.Run AS BackupRun, Runs.BackupCopy AS BackupRunIsBackup, Runs.RunName AS BackupRunName, Runs.RunType AS BackupRunType " _
                & "FROM Runs WHERE (NOT Runs.BackupCopy = 0) AND (Runs.RunType = 'MultiScenario Forecast Run' OR Runs.RunType = 'Production Forecast Run' OR Runs.RunType = 'Model') "

                ' With no active previous versions, no exclusion clause is added, and every backup
                ' run of the three listed run types becomes a candidate.
                If Not PrevVersionsInUse.EOF Then

                    PrevVersionsInUse.MoveFirst()
                    ' Apostrophes are doubled so that each id stays inside its quoted literal. For
                    ' ids X and Y this builds "AND NOT (Runs.Run IN ('X', 'Y'))". The first id has
                    ' no leading comma, and later ids are prefixed with ", ".
                    SQL = SQL & "AND NOT (Runs.Run IN ('" & Replace(CStr(PrevVersionsInUse.Fields("PreviousVersion").Value), "'", "''") & "'"
                    PrevVersionsInUse.MoveNext()
                    While Not PrevVersionsInUse.EOF
                        SQL = SQL & ", '" & Replace(CStr(PrevVersionsInUse.Fields("PreviousVersion").Value), "'", "''") & "'"
                        PrevVersionsInUse.MoveNext()
                    End While
                    ' This closes both the IN list and the parenthesis opened after NOT.
                    SQL = SQL & "))"

                End If

                PrevVersionsInUse.Close()

        End Select

        ' Every engine branch arrives here with SQL set to the candidate backup-run query.
        Dim BackupRuns As FutureRecordSet = OpenReadOnlyRecordSet(SQL)

        If Not BackupRuns.EOF Then

            BackupRuns.MoveFirst()

            While Not BackupRuns.EOF

                ' A DBNull id becomes an empty string before the lookup.
                Dim BackupRunId As String = Utilities.RemoveDBNullsFromString(BackupRuns.Fields("BackupRun").Value, "")
                Dim BackupRun As DatabaseRun = DatabaseRunFromId(BackupRunId)

                ' Rows whose id does not resolve to a DatabaseRun are skipped rather than treated
                ' as errors.
                If Not BackupRun Is Nothing Then

                    ' TotalDays is fractional and the test is strictly greater. With
                    ' DaysToKeepUnreferencedBackUps = 30, a run modified 31.5 days ago is deleted,
                    ' while one modified exactly 30 days ago is kept.
                    If (Now() - BackupRun.DateLastModified).TotalDays > DaysToKeepUnreferencedBackUps Then
                        BackupRun.DeleteFromDatabase()
                    End If

                End If

                BackupRuns.MoveNext()

            End While

        End If

        BackupRuns.Close()
        BackupRuns = Nothing

    End Sub

    ''' <summary>
    ''' Case-insensitive linear search over the registered specifications. It returns the first
    ''' match in registration order, or Nothing when no name matches.
    ''' </summary>
    Friend Function FindTableFromName(NameOfTable As String) As DatabaseTableSpecification
        For Each ta In TableSpecifications
            If UCase(ta.Name) = UCase(NameOfTable) Then
                FindTableFromName = ta
                Exit Function
            End If
        Next
        FindTableFromName = Nothing
    End Function

    ''' <summary>
    ''' Only stamps the current time into m_TimeOfLastRequirementForFoldersRefresh; no refresh is
    ''' performed here.
    ''' </summary>
    Friend Sub RequireFoldersAndRunsRefresh()
        m_TimeOfLastRequirementForFoldersRefresh = Now
    End Sub

    Private Sub FUTUREDatabase_Changed(ByVal sender As Object, ByVal e As FutureEventArgs) Handles Me.GuiNeedsUpdating

    End Sub

    ''' <summary>
    ''' Each ColumnSpecification constructor adds itself to the table, so reusing the ColumnSpec
    ''' variable loses nothing. The construction order becomes the column order in CREATE TABLE.
    ''' </summary>
    Private Sub UpdateActivityImpactsTable()

        'Create table
        Dim ActivityImpactsTableSpecification As New DatabaseTableSpecification(Me, "ActivityImpacts", True)

        Dim ColumnSpec As ColumnSpecification
        ColumnSpec = New ColumnSpecification(ActivityImpactsTableSpecification, FutureDataType.ftString, "Run")
        ' ftClusteredOrSimple gives a clustered index on SQL Server and a plain index elsewhere.
        ' It does not set ClusteredIndexColumn, so on Oracle this table is not built as
        ' index-organized.
        ColumnSpec.IndexRequirements = DatabaseTableIndexing.ftClusteredOrSimple
        ColumnSpec = New ColumnSpecification(ActivityImpactsTableSpecification, FutureDataType.ftString, "Name")
        ColumnSpec = New ColumnSpecification(ActivityImpactsTableSpecification, FutureDataType.ftString, "ActivityType")
        ColumnSpec = New ColumnSpecification(ActivityImpactsTableSpecification, FutureDataType.ftString, "NodeOrWellActedOn")
        ColumnSpec = New ColumnSpecification(ActivityImpactsTableSpecification, FutureDataType.ftString, "NodeWhereImpactMeasured")
        ColumnSpec = New ColumnSpecification(ActivityImpactsTableSpecification, FutureDataType.ftDate, "StartDate")
        ColumnSpec = New ColumnSpecification(ActivityImpactsTableSpecification, FutureDataType.ftDate, "EndDate")
        ColumnSpec = New ColumnSpecification(ActivityImpactsTableSpecification, FutureDataType.ftBoolean, "IncludedInForecast")
        ColumnSpec = New ColumnSpecification(ActivityImpactsTableSpecification, FutureDataType.ftdouble, "OilPerCalendarDay")
        ColumnSpec = New ColumnSpecification(ActivityImpactsTableSpecification, FutureDataType.ftdouble, "CondensatePerCalendarDay")
        ColumnSpec = New ColumnSpecification(ActivityImpactsTableSpecification, FutureDataType.ftdouble, "TotalGasPerCalendarDay")
        ColumnSpec = New ColumnSpecification(ActivityImpactsTableSpecification, FutureDataType.ftdouble, "ProducedGasPerCalendarDay")
        ColumnSpec = New ColumnSpecification(ActivityImpactsTableSpecification, FutureDataType.ftdouble, "SolutionGasPerCalendarDay")
        ColumnSpec = New ColumnSpecification(ActivityImpactsTableSpecification, FutureDataType.ftdouble, "WaterPerCalendarDay")
        ColumnSpec = New ColumnSpecification(ActivityImpactsTableSpecification, FutureDataType.ftdouble, "LiftGasPerCalendarDay")
        ColumnSpec = New ColumnSpecification(ActivityImpactsTableSpecification, FutureDataType.ftdouble, "InjectionGasPerCalendarDay")
        ColumnSpec = New ColumnSpecification(ActivityImpactsTableSpecification, FutureDataType.ftdouble, "InjectionWaterPerCalendarDay")

        ' Creates the table if it is absent, or adds any of the columns above that the existing
        ' table lacks.
        ActivityImpactsTableSpecification.UpdateDatabase()

    End Sub

    ''' <summary>
    ''' Describes one table: its name, its ordered columns, and which column, if any, holds the
    ''' clustered index. It also records which columns the live database already has, and issues
    ''' CREATE TABLE or per-column changes to match.
    ''' </summary>
    Friend Class DatabaseTableSpecification

        ''' <summary>
        ''' Set to True by the ColumnSpecification constructor whenever a binary large object column
        ''' is added to this table.
        ''' </summary>
        Friend ContainsBLOB As Boolean = False
        Private m_ParentDatabase As FUTUREDatabase
        Private m_Name As String
        Private m_EntriesBelongToRuns As Boolean
        Private m_Columns As New List(Of ColumnSpecification)
        ''' <summary>
        ''' Stays Unknown until UpdateDatabase probes the catalog. CreateInDatabase refuses to run
        ''' unless this is NotInDatabase.
        ''' </summary>
        Private m_TableExistenceState As TableExistenceStates = TableExistenceStates.Unknown
        ''' <summary>
        ''' Filled in parallel with m_UpperCaseNamesOfExistingColumnsInDatabase, so the same index
        ''' refers to the same column in both collections; renames in UpdateDatabase rely on this.
        ''' </summary>
        Private m_NamesOfExistingColumnsInDatabase As New StringCollection
        ''' <summary>
        ''' Assigned only through the ColumnSpecification.IndexRequirements setter, which allows one
        ''' clustered column per table.
        ''' </summary>
        Private m_ClusteredIndexColumn As ColumnSpecification
        Private m_NewlyCreated As Boolean
        ''' <summary>
        ''' Inserted verbatim as both INITIAL and NEXT in the Oracle STORAGE clause of CREATE TABLE.
        ''' </summary>
        Public OracleSizeSpecification As String = "4K"

        Private m_UpperCaseNamesOfExistingColumnsInDatabase As New StringCollection

        Friend ReadOnly Property NewlyCreated As Boolean
            Get
                NewlyCreated = m_NewlyCreated
            End Get
        End Property

        Public ReadOnly Property EntriesBelongToRuns As Boolean
            Get
                EntriesBelongToRuns = m_EntriesBelongToRuns
            End Get
        End Property

        Friend Sub New(Parent As FUTUREDatabase, TableName As String, Entries_BelongToRuns As Boolean)
            ' The 25-character limit leaves room for the five characters of suffixes such as
            ' "_idsq", so a 26-character name is rejected before anything is registered.
            If TableName.Length > 25 Then
                Throw New ApplicationException(TableName & " cannot be used as a database table name, since the name plus possible suffixes (e.g.'_idsq') exceed the Oracle limit of 30 characters")
            End If
            m_EntriesBelongToRuns = Entries_BelongToRuns
            m_ParentDatabase = Parent
            m_Name = TableName
            ' Registration is what makes the table findable through FindTableFromName. No check
            ' for an existing entry with the same name is made here.
            m_ParentDatabase.TableSpecifications.Add(Me)
        End Sub

        Friend Sub AddIdColumn()
            ' The Id column is a string with a plain, non-clustered index. The constructor
            ' registers it, so the local variable does not need to be kept.
            Dim idColumnSpec As New ColumnSpecification(Me, FutureDataType.ftString, "Id")
            idColumnSpec.IndexRequirements = DatabaseTableIndexing.ftSimpleOnly
        End Sub

        Friend ReadOnly Property ParentDatabase As FUTUREDatabase
            Get
                ParentDatabase = m_ParentDatabase
            End Get
        End Property

        Friend Property ClusteredIndexColumn As ColumnSpecification
            Get
                ClusteredIndexColumn = m_ClusteredIndexColumn
            End Get
            Set(value As ColumnSpecification)
                m_ClusteredIndexColumn = value
            End Set
        End Property

        Friend ReadOnly Property NamesOfExistingColumnsInDatabase As StringCollection
            Get
                NamesOfExistingColumnsInDatabase = m_NamesOfExistingColumnsInDatabase
            End Get
        End Property

        Friend ReadOnly Property Name As String
            Get
                Name = m_Name
            End Get
        End Property

        Friend ReadOnly Property Columns As List(Of ColumnSpecification)
            Get
                Columns = m_Columns
            End Get
        End Property

        ''' <summary>
        ''' Counts the columns flagged for the Oracle index-organized key. CreateInDatabase uses
        ''' this count to choose the COMPRESS amount.
        ''' </summary>
        Friend ReadOnly Property NumberOfColumnsInIndexInOracleIOT As Integer
            Get
                For Each Column In Me.Columns
                    Dim ColumnIsPartOfIOTIndex = Column.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable Or Column.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable
                    If ColumnIsPartOfIOTIndex Then NumberOfColumnsInIndexInOracleIOT += 1
                Next
            End Get
        End Property

        ''' <summary>
        ''' Case-insensitive lookup in declaration order. The ColumnSpecification constructor uses
        ''' it to reject duplicate column names.
        ''' </summary>
        Friend Function FindColumnFromName(NameOfColumn As String) As ColumnSpecification
            For Each co In Columns
                If UCase(co.Name) = UCase(NameOfColumn) Then
                    FindColumnFromName = co
                    Exit Function
                End If
            Next
            FindColumnFromName = Nothing
        End Function


        Friend Enum TableExistenceStates
            Unknown
            NotInDatabase
            ExistsInDatabase
        End Enum

        Friend ReadOnly Property TableExistenceState As TableExistenceStates
            Get
                TableExistenceState = m_TableExistenceState
            End Get
        End Property

        Friend ReadOnly Property NumberOfIndices As Integer
            Get
                Dim i As Integer
                ' This returns the number of indices for the top level table only.

                For i = 0 To Columns.Count - 1
                    ' Any IndexRequirements other than zero counts as an index, whether it is
                    ' clustered, simple or part of an index-organized table.
                    If Columns(i).IndexRequirements <> 0 Then NumberOfIndices = NumberOfIndices + 1
                Next
            End Get
        End Property

        ''' <summary>
        ''' Does nothing once the parent reports that its format is up to date. Otherwise it first
        ''' decides whether the table exists, then either creates it whole or reconciles each
        ''' declared column against the live columns.
        ''' </summary>
        Friend Sub UpdateDatabase()

            If Not ParentDatabase.IsUpToDateInFormat Then

                Dim CheckSQL As String

                Select Case ParentDatabase.DatabaseType
                    Case DatabaseType.ftMicrosoftSQLServer
                        CheckSQL = "SELECT name FROM sys.tables WHERE name = '" & Name & "' AND schema_id = SCHEMA_ID()"
                    Case DatabaseType.ftSqlServerCompact
                        CheckSQL = "SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = '" & Name & "'"
                    Case DatabaseType.ftVistaDb
                        CheckSQL = "SELECT name from [database schema] WHERE  typeid = 1 and name = '" & Name & "'"
                    Case DatabaseType.ftOracle
                        ' Oracle's catalog stores unquoted identifiers in upper case, so the name
                        ' is upper-cased before comparing.
                        CheckSQL = "SELECT table_name FROM user_tables WHERE table_name = '" & Name.ToUpper & "'"
                    Case DatabaseType.ftSQLite
                        CheckSQL = "SELECT name FROM sqlite_master WHERE type = 'table' AND name = '" & Name & "'"
                    Case Else
                        ' For Jet this probe returns no rows but raises an error when the table is
                        ' missing, so a missing table is detected in the Catch block instead of by
                        ' a row count.
                        CheckSQL = "SELECT * FROM " & Name & " WHERE 1 = 2"
                End Select

                Dim dt As DataTable
                Try
                    dt = ParentDatabase.OpenDataTable(CheckSQL, Nothing)

                    ' For Jet, dt already holds the empty probe result with the table's column
                    ' schema, so it goes straight to reading the columns.
                    If ParentDatabase.DatabaseType <> DatabaseType.ftMicrosoftJet Then
                        If dt.Rows.Count = 0 Then
                            m_TableExistenceState = TableExistenceStates.NotInDatabase
                            dt.Dispose()
                            Me.CreateInDatabase()
                            Exit Sub
                        Else
                            m_TableExistenceState = TableExistenceStates.ExistsInDatabase
                            dt.Dispose()
                            ' WHERE 1 = 2 returns the column schema with no rows; the catalog
                            ' query used above carries only the table name.
                            dt = ParentDatabase.OpenDataTable("SELECT * FROM " & Name & " WHERE 1 = 2", Nothing)
                        End If
                    End If

                Catch ex As Exception

                    ' On Jet an exception here means the table is absent.
                    If ParentDatabase.DatabaseType = DatabaseType.ftMicrosoftJet Then
                        m_TableExistenceState = TableExistenceStates.NotInDatabase
                        Me.CreateInDatabase()
                        Exit Sub
                    Else
                        ' On every other engine, any failure of the catalog query or the schema
                        ' query ends up here as a wrapped exception.
                        Throw New ApplicationException("Unable to modify table structure for database " & Name & ". Does your login have CREATE TABLE privileges?", ex)
                    End If

                End Try

                For Each col As DataColumn In dt.Columns
                    NamesOfExistingColumnsInDatabase.Add(col.ColumnName)
                    UpperCaseNamesOfExistingColumnsInDatabase.Add(col.ColumnName.ToUpper)
                Next

                dt.Dispose()
                dt = Nothing

                Dim ColumnsToEnumerate = Columns

                ' Each declared column is matched case-insensitively against the live columns.
                ' Failing that, it is matched by one of its old names and renamed. Failing both,
                ' it is added.
                For Each Colspec As ColumnSpecification In ColumnsToEnumerate
                    Colspec.ExistsInDatabase = False
                    If UpperCaseNamesOfExistingColumnsInDatabase.Contains(Colspec.Name.ToUpper) Then
                        Colspec.ExistsInDatabase = True
                    Else
                        ' we'll look for a column with an old name
                        For Each OldName In Colspec.OldNames
                            ' The first old name found wins. For example, with OldNames {"Qty"},
                            ' Name "Quantity" and a live column "QTY", the column is renamed and
                            ' both collections are rewritten at that index. A later column
                            ' therefore cannot match "QTY" again.
                            If UpperCaseNamesOfExistingColumnsInDatabase.Contains(OldName.ToUpper) Then

                                ' rename the exising column
                                Colspec.RenameOldColumn(OldName)
                                ' rename the names of existing columns
                                Dim KeyIndex As Integer = UpperCaseNamesOfExistingColumnsInDatabase.IndexOf(OldName.ToUpper)
                                NamesOfExistingColumnsInDatabase.Item(KeyIndex) = Colspec.Name
                                UpperCaseNamesOfExistingColumnsInDatabase.Item(KeyIndex) = Colspec.Name.ToUpper

                                Exit For

                            End If
                        Next

                    End If

                    If Not Colspec.ExistsInDatabase Then
                        Colspec.CreateColumnInDatabase()
                    End If
                Next

            End If

        End Sub

        ''' <summary>
        ''' SQL Server, Compact, VistaDb, SQLite and Oracle all receive the same statement, while
        ''' other engines get a trailing semicolon. Any exception from Execute is caught and
        ''' discarded, so the caller is not told whether the column was dropped.
        ''' </summary>
        Friend Sub DeleteColumn(NameOfColumn As String)
            Try
                Select Case ParentDatabase.DatabaseType
                    Case DatabaseType.ftMicrosoftSQLServer, DatabaseType.ftSqlServerCompact, DatabaseType.ftVistaDb, DatabaseType.ftSQLite
                        ParentDatabase.Execute("ALTER TABLE " & Name & " DROP COLUMN " & NameOfColumn, ParentDatabase.MainConnection, False)
                    Case DatabaseType.ftOracle
                        ParentDatabase.Execute("ALTER TABLE " & Name & " DROP COLUMN " & NameOfColumn, ParentDatabase.MainConnection, False)
                    Case Else
                        ParentDatabase.Execute("ALTER TABLE " & Name & " DROP COLUMN " & NameOfColumn & ";", ParentDatabase.MainConnection, False)
                End Select
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Builds an empty in-memory table with the declared columns in declaration order, leaving
        ''' out autonumber columns.
        ''' </summary>
        Friend Function GetNewDataTable() As DataTable
            Dim NewTable As New DataTable(Name)
            For Each Col As ColumnSpecification In Columns
                If Col.Future_DataType <> FutureDataType.ftAutoNumber Then
                    NewTable.Columns.Add(Col.Name, Col.Windows_DataType)
                End If
            Next
            GetNewDataTable = NewTable
        End Function

        Friend Sub CreateInDatabase()

            ' Precondition: UpdateDatabase must already have found the table absent.
            If TableExistenceState <> TableExistenceStates.NotInDatabase Then Throw New ApplicationException("Need to check existence prior to creation")

            Dim CreateString As String = "CREATE TABLE " & Name & " ("
            ' Columns(0) is read directly, so a specification with no columns throws here.
            CreateString = CreateString & Me.Columns(0).NameAndType

            For i As Integer = 1 To Columns.Count - 1
                CreateString = CreateString & ", " & Columns(i).NameAndType
            Next

            ' On Oracle, a table with a clustered column gets a primary key over every column
            ' flagged for the index-organized table, in declaration order. For example, Run and
            ' Date flagged this way give ", CONSTRAINT pk_T PRIMARY KEY (Run, Date)".
            If ParentDatabase.DatabaseType = DatabaseType.ftOracle Then
                If Not (ClusteredIndexColumn Is Nothing) Then
                    CreateString = CreateString & ", CONSTRAINT pk_" & Name & " PRIMARY KEY ("
                    Dim TheFirstColumn As Boolean = True
                    For Each Column In Me.Columns
                        Dim ColumnIsPartOfIOTIndex = Column.IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable Or Column.IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable
                        If ColumnIsPartOfIOTIndex Then
                            If TheFirstColumn Then
                                CreateString = CreateString & Column.Name
                                TheFirstColumn = False
                            Else
                                CreateString = CreateString & ", " & Column.Name
                            End If
                        End If
                    Next
                    CreateString = CreateString & ")"
                End If
            End If

            CreateString = CreateString & ")"

            If ParentDatabase.DatabaseType = DatabaseType.ftOracle Then

                If Not (ClusteredIndexColumn Is Nothing) Then

                    ' ORGANIZATION INDEX stores the rows in the primary-key index.
                    CreateString &= " ORGANIZATION INDEX"

                    Dim ColumnsInIndex As Integer = Me.NumberOfColumnsInIndexInOracleIOT
                    ' Prefix compression depends on the key column count: one column gives no
                    ' COMPRESS, two give COMPRESS 1, and three or more give COMPRESS 2.
                    If ColumnsInIndex > 1 Then
                        Dim CompressionAmount As Integer
                        If ColumnsInIndex = 2 Then
                            CompressionAmount = 1
                        Else
                            CompressionAmount = 2
                        End If
                        CreateString &= " COMPRESS " & CompressionAmount
                    End If

                    ' OVERFLOW lets non-key data that does not fit in the index block be stored
                    ' outside the index.
                    CreateString &= " OVERFLOW"
                End If

                ' PCTFREE and STORAGE are appended to every Oracle table, whether index-organized
                ' or not.
                CreateString &= " PCTFREE 5 STORAGE (INITIAL " & OracleSizeSpecification & " NEXT " & OracleSizeSpecification & " PCTINCREASE 0)"
            End If

            ' A return of -999 marks the statement as failed and is recorded after the per-column
            ' work below.
            Dim RowCount As Integer = ParentDatabase.Execute(CreateString, True)

            ' After creation every declared column counts as existing. On Oracle each column also
            ' gets its autonumber sequence and trigger where needed, and then any required index;
            ' the Boolean results of these calls are not checked here.
            For Each Column In Me.Columns
                NamesOfExistingColumnsInDatabase.Add(Column.Name)
                UpperCaseNamesOfExistingColumnsInDatabase.Add(Column.Name.ToUpper)
                If ParentDatabase.DatabaseType = DatabaseType.ftOracle Then
                    Call Column.CreateAutoNumberSequenceIfRequired()
                End If
                Call Column.CreateIndexInDatabaseIfRequired()
            Next

            If RowCount = -999 Then
                ParentDatabase.ProblemsEncounteredInUpdatingFormat = True
            End If

            m_NewlyCreated = True

        End Sub

        Public ReadOnly Property UpperCaseNamesOfExistingColumnsInDatabase As StringCollection
            Get
                UpperCaseNamesOfExistingColumnsInDatabase = m_UpperCaseNamesOfExistingColumnsInDatabase
            End Get
        End Property
    End Class

    Partial Friend Class ColumnSpecification

        ''' <summary>
        ''' The owning table; the constructor adds this column to it.
        ''' </summary>
        Private m_ParentTable As DatabaseTableSpecification
        Private m_DataType As FutureDataType
        Private m_Name As String
        Private m_OldNames As New StringCollection
        Private m_IndexRequirements As DatabaseTableIndexing = DatabaseTableIndexing.ftNone

        ''' <summary>
        ''' Defaults to 255 unless set after construction.
        ''' </summary>
        Public StringLength As Integer = 255
        ''' <summary>
        ''' Set by DatabaseTableSpecification.UpdateDatabase. CreateColumnInDatabase returns
        ''' immediately while this is True.
        ''' </summary>
        Friend ExistsInDatabase As Boolean = False

        Friend Sub New(Parent_Table As DatabaseTableSpecification, FtDataType As FutureDataType, ColumnName As String)
            ' Thirty characters is the Oracle identifier limit, and it is checked before anything
            ' is registered.
            If ColumnName.Length > 30 Then
                Throw New ApplicationException(ColumnName & " cannot be used as a database column name, since it exceeds the Oracle limit of 30 characters")
            End If
            m_ParentTable = Parent_Table
            m_DataType = FtDataType
            m_Name = ColumnName
            ' The duplicate check is case-insensitive, so "run" and "Run" conflict. It runs before
            ' the column is added to the table.
            If ParentTable.FindColumnFromName(Name) IsNot Nothing Then
                Throw New ApplicationException("There already exists a specification for the column called " & Name & ". Please contact Alex Morgan on +44 0000 000000")
            End If
            ' Adding here fixes the column's position in CREATE TABLE and in IndexNumber.
            ParentTable.Columns.Add(Me)
            If FtDataType = FutureDataType.ftBinaryLargeObject Then
                ParentTable.ContainsBLOB = True
            End If
        End Sub

        Friend ReadOnly Property OldNames As StringCollection
            Get
                OldNames = m_OldNames
            End Get
        End Property

        ''' <summary>
        ''' A 1-based position among the table's indexed columns, or 0 when this column is not
        ''' indexed. With A indexed, B not and C indexed, C's IndexNumber is 2, which names the
        ''' Oracle index "&lt;table&gt;_in2".
        ''' </summary>
        Friend ReadOnly Property IndexNumber As Integer
            Get
                Dim i As Integer, iCount As Integer

                If IndexRequirements = 0 Then
                    IndexNumber = 0
                Else
                    For i = 0 To ParentTable.Columns.Count - 1
                        If ParentTable.Columns(i).IndexRequirements <> 0 Then
                            iCount = iCount + 1
                            If ParentTable.Columns(i) Is Me Then Exit For
                        End If
                    Next
                    IndexNumber = iCount
                End If
            End Get
        End Property

        ''' <summary>
        ''' Setting any value, even ftNone, throws for types other than string, double, integer and
        ''' date. Asking for the clustered kind registers this column as the table's
        ''' ClusteredIndexColumn, and a second request throws, even for the same column. Switching
        ''' away from clustered later does not clear ClusteredIndexColumn.
        ''' </summary>
        Friend Property IndexRequirements As DatabaseTableIndexing
            Get
                IndexRequirements = m_IndexRequirements
            End Get
            Set(value As DatabaseTableIndexing)
                ' Raise error if value is not compatible with data type
                Select Case Future_DataType
                    Case FutureDataType.ftString, FutureDataType.ftdouble, FutureDataType.ftInteger, FutureDataType.ftDate
                        If value = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable Then
                            If Me.ParentTable.ClusteredIndexColumn IsNot Nothing Then
                                Throw New ApplicationException("Cannot create clustered index column " & Name & " in table " & ParentTable.Name & " because " & ParentTable.ClusteredIndexColumn.Name & " is already defined as the clustered index column")
                            Else
                                Me.ParentTable.ClusteredIndexColumn = Me
                            End If
                        End If
                    Case Else
                        Throw New ApplicationException("Cannot index column " & Name & " because it is of type " & Future_DataType.ToString)
                End Select

                m_IndexRequirements = value
            End Set
        End Property

        Friend ReadOnly Property Future_DataType As FutureDataType
            Get
                Future_DataType = m_DataType
            End Get
        End Property

        Friend ReadOnly Property Windows_DataType As Type
            Get
                Windows_DataType = GetWindows_DataType(Future_DataType)
            End Get
        End Property


        Friend ReadOnly Property ParentTable As DatabaseTableSpecification
            Get
                ParentTable = m_ParentTable
            End Get
        End Property

        Friend ReadOnly Property Name As String
            Get
                Name = m_Name
            End Get
        End Property

        ''' <summary>
        ''' Adds the column with syntax for each engine: Oracle wraps the definition in parentheses,
        ''' and engines outside the listed ones get a trailing semicolon. On success, Oracle then
        ''' gets the autonumber sequence and trigger, and every engine gets any required index. A
        ''' failure at any step sets ProblemsEncounteredInUpdatingFormat. ExistsInDatabase is not
        ''' changed here.
        ''' </summary>
        Friend Sub CreateColumnInDatabase()

            If ExistsInDatabase Then Exit Sub

            Dim ColumnCreated As Boolean = False

            Select Case ParentTable.ParentDatabase.DatabaseType

                Case DatabaseType.ftMicrosoftSQLServer, DatabaseType.ftSqlServerCompact, DatabaseType.ftVistaDb, DatabaseType.ftSQLite
                    If Database.Execute("ALTER TABLE " & ParentTable.Name & " ADD " & NameAndType, True) <> -999 Then
                        ColumnCreated = True
                    End If

                Case DatabaseType.ftOracle
                    If Database.Execute("ALTER TABLE " & ParentTable.Name & " ADD (" & NameAndType & ")", True) <> -999 Then
                        ColumnCreated = True
                    End If
                    If ColumnCreated Then ColumnCreated = CreateAutoNumberSequenceIfRequired()

                Case Else
                    If Database.Execute("ALTER TABLE " & ParentTable.Name & " ADD " & NameAndType & ";", True) <> -999 Then
                        ColumnCreated = True
                    End If

            End Select

            If ColumnCreated Then ColumnCreated = CreateIndexInDatabaseIfRequired()

            If Not ColumnCreated Then
                Database.ProblemsEncounteredInUpdatingFormat = True
            End If

        End Sub

        ''' <summary>
        ''' Only Oracle autonumber columns need work here; every other case returns True. The
        ''' sequence is named "&lt;table&gt;_idsq" and any error from creating it is ignored. A
        ''' before-insert trigger fills the column from that sequence when the inserted value is
        ''' NULL, and the result reflects only whether the trigger statement succeeded.
        ''' </summary>
        Friend Function CreateAutoNumberSequenceIfRequired() As Boolean

            If Database.DatabaseType = DatabaseType.ftOracle Then
                If Future_DataType = FutureDataType.ftAutoNumber Then
                    Try
                        Database.Execute("CREATE SEQUENCE " & ParentTable.Name & "_idsq", True)
                    Catch ex As Exception

                    End Try
                    If Database.Execute("CREATE Or REPLACE TRIGGER " & ParentTable.Name & "_trg BEFORE INSERT On " & ParentTable.Name & " For Each ROW When (New." & Name & " Is NULL) BEGIN Select " & ParentTable.Name & "_idsq.nextval INTO :new." & Name & " FROM dual; END;", True) _
                                                            <> -999 Then
                        CreateAutoNumberSequenceIfRequired = True
                    Else
                        CreateAutoNumberSequenceIfRequired = False
                    End If
                Else
                    CreateAutoNumberSequenceIfRequired = True
                End If
            Else
                CreateAutoNumberSequenceIfRequired = True
            End If
        End Function

        ''' <summary>
        ''' Returns True when no index is needed or the statement did not return -999. Index names
        ''' depend on the engine: "&lt;column&gt;_ind" for SQL Server and other engines,
        ''' "&lt;table&gt;_&lt;column&gt;_ind" for Compact, VistaDb and SQLite, and
        ''' "&lt;table&gt;_in&lt;IndexNumber&gt;" for Oracle.
        ''' </summary>
        Friend Function CreateIndexInDatabaseIfRequired() As Boolean

            Dim ReturnValue As Integer

            If IndexRequirements = DatabaseTableIndexing.ftNone Then
                CreateIndexInDatabaseIfRequired = True
            Else

                Select Case Database.DatabaseType

                    Case DatabaseType.ftMicrosoftSQLServer
                        ' A value matching neither case leaves ReturnValue at 0, which is reported
                        ' as success.
                        Select Case IndexRequirements
                            Case DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable, DatabaseTableIndexing.ftSimpleOnly
                                ReturnValue = Database.Execute("CREATE INDEX " & Name & "_ind ON " & ParentTable.Name & " (" & Name & ")", True)
                            Case DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable, DatabaseTableIndexing.ftClusteredOrSimple
                                ReturnValue = Database.Execute("CREATE CLUSTERED INDEX " & Name & "_ind ON " & ParentTable.Name & " (" & Name & ")", True)
                        End Select

                    Case DatabaseType.ftSqlServerCompact, DatabaseType.ftVistaDb, DatabaseType.ftSQLite

                        ReturnValue = Database.Execute("CREATE INDEX " & ParentTable.Name & "_" & Name & "_ind ON " & ParentTable.Name & " (" & Name & ")", True)

                    Case DatabaseType.ftOracle
                        ' Columns flagged for the index-organized table get no separate index,
                        ' because the primary-key constraint in CREATE TABLE already indexes them.
                        If IndexRequirements = DatabaseTableIndexing.ftClusteredIndexOrPartOfIndexOrientedTable Then
                            CreateIndexInDatabaseIfRequired = True
                            Exit Function
                        ElseIf IndexRequirements = DatabaseTableIndexing.ftSimpleOrPartOfIndexOrientedTable Then
                            CreateIndexInDatabaseIfRequired = True
                            Exit Function
                        Else
                            ReturnValue = Database.Execute("CREATE INDEX " & ParentTable.Name & "_in" & IndexNumber & " ON " & ParentTable.Name & " (" & Name & ")", True)
                        End If

                    Case Else

                        ReturnValue = Database.Execute("CREATE INDEX " & Name & "_ind ON " & ParentTable.Name & " (" & Name & ");", True)

                End Select

                If ReturnValue = -999 Then
                    CreateIndexInDatabaseIfRequired = False
                Else
                    CreateIndexInDatabaseIfRequired = True
                End If

            End If

        End Function

        ''' <summary>
        ''' Resolves the database through the parent table, so it always matches the table this
        ''' column was registered with.
        ''' </summary>
        Friend ReadOnly Property Database As FUTUREDatabase
            Get
                Database = m_ParentTable.ParentDatabase
            End Get
        End Property

    End Class

End Class
