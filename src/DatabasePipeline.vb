' Holds a stored pipeline or tubing lift table: FLO, THP, WFR, GFR, ALQ and BHP value arrays plus
' text definitions saying what the FLO, WFR, GFR and ALQ axes hold. ReadVFPVariableTypes sets the
' definitions from a header line, ReadArraysFromDatabase loads arrays and definitions from one
' PipelineTables row, and WritePropertiesToDatabase submits them as a single record with the
' arrays as binary objects. The definitions decide the table type and the unit conversion factors.
' The overrides tie each instance to the database's pipeline dictionary and its folder's pipeline
' collection.
#Region "DatabasePipelineClasses"


Public Class DatabasePipeline
    Inherits DatabaseItem

    ''' <summary>
    ''' The values double as indexes into the arrays returned by the conversion factor functions,
    ''' whose slot 0 is never set.
    ''' </summary>
    Public Enum VFPDataTypes
        FLO = 1
        PRES = 2
        WFR = 3
        GFR = 4
        ALQ = 5
    End Enum


    Public Enum VFPTableTypes
        Prod
        Inj
        Unknown
    End Enum

    Public GFR_defn As String
    Public FLO_defn As String
    Public WFR_defn As String
    Public ALQ_defn As String
    Public FLO_values() As Double
    Public THP_values() As Double
    Public WFR_values() As Double
    Public GFR_values() As Double
    Public ALQ_values() As Double
    Public BHP_values() As Double

    ''' <summary>
    ''' Set by ReadArraysFromDatabase from array lengths; BHP has no count field.
    ''' </summary>
    Public NTHP As Integer
    Public NWFR As Integer
    Public NGFR As Integer
    Public NALQ As Integer
    Public NFLO As Integer

    ''' <summary>
    ''' Unknown is never returned here; a table is Inj exactly when IsFunctionOfThpAndFloOnly holds.
    ''' </summary>
    Public ReadOnly Property VfpTableType() As VFPTableTypes
        Get
            If IsFunctionOfThpAndFloOnly Then
                Return VFPTableTypes.Inj
            Else
                Return VFPTableTypes.Prod
            End If
        End Get
    End Property



    Protected Overrides Sub RemoveFromParentDatabaseDictionary()
        Dim xPipeline As DatabasePipeline
        ' The removed instance is discarded; only the dictionary entry for this ID matters.
        Database.DatabasePipelines.TryRemove(ID, xPipeline)
    End Sub

    Public ReadOnly Property IsFunctionOfThpAndFloOnly() As Boolean
        Get
            ' ALQ_defn must not be Nothing because ToLower is called on it, and And/Or evaluate
            ' every operand; lowercasing lets "OTHER" from ReadArraysFromDatabase and "Other" from
            ' ReadVFPVariableTypes both count.
            If WFR_defn = "" And GFR_defn = "" And (ALQ_defn.ToLower = "other" Or ALQ_defn = "") Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Protected Overrides ReadOnly Property SqlForInfoOnRunsUsingMeAsInput() As String
        Get
            ' UNION merges runs using this table as well tubing or as a platform pipeline table
            ' and drops duplicate runs.
            Return "SELECT DISTINCT Run FROM GUIWells WHERE TubingName ='" & ID & "'" & _
                   " UNION SELECT DISTINCT Run FROM GUIPlatforms WHERE PipelineTableEntity ='" & ID & "'"
        End Get
    End Property

    Protected Overrides Sub RemoveFromParentFolderCollection()
        ParentFolder.DbPipelines.Remove(Me)
    End Sub

    Protected Overrides Sub AddToParentFolderCollection()
        ParentFolder.DbPipelines.Add(Me)
    End Sub

    Friend Overrides ReadOnly Property MainTableSpecification() As FUTUREDatabase.DatabaseTableSpecification
        Get
            Return Database.PipelinesMainTable
        End Get
    End Property


    Friend Overrides ReadOnly Property NameOfIdField() As String
        Get
            Return "PipelineID"
        End Get
    End Property

    Friend ReadOnly Property SqlFieldsForReadPropertiesFromDatabase() As String
        Get
            Return "PipelineID, Name, FolderID, LoadedFromAddress, FileSize, FileLastModified, Owner, DateLoaded, Description"
        End Get
    End Property

    Friend Sub New(ByVal ParentDatabase As FUTUREDatabase)

        MyBase.New(ParentDatabase)

    End Sub

    Friend Sub New(ByVal ParentDatabase As FUTUREDatabase, ByVal LongName As String)

        MyBase.New(ParentDatabase, LongName)

    End Sub

    Public Overrides ReadOnly Property DatabaseItemType() As String
        Get
            Return "Pipeline"
        End Get
    End Property

    ''' <summary>
    ''' For each axis the binary _Array column is tried first; when it converts to Nothing the
    ''' space-separated _values text is used, so "10 20 30" gives three values, and blank text gives
    ''' the single value 0.
    ''' </summary>
    Friend Sub ReadArraysFromDatabase()

        Dim dt As FutureRecordSet
        Dim i As Integer
        Dim dblValue() As Double
        Dim sql As String
        Dim strValue As String
        Dim strValues() As String
        Dim strArrays(5) As String


        sql = "SELECT * FROM PipelineTables WHERE PipelineID = '" & ID & "'"

        dt = Database.OpenReadOnlyRecordSet(sql)

        ' A missing row closes the record set before throwing, naming the table by LongName.
        If dt.EOF Then
            dt.Close()
            Throw New ApplicationException("Unable to find the pipeline/tubing table '" & LongName & "'")
        Else
            dt.MoveFirst()
        End If

        strArrays(0) = "FLO"
        strArrays(1) = "THP"
        strArrays(2) = "WFR"
        strArrays(3) = "GFR"
        strArrays(4) = "ALQ"
        strArrays(5) = "BHP"

        For i = 0 To 5
            dblValue = ConvertByteArrayToDoubleArray(RemoveDBNullsFromDbBLOB(dt.Fields(strArrays(i) & "_Array").Value), False, -1)
            If dblValue Is Nothing Then
                strValue = RemoveDBNullsFromString(dt.Fields(strArrays(i) & "_values").Value, "")
                If Trim(strValue) = "" Then
                    strValue = "0"
                End If
                strValues = Split(strValue)
                ReDim dblValue(UBound(strValues))
                For j = 0 To UBound(strValues)
                    dblValue(j) = ftCDbl(strValues(j))
                Next
            End If
            ' Case numbers follow the order of names in strArrays.
            Select Case i
                Case 0
                    FLO_values = dblValue
                    NFLO = dblValue.Count
                Case 1
                    THP_values = dblValue
                    NTHP = dblValue.Count()
                Case 2
                    WFR_values = dblValue
                    NWFR = dblValue.Count
                Case 3
                    GFR_values = dblValue
                    NGFR = dblValue.Count
                Case 4
                    ALQ_values = dblValue
                    NALQ = dblValue.Count
                Case 5
                    BHP_values = dblValue
            End Select
        Next
        ' Definitions are trimmed and upper-cased, so a stored "Other" comes back as "OTHER".
        FLO_defn = UCase(Trim(RemoveDBNullsFromString(dt.Fields("FLO_defn").Value, "")))
        WFR_defn = UCase(Trim(RemoveDBNullsFromString(dt.Fields("WFR_defn").Value, "")))
        GFR_defn = UCase(Trim(RemoveDBNullsFromString(dt.Fields("GFR_defn").Value, "")))
        ALQ_defn = UCase(Trim(RemoveDBNullsFromString(dt.Fields("ALQ_defn").Value, "")))
        dt.Close()

    End Sub

    Friend Sub WritePropertiesToDatabase()

        Dim ipt As New SqlInsertion(Database)
        ipt.TableName = "PipelineTables"

        ' Description is replaced by an empty string before it is added as a memo field.
        If Description Is Nothing Then
            Description = ""
        End If

        Dim dtmNow As DateTime = Now()

        ipt.AddField("Name", Name, FutureDataType.ftString)
        ipt.AddField("PipelineID", ID, FutureDataType.ftString)
        ipt.AddField("FolderID", CDbl(ParentFolder.ID), FutureDataType.ftdouble)
        ipt.AddField("LoadedFromAddress", LoadedFromAddress, FutureDataType.ftString)
        ' DateLoaded and FileLastModified both take the current time, not the source file's.
        ipt.AddField("DateLoaded", Now, FutureDataType.ftDate)
        ipt.AddField("FileLastModified", Now, FutureDataType.ftDate)
        ipt.AddField("Owner", FutureApp.UserName, FutureDataType.ftString)
        ' An estimate rather than a measured size: 100 BHP values give upper bound 99, times 7.9
        ' is 782.1, rounded to 782; BHP_values must be set or this throws.
        ipt.AddField("FileSize", CInt(BHP_values.GetUpperBound(0) * 7.9), FutureDataType.ftString)
        ipt.AddField("FLO_defn", FLO_defn, FutureDataType.ftString)
        ipt.AddField("WFR_defn", WFR_defn, FutureDataType.ftString)
        ipt.AddField("GFR_defn", GFR_defn, FutureDataType.ftString)
        ipt.AddField("ALQ_defn", ALQ_defn, FutureDataType.ftString)
        ' The False flag matches the one ReadArraysFromDatabase passes when converting back, so
        ' arrays round-trip.
        ipt.AddField("FLO_Array", ConvertDoubleArrayToByteArray(FLO_values, False), FutureDataType.ftBinaryLargeObject)
        ipt.AddField("THP_Array", ConvertDoubleArrayToByteArray(THP_values, False), FutureDataType.ftBinaryLargeObject)
        ipt.AddField("WFR_Array", ConvertDoubleArrayToByteArray(WFR_values, False), FutureDataType.ftBinaryLargeObject)
        ipt.AddField("GFR_Array", ConvertDoubleArrayToByteArray(GFR_values, False), FutureDataType.ftBinaryLargeObject)
        ipt.AddField("ALQ_Array", ConvertDoubleArrayToByteArray(ALQ_values, False), FutureDataType.ftBinaryLargeObject)
        ipt.AddField("BHP_Array", ConvertDoubleArrayToByteArray(BHP_values, False), FutureDataType.ftBinaryLargeObject)
        ipt.AddField("Description", Description, FutureDataType.ftMemo)
        ipt.SubmitSingleRecordImmediately()

    End Sub

    Public Overrides Sub Open()

        fMainForm.OpenDBPipeline(Me)

    End Sub

    ''' <summary>
    ''' Returns the first choice, in argument order, that occurs anywhere in the text as a
    ''' substring; when none occurs it either throws listing every choice or returns an empty
    ''' string, and Nothing text always throws.
    ''' </summary>
    Private Function ChooseText(ByVal RaiseErrorIfNotFound As Boolean, ByVal stringToSearch As String, ByVal ParamArray Choices() As String) As String
        If stringToSearch Is Nothing Then
            Throw New ApplicationException("'" & Name & "' contains invalid data.")
        End If
        Dim strError As String = ""
        For i = 0 To UBound(Choices)
            If stringToSearch.Contains(Choices(i)) Then
                Return Choices(i)
            End If
            strError = strError & Choices(i) & " "
        Next
        If RaiseErrorIfNotFound Then
            Throw New ApplicationException("The text '" & stringToSearch & "' needs to contain one of the following - " & strError)
        Else
            Return ""
        End If
    End Function

    Friend Sub ReadVFPVariableTypes(ByVal linebuffer As String, ByVal TableType As VFPTableTypes)

        If TableType = VFPTableTypes.Prod Then
            ' Production tables require flow, WFR and GFR definitions; a missing THP only logs a
            ' warning and reading continues.
            FLO_defn = ChooseText(True, linebuffer, "OIL", "LIQ", "GAS") 'FLO could be 'WAT' as well but VFP tables don't output pressure drop down korpipes with wetgas from water only
            If Not linebuffer.Contains("THP") Then
                WriteToLog("Warning - FUTURES can read only VFPPROD files whose fixed pressure variable is 'THP'", False, Nothing, LogEntry.EntryTypes.Information)
            End If
            WFR_defn = ChooseText(True, linebuffer, "WOR", "WCT", "WGR")
            ' IGLR and TGLR are stripped first because their "GLR" substring would otherwise be
            ' taken as the GFR definition.
            GFR_defn = ChooseText(True, linebuffer.Replace("IGLR", "").Replace("TGLR", ""), "GOR", "GLR", "OGR", "LGR")
        ElseIf TableType = VFPTableTypes.Inj Then
            ' Injection tables require only a flow definition; WFR and GFR may end up empty.
            FLO_defn = ChooseText(True, linebuffer, "WAT", "GAS")
            WFR_defn = ChooseText(False, linebuffer, "WOR", "WCT", "WGR")
            GFR_defn = ChooseText(False, linebuffer, "GOR", "GLR", "OGR", "LGR")
        Else
            Throw New ApplicationException("Unrecognised type of VFP table. Please contact Evvezo - tel +44 20 7946 0000 or email support@evvezo.example. ")
        End If
        ' "Other" is listed first, so it wins over GRAT, IGLR or TGLR if the line contains it; a
        ' line with none also ends up as "Other".
        ALQ_defn = ChooseText(False, linebuffer, "Other", "GRAT", "IGLR", "TGLR")
        If ALQ_defn = "" Then
            ALQ_defn = "Other"
        End If

    End Sub


    ''' <summary>
    ''' Builds six factors indexed by VFPDataTypes with slot 0 left at 0; FLO depends on whether
    ''' FLO_defn is GAS, WFR on WGR, GFR on OGR or LGR, and ALQ on GRAT versus IGLR or TGLR, with
    ''' every other definition getting 1 for WFR and ALQ.
    ''' </summary>
    Friend Function GetMetricToFieldConversionFactors() As Double()

        Dim dblConversionFactor(5) As Double

        If FLO_defn = "GAS" Then
            'gas
            dblConversionFactor(VFPDataTypes.FLO) = 0.035315
        Else
            dblConversionFactor(VFPDataTypes.FLO) = 6.2898224
        End If
        'pressure
        dblConversionFactor(VFPDataTypes.PRES) = 14.503774
        'WFR
        If WFR_defn = "WGR" Then
            'WFR is water-gas ratio
            dblConversionFactor(VFPDataTypes.WFR) = 178.10625637587003
        Else
            dblConversionFactor(VFPDataTypes.WFR) = 1
        End If

        If GFR_defn = "OGR" Or GFR_defn = "LGR" Then
            'GFR is oil-gas ratio
            dblConversionFactor(VFPDataTypes.GFR) = 178.10625637587003
        Else
            dblConversionFactor(VFPDataTypes.GFR) = 0.0056146259
        End If

        Select Case ALQ_defn
            Case "GRAT"
                'gas
                dblConversionFactor(VFPDataTypes.ALQ) = 0.035315
            Case "IGLR", "TGLR"
                dblConversionFactor(VFPDataTypes.ALQ) = 0.0056146259
            Case Else
                'assume not gas
                dblConversionFactor(VFPDataTypes.ALQ) = 1
        End Select

        Return dblConversionFactor

    End Function

    ''' <summary>
    ''' Mirrors GetMetricToFieldConversionFactors with matching branches; each factor is close to
    ''' the reciprocal of its counterpart there, for example 14.503774 × 0.06894757 ≈ 1 and 0.035315
    ''' × 28.31657936 ≈ 1.
    ''' </summary>
    Friend Function GetFieldToMetricConversionFactors() As Double()

        Dim dblConversionFactor(5) As Double
        'flow
        If FLO_defn = "GAS" Then
            dblConversionFactor(VFPDataTypes.FLO) = 28.31657936
        Else
            dblConversionFactor(VFPDataTypes.FLO) = 0.158987
        End If
        'pressure
        dblConversionFactor(VFPDataTypes.PRES) = 0.06894757
        'WFR
        If WFR_defn = "WGR" Then
            dblConversionFactor(VFPDataTypes.WFR) = 0.005614625905544132
        Else
            dblConversionFactor(VFPDataTypes.WFR) = 1
        End If

        If GFR_defn = "OGR" Or GFR_defn = "LGR" Then
            'GFR is oil-gas ratio
            dblConversionFactor(VFPDataTypes.GFR) = 0.005614625905544132
        Else
            dblConversionFactor(VFPDataTypes.GFR) = 178.1062562
        End If

        ' Definitions compare exactly, so an upper-cased "OTHER" falls to the default factor 1,
        ' like "Other".
        Select Case ALQ_defn
            Case "GRAT"
                'gas
                dblConversionFactor(VFPDataTypes.ALQ) = 28.31657936
            Case "IGLR", "TGLR"
                dblConversionFactor(VFPDataTypes.ALQ) = 178.1062562
            Case Else
                dblConversionFactor(VFPDataTypes.ALQ) = 1
        End Select
        Return dblConversionFactor

    End Function


End Class
#End Region
