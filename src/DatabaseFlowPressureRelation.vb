''' <summary>
''' Flow-pressure relations of one entity in a forecast run: for each date, one curve per flow
''' type and calculation type, read from the FlowPressureArrays table.
''' </summary>
Public Class DatabaseFlowPressureRelation

    ''' <summary>
    ''' Supplies the database and the run ID used as the query key; when it is Nothing,
    ''' ReadFromDatabase returns at once and the relation stays empty, so NoDataFound is True.
    ''' </summary>
    Public ReadOnly ParentDBRun As DatabaseRun
    Public ReadOnly EntityName As String
    ''' <summary>
    ''' One entry per row read, kept in the DatePoint order the query asks for; several entries can
    ''' share a date, one for each flow type and calculation type.
    ''' </summary>
    Private ReadOnly m_DataArrays As New List(Of FPRDataArray)

    Public Sub New(ByVal Run As DatabaseRun, ByVal EntityName As String)
        ParentDBRun = Run
        Me.EntityName = EntityName
        ' The table is read here, so the object reflects the database only as it was at
        ' construction.
        ReadFromDatabase()
    End Sub

    Private Sub ReadFromDatabase()
        If ParentDBRun Is Nothing Then Exit Sub
        Dim Db As FUTUREDatabase = ParentDBRun.Database
        Dim Table As New DataTable
        Using cmd As IDbCommand = Db.CreateIDbCommand()
            cmd.CommandText = "SELECT * FROM FlowPressureArrays WHERE Run = " & Db.FormattedParameterName("Run") & " AND Name = " & Db.FormattedParameterName("Name") & " ORDER BY DatePoint"
            ' Both values, the run ID included, are bound as string parameters, and
            ' FormattedParameterName names each one to match its placeholder in CommandText.
            For Each NameAndValue In {New KeyValuePair(Of String, String)("Run", ParentDBRun.ID), New KeyValuePair(Of String, String)("Name", EntityName)}
                Dim Parameter As IDbDataParameter = Db.CreateIDbDataParameter(FutureDataType.ftString)
                Parameter.ParameterName = Db.FormattedParameterName(NameAndValue.Key)
                Parameter.Value = NameAndValue.Value
                cmd.Parameters.Add(Parameter)
            Next
            Using Reader As IDataReader = cmd.ExecuteReader()
                Table.Load(Reader)
            End Using
        End Using
        For Each Row As DataRow In Table.Rows
            Dim FlowType As FprFlowType
            ' The text is parsed ignoring case, and text that names no FprFlowType value falls
            ' back to Pipe.
            If Not [Enum].TryParse(CStr(Row("FlowType")), True, FlowType) Then FlowType = FprFlowType.Pipe
            Dim Data As New FPRDataArray(Me, CDate(Row("DatePoint")), FlowType, If(IsDBNull(Row("CalculationType")), "", CStr(Row("CalculationType"))))
            Data.SetDataArrays(ArrayFromField(Row, "JunctionPressure"), ArrayFromField(Row, "BoundaryPressure"), ArrayFromField(Row, "OilPerOpDay"),
                               ArrayFromField(Row, "TotalGasPerOpDay"), ArrayFromField(Row, "WaterPerOpDay"), ArrayFromField(Row, "LiftGasPerOpDay"),
                               ArrayFromField(Row, "InjectionWaterPerOpDay"), ArrayFromField(Row, "InjectionGasPerOpDay"))
            m_DataArrays.Add(Data)
        Next
    End Sub
    Private Shared Function ArrayFromField(ByVal Row As DataRow, ByVal FieldName As String) As Double()
        ' A column absent from the result, as well as a null value, gives Nothing for that curve
        ' rather than an exception.
        If Not Row.Table.Columns.Contains(FieldName) OrElse IsDBNull(Row(FieldName)) Then Return Nothing
        ' The bytes are decoded with the compression flag False.
        Return ConvertByteArrayToDoubleArray(CType(Row(FieldName), Byte()), False)
    End Function

    Public ReadOnly Property NoDataFound As Boolean
        Get
            Return m_DataArrays.Count = 0
        End Get
    End Property
    ''' <summary>
    ''' The dates with relations, in order.
    ''' </summary>
    Public ReadOnly Property FPRDatePoints As List(Of Date)
        Get
            ' Distinct collapses the dates shared by several curves, and the sort keeps the result
            ' ordered whatever order the entries hold.
            Return m_DataArrays.Select(Function(d) d.DatePoint).Distinct.OrderBy(Function(d) d).ToList
        End Get
    End Property
    ''' <summary>
    ''' The curves of the last date at or before DatePoint.
    ''' </summary>
    Public Function GetFPRDataArrays(ByVal DatePoint As Date) As List(Of FPRDataArray)
        ' Example: curves at 1 Jan (two of them) and 1 Mar; asking for 15 Feb returns the two 1
        ' Jan curves, and asking for any date before 1 Jan returns an empty list.
        Dim Candidates = m_DataArrays.Where(Function(d) d.DatePoint <= DatePoint).ToList
        If Candidates.Count = 0 Then Return New List(Of FPRDataArray)
        Dim Latest As Date = Candidates.Max(Function(d) d.DatePoint)
        Return Candidates.Where(Function(d) d.DatePoint = Latest).ToList
    End Function

End Class
