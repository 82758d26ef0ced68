''' <summary>
''' Wraps one activity-like entity for the GUI, exposing its scenario-specific properties and its
''' model-level fields as bindable properties. Initialize hands the entity to the base class.
''' MyActivityBase and MyActivityBaseProperties then reinterpret the base's ModelEntity and
''' ScenarioEntity as the activity types. Most setters silently drop writes once the scenario
''' properties carry an ImplementationWork, which is the same condition IsPartOfWorkSequence
''' reports.
''' </summary>
Public MustInherit Class ActivityBasePresentationModel
    Inherits ScenarioEntityPresentationModel

    Protected Sub New()
        MyBase.New
    End Sub

    Public Overrides Sub Initialize(BaseEntityInScenario As EntityInScenario)
        MyBase.Initialize(BaseEntityInScenario)
    End Sub

    ''' <summary>
    ''' Implicit conversion of ModelEntity, so the wrapped entity must be an ActivityBase or the
    ''' conversion throws at runtime; MyActivityBaseProperties has the same requirement for
    ''' ScenarioEntity.
    ''' </summary>
    Private ReadOnly Property MyActivityBase() As ActivityBase
        Get
            Return Me.ModelEntity
        End Get
    End Property
    Private ReadOnly Property MyActivityBaseProperties() As ActivityBaseProperties
        Get
            Return Me.ScenarioEntity
        End Get
    End Property

#Region "Properties exposed to the gui"

    Public Property ImplementationDate() As Date
        Get
            Return Me.MyActivityBaseProperties.ImplementationDate
        End Get
        Set(Value As Date)
            ' Once the activity belongs to a work sequence the date stays unchanged and the write
            ' is dropped without an error.
            If Me.MyActivityBaseProperties.ImplementationWork IsNot Nothing Then Exit Property
            Me.MyActivityBaseProperties.ImplementationDate = Value
        End Set
    End Property

    Public Property TerminationDate() As Date
        Get
            Return MyActivityBaseProperties.TerminationDate
        End Get
        Set(Value As Date)
            MyActivityBaseProperties.TerminationDate = Value
        End Set
    End Property

    Public Property Currency As String
        Get
            Return MyActivityBaseProperties.CurrencyUnit
        End Get
        Set(value As String)
            If Me.MyActivityBaseProperties.ImplementationWork IsNot Nothing Then Exit Property
            Me.MyActivityBase.CurrencyUnit = value
        End Set
    End Property

    Public Property CashFlowName() As String
        Get
            Return Me.MyActivityBase.CashFlowName
        End Get
        Set(Value As String)
            If Me.MyActivityBaseProperties.ImplementationWork IsNot Nothing Then Exit Property
            Me.MyActivityBase.CashFlowName = Value
        End Set
    End Property
    Public Property CostText() As String
        Get
            ' The stored cost is scaled by 1000^-2 for display and by 1000^2 when parsed back, so
            ' a stored 2500000 shows as "2.5" and entering "2.5" stores 2500000.
            Return (Me.MyActivityBaseProperties.Cost * 1000 ^ -2).ToString()
        End Get
        Set(Value As String)
            If Me.MyActivityBaseProperties.ImplementationWork IsNot Nothing Then Exit Property
            Dim val As Double
            ' Unparsable text is ignored and leaves the cost as it was; parsing follows the
            ' current culture's number format.
            If Double.TryParse(Value, val) Then
                Me.MyActivityBaseProperties.Cost = val * 1000 ^ 2
            End If
        End Set
    End Property

    Public Property ProjectName() As String
        Get
            If Me.MyActivityBase.Project Is Nothing Then
                Return ""
            Else
                Return Me.MyActivityBase.Project.Name
            End If
        End Get
        Set(Value As String)
            ' The lookup result is assigned as-is with no check, so whatever it returns for an
            ' unknown or empty name becomes the project.
            Dim FoundProject As Project = ParentModel.ProjectFoundFromName(Value, False)
            Me.MyActivityBase.Project = FoundProject
        End Set
    End Property

    Public Property ProjectGroupOverridingName() As String
        Get
            If Me.MyActivityBase.ProjectGroupOverriding Is Nothing Then
                Return ""
            Else
                Return Me.MyActivityBase.ProjectGroupOverriding.Name
            End If
        End Get
        Set(Value As String)
            Dim FoundProjectGroup As ProjectGroup = ParentModel.ProjectGroupFoundFromName(Value, False)
            Me.MyActivityBase.ProjectGroupOverriding = FoundProjectGroup
        End Set
    End Property

    Public ReadOnly Property WorkSequenceName() As String
        Get
            If Me.MyActivityBaseProperties.ImplementationWork Is Nothing Then
                Return ""
            Else
                Return Me.MyActivityBaseProperties.ImplementationWork.ParentSequenceProperties.WorkSequence.Name
            End If
        End Get
    End Property

    Public ReadOnly Property IsPartOfWorkSequence() As Boolean
        Get
            If Me.MyActivityBaseProperties.ImplementationWork Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

#End Region

End Class
