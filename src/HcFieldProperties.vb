''' <summary>
''' Per-scenario figures of an HCField, each the sum over the field's reservoirs in the scenario.
''' Nothing is stored: the reservoirs hold the values.
''' </summary>
Public Class HcFieldProperties
    Inherits EntityInScenario

    Public Sub New()
    End Sub

    Friend Sub New(ByVal Parent_Scenario As Scenario, ByVal ParentMsEntity As EntityInModel)
        MyBase.New(Parent_Scenario, ParentMsEntity)
    End Sub

    Public ReadOnly Property HcField As HCField
        Get
            Return CType(ModelEntity, HCField)
        End Get
    End Property

    Private ReadOnly Property ReservoirsProperties As List(Of ReservoirProperties)
        Get
            Return (From FieldReservoir In HcField.Reservoirs Select CType(FieldReservoir.EntityInSpecifiedScenario(ParentScenario), ReservoirProperties)).ToList
        End Get
    End Property

    Public ReadOnly Property STOIIP As Double
        Get
            Return ReservoirsProperties.Sum(Function(r) r.MaterialBalance.STOIIP)
        End Get
    End Property

    Public ReadOnly Property GIIP As Double
        Get
            Return ReservoirsProperties.Sum(Function(r) r.MaterialBalance.GIIP)
        End Get
    End Property

    Public ReadOnly Property SGIIP As Double
        Get
            Return ReservoirsProperties.Sum(Function(r) r.MaterialBalance.SGIIP)
        End Get
    End Property

    ''' <summary>
    ''' The ultimate oil recovery limit of the field's wells.
    ''' </summary>
    Public ReadOnly Property LiquidUR_Limit(ByVal IncludeDisabledWells As Boolean, Optional ByVal ApplyReserveMultipliers As Boolean = True) As Double
        Get
            Return ReservoirsProperties.Sum(Function(r) r.OilUR_Limit(IncludeDisabledWells, ApplyReserveMultipliers))
        End Get
    End Property

    Public ReadOnly Property ProducedGasUR_Limit(ByVal IncludeDisabledWells As Boolean, Optional ByVal ApplyReserveMultipliers As Boolean = True) As Double
        Get
            Return ReservoirsProperties.Sum(Function(r) r.ProducedGasUR_Limit(IncludeDisabledWells, ApplyReserveMultipliers))
        End Get
    End Property

    ''' <summary>
    ''' The field's figures live in its reservoirs, so there is no row of its own to write.
    ''' </summary>
    Friend Overrides Sub WritePropertiesToDatabase(ByVal Database As FUTUREDatabase, ByVal RunID As String)
    End Sub

    Friend Overrides Function GetSqlInsertion(ByVal Database As FUTUREDatabase) As SqlInsertion
        Return Nothing
    End Function

    Friend Overrides Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet, ByVal RunID As String, ByVal DatabaseToRead As FUTUREDatabase)
    End Sub

End Class
