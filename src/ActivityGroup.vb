''' <summary>
''' A group of activities sharing one project. Membership is kept by the Activity.ActivityGroup
''' setter.
''' </summary>
<Serializable()> Public Class ActivityGroup
    Inherits ActivityBase

    Public Sub New()
        MyBase.New
        Me.m_UsesAutomaticSchema = True
    End Sub

    Sub New(ByVal ParentModel As Model, ByVal NameOfActivityGroup As String)
        MyBase.new(ParentModel, NameOfActivityGroup)
        Me.m_UsesAutomaticSchema = True
    End Sub

    Friend Overrides ReadOnly Property CollectionOfParentModel As IList
        Get
            Return Me.ParentModel.ActivityGroups
        End Get
    End Property

    Protected Overrides Sub Delete_EntitySpecific()

        If Not Me.IsDeleted Then
            'This method deals with a significant complication. When deleting the activity group from the ActivityGroups collection of
            'its parent project object, it uses an index function to retrieve that activity group from the list. This throws an exception if a
            'group with that name cannot be found. This happens because group names need not be unique. As a result, there can be problems 
            'locating the actual object.
            For Each ActProps In Me.Activities.ToArray
                ' Each member detaches through its own setter, which removes it from the list.
                ' ToArray is needed because a List changed during For Each throws.
                ActProps.ActivityGroup = Nothing
            Next

            ' After deletion, Activities returns Nothing.
            m_Activities = Nothing
        End If

    End Sub

    Private m_Activities As New List(Of Activity)

    Public ReadOnly Property Activities As List(Of Activity)
        Get
            Return m_Activities
        End Get
    End Property

#Region "Cloning"


    Friend Overrides Function AddNewScenarioEntity(ParentScenario As Scenario) As EntityInScenario
        Return New ActivityGroupProperties(ParentScenario, Me)
    End Function

#End Region

End Class
