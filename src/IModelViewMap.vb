Imports MindFusion.Diagramming

''' <summary>
''' A class that can handle a diagram map model
''' </summary>
Friend Interface IModelViewMap
    ''' <summary>
    ''' Typed as IEntityWithMapGUI, unlike the IEntityWithGUI used by IEntityGUI.
    ''' </summary>
    ReadOnly Property EntityRepresented() As IEntityWithMapGUI
    ReadOnly Property MapGUI() As EntityMapGUI

End Interface
