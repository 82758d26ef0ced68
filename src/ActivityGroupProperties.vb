''' <summary>
''' Holds an activity group's settings within one scenario and derives group-wide values from the
''' scenario properties of its member activities. GetPropertiesOfMyActivitiesInMyScenario gathers
''' those member properties, and both ImpactStartDate and CopySettingsTo iterate over that list.
''' Copying pushes each member's group-related settings either to the same activities in another
''' scenario or, for a different group, to activities with the same name.
''' </summary>
Public Class ActivityGroupProperties
    Inherits ActivityBaseProperties
    Public Sub New()
        MyBase.New()
        ' Both constructors set the same two flags; keep them matching if another constructor is
        ' added.
        m_UsesAutomaticSchema = True
        UsesAutomaticCopyTo = True
    End Sub
    Friend Sub New(Parent_Scenario As Scenario, ParentMsEntity As EntityInModel)
        MyBase.New(Parent_Scenario, ParentMsEntity)
        m_UsesAutomaticSchema = True
        UsesAutomaticCopyTo = True
    End Sub
    Friend Overrides Function DatabaseTableName() As String
        Return "ActivityGroupProperties"
    End Function
    Friend Overrides Function DatabaseFieldHoldingName() As String
        Return "Name"
    End Function

    Public Overrides ReadOnly Property ImpactStartDate() As Date
        Get
            ' Starts at Date.MaxValue and keeps the minimum, so members starting on day 10 and day
            ' 5 give day 5; a group with no activities returns Date.MaxValue.
            Dim FoundImpactStartDate As Date = Date.MaxValue
            For Each Activity In Me.GetPropertiesOfMyActivitiesInMyScenario()
                If Activity.ImpactStartDate < FoundImpactStartDate Then FoundImpactStartDate = Activity.ImpactStartDate
            Next
            Return (FoundImpactStartDate)
        End Get
    End Property


    Public ReadOnly Property ActivityGroup() As ActivityGroup
        Get
            Return MyBase.ModelEntity
        End Get
    End Property

    Public Overrides Sub CopySettingsTo(ByVal AnotherEntity As Entity)
        MyBase.CopySettingsTo(AnotherEntity)

        Dim TargetActivityProperty As ActivityGroupProperties = AnotherEntity
        Dim TargetActivityGroup As ActivityGroup = TargetActivityProperty.ActivityGroup
        Dim TargetScenario As Scenario = TargetActivityProperty.ParentScenario

        ' The same group means the target is this group in another scenario, so each member is
        ' paired with its own properties in the target scenario.
        If TargetActivityGroup Is Me.ActivityGroup Then
            For Each ActivityPropertiesToBeCopied In GetPropertiesOfMyActivitiesInMyScenario()
                Dim ActivityPropertiesWhereCopied = ActivityPropertiesToBeCopied.Activity(TargetScenario)
                ActivityPropertiesToBeCopied.CopyActivityGroupRelatedSettingsTo(ActivityPropertiesWhereCopied)
            Next
        Else
            For Each ActivityPropertiesToBeCopied In Me.GetPropertiesOfMyActivitiesInMyScenario()
                Dim ActivityNameSought = ActivityPropertiesToBeCopied.Activity.Name
                Dim TargetActivity As Activity = Nothing
                ' Otherwise members are matched by name to the target group's activities, and the
                ' first match wins; names with no match and targets not in Working approval status
                ' are skipped.
                For Each PossibleActivity In TargetActivityGroup.Activities
                    If PossibleActivity.Name = ActivityNameSought Then TargetActivity = PossibleActivity : Exit For
                Next
                If TargetActivity IsNot Nothing Then
                    If TargetActivity.ApprovalStatus = EntityInModel.ApprovalStates.Working Then
                        Dim ActivityPropertiesWhereCopied = TargetActivity(TargetScenario)
                        ActivityPropertiesToBeCopied.CopyActivityGroupRelatedSettingsTo(ActivityPropertiesWhereCopied)
                    End If
                End If
            Next
        End If

    End Sub

    Public Function GetPropertiesOfMyActivitiesInMyScenario() As List(Of ActivityProperties)
        Dim FoundProperties As New List(Of ActivityProperties)
        For Each ActivityInActivityGroup As Activity In Me.ActivityGroup.Activities
            ' Indexing an activity by a scenario yields its properties there; the list is rebuilt
            ' on each call in the order of ActivityGroup.Activities.
            Dim OwnActivityPropertyToAdd As ActivityProperties = ActivityInActivityGroup(Me.ParentScenario)
            FoundProperties.Add(OwnActivityPropertyToAdd)
        Next
        Return FoundProperties
    End Function

    Public Overrides ReadOnly Property IsAssignableToWorkSequence As Boolean
        Get
            ' Assignable only while the group is in Working status and not already attached to
            ' implementation work.
            If Not Me.ActivityGroup.ApprovalStatus = EntityInModel.ApprovalStates.Working OrElse Me.ImplementationWork IsNot Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

End Class
