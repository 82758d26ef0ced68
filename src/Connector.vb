''' <summary>
''' Links a node in a production network to a node in another network so that the source can supply
''' power or injection fluid to the end. The SourceNode and EndNode setters check the network type
''' and keep each node's Connectors list in step. SetInitialNodes picks default ends from the
''' model's networks. SetupVariables creates Variable objects according to the ConnectorProperties
''' held as scenario entity 0. UpdateCumulatives_EntitySpecificPortion adds each variable's current
''' value times the step length to the results profile, so nothing is added for a variable
''' SetupVariables has not created.
''' </summary>
Public Class Connector : Inherits EntityInModelWithForecastProfile
    Private m_SourceNode As Node
    Private m_EndNode As Node

    Friend InjectionSupplyVariable As Variable
    Friend PowerSupplyVariable As Variable

    Friend FlowInCurrentStep As New DoubleFluidSet


    Friend ReadOnly Property ForecastProperties As ConnectorProperties
        Get
            ' Scenario entity 0 is read as ConnectorProperties, which is the type
            ' AddNewScenarioEntity creates for this class.
            Return CType(ScenarioEntities(0), ConnectorProperties)
        End Get
    End Property

    Friend Sub SetupVariables()
        ' Both variables are cleared first, so a connector that no longer qualifies ends with
        ' none, and the cumulative update skips any that are Nothing.
        PowerSupplyVariable = Nothing
        InjectionSupplyVariable = Nothing
        ' Both nodes must be set here; a variable is made only when both nodes are producible and
        ' the matching flag is on.
        If SourceNode.IsProducible And EndNode.IsProducible Then
            If ForecastProperties.IsPowerSupply Then
                ' A connector named C1 gets a variable named C1_PowerSupply; Tag lets the variable
                ' be traced back to this connector.
                PowerSupplyVariable = New Variable(Name & "_PowerSupply")
                PowerSupplyVariable.Tag = Me
            End If
            If ForecastProperties.IsInjectionSupply Then
                InjectionSupplyVariable = New Variable(Name & "_InjectionSupply")
                InjectionSupplyVariable.Tag = Me
            End If
        End If
    End Sub

    ''' <summary>
    ''' Empty: no material balance pressure is computed for a connector during history steps.
    ''' </summary>
    Friend Sub CalculateMaterialBalancePressureDuringHistory(ByVal HistoryStepIndex As Integer)
        'histories are not used.
    End Sub
    Public Sub New()
        MyBase.New()
        m_UsesAutomaticSchema = True
        UsesAutomaticCopyTo = True
    End Sub
    Public Sub New(ByVal ParentModel As Model, ByVal NameOfFlow As String)
        MyBase.New(ParentModel, NameOfFlow)
        m_UsesAutomaticSchema = True
        UsesAutomaticCopyTo = True
    End Sub

    Friend Overrides ReadOnly Property UsesSumOfWellsForProfiles() As Boolean
        Get
            Return False
        End Get
    End Property

    Friend Sub SetInitialNodes(Optional ByVal preferredNode As Node = Nothing)
        Dim ProductionNetwork As Network
        Dim InjectionNetwork As Network
        ' Every network that is not a production network counts as injection here, and when
        ' several networks of one kind exist, the last one in the list is used.
        For Each Network As Network In ParentModel.Networks
            If Network.NetworkType = FUTURE.Network.NetworkTypeList.ftProduction Then
                ProductionNetwork = Network
            Else
                InjectionNetwork = Network
            End If
        Next
        ' Both kinds of network are required before any node is assigned, so the throw leaves the
        ' current nodes unchanged.
        If ProductionNetwork Is Nothing Or InjectionNetwork Is Nothing Then
            Throw New ApplicationException("Do not have a Production and an Injection Network to use as initial set-up for a Connector. ")
        Else
            SourceNode = ProductionNetwork.HeadNode
            EndNode = InjectionNetwork.HeadNode
            ' A preferred node replaces only the end it belongs to; for example, a node from a
            ' production network becomes the source while the end stays at the injection head
            ' node.
            If preferredNode IsNot Nothing Then
                If preferredNode.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                    SourceNode = preferredNode
                Else
                    EndNode = preferredNode
                End If
            End If
        End If
    End Sub

    Protected Overrides Sub Delete_EntitySpecific()
        MyBase.Delete_EntitySpecific()
        ' Going through the setters removes this connector from both nodes' Connectors lists.
        SourceNode = Nothing
        EndNode = Nothing
    End Sub

    Public Property SourceNode() As Node
        Get
            Return m_SourceNode
        End Get
        Set(ByVal Node As Node)
            If Node IsNot m_SourceNode Then
                ' The check runs before any list is touched, so a rejected node leaves the
                ' connector and both nodes as they were.
                If Node IsNot Nothing AndAlso Node.ParentNetwork.NetworkType <> Network.NetworkTypeList.ftProduction Then
                    Throw New ApplicationException(Node.Name & " - a Source Node must be in a Production Network. ")
                End If
                'remove the old site
                If m_SourceNode IsNot Nothing Then
                    m_SourceNode.Connectors.Remove(Me)
                    m_SourceNode.NotifyPropertyChanged("Connectors")
                End If

                'assign the new
                If Node IsNot Nothing Then
                    Node.Connectors.Add(Me)
                End If

                m_SourceNode = Node
                NotifyPropertyChanged("SourceNode")
                ' The old node is notified whenever it is removed, but the new node is notified
                ' only once both ends are set.
                If Node IsNot Nothing Then
                    If EndNode IsNot Nothing Then
                        Node.NotifyPropertyChanged("Connectors")
                    End If
                End If
            End If
        End Set
    End Property
    Public Property SourceNodeName() As String
        Get
            If m_SourceNode IsNot Nothing Then
                Return m_SourceNode.Name
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            ' Setting the name goes through the SourceNode setter, so the same network-type check
            ' and list updates apply.
            SourceNode = ParentModel.NodeFoundFromName(Value, True, False)
        End Set
    End Property

    Public Property EndNode() As Node
        Get
            Return m_EndNode
        End Get
        Set(ByVal Node As Node)
            If Node IsNot m_EndNode Then
                ' Only production networks are rejected, so any other network type is accepted for
                ' the end node.
                If Node IsNot Nothing AndAlso Node.ParentNetwork.NetworkType = Network.NetworkTypeList.ftProduction Then
                    Throw New ApplicationException(Node.Name & " - an End Node must be in an injection Network. ")
                End If
                'remove the old node
                If m_EndNode IsNot Nothing Then
                    m_EndNode.Connectors.Remove(Me)
                    m_EndNode.NotifyPropertyChanged("Connectors")
                End If

                'assign the new
                If Node IsNot Nothing Then
                    Node.Connectors.Add(Me)
                End If

                m_EndNode = Node
                NotifyPropertyChanged("EndNode")
                If Node IsNot Nothing Then
                    If SourceNode IsNot Nothing Then
                        Node.NotifyPropertyChanged("Connectors")
                    End If
                End If
            End If
        End Set
    End Property
    Public Property EndNodeName() As String
        Get
            If m_EndNode IsNot Nothing Then
                Return m_EndNode.Name
            Else
                Return ""
            End If

        End Get
        Set(ByVal Value As String)
            EndNode = ParentModel.NodeFoundFromName(Value, True, False)
        End Set
    End Property

    Public Sub SwopSourceAndEndNodes()
        Dim temp As Node = EndNode
        EndNode = SourceNode
        SourceNode = temp
    End Sub

    Friend Overrides Function AddNewScenarioEntity(ByVal ParentScenario As Scenario) As EntityInScenario
        Return New ConnectorProperties(ParentScenario, Me)
    End Function

    Friend Overrides ReadOnly Property CollectionOfParentModel() As System.Collections.IList
        Get
            Return ParentModel.Connectors
        End Get
    End Property
    Protected Overrides Sub UpdateCumulatives_EntitySpecificPortion(ByVal TimeIndex As Integer)
        With ResultsProfile
            Dim DeltaTInDays As Double
            ' TimeIndex must be at least 1; for example, steps 30 days apart with a current value
            ' of 10 add 300 to that step's cumulative.
            DeltaTInDays = (.Dates(TimeIndex) - .Dates(TimeIndex - 1)).TotalDays
            If PowerSupplyVariable IsNot Nothing Then
                .PowerSupplied.Cumulative(TimeIndex) += PowerSupplyVariable.CurrentValueInOriginalForm * DeltaTInDays
            End If
            If InjectionSupplyVariable IsNot Nothing Then
                ' Only a gas injection end network is booked as gas; every other network type is
                ' booked as injection water.
                If EndNode.ParentNetwork.NetworkType = Network.NetworkTypeList.ftGasInjection Then
                    .InjectionGas.Cumulative(TimeIndex) += InjectionSupplyVariable.CurrentValueInOriginalForm * DeltaTInDays
                Else
                    .InjectionWater.Cumulative(TimeIndex) += InjectionSupplyVariable.CurrentValueInOriginalForm * DeltaTInDays
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' With no wells, the returned set holds no nodes.
    ''' </summary>
    Protected Overrides Function GetWeightedNodes() As WeightedSet(Of Node)
        'a connector has no wells.
        Return New WeightedSet(Of Node)
    End Function
End Class
