''' <summary>
''' What a project and a project group share: a colour, a description and a profile that is the sum
''' of the wells among their activities. Each is stored one row per entity under its name field,
''' with Description, IndexNumber and Color.
''' </summary>
Public MustInherit Class ProjectOrProjectGroup
    Inherits EntityInModelWithForecastProfile

    Private m_Color As Color
    Private m_Description As String = ""
    Friend WellElementCountWhenLastChecked As Integer
    Friend ModificationCountWhenLastChecked As Integer

    ''' <summary>
    ''' The default colour is stored here so that a record with an empty Color field keeps it:
    ''' Project passes LightGreen and ProjectGroup passes LightBlue.
    ''' </summary>
    Protected Sub New(ByVal DefaultColor As Color)
        MyBase.New()
        m_Color = DefaultColor
    End Sub

    Protected Sub New(ByVal Parent_Model As Model, ByVal NameOfEntity As String, ByVal DefaultColor As Color)
        MyBase.New(Parent_Model, NameOfEntity)
        m_Color = DefaultColor
    End Sub

    Friend Overrides ReadOnly Property HasScenarioProperties As Boolean
        Get
            Return False
        End Get
    End Property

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

    Friend MustOverride Function GetActivities() As List(Of ActivityBase)

    ''' <summary>
    ''' Only activities that are Nodes enter the set, each as a pair built from the node alone with
    ''' no weight given; all other activity types are left out of the profile.
    ''' </summary>
    Protected Overrides Function GetWeightedNodes() As WeightedSet(Of Node)
        Dim Result As New WeightedSet(Of Node)
        For Each Activity As ActivityBase In GetActivities()
            If TypeOf Activity Is Node Then Result.Add(New ItemWeightPair(Of Node)(CType(Activity, Node)))
        Next
        Return Result
    End Function

    ''' <summary>
    ''' The base copy runs first, then colour and description; Project's override goes on to find
    ''' the matching group by name in the target model.
    ''' </summary>
    Public Overrides Sub CopySettingsTo(ByVal AnotherEntity As Entity)
        MyBase.CopySettingsTo(AnotherEntity)
        With CType(AnotherEntity, ProjectOrProjectGroup)
            .Color = Color
            .Description = Description
        End With
    End Sub

    ''' <summary>
    ''' The name goes under the subclass's field, "Project" or "ProjectGroup". IndexNumber is the
    ''' entity's position in the model's Projects or ProjectGroups list, or -1 if it is not there.
    ''' The colour is written as HTML text, a name for named colours or a #RRGGBB code for others.
    ''' </summary>
    Protected Overrides Sub WritePropertiesToSqlInsertion(ByVal SharedSqlInsertion As SqlInsertion)
        With SharedSqlInsertion
            .ChangeValue(DatabaseFieldHoldingName(), Name)
            .ChangeValue("Description", Description)
            .ChangeValue("IndexNumber", CollectionOfParentModel.IndexOf(Me))
            .ChangeValue("Color", ColorTranslator.ToHtml(Color))
        End With
    End Sub

    Friend Overrides Sub ReadPropertiesFromRecordSet(ByVal RS As FutureRecordSet, ByVal RunID As String, ByVal DatabaseToRead As FUTUREDatabase)
        ' An empty or null Color field leaves the default colour from the constructor in place;
        ' ColorTranslator.FromHtml reads back what ToHtml wrote.
        Description = RemoveDBNullsFromString(RS.Fields("Description").Value, "")
        Dim ColorName As String = RemoveDBNullsFromString(RS.Fields("Color").Value, "")
        If ColorName <> "" Then Color = ColorTranslator.FromHtml(ColorName)
    End Sub

End Class
