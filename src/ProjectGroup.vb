''' <summary>
''' A group of projects that forecasts include or leave out together. Activities may also be put
''' in a group directly (ActivityBase.ProjectGroupOverriding). Stored in ProjectGroups.
''' </summary>
Public Class ProjectGroup
    Inherits ProjectOrProjectGroup

    Public Sub New()
        MyBase.New(Color.LightBlue)
    End Sub

    Public Sub New(ByVal Parent_Model As Model, ByVal NameOfProjectGroup As String)
        MyBase.New(Parent_Model, NameOfProjectGroup, Color.LightBlue)
    End Sub

    Friend Overrides ReadOnly Property CollectionOfParentModel As IList
        Get
            Return ParentModel.ProjectGroups
        End Get
    End Property

    Friend Overrides Function DatabaseTableName() As String
        Return "ProjectGroups"
    End Function

    Friend Overrides Function DatabaseFieldHoldingName() As String
        Return "ProjectGroup"
    End Function

    Public ReadOnly Property Projects As List(Of Project)
        Get
            Return (From p In ParentModel.Projects Where p.ProjectGroup Is Me).ToList
        End Get
    End Property

    ''' <summary>
    ''' The activities in the group, through its projects or put in it directly.
    ''' </summary>
    Friend Overrides Function GetActivities() As List(Of ActivityBase)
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

End Class
