Option Explicit On
Option Strict On

Public MustInherit Class ModificationProperties
    Inherits ActivityProperties

#Region " Constructors"
    Sub New()
        MyBase.New()
    End Sub
    Friend Sub New(Parent_Scenario As Scenario, ParentMsEntity As EntityInModel)
        'Constructor to be called when we are creating this intance to match the existing ModelEntity
        MyBase.New(Parent_Scenario, ParentMsEntity)
        ' The stored end date starts at the model end date. It is only read back while
        ' HasRepeatEndDate is true.
        m_RepeatEndDate = ParentModel.EndDate
    End Sub
#End Region 'Constructors

#Region " Members"
    Private m_RepeatInterval As Double = Double.NaN
    Private m_RepeatIntervalUnit As Microsoft.VisualBasic.DateInterval
    Private m_HasRepeatEndDate As Boolean = False
    Private m_RepeatEndDate As Date
    Private m_RateMultiplier As Double = 1
    Public Property RepeatTimeUnit As DateInterval
        Get
            Return m_RepeatIntervalUnit
        End Get
        Set(value As DateInterval)
            m_RepeatIntervalUnit = value
        End Set
    End Property
    Public ReadOnly Property Modification As Modification
        'Corresponds to ModelEntity
        Get
            Return CType(ModelEntity, Modification)
        End Get
    End Property
    ''' <summary>
    ''' Only well-based targets use the stored value; all others always read 1. The setter still
    ''' stores the value for any target.
    ''' </summary>
    Public Property RateMultiplier As Double    'Multiply the rates (and cumulatives) from "Entity for Modification" to give rates to add.
        Get
            If Modification.EntityForModification.IsWellBased Then
                Return m_RateMultiplier
            Else
                Return 1
            End If
        End Get
        Set(value As Double)
            ' Zero or negative input is stored as 1E-08, so the multiplier stays positive. For
            ' example, 0 becomes 1E-08.
            If value <= 0 Then value = 1E-08
            m_RateMultiplier = value
        End Set
    End Property
    Public Property RepeatInterval As Double
        'NaN means do not repeat.  Other values are differences from FirstDate, which is excluded from the repeating period
        Get
            Return m_RepeatInterval
        End Get
        Set(value As Double)
            ' Only NaN or values greater than zero are accepted.
            If (Not Double.IsNaN(value)) And (value <= 0) Then Throw New ApplicationException("RepeatInterval must be either NaN (Not a Number) or greater than zero")
            m_RepeatInterval = value
        End Set
    End Property
    Public Property HasRepeatEndDate As Boolean
        'RepeatEndDate as defined separately may not be valid in the DB
        Get
            Return m_HasRepeatEndDate
        End Get
        Set(value As Boolean)
            m_HasRepeatEndDate = value
        End Set
    End Property
    ''' <summary>
    ''' With no end date, this reads the model's EndDate and the stored value is kept but ignored.
    ''' </summary>
    Public Property RepeatEndDate As Date
        Get
            If HasRepeatEndDate Then
                Return m_RepeatEndDate
            Else
                Return ParentModel.EndDate
            End If
        End Get
        Set(value As Date)
            m_RepeatEndDate = value
        End Set
    End Property

#End Region 'Members

    ''' <summary>
    ''' Values are copied through the getters. A source that is not well based therefore copies a
    ''' RateMultiplier of 1. With HasRepeatEndDate false, the copied RepeatEndDate is the source
    ''' model's EndDate.
    ''' </summary>
    Public Overrides Sub CopySettingsTo(AnotherEntity As Entity)
        'Add the Modification-specific properties here
        MyBase.CopySettingsTo(AnotherEntity)
        Dim TemplateCast As ModificationProperties = CType(AnotherEntity, ModificationProperties)
        TemplateCast.RateMultiplier = Me.RateMultiplier
        TemplateCast.RepeatInterval = Me.RepeatInterval
        TemplateCast.RepeatTimeUnit = Me.RepeatTimeUnit
        TemplateCast.HasRepeatEndDate = Me.HasRepeatEndDate
        TemplateCast.RepeatEndDate = Me.RepeatEndDate
    End Sub

End Class
