Public Class CurbPresentationModel
    Inherits ModificationPresentationModel

    Public Sub New()
    End Sub

End Class
