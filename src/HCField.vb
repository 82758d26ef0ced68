Public Class HCField
    Inherits EntityInModelWithForecastProfile

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Parent_Model As Model, ByVal NameOfField As String)
        MyBase.New(Parent_Model, NameOfField)
    End Sub

End Class
