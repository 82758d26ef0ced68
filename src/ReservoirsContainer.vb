' Holds a model's reservoirs diagram as a database-backed entity that owns an EntityMapGUIModel.
' The constructor that takes a parent model creates the map model bound to this container, and
' every later map operation goes through it. GetSqlInsertion declares the table and columns, and
' WritePropertiesToSqlInsertion then fills those same columns, while ReadPropertiesFromRecordSet
' reads them back. The active reservoir or inter-tank flow is found by type-casting the map
' model's active entity. Deletion tears down the map model and clears the reference, so
' MapModel-based members cannot be used afterwards.
Imports System.Text

Public Class ReservoirsContainer
    Inherits EntityInModel
    Implements IEntityWithMapGUI
    Private m_MapModel As EntityMapGUIModel

    ''' <summary>
    ''' Leaves m_MapModel as Nothing, so any member that calls through MapModel (active entity,
    ''' reading, writing, deletion) throws a NullReferenceException on an instance built this way.
    ''' </summary>
    Sub New()
    End Sub

    Sub New(ParentRun As Model)
        MyBase.New(ParentRun, "Reservoirs")
        ' Created after the base constructor has run, so the map model receives an initialized
        ' entity.
        m_MapModel = New EntityMapGUIModel(Me)
    End Sub

    Friend Overrides ReadOnly Property CollectionOfParentModel As IList
        Get
            ' This container is not held in any collection of its parent model.
            Return Nothing
        End Get
    End Property

    Friend Overrides ReadOnly Property HasScenarioProperties As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Overloads hides the inherited Name so that it can implement the interface member.
    ''' </summary>
    Public Overloads ReadOnly Property Name As String Implements IEntityWithMapGUI.Name
        Get
            ' The cast reaches the base property; calling Name here without it would call this
            ' property again and recurse without end.
            Return DirectCast(Me, EntityInModel).Name
        End Get
    End Property

    Public ReadOnly Property MapModel As EntityMapGUIModel Implements IEntityWithMapGUI.MapModel
        Get
            Return m_MapModel
        End Get
    End Property

    ''' <summary>
    ''' Private and bound to the interface, so ParentModel is exposed through IEntityWithMapGUI
    ''' without adding a public member.
    ''' </summary>
    Private ReadOnly Property IEntityWithMapGUI_ParentModel As Model Implements IEntityWithMapGUI.ParentModel
        Get
            Return ParentModel
        End Get
    End Property

    Public ReadOnly Property DiagramMapType As DiagramUtilities.DiagramMapTypes Implements IEntityWithMapGUI.DiagramMapType
        Get
            Return DiagramUtilities.DiagramMapTypes.Reservoirs
        End Get
    End Property

    Public ReadOnly Property ActiveReservoir As Reservoir
        Get
            ' TryCast gives Nothing when nothing is active or when the active entity is not a
            ' Reservoir.
            Return TryCast(MapModel.ActiveEntityInModel, Reservoir)
        End Get
    End Property

    Public ReadOnly Property ActiveInterTankFlow As InterTankFlow
        Get
            Return TryCast(MapModel.ActiveEntityInModel, InterTankFlow)
        End Get
    End Property

#Region "Deletion"

    Protected Overrides Sub Delete_EntitySpecific()
        ' The map model is deleted first and then dropped, so MapModel returns Nothing from here
        ' on.
        MapModel.Delete()
        m_MapModel = Nothing
    End Sub

#End Region

#Region "reading and writing data"

    Friend Overrides Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet, ByVal RunID As String, ByVal DatabaseToRead As FUTUREDatabase)
        ' The name column is the one given by DatabaseFieldHoldingName, and a DBNull value becomes
        ' an empty string.
        DirectCast(Me, EntityInModel).Name = RemoveDBNullsFromString(RS.Fields(DatabaseFieldHoldingName()).Value, "")
        Id = RemoveDBNullsFromIdString(RS.Fields("Id").Value)
        MapModel.ReadMapPropertiesFromRecordSet(RS)
        ' Remarks is replaced with a new builder rather than appended to.
        Remarks = New StringBuilder(RemoveDBNullsFromString(RS.Fields("Remarks").Value, ""))
    End Sub

    ''' <summary>
    ''' ChangeValue only sets columns that GetSqlInsertion already added, so any new column must be
    ''' added in both methods.
    ''' </summary>
    Protected Overrides Sub WritePropertiesToSqlInsertion(ByVal SharedSqlInsertion As SqlInsertion)
        With SharedSqlInsertion
            .ChangeValue(DatabaseFieldHoldingName(), DirectCast(Me, EntityInModel).Name)
            .ChangeValue("Id", Id)
            .ChangeValue("Remarks", Remarks.ToString)
            MapModel.WriteMapPropertiesToSqlInsertion(SharedSqlInsertion)
        End With
    End Sub

    Friend Overrides Sub WritePropertiesToDatabase(ByVal Database As FUTUREDatabase, ByVal RunID As String)
        ' Writes the base record first, then the map's labels and containers.
        MyBase.WritePropertiesToDatabase(Database, RunID)
        MapModel.WriteLabelsAndContainersToDatabase(Database, RunID)

    End Sub

    ''' <summary>
    ''' Builds a template with empty values, which WritePropertiesToSqlInsertion later fills; the
    ''' map columns are appended by the shared map-model method.
    ''' </summary>
    Friend Overrides Function GetSqlInsertion(ByVal Database As FUTUREDatabase) As SqlInsertion
        Dim XInsert As New SqlInsertion(Database)
        With XInsert
            .TableName = DatabaseTableName()
            .AddField("Run", Nothing, FutureDataType.ftString)
            .AddField(DatabaseFieldHoldingName(), Nothing, FutureDataType.ftString)
            .AddField("Id", Nothing, FutureDataType.ftString)
            .AddField("Remarks", Nothing, FutureDataType.ftMemo)
            EntityMapGUIModel.GetMapPropertiesForSQLInsertion(XInsert)
        End With

        Return XInsert
    End Function

    Friend Overrides Function DatabaseFieldHoldingName() As String
        Return "ReservoirsContainer"
    End Function

    Friend Overrides Function DatabaseTableName() As String
        Return "GUIReservoirsContainers"
    End Function

#End Region

End Class
