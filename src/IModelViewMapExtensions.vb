''' <summary>
''' Extension that returns the model behind a view map's represented entity, or Nothing when the map
''' or its entity is missing.
''' </summary>
Friend Module IModelViewMapExtensions
    <System.Runtime.CompilerServices.Extension>
    Public Function ParentModel(xModelViewMap As IModelViewMap) As Model
        If xModelViewMap Is Nothing OrElse xModelViewMap.EntityRepresented Is Nothing Then
            Return Nothing
        Else
            Return xModelViewMap.EntityRepresented.ParentModel
        End If
    End Function
End Module
