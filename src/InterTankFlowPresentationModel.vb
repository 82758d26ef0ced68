Public Class InterTankFlowPresentationModel
    Inherits ScenarioEntityPresentationModel

    Public Sub New()
    End Sub

End Class
