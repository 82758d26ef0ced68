''' <summary>
'''  Prepare text needed to insert a row in the FlowPressureArrays table.
''' </summary>
''' <remarks></remarks>
Friend Class SqlInsertionForFlowPressureRelation
    Inherits SqlInsertion

    Public Sub New(ByVal DatabaseToWriteTo As FUTUREDatabase)
        MyBase.New(DatabaseToWriteTo)
        TableName = "FlowPressureArrays"
        'Some fields are in varchar, or similar, format - use ftString
        AddField("Run", Nothing, FutureDataType.ftString)
        ' Nothing as the second argument means the field has no default value.
        AddField("Name", Nothing, FutureDataType.ftString)

        'Some fields are Boolean - use ftBoolean
        'There are no Boolean fields in FlowPressureArrays table.

        'Some fields are Double - use ftDouble
        'There are no Double fields in FlowPressureArrays table.

        'Some fields are Integer - use ftInteger
        'There are no Integer fields in FlowPressureArrays table.

        'Some fields are Datetime - use ftDate
        AddField("DatePoint", Nothing, FutureDataType.ftDate)

        'Some fields are varchar, or similar, format - use ftString
        AddField("FlowType", Nothing, FutureDataType.ftString)
        AddField("CalculationType", Nothing, FutureDataType.ftString)

        'Some fields are text, or similar, format - use ftText
        'There are no Text fields in FlowPressureArrays table.

        'Some fields are image, or similar, format - use ftBLOB
        AddField("JunctionPressure", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("BoundaryPressure", Nothing, FutureDataType.ftBinaryLargeObject)
        ' The per-operating-day rates and the two pressures are each stored as a binary large
        ' object. DatePoint in this table is a single date, not an array.
        AddField("OilPerOpDay", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("TotalGasPerOpDay", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("WaterPerOpDay", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("LiftGasPerOpDay", Nothing, FutureDataType.ftBinaryLargeObject)

    End Sub

End Class
