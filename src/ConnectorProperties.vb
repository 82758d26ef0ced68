''' <summary>
''' Holds a connector's per-scenario settings: whether it supplies power and whether it supplies
''' injection fluid, both on by default. It also builds tooltip text for the nodes at each end.
''' Changing either flag notifies whichever end nodes are set, so views bound to them can refresh.
''' ConnectorPresentationModel wraps a connector and its scenario properties for the user interface.
''' It passes node names through the connector's own setters and the flags through
''' ConnectorProperties, and derives the injection fluid label from the end node's network.
''' </summary>
Public Class ConnectorProperties : Inherits EntityInScenario
    Public Sub New()
        m_UsesAutomaticSchema = True
        UsesAutomaticCopyTo = True
    End Sub

    Friend Sub New(ByVal Parent_Scenario As Scenario, ByVal ParentMsEntity As EntityInModel)
        MyBase.New(Parent_Scenario, ParentMsEntity)
        m_UsesAutomaticSchema = True
        UsesAutomaticCopyTo = True
    End Sub
    Public ReadOnly Property Connector() As Connector
        Get
            Return CType(ModelEntity, Connector)
        End Get
    End Property
    ''' <summary>
    ''' The table name used when this entity is stored in the database.
    ''' </summary>
    Friend Overrides Function DatabaseTableName() As String
        Return "ConnectorProperties"
    End Function
    ''' <summary>
    ''' The database field that holds this entity's name.
    ''' </summary>
    Friend Overrides Function DatabaseFieldHoldingName() As String
        Return "Name"
    End Function

    Friend ReadOnly Property ParentConnector() As Connector
        Get
            Return CType(ModelEntity, Connector)
        End Get
    End Property

    Public Property IsPowerSupply As Boolean
        Set(value As Boolean)
            m_IsPowerSupply = value
            ' The null-conditional calls let the flag change while either end of the connector is
            ' unset.
            Connector.SourceNode?.NotifyPropertyChanged("ConnectorIsPowerSupply")
            Connector.EndNode?.NotifyPropertyChanged("ConnectorIsPowerSupply")
        End Set
        Get
            Return m_IsPowerSupply
        End Get
    End Property
    ''' <summary>
    ''' Defaults to true, so a new connector supplies power until the flag is switched off.
    ''' </summary>
    Private m_IsPowerSupply As Boolean = True

    Public Property IsInjectionSupply As Boolean
        Set(value As Boolean)
            m_IsInjectionSupply = value
            Connector.SourceNode?.NotifyPropertyChanged("ConnectorIsInjectionSupply")
            Connector.EndNode?.NotifyPropertyChanged("ConnectorIsInjectionSupply")
        End Set
        Get
            Return m_IsInjectionSupply
        End Get
    End Property
    Private m_IsInjectionSupply As Boolean = True

    ''' <summary>
    ''' Describes what the connector supplies; with both flags off the result is an empty string.
    ''' </summary>
    Private Function GetSupplyDescriptionForToolTip() As String
        If IsPowerSupply Then
            If IsInjectionSupply Then
                Return "power and injection fluid"
            Else
                Return "power"
            End If
        Else
            If IsInjectionSupply Then
                Return "injection fluid"
            Else
                Return ""
            End If
        End If
    End Function
    Public ReadOnly Property ToolTipForGUISourceNode As String
        Get
            ' Placeholder {2} is this entity's Name, {0} is the supply description and {1} is the
            ' end node name, for example "C1: Supplies power to N2".
            Return String.Format("{2}: Supplies {0} to {1}", GetSupplyDescriptionForToolTip(), Connector.EndNodeName, Name)
        End Get
    End Property
    Public ReadOnly Property ToolTipForGUIEndNode As String
        Get
            ' This uses the same layout seen from the end node, for example "C1: Supplied power
            ' from N1".
            Return String.Format("{2}: Supplied {0} from {1}", GetSupplyDescriptionForToolTip(), Connector.SourceNodeName, Name)
        End Get
    End Property

End Class

Public Class ConnectorPresentationModel : Inherits ScenarioEntityPresentationModel
    Public Sub New()
        MyBase.New()
    End Sub
    Public Overloads Overrides Sub Initialize(baseEntityInScenario As EntityInScenario)
        MyBase.Initialize(baseEntityInScenario)
    End Sub
    Private ReadOnly Property MyConnector() As Connector
        Get
            Return CType(ModelEntity, Connector)
        End Get
    End Property

    Private ReadOnly Property MyConnectorProperties() As ConnectorProperties
        Get
            Return CType(ScenarioEntity, ConnectorProperties)
        End Get
    End Property

    Public Property SourceNodeName As String
        Get
            Return MyConnector.SourceNodeName
        End Get
        Set(value As String)
            ' Setting the name goes through the connector's setter, so the node lookup and the
            ' network-type check apply.
            MyConnector.SourceNodeName = value
        End Set
    End Property
    Public Property EndNodeName As String
        Get
            Return MyConnector.EndNodeName
        End Get
        Set(value As String)
            MyConnector.EndNodeName = value
        End Set
    End Property

    Public Property IsPowerSupply As Boolean
        Get
            Return MyConnectorProperties.IsPowerSupply
        End Get
        Set(value As Boolean)
            ' Setting the flag goes through ConnectorProperties, so the end nodes receive their
            ' change notification.
            MyConnectorProperties.IsPowerSupply = value
        End Set
    End Property
    Public Property IsInjectionSupply As Boolean
        Get
            Return MyConnectorProperties.IsInjectionSupply
        End Get
        Set(value As Boolean)
            MyConnectorProperties.IsInjectionSupply = value
        End Set
    End Property
    Public ReadOnly Property InjectionFluidType As String
        Get
            If MyConnectorProperties.IsInjectionSupply Then
                ' Only a water injection end network reads as Water, and any other network type
                ' reads as Gas; the end node must be set whenever injection supply is on.
                If MyConnector.EndNode.ParentNetwork.NetworkType = Network.NetworkTypeList.ftWaterInjection Then
                    Return "Water"
                Else
                    Return "Gas"
                End If
            Else
                Return ""
            End If
        End Get
    End Property

End Class
