' Two interfaces pair a diagram element with the entity it draws. IEntityGUI is set up through
' Initialize with an entity and a diagram page, refreshes its properties from that entity, and
' checks AllowDelete before deletion. IEntityWithGUI exposes the entity's name, texts, position
' and rotation, and takes back bounds and container changes made in the GUI.
Imports MindFusion.Diagramming

''' <summary>
''' A GUI interface that represents another entity
''' </summary>
Friend Interface IEntityGUI

    Sub Initialize(EntityToRepresent As IEntityWithGUI, ParentDiagram As MindFusion.Diagramming.DiagramPage)

    ReadOnly Property EntityRepresented As IEntityWithGUI
    ReadOnly Property DetailsTextForGUI() As String
    Sub RefreshPropertiesFromEntity()

    Function AllowDelete(ByRef returnMessage As String) As Boolean
    Sub Delete()
End Interface
Public Interface IEntityWithGUI

    ReadOnly Property Name() As String
    ReadOnly Property ParentContainer() As MapContainerLabel
    ReadOnly Property ToolTipForGUI() As String
    ReadOnly Property DetailsTextForGUI() As String
    Property RotationAngle As Single
    ReadOnly Property LeftCoordinate As Single
    ReadOnly Property TopCoordinate As Single
    ''' <summary>
    ''' The entity whose map shows this one.
    ''' </summary>
    ReadOnly Property parentEntity As IEntityWithMapGUI

    Sub updateBoundsFromGUI(newBounds As RectangleF, newAngleDegree As Single)
    Sub updateContainerFromGUI(newContainer As MapContainerLabel)
End Interface
