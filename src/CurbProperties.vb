''' <summary>
''' Per-scenario settings of a Curb: besides the modification settings, the uptime it takes from
''' the curbed entity and whether its effect ramps in over its period. Stored in CurbProperties.
''' </summary>
Public Class CurbProperties
    Inherits ModificationProperties

    Public Sub New()
        MyBase.New()
        m_UsesAutomaticSchema = True
        UsesAutomaticCopyTo = True
    End Sub

    Friend Sub New(ByVal Parent_Scenario As Scenario, ByVal ParentMsEntity As EntityInModel)
        MyBase.New(Parent_Scenario, ParentMsEntity)
        m_UsesAutomaticSchema = True
        UsesAutomaticCopyTo = True
    End Sub

    Friend Overrides Function DatabaseTableName() As String
        Return "CurbProperties"
    End Function

    Friend Overrides Function DatabaseFieldHoldingName() As String
        Return "Name"
    End Function

    Public ReadOnly Property Curb As Curb
        Get
            Return CType(ModelEntity, Curb)
        End Get
    End Property

    ''' <summary>
    ''' Fraction of uptime the curbed entity loses while the curb is active.
    ''' </summary>
    Public Property LossOfUptime As Double = 0

    ''' <summary>
    ''' When set, the curb's effect grows linearly from none at its implementation date to full at
    ''' its termination date.
    ''' </summary>
    Public Property UseRamping As Boolean = False

    ''' <summary>
    ''' A curb's constraints only ever restrict, so unset ones stay unchanged.
    ''' </summary>
    Public Overrides ReadOnly Property ConstraintsCanBeUnchanged As Boolean
        Get
            Return True
        End Get
    End Property

    Friend Overrides ReadOnly Property ConstraintDefaultValue As Double
        Get
            Return Double.NaN
        End Get
    End Property

    ''' <summary>
    ''' The value in force in the current step: CurbValue without ramping, otherwise the value
    ''' without the curb moved towards CurbValue by the fraction of the curb period elapsed at the
    ''' middle of the step.
    ''' </summary>
    Friend Function ApplyRampingIfAppropriate(ByVal CurbValue As Double, ByVal ValueWithoutCurb As Double) As Double
        If Not UseRamping OrElse ParentModel.MeAsForecastRun Is Nothing Then Return CurbValue
        Dim PeriodDays As Double = (TerminationDate - ImplementationDate).TotalDays
        If PeriodDays <= 0 Then Return CurbValue
        With ParentModel.MeAsForecastRun
            Dim MidStep As Date = .Date_StartOfCurrentTimeStep.AddDays((.Date_EndOfCurrentTimeStep - .Date_StartOfCurrentTimeStep).TotalDays / 2)
            Dim Fraction As Double = Math.Max(0, Math.Min(1, (MidStep - ImplementationDate).TotalDays / PeriodDays))
            Return ValueWithoutCurb + Fraction * (CurbValue - ValueWithoutCurb)
        End With
    End Function

End Class
