''' <summary>
''' Per-scenario settings of an InterTankFlow: where the calculation starts, the hydrostatic
''' pressure drop from source to end and a flow index per fluid (volume per day per unit of
''' pressure difference).
''' </summary>
Public Class InterTankFlowProperties : Inherits EntityInScenario

    Public Enum CalculationStartPoints
        FromInitialEquilibrium
        FromPredictionStart
    End Enum

    Public Sub New()
        m_UsesAutomaticSchema = True
        UsesAutomaticCopyTo = True
    End Sub

    Friend Sub New(ByVal Parent_Scenario As Scenario, ByVal ParentMsEntity As EntityInModel)
        MyBase.New(Parent_Scenario, ParentMsEntity)
        m_UsesAutomaticSchema = True
        UsesAutomaticCopyTo = True
    End Sub

    Public ReadOnly Property InterTankFlow() As InterTankFlow
        Get
            Return CType(ModelEntity, InterTankFlow)
        End Get
    End Property

    Friend Overrides Function DatabaseTableName() As String
        Return "InterTankFlowProperties"
    End Function

    Friend Overrides Function DatabaseFieldHoldingName() As String
        Return "Name"
    End Function

    Public Property CalculationStartPoint As CalculationStartPoints = CalculationStartPoints.FromInitialEquilibrium
    Public Property HydrostaticPressureDrop As Double = 0
    Public Property OilFlowIndex As Double = 0
    Public Property GasFlowIndex As Double = 0
    Public Property WaterFlowIndex As Double = 0

End Class
