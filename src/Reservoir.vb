Public Class Reservoir
    Inherits EntityInModelWithForecastProfile

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Parent_Model As Model, ByVal NameOfReservoir As String)
        MyBase.New(Parent_Model, NameOfReservoir)
    End Sub

End Class
