''' <summary>
''' Presents an inter-tank flow and its settings in one scenario for the table edit form, in GUI
''' units.
''' </summary>
Public Class InterTankFlowPresentationModel
    Inherits ScenarioEntityPresentationModel

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overloads Overrides Sub Initialize(ByVal baseEntityInScenario As EntityInScenario)
        MyBase.Initialize(baseEntityInScenario)
    End Sub

    Private ReadOnly Property MyFlow() As InterTankFlow
        Get
            ' The initialized entity must be an InterTankFlow, or these casts throw on first use.
            Return CType(ModelEntity, InterTankFlow)
        End Get
    End Property

    Private ReadOnly Property MyFlowProperties() As InterTankFlowProperties
        Get
            Return CType(ScenarioEntity, InterTankFlowProperties)
        End Get
    End Property

    Public Property SourceReservoirName As String
        Get
            ' The reservoir names live on the model-wide flow, not on the scenario properties.
            Return MyFlow.SourceReservoirName
        End Get
        Set(ByVal value As String)
            ' An edit here goes through the flow's name setter, which finds the reservoir in the
            ' model. The change therefore affects every scenario, not just the shown one.
            MyFlow.SourceReservoirName = value
        End Set
    End Property

    Public Property EndReservoirName As String
        Get
            Return MyFlow.EndReservoirName
        End Get
        Set(ByVal value As String)
            MyFlow.EndReservoirName = value
        End Set
    End Property

    ''' <summary>
    ''' "From Initial Equilibrium" or "From Prediction Start", as offered by the table's combo box.
    ''' </summary>
    Public Property CalculationStartPoint As String
        Get
            ' Every value other than FromPredictionStart is shown as From Initial Equilibrium.
            If MyFlowProperties.CalculationStartPoint = InterTankFlowProperties.CalculationStartPoints.FromPredictionStart Then
                Return "From Prediction Start"
            Else
                Return "From Initial Equilibrium"
            End If
        End Get
        Set(ByVal value As String)
            ' Any text other than exactly From Prediction Start is stored as
            ' FromInitialEquilibrium.
            If value = "From Prediction Start" Then
                MyFlowProperties.CalculationStartPoint = InterTankFlowProperties.CalculationStartPoints.FromPredictionStart
            Else
                MyFlowProperties.CalculationStartPoint = InterTankFlowProperties.CalculationStartPoints.FromInitialEquilibrium
            End If
        End Set
    End Property

    Public Property HydrostaticPressureDrop As String
        Get
            ' The drop is stored in field units and shown as text in GUI units. The setter parses
            ' the text back to field units.
            Return ConvertFromFieldToGuiUnitsString(MyFlowProperties.HydrostaticPressureDrop, PhysicalQuantityList.ftPressure)
        End Get
        Set(ByVal value As String)
            MyFlowProperties.HydrostaticPressureDrop = ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftPressure)
        End Set
    End Property

    Public Property OilFlowIndex As String
        Get
            ' Oil and water use the liquid productivity-index quantity, and gas uses the gas one.
            Return ConvertFromFieldToGuiUnitsString(MyFlowProperties.OilFlowIndex, PhysicalQuantityList.ftLiquidProdIndex)
        End Get
        Set(ByVal value As String)
            MyFlowProperties.OilFlowIndex = ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftLiquidProdIndex)
        End Set
    End Property

    Public Property GasFlowIndex As String
        Get
            Return ConvertFromFieldToGuiUnitsString(MyFlowProperties.GasFlowIndex, PhysicalQuantityList.ftGasProdIndex)
        End Get
        Set(ByVal value As String)
            MyFlowProperties.GasFlowIndex = ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftGasProdIndex)
        End Set
    End Property

    Public Property WaterFlowIndex As String
        Get
            Return ConvertFromFieldToGuiUnitsString(MyFlowProperties.WaterFlowIndex, PhysicalQuantityList.ftLiquidProdIndex)
        End Get
        Set(ByVal value As String)
            MyFlowProperties.WaterFlowIndex = ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftLiquidProdIndex)
        End Set
    End Property

End Class
