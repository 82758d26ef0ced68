Public Class CurbProperties
    Inherits ModificationProperties

    Public Sub New()
    End Sub

    Friend Sub New(ByVal Parent_Scenario As Scenario, ByVal ParentMsEntity As EntityInModel)
        MyBase.New(Parent_Scenario, ParentMsEntity)
    End Sub

End Class
