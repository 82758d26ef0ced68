''' <summary>
''' Interfaces for entities that have a diagram map, entities that have a primary diagram pictogram,
''' and entities with reserves, rates and durations probability distributions.
''' </summary>
Public Interface IEntityWithMapGUI
    ReadOnly Property Name() As String
    ReadOnly Property MapModel() As EntityMapGUIModel
    ReadOnly Property ParentModel() As Model
    ReadOnly Property DiagramMapType() As DiagramUtilities.DiagramMapTypes
End Interface

Public Interface IEntityWithPrimaryDiagram
    ReadOnly Property Name() As String
    ReadOnly Property PictogramProps() As PictogramModel
End Interface

Friend Interface IEntityWithProbabilityDistribution

    ''' <summary>
    ''' Each set-up function returns a Boolean, and the matching read-only property exposes the
    ''' resulting RandomVariable.
    ''' </summary>
    Function SetUpReservesDistribution() As Boolean
    Function SetUpRatesDistribution() As Boolean
    Function SetUpDurationsDistribution() As Boolean
    ReadOnly Property ReservesDistribution As RandomVariable
    ReadOnly Property RatesDistribution As RandomVariable
    ReadOnly Property DurationsDistribution As RandomVariable
End Interface
