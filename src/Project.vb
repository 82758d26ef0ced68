''' <summary>
''' A project: a named set of activities (wells, changes, curbs ...) that forecasts include or
''' leave out together, optionally within a project group. Its profile is the sum of its wells.
''' Stored in Projects, one row per project.
''' </summary>
Public Class Project
    Inherits ProjectOrProjectGroup

    Private m_ProjectGroup As ProjectGroup

    Public Sub New()
        MyBase.New(Color.LightGreen)
    End Sub

    Public Sub New(ByVal Parent_Model As Model, ByVal NameOfProject As String)
        MyBase.New(Parent_Model, NameOfProject, Color.LightGreen)
    End Sub

    Friend Overrides ReadOnly Property CollectionOfParentModel As IList
        Get
            Return ParentModel.Projects
        End Get
    End Property

    Friend Overrides Function DatabaseTableName() As String
        Return "Projects"
    End Function

    Friend Overrides Function DatabaseFieldHoldingName() As String
        Return "Project"
    End Function

    Public Property ProjectGroup As ProjectGroup
        Get
            Return m_ProjectGroup
        End Get
        Set(ByVal value As ProjectGroup)
            If value Is m_ProjectGroup Then Exit Property
            If m_ProjectGroup IsNot Nothing Then m_ProjectGroup.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
            m_ProjectGroup = value
            If value IsNot Nothing Then value.RequireRefreshOfHistoricalProfileAndWeightedNodesList(True)
            NotifyPropertyChanged("ProjectGroup")
        End Set
    End Property

    ''' <summary>
    ''' The activities assigned to this project.
    ''' </summary>
    Friend Overrides Function GetActivities() As List(Of ActivityBase)
        Return (From Entity In ParentModel.Entities.OfType(Of ActivityBase)() Where Entity.Project Is Me).ToList
    End Function

    Public ReadOnly Property IsEmpty As Boolean
        Get
            Return GetActivities.Count = 0
        End Get
    End Property

    ''' <summary>
    ''' The names of the project's activities, one a line, for tooltips.
    ''' </summary>
    Public Function GetEntitiesText() As String
        Return String.Join(Environment.NewLine, From Activity In GetActivities() Select Activity.Name)
    End Function

    ''' <summary>
    ''' Outside a forecast run every project counts. In a forecast run a project in a group follows
    ''' its group; an ungrouped project must be chosen in the forecast's definition.
    ''' </summary>
    Public ReadOnly Property IncludedInForecast As Boolean
        Get
            If ParentModel.MeAsForecastRun Is Nothing Then Return True
            If ProjectGroup IsNot Nothing Then Return ProjectGroup.IncludedInForecast
            Return ParentModel.MeAsForecastRun.Forecast.UngroupedProjects.Keys.Any(Function(p) p.Name = Name)
        End Get
    End Property

    Public Overrides Sub CopySettingsTo(ByVal AnotherEntity As Entity)
        MyBase.CopySettingsTo(AnotherEntity)
        With CType(AnotherEntity, Project)
            If ProjectGroup Is Nothing Then
                .ProjectGroup = Nothing
            Else
                .ProjectGroup = .ParentModel.ProjectGroupFoundFromName(ProjectGroup.Name, False)
            End If
        End With
    End Sub

    Protected Overrides Sub Delete_EntitySpecific()
        MyBase.Delete_EntitySpecific()
        For Each Activity As ActivityBase In GetActivities()
            Activity.Project = Nothing
        Next
        m_ProjectGroup = Nothing
    End Sub

    Friend Overrides Function GetSqlInsertion(ByVal Database As FUTUREDatabase) As SqlInsertion
        Dim Insertion As New SqlInsertion(Database) With {.TableName = "Projects"}
        Insertion.AddField("Run", Nothing, FutureDataType.ftString)
        Insertion.AddField("Project", Nothing, FutureDataType.ftString)
        Insertion.AddField("Description", Nothing, FutureDataType.ftString)
        Insertion.AddField("IndexNumber", Nothing, FutureDataType.ftInteger)
        Insertion.AddField("ProjectGroup", Nothing, FutureDataType.ftString)
        Insertion.AddField("Color", Nothing, FutureDataType.ftString)
        Return Insertion
    End Function

    Protected Overrides Sub WritePropertiesToSqlInsertion(ByVal SharedSqlInsertion As SqlInsertion)
        MyBase.WritePropertiesToSqlInsertion(SharedSqlInsertion)
        SharedSqlInsertion.ChangeValue("ProjectGroup", If(ProjectGroup Is Nothing, "", ProjectGroup.Name))
    End Sub

    ''' <summary>
    ''' Project groups are read before projects, so the group is found by name.
    ''' </summary>
    Friend Overrides Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet, ByVal RunID As String, ByVal DatabaseToRead As FUTUREDatabase)
        MyBase.ReadPropertiesFromRecordSet(RS, RunID, DatabaseToRead)
        Dim GroupName As String = RemoveDBNullsFromString(RS.Fields("ProjectGroup").Value, "")
        If GroupName <> "" Then ProjectGroup = ParentModel.ProjectGroupFoundFromName(GroupName, False)
    End Sub

End Class
