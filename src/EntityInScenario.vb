''' <summary>
''' Base class for an entity's per-scenario counterpart, tied to one Scenario and to one model-level
''' EntityInModel. The two-argument constructor adds the new instance to that model entity's
''' ScenarioEntities. Name, table name and name field all come from the model entity, so scenario
''' copies share its table and name. Delete drops both links, and afterwards ParentModel, Name and
''' the database lookups can no longer be used.
''' </summary>
Public MustInherit Class EntityInScenario
    Inherits Entity
    Private WithEvents m_MsEntity As EntityInModel
    Private m_ParentScenario As Scenario

#Region " Constructors / Destructors "
    Friend Sub New(ByVal Parent_Scenario As Scenario, ByVal ParentMsEntity As EntityInModel)
        m_ParentScenario = Parent_Scenario
        m_MsEntity = ParentMsEntity
        m_MsEntity.ScenarioEntities.Add(Me)
    End Sub

    Public Sub New()
    End Sub

    Friend Overridable Sub Delete()
        m_MsEntity = Nothing
        m_ParentScenario = Nothing
        m_IsDeleted = True
    End Sub
#End Region

    Friend Overridable Sub New_SetupProperties()

    End Sub

    Public ReadOnly Property ParentScenario() As Scenario
        Get
            Return m_ParentScenario
        End Get
    End Property

    Public Overrides ReadOnly Property ParentModel() As Model
        Get
            Return ParentScenario.ParentModel
        End Get
    End Property

    Public ReadOnly Property ModelEntity() As EntityInModel
        Get
            Return m_MsEntity
        End Get
    End Property

    ''' <summary>
    ''' Finds this entity's counterpart in OtherScenario. Within the same model the model entity is
    ''' reused; otherwise it is looked up in the other model by the model entity's name and type.
    ''' </summary>
    Default Friend Overloads ReadOnly Property EntityInOtherScenario(ByVal OtherScenario As Scenario) As EntityInScenario
        Get
            Dim EntityInOtherModel As EntityInModel
            If OtherScenario.ParentModel Is Me.ParentModel Then
                EntityInOtherModel = ModelEntity
            Else
                EntityInOtherModel = OtherScenario.ParentModel.EntityFoundFromNameAndType(Me.ModelEntity.Name, Me.ModelEntity.GetType, True)
            End If
            Return EntityInOtherModel.EntityInSpecifiedScenario(OtherScenario)
        End Get
    End Property

    Friend Overrides Function DatabaseFieldHoldingName() As String
        Return Me.ModelEntity.DatabaseFieldHoldingName
    End Function

    Friend Overrides Function DatabaseTableName() As String
        Return Me.ModelEntity.DatabaseTableName
    End Function

    ''' <summary>
    ''' Assigning Name has no effect here; reads always come from ModelEntity.
    ''' </summary>
    Public Overrides Property Name() As String
        Get
            Return ModelEntity.Name
        End Get
        Set(ByVal value As String)
            'Has to be treated separately
        End Set
    End Property

    Friend Overrides Sub ReadPropertiesFromRecordSet(ByVal RS As FUTURE.FutureRecordSet)
        ReadPropertiesFromRecordSet(RS, ParentScenario(False).ID, ParentScenario.Database)
    End Sub

    ''' <summary>
    ''' Empty hook run when the model entity raises UserActionCompleted. Subclasses can override it
    ''' to react.
    ''' </summary>
    Protected Overridable Sub m_MsEntity_GuiNeedsUpdating(sender As Object, e As FutureEventArgs) Handles m_MsEntity.UserActionCompleted

    End Sub
End Class
