Public Class InterTankFlow
    Inherits EntityInModel

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Parent_Model As Model, ByVal NameOfFlow As String)
        MyBase.New(Parent_Model, NameOfFlow)
    End Sub

End Class
