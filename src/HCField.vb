''' <summary>
''' A hydrocarbon field: a group of reservoirs whose profile is the sum of their wells. Stored in
''' GUIHCFields (Run, HCField, Id); its per-scenario figures (HcFieldProperties) are sums over its
''' reservoirs.
''' </summary>
Public Class HCField
    Inherits EntityInModelWithForecastProfile

    ''' <summary>
    ''' This class only reads the list and, on delete, hands each reservoir back. Additions and
    ''' removals happen through Reservoir.HCField.
    ''' </summary>
    Private ReadOnly m_Reservoirs As New List(Of Reservoir)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Parent_Model As Model, ByVal NameOfField As String)
        MyBase.New(Parent_Model, NameOfField)
    End Sub

    Friend Overrides ReadOnly Property CollectionOfParentModel As IList
        Get
            Return ParentModel.HCFields
        End Get
    End Property

    Friend Overrides Function DatabaseTableName() As String
        Return "GUIHCFields"
    End Function

    Friend Overrides Function DatabaseFieldHoldingName() As String
        Return "HCField"
    End Function

    Friend Overrides Function AddNewScenarioEntity(ByVal ParentScenario As Scenario) As EntityInScenario
        Return New HcFieldProperties(ParentScenario, Me)
    End Function

    ''' <summary>
    ''' The field's reservoirs; kept up to date by Reservoir.HCField.
    ''' </summary>
    Public ReadOnly Property Reservoirs As List(Of Reservoir)
        Get
            Return m_Reservoirs
        End Get
    End Property

    ''' <summary>
    ''' Each well segment of each reservoir in the field is added with the single-argument
    ''' ItemWeightPair constructor. A field with no reservoirs, or with reservoirs that have no
    ''' wells, gives an empty set.
    ''' </summary>
    Protected Overrides Function GetWeightedNodes() As WeightedSet(Of Node)
        Dim Result As New WeightedSet(Of Node)
        For Each FieldReservoir As Reservoir In m_Reservoirs
            For Each ReservoirWell As Well In FieldReservoir.WellSegments
                Result.Add(New ItemWeightPair(Of Node)(ReservoirWell))
            Next
        Next
        Return Result
    End Function

    Protected Overrides Sub Delete_EntitySpecific()
        MyBase.Delete_EntitySpecific()
        ' Setting a reservoir's HCField to Nothing updates m_Reservoirs, so the loop walks a
        ' ToList snapshot. Enumerating the live list while it shrinks would make List throw an
        ' InvalidOperationException.
        For Each FieldReservoir As Reservoir In m_Reservoirs.ToList
            FieldReservoir.HCField = Nothing
        Next
    End Sub

    Friend Overrides Function GetSqlInsertion(ByVal Database As FUTUREDatabase) As SqlInsertion
        ' All three columns are declared without values. Id and HCField are filled per entity by
        ' WritePropertiesToSqlInsertion, and this class never sets Run.
        Dim Insertion As New SqlInsertion(Database) With {.TableName = "GUIHCFields"}
        Insertion.AddField("Run", Nothing, FutureDataType.ftString)
        Insertion.AddField("Id", Nothing, FutureDataType.ftString)
        Insertion.AddField("HCField", Nothing, FutureDataType.ftString)
        Return Insertion
    End Function

    Protected Overrides Sub WritePropertiesToSqlInsertion(ByVal SharedSqlInsertion As SqlInsertion)
        ' Only values are changed here, so the insertion must already declare the Id and HCField
        ' columns, as GetSqlInsertion does.
        SharedSqlInsertion.ChangeValue("Id", Id)
        SharedSqlInsertion.ChangeValue("HCField", Name)
    End Sub

End Class
