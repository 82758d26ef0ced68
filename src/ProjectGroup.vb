''' <summary>
''' A group of projects that forecasts include or leave out together. Activities may also be put
''' in a group directly (ActivityBase.ProjectGroupOverriding). Stored in ProjectGroups.
''' </summary>
Public Class ProjectGroup
    Inherits EntityInModelWithForecastProfile

    Private m_Color As Color = Color.LightBlue
    Private m_Description As String = ""
    Friend WellElementCountWhenLastChecked As Integer
    Friend ModificationCountWhenLastChecked As Integer

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Parent_Model As Model, ByVal NameOfProjectGroup As String)
        MyBase.New(Parent_Model, NameOfProjectGroup)
    End Sub

    Friend Overrides ReadOnly Property CollectionOfParentModel As IList
        Get
            Return ParentModel.ProjectGroups
        End Get
    End Property

    Friend Overrides ReadOnly Property HasScenarioProperties As Boolean
        Get
            Return False
        End Get
    End Property

    Friend Overrides Function DatabaseTableName() As String
        Return "ProjectGroups"
    End Function

    Friend Overrides Function DatabaseFieldHoldingName() As String
        Return "ProjectGroup"
    End Function

    Public Property Color As Color
        Get
            Return m_Color
        End Get
        Set(ByVal value As Color)
            m_Color = value
        End Set
    End Property

    Public Property Description As String
        Get
            Return m_Description
        End Get
        Set(ByVal value As String)
            m_Description = value
        End Set
    End Property

    Public ReadOnly Property Projects As List(Of Project)
        Get
            Return (From p In ParentModel.Projects Where p.ProjectGroup Is Me).ToList
        End Get
    End Property

    ''' <summary>
    ''' The activities in the group, through its projects or put in it directly.
    ''' </summary>
    Friend Function GetActivities() As List(Of ActivityBase)
        Return (From Entity In ParentModel.Entities.OfType(Of ActivityBase)() Where Entity.ProjectGroupResultant Is Me).ToList
    End Function

    Public ReadOnly Property IsEmpty As Boolean
        Get
            Return Projects.Count = 0 AndAlso GetActivities.Count = 0
        End Get
    End Property

    ''' <summary>
    ''' Each project on its own line with its activities, for tooltips.
    ''' </summary>
    Public Function GetProjectsAndEntitiesText() As String
        Dim Text As New System.Text.StringBuilder
        For Each GroupProject As Project In Projects
            If Text.Length > 0 Then Text.AppendLine()
            Text.Append(GroupProject.Name & ": " & GroupProject.GetEntitiesText.Replace(Environment.NewLine, ", "))
        Next
        Return Text.ToString
    End Function

    ''' <summary>
    ''' Outside a forecast run every group counts; in one, the group must be chosen in the
    ''' forecast's definition.
    ''' </summary>
    Public ReadOnly Property IncludedInForecast As Boolean
        Get
            If ParentModel.MeAsForecastRun Is Nothing Then Return True
            Return ParentModel.MeAsForecastRun.Forecast.ProjectGroups.Keys.Any(Function(g) g.Name = Name)
        End Get
    End Property

    Protected Overrides Function GetWeightedNodes() As WeightedSet(Of Node)
        Dim Result As New WeightedSet(Of Node)
        For Each Activity As ActivityBase In GetActivities()
            If TypeOf Activity Is Node Then Result.Add(New ItemWeightPair(Of Node)(CType(Activity, Node)))
        Next
        Return Result
    End Function

    Public Overrides Sub CopySettingsTo(ByVal AnotherEntity As Entity)
        MyBase.CopySettingsTo(AnotherEntity)
        With CType(AnotherEntity, ProjectGroup)
            .Color = Color
            .Description = Description
        End With
    End Sub

    Protected Overrides Sub Delete_EntitySpecific()
        MyBase.Delete_EntitySpecific()
        For Each GroupProject As Project In Projects
            GroupProject.ProjectGroup = Nothing
        Next
        For Each Activity As ActivityBase In ParentModel.Entities.OfType(Of ActivityBase)()
            If Activity.ProjectGroupOverriding Is Me Then Activity.ProjectGroupOverriding = Nothing
        Next
    End Sub

    Friend Overrides Function GetSqlInsertion(ByVal Database As FUTUREDatabase) As SqlInsertion
        Dim Insertion As New SqlInsertion(Database) With {.TableName = "ProjectGroups"}
        Insertion.AddField("Run", Nothing, FutureDataType.ftString)
        Insertion.AddField("ProjectGroup", Nothing, FutureDataType.ftString)
        Insertion.AddField("Description", Nothing, FutureDataType.ftString)
        Insertion.AddField("IndexNumber", Nothing, FutureDataType.ftInteger)
        Insertion.AddField("Color", Nothing, FutureDataType.ftString)
        Return Insertion
    End Function

    Protected Overrides Sub WritePropertiesToSqlInsertion(ByVal SharedSqlInsertion As SqlInsertion)
        With SharedSqlInsertion
            .ChangeValue("ProjectGroup", Name)
            .ChangeValue("Description", Description)
            .ChangeValue("IndexNumber", ParentModel.ProjectGroups.IndexOf(Me))
            .ChangeValue("Color", ColorTranslator.ToHtml(Color))
        End With
    End Sub

    Friend Overrides Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet, ByVal RunID As String, ByVal DatabaseToRead As FUTUREDatabase)
        Description = RemoveDBNullsFromString(RS.Fields("Description").Value, "")
        Dim ColorName As String = RemoveDBNullsFromString(RS.Fields("Color").Value, "")
        If ColorName <> "" Then Color = ColorTranslator.FromHtml(ColorName)
    End Sub

End Class
