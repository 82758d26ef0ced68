''' <summary>
''' Presents a Modification and its scenario-level ModificationProperties as bindable values, by
''' casting the ModelEntity and ScenarioEntity that Initialize sets up. Text properties convert
''' between strings and stored values. A blank or non-numeric repeat interval becomes NaN. Repeat
''' units parse case-insensitively as DateInterval, and unknown text is ignored. The rate multiplier
''' reads "#NA" and ignores edits unless the target is well-based. The target is chosen by name in
''' the parent model, and unmatched names are ignored. IsRepeatEndDateReadOnly is the inverse of
''' HasRepeatEndDate, and helper flags test NodeTypeIsBase, well-basedness and head-node status of
''' the target.
''' </summary>
Public MustInherit Class ModificationPresentationModel
    Inherits ActivityPresentationModel

#Region " Constructors"
    Protected Sub New()
    End Sub
    Public Overrides Sub Initialize(baseEntityInScenario As EntityInScenario)
        MyBase.Initialize(baseEntityInScenario)
    End Sub
#End Region 'Constructors

    Private ReadOnly Property MyModification As Modification
        Get
            Return CType(ModelEntity, Modification)
        End Get
    End Property
    Private ReadOnly Property MyModificationProperties As ModificationProperties
        Get
            Return CType(ScenarioEntity, ModificationProperties)
        End Get
    End Property

    Public Property EntityForModificationName As String
        Get
            If MyModification.EntityForModification Is Nothing Then Return ""
            Return MyModification.EntityForModification.Name
        End Get
        Set(value As String)
            Dim NewEntity As EntityInModelWithForecastProfile = ParentModel.EntityWithProfileFoundFromName(value)
            If NewEntity IsNot Nothing Then
                MyModification.EntityForModification = NewEntity
            End If
        End Set
    End Property
    Protected ReadOnly Property IsEntityForModificationAWell As Boolean
        Get
            Dim ModifiedNode As Node = TryCast(MyModification.EntityForModification, Node)
            If ModifiedNode IsNot Nothing AndAlso ModifiedNode.NodeTypeIsBase Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Protected ReadOnly Property IsEntityForModificationWellBased As Boolean
        Get
            Return MyModification.EntityForModification IsNot Nothing AndAlso MyModification.EntityForModification.IsWellBased
        End Get
    End Property
    Protected ReadOnly Property IsEntityForModificationAHeadNode As Boolean
        Get
            Dim ModifiedNode As Node = TryCast(MyModification.EntityForModification, Node)
            If ModifiedNode IsNot Nothing AndAlso ModifiedNode.IsHeadNode Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public Property RepeatIntervalAsString As String
        Get
            If Double.IsNaN(MyModificationProperties.RepeatInterval) Then
                Return ""
            Else
                Return MyModificationProperties.RepeatInterval.ToString()
            End If
        End Get
        Set(value As String)
            If IsNumeric(value) Then
                MyModificationProperties.RepeatInterval = CDbl(value)
            Else
                MyModificationProperties.RepeatInterval = Double.NaN
            End If
        End Set
    End Property
    Public Property RepeatTimeUnit As String
        Get
            Return MyModificationProperties.RepeatTimeUnit.ToString()
        End Get
        Set(value As String)
            Dim NewUnit As DateInterval
            If [Enum].TryParse(Of DateInterval)(value, True, NewUnit) Then
                MyModificationProperties.RepeatTimeUnit = NewUnit
            End If
        End Set
    End Property
    Public Property HasRepeatEndDate As Boolean
        Get
            Return MyModificationProperties.HasRepeatEndDate
        End Get
        Set(value As Boolean)
            MyModificationProperties.HasRepeatEndDate = value
        End Set
    End Property
    Public ReadOnly Property IsRepeatEndDateReadOnly As Boolean
        Get
            Return Not HasRepeatEndDate
        End Get
    End Property
    Public Property RepeatEndDate As Date
        Get
            Return MyModificationProperties.RepeatEndDate
        End Get
        Set(value As Date)
            MyModificationProperties.RepeatEndDate = value
        End Set
    End Property
    Public Property RateMultiplier As String
        Get
            If IsEntityForModificationWellBased Then
                Return MyModificationProperties.RateMultiplier.ToString()
            Else
                Return "#NA"
            End If
        End Get
        Set(value As String)
            Dim NewValue As Double
            If IsEntityForModificationWellBased AndAlso Double.TryParse(value, NewValue) Then
                MyModificationProperties.RateMultiplier = NewValue
            End If
        End Set
    End Property
End Class
