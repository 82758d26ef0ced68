''' <summary>
''' Helpers shared by every entity drawn on a map.
''' </summary>
Friend Module IEntityWithGUIExtensions

    ''' <summary>
    ''' The name of the container the entity lies in on its map; empty when it lies in none.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function ParentContainerName(Entity As IEntityWithGUI) As String
        If Entity.ParentContainer Is Nothing Then Return String.Empty
        Return Entity.ParentContainer.Name
    End Function

End Module
