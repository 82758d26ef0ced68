''' <summary>
'''  Prepare text needed to insert a row in the ProfileArrays table.
''' </summary>
''' <remarks>
''' Fields with no defualt values should have Nothing as second parameter in AddField.
''' </remarks>
Friend Class SqlInsertStringForProfileArray
    Inherits SqlInsertion

    ''' <summary>
    ''' Registers every ProfileArrays column with its data type and its default value, if it has
    ''' one. The base class keeps these fields and builds the insert text from them. A subclass that
    ''' calls this constructor first will add its own fields after all of these.
    ''' </summary>
    Public Sub New(ByVal DatabaseToWriteTo As FUTUREDatabase)
        ' The base constructor runs first with the target database, so the table name and fields
        ' below are set on an object that is already initialized.
        MyBase.New(DatabaseToWriteTo)
        ' The composition subclass never sets TableName, so it also writes to this table.
        TableName = "ProfileArrays"
        'Some fields are in varchar, or similar, format - use ftString
        AddField("Run", Nothing, FutureDataType.ftString)
        ' Run and Name are string columns with no default, so every inserted row must supply them.
        AddField("Name", Nothing, FutureDataType.ftString)
        ' EntityId is also stored as a string, even though its name suggests an identifier.
        AddField("EntityId", Nothing, FutureDataType.ftString)

        'Some fields are Double - use ftDouble
        'There are no Double fields in ProfileArrays table.

        'Some fields are Integer - use ftInteger
        'There are no Integer fields in ProfileArrays table.

        'Some fields are Datetime - use ftDate
        AddField("DateOfFirstData", Nothing, FutureDataType.ftDate)
        ' The two dates give the time span covered by the array data in this row.
        AddField("DateOfLastData", Nothing, FutureDataType.ftDate)

        'The database has yet another compression possibility, because 
        '   reservoirs and series with a constant composition can be
        '   stored without datapoints for the composition, thus 
        '   saving quite of lot of HD space.
        AddField("UsesCompressedArrays", True, FutureDataType.ftBoolean)
        ' UsesCompressedArrays is the only field in this class or its subclass with a default
        ' other than Nothing (True). Every other field passes Nothing, which the class remarks say
        ' means it has no default.
        AddField("RatesCalculatedFromCumulatives", Nothing, FutureDataType.ftBoolean)

        'Some fields are image, or similar, format - use ftBLOB
        AddField("DatePoint", Nothing, FutureDataType.ftBinaryLargeObject)

        ' Each stream quantity is stored as a whole array in one binary large object column, one
        ' column per quantity, not one row per date.
        AddField("Oil", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("Condensate", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("TotalGas", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("ProducedGas", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("SolutionGas", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("Water", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("Liquid", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("LiftGas", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("LiftGasUsed", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("Voidage", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("Replacement", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("InjectionGas", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("InjectionWater", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("PowerSupplied", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("PowerUsed", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("PowerGenerated", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("GHG", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("OperatingDays", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("ActiveWells", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("AbandonedWells", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("FlowingWells", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("ProducingWells", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("InjectingWells", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("ShutInWells", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("LocalReservoirPressure", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("ReservoirOrInPressure", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("OutPressure", Nothing, FutureDataType.ftBinaryLargeObject)

        ' This block has a per-calendar-day column for each of the 17 stream quantities above,
        ' from Oil to GHG in the same order. Well counts, operating days and pressures have no
        ' per-calendar-day column.
        AddField("OilPerCalendarDay", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("CondensatePerCalendarDay", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("TotalGasPerCalendarDay", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("ProducedGasPerCalendarDay", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("SolutionGasPerCalendarDay", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("WaterPerCalendarDay", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("LiquidPerCalendarDay", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("LiftGasPerCalendarDay", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("LiftGasUsedPerCalendarDay", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("VoidagePerCalendarDay", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("ReplacementPerCalendarDay", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("InjectionGasPerCalendarDay", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("InjectionWaterPerCalendarDay", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("PowerSuppliedPerCalendarDay", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("PowerUsedPerCalendarDay", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("PowerGeneratedPerCalendarDay", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("GHGPerCalendarDay", Nothing, FutureDataType.ftBinaryLargeObject)

        ' Uptime is kept as a single array column, separate from both the volume and the rate
        ' groups.
        AddField("UptimeFraction", Nothing, FutureDataType.ftBinaryLargeObject)

        ' The capacity block covers only 15 quantities. It has no condensate or solution gas
        ' capacity, and WaterCapacity sits after InjectionGasCapacity, not in the stream order.
        AddField("OilCapacity", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("TotalGasCapacity", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("ProducedGasCapacity", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("LiftGasCapacity", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("LiftGasUsedCapacity", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("VoidageCapacity", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("ReplacementCapacity", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("InjectionGasCapacity", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("WaterCapacity", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("InjectionWaterCapacity", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("LiquidCapacity", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("PowerSuppliedCapacity", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("PowerUsedCapacity", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("PowerGeneratedCapacity", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("GHGCapacity", Nothing, FutureDataType.ftBinaryLargeObject)

        ' The user fluid has all three forms: volume, per calendar day and capacity.
        ' NoCompositionData then closes the base field list.
        AddField("UserFluid", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("UserFluidPerCalendarDay", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("UserFluidCapacity", Nothing, FutureDataType.ftBinaryLargeObject)

        'Some fields are text, or similar, format - use ftText
        'There are no Text fields in ProfileArrays table.

        AddField("NoCompositionData", Nothing, FutureDataType.ftBoolean)
    End Sub

End Class

''' <summary>
''' Adds gas composition and oil density arrays to the profile insert. It writes to the same
''' ProfileArrays table, so these columns are added to the profile columns, not stored in a separate
''' table.
''' </summary>
Friend Class SqlInsertStringForProfileAndCompositionArray
    Inherits SqlInsertStringForProfileArray

    Public Sub New(ByVal DatabaseToWriteTo As FUTUREDatabase)
        ' All base fields, including NoCompositionData, are registered before any composition
        ' field is added.
        MyBase.New(DatabaseToWriteTo)

        ' CStr gives unpadded names. The loop adds seven fields: i = 1 gives "Gas_C1" and i = 7
        ' gives "Gas_C7".
        For i = 1 To 7
            AddField("Gas_C" & CStr(i), Nothing, FutureDataType.ftBinaryLargeObject)
        Next
        ' The non-hydrocarbon components and the remainder are named one by one after the numbered
        ' components.
        AddField("Gas_CO2", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("Gas_N2", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("Gas_H2S", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("Gas_Other", Nothing, FutureDataType.ftBinaryLargeObject)
        ' Gas specific gravity and oil density are stored as arrays in the same way as the
        ' component fractions.
        AddField("Gas_SpecificGravity", Nothing, FutureDataType.ftBinaryLargeObject)
        AddField("OilDensity_SG", Nothing, FutureDataType.ftBinaryLargeObject)

    End Sub

End Class
