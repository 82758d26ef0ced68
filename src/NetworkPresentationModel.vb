''' <summary>
''' Adapts a network and its per-scenario properties for the GUI, turning model values into display
''' strings and booleans and writing edits back into the model. The network type, boundary pressure
''' and line style are exposed as GUI-facing properties. All three line-display properties read and
''' write one shared flag on the network's map model, so setting any one of them changes what the
''' other two report.
''' </summary>
Public Class NetworkPresentationModel
    Inherits ScenarioEntityPresentationModel

#Region "Property_Classes.ScenarioEntityPresentationModel overriding methods"

    Public Overrides Sub Initialize(baseEntityInScenario As EntityInScenario)
        MyBase.Initialize(baseEntityInScenario)
    End Sub

#End Region

#Region "The underlying Model, ScenarioEntity, ModelEntity, Scenario and so on"

    ''' <summary>
    ''' Casts the base class's model entity, throwing InvalidCastException if the presented entity
    ''' is not a Network.
    ''' </summary>
    Private ReadOnly Property MyNetwork As Network
        Get
            Return DirectCast(ModelEntity, Network)
        End Get
    End Property

    ''' <summary>
    ''' Casts the scenario entity, which holds scenario-specific values such as the boundary
    ''' pressure, rather than the shared network model.
    ''' </summary>
    Private ReadOnly Property MyNetworkProperties As NetworkProperties
        Get
            Return DirectCast(ScenarioEntity, NetworkProperties)
        End Get
    End Property

#End Region

#Region "Network Properties"

    Public Property NetworkType As String
        Get
            Select Case MyNetwork.NetworkType
                Case Network.NetworkTypeList.ftProduction : Return "Production"
                Case Network.NetworkTypeList.ftWaterInjection : Return "Water Injection"
                Case Network.NetworkTypeList.ftGasInjection : Return "Gas Injection"
                ' Any other enum value is shown as an empty string.
                Case Else : Return ""
            End Select
        End Get
        Set(value As String)
            ' Only the three exact labels the getter produces are accepted; any other text leaves
            ' the network type unchanged.
            Select Case value
                Case "Production" : MyNetwork.NetworkType = Network.NetworkTypeList.ftProduction
                Case "Water Injection" : MyNetwork.NetworkType = Network.NetworkTypeList.ftWaterInjection
                Case "Gas Injection" : MyNetwork.NetworkType = Network.NetworkTypeList.ftGasInjection
            End Select
        End Set
    End Property

    Public Property BoundaryPressure As String
        Get
            ' The value is stored in field units and converted to a GUI unit string on each read;
            ' the setter converts back, and NetworkProperties then applies its lower bound to the
            ' result.
            Return ConvertFromFieldToGuiUnitsString(MyNetworkProperties.BoundaryPressure, PhysicalQuantityList.ftPressure, 1, 1)
        End Get
        Set(value As String)
            MyNetworkProperties.BoundaryPressure = ConvertFromGuiStringToFieldUnits(value, PhysicalQuantityList.ftPressure, 1, 1)
        End Set
    End Property

    Public Property LineDisplayIsStraight As Boolean
        Get
            Return MyNetwork.MapModel.MapUsesStraightLines
        End Get
        Set(value As Boolean)
            MyNetwork.MapModel.MapUsesStraightLines = value
        End Set
    End Property

    ''' <summary>
    ''' This is the inverse of LineDisplayIsStraight over the same flag, so setting True here makes
    ''' the map use squared lines.
    ''' </summary>
    Public Property LineDisplayIsSquared As Boolean
        Get
            Return Not MyNetwork.MapModel.MapUsesStraightLines
        End Get
        Set(value As Boolean)
            MyNetwork.MapModel.MapUsesStraightLines = Not value
        End Set
    End Property

    Public Property LineDisplayOption As String
        Get
            If MyNetwork.MapModel.MapUsesStraightLines Then Return "Straight"
            Return "Squared"
        End Get
        Set(value As String)
            ' Only the exact labels "Straight" and "Squared" change the flag; anything else leaves
            ' it as it was.
            Select Case value
                Case "Straight" : MyNetwork.MapModel.MapUsesStraightLines = True
                Case "Squared" : MyNetwork.MapModel.MapUsesStraightLines = False
            End Select
        End Set
    End Property

#End Region


End Class
