Partial Public Class MapLabel

    ''' <summary>
    ''' The container of the same map with the given name. An empty name, or a label with no parent
    ''' entity yet, gives Nothing. Containers are read in order of nesting level, so an enclosing
    ''' container is already present when its members are read.
    ''' </summary>
    Protected Function GetParentContainerFromName(ContainerName As String, RaiseExceptionIfNothing As Boolean) As MapContainerLabel
        If String.IsNullOrWhiteSpace(ContainerName) OrElse Me.parentEntity Is Nothing Then Return Nothing
        Return Me.parentEntity.MapModel.MapContainerFoundFromName(ContainerName, RaiseExceptionIfNothing)
    End Function

End Class
