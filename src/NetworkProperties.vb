''' <summary>
''' Holds a network's per-scenario boundary pressure and keeps it at or above a fixed lower bound.
''' It copies the pressure to another instance, and reads it from a record set, using 100 when the
''' field is null. It also maps the pressure to rows of the GUINetworks table.
''' </summary>
Public Class NetworkProperties
    Inherits EntityInScenario

    Const DEFAULTBOUNDARYPRESSURE As Double = 100

    Private m_BoundaryPressure As Double

    Public Sub New()
    End Sub

    Public Property BoundaryPressure As Double
        Get
            Return m_BoundaryPressure
        End Get
        Set(value As Double)
            ' The test is written as Not (>=) so that NaN, which fails every comparison, is also
            ' replaced; for example, 10 becomes 14.6959488, while the default of 100 is kept.
            If Not (value >= 14.6959488) Then value = 14.6959488
            m_BoundaryPressure = value
        End Set
    End Property

    Public Overrides Sub CopySettingsTo(AnotherEntity As Entity)
        With DirectCast(AnotherEntity, NetworkProperties)
            .BoundaryPressure = BoundaryPressure
        End With
    End Sub
    Friend Overrides Sub ReadPropertiesFromRecordSet(RS As FutureRecordSet, RunID As String, DatabaseToRead As FUTUREDatabase)
        ' A null database field falls back to the default, and the assignment goes through the
        ' setter so the lower bound still applies.
        BoundaryPressure = RemoveDBNulls(RS.Fields("BoundaryPressure").Value, DEFAULTBOUNDARYPRESSURE)
    End Sub

    Public ReadOnly Property Network As Network
        Get
            Return CType(ModelEntity, Network)
        End Get
    End Property
    Protected Overrides Sub WritePropertiesToSqlInsertion(SharedSqlInsertion As SqlInsertion)
        ' The network column takes the owning model entity's name.
        SharedSqlInsertion.ChangeValue("Network", Network.Name)
        SharedSqlInsertion.ChangeValue("BoundaryPressure", BoundaryPressure)
    End Sub

    Friend Overrides Function GetSqlInsertion(Database As FUTUREDatabase) As SqlInsertion
        ' Declares the three columns with empty values; WritePropertiesToSqlInsertion later fills
        ' in the network and pressure for each row.
        GetSqlInsertion = New SqlInsertion(Database) With {.TableName = "GUINetworks"}
        GetSqlInsertion.AddField("Run", Nothing, FutureDataType.ftString)
        GetSqlInsertion.AddField("Network", Nothing, FutureDataType.ftString)
        GetSqlInsertion.AddField("BoundaryPressure", Nothing, FutureDataType.ftdouble)
    End Function

    Public Sub New(Parent_Scenario As Scenario, Parent_Network As Network)
        MyBase.New(Parent_Scenario, Parent_Network)
        ' Assigned through the property so the new instance starts at the default and passes
        ' through the same bound check.
        BoundaryPressure = DEFAULTBOUNDARYPRESSURE
    End Sub

End Class
