''' <summary>
''' Presentation wrapper for an activity group that adds nothing beyond its base: Initialize defers
''' upward, and private accessors recast the wrapped entities as ActivityGroup and
''' ActivityGroupProperties.
''' </summary>
Public Class ActivityGroupPresentationModel
    Inherits ActivityBasePresentationModel


    Public Sub New()
        MyBase.New
    End Sub

    Public Overrides Sub Initialize(BaseEntityInScenario As EntityInScenario)
        MyBase.Initialize(BaseEntityInScenario)
    End Sub

    Private ReadOnly Property MyActivityGroup() As ActivityGroup
        Get
            Return Me.ModelEntity
        End Get
    End Property
    Private ReadOnly Property MyActivityGroupProperties() As ActivityGroupProperties
        Get
            Return Me.ScenarioEntity
        End Get
    End Property


End Class
