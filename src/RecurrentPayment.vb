Public Class RecurrentPayment
    Inherits EntityInModel

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal Parent_Model As Model, ByVal NameOfPayment As String)
        MyBase.New(Parent_Model, NameOfPayment)
    End Sub

End Class
