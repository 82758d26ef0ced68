' Holds per-scenario settings for an activity: eighteen flow and ratio constraints plus a maximum
' well count, the linkage and lag settings that tie its dates to an activity group, and
' group-aware overrides of cost and dates. Every constraint setter passes its value through
' QcConstraintSetValue. That function accepts non-negative values or NaN, treats -999.25 as
' "unchanged" only when the derived class allows it, and rejects anything else. When the activity
' belongs to a group, ActivityGroupProperties resolves the group's properties for the same
' scenario. ImplementationDate, TerminationDate, GroupWorkStartDate, IsUsingDefaultDates and Cost
' are then derived from the group rather than from the stored base values. CopySettingsTo pushes
' the base settings, the group timing and every constraint onto another instance through its
' public setters, so the target's own validation applies.
Option Strict On
Option Explicit On
Option Infer Off
Imports VB = Microsoft.VisualBasic

Public MustInherit Class ActivityProperties
    Inherits ActivityBaseProperties

    ''' <summary>
    ''' Sentinel meaning "leave this constraint as it was". QcConstraintSetValue compares against it
    ''' exactly, so callers must pass this exact value and not a nearby one.
    ''' </summary>
    Friend Const VALUEFORUNCHANGED As Double = -999.25
    Private m_OilConstraint As Double
    Private m_WaterConstraint As Double
    Private m_LiquidConstraint As Double
    Private m_TotalGasConstraint As Double
    Private m_LiftGasConstraint As Double
    Private m_LiftGasUsedConstraint As Double
    Private m_ProdGasConstraint As Double
    Private m_UdfConstraint As Double
    Private m_PowerConstraint As Double
    Private m_InjectionGasConstraint As Double
    Private m_InjectionWaterConstraint As Double
    Private m_GhgConstraint As Double

    Private m_CO2FractionConstraint As Double
    Private m_H2SFractionConstraint As Double
    Private m_WaterCutConstraint As Double
    Private m_TGLRConstraint As Double
    Private m_TGORConstraint As Double
    Private m_PGORConstraint As Double

    ''' <summary>
    ''' Starts as NaN in both constructors, unlike the constraint fields, which the scenario
    ''' constructor fills from ConstraintDefaultValue. NaN passes the setter's check, so it can be
    ''' assigned back later.
    ''' </summary>
    Private m_MaxWellCount As Double = Double.NaN

    ''' <summary>
    ''' With these defaults, an activity placed in a group starts when the group starts and
    ''' completes when it ends, with zero lag in days.
    ''' </summary>
    Public Property CompletionLinkage As LinkageToGroup = LinkageToGroup.ToGroupEnd
    Public Property StartLinkage As LinkageToGroup = LinkageToGroup.ToGroupStart
    Public Property CompletionLag As Double = 0.0#
    Public Property StartLag As Double = 0.0#

    ''' <summary>
    ''' Decides whether QcConstraintSetValue stores -999.25 as given or discards it in favour of the
    ''' field's previous value.
    ''' </summary>
    Public MustOverride ReadOnly Property ConstraintsCanBeUnchanged As Boolean
    ''' <summary>
    ''' Seed value for every constraint field in the scenario constructor.
    ''' </summary>
    Friend MustOverride ReadOnly Property ConstraintDefaultValue As Double

#Region "Copying following groups settings"
    ''' <summary>
    ''' Copies only the linkage and lag settings that tie this activity's dates to its group.
    ''' CopySettingsTo calls it, and it can also be used alone when only the group timing should
    ''' carry over.
    ''' </summary>
    Friend Sub CopyActivityGroupRelatedSettingsTo(AnotherActivityProperties As ActivityProperties)
        AnotherActivityProperties.StartLinkage = Me.StartLinkage
        AnotherActivityProperties.StartLag = Me.StartLag
        AnotherActivityProperties.CompletionLinkage = CompletionLinkage
        AnotherActivityProperties.CompletionLag = Me.CompletionLag
    End Sub
#End Region


#Region "Constructors"
    ''' <summary>
    ''' Leaves all constraint fields at 0.0 and MaxWellCount at NaN. Only the scenario constructor
    ''' applies ConstraintDefaultValue.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Writes the fields directly rather than through the property setters, so the default value
    ''' does not pass through QcConstraintSetValue.
    ''' </summary>
    Friend Sub New(ByVal Parent_Scenario As Scenario, ByVal ParentMsEntity As EntityInModel)
        MyBase.New(Parent_Scenario, ParentMsEntity)
        m_OilConstraint = ConstraintDefaultValue
        m_WaterConstraint = ConstraintDefaultValue
        m_LiquidConstraint = ConstraintDefaultValue
        m_TotalGasConstraint = ConstraintDefaultValue
        m_LiftGasConstraint = ConstraintDefaultValue
        m_LiftGasUsedConstraint = ConstraintDefaultValue
        m_ProdGasConstraint = ConstraintDefaultValue
        m_UdfConstraint = ConstraintDefaultValue
        m_CO2FractionConstraint = ConstraintDefaultValue
        m_H2SFractionConstraint = ConstraintDefaultValue
        m_InjectionGasConstraint = ConstraintDefaultValue
        m_InjectionWaterConstraint = ConstraintDefaultValue
        m_PowerConstraint = ConstraintDefaultValue
        m_GhgConstraint = ConstraintDefaultValue
        m_WaterCutConstraint = ConstraintDefaultValue
        m_TGLRConstraint = ConstraintDefaultValue
        m_TGORConstraint = ConstraintDefaultValue
        m_PGORConstraint = ConstraintDefaultValue
    End Sub
#End Region

#Region "Costs"
    ''' <summary>
    ''' A grouped activity reports zero cost. The setter still stores the value in the base, and
    ''' that stored value is returned again once Activity.ActivityGroup is Nothing.
    ''' </summary>
    Public Overrides Property Cost As Double
        Get
            If Activity.ActivityGroup IsNot Nothing Then Return 0.0#
            Return MyBase.Cost
        End Get
        Set(ByVal value As Double)
            MyBase.Cost = value
        End Set
    End Property
#End Region

#Region "Related MsEntity's"
    Public ReadOnly Property Activity() As Activity
        Get
            ' ModelEntity is expected to be an Activity; any other entity makes CType throw
            ' InvalidCastException.
            Return CType(ModelEntity, Activity)
        End Get
    End Property
    Public ReadOnly Property ActivityGroupProperties As ActivityGroupProperties
        Get
            Dim Grp As ActivityGroup
            Grp = Activity.ActivityGroup
            If Grp Is Nothing Then
                Return Nothing
            Else
                ' Indexing the group by ParentScenario picks the group's settings for this same
                ' scenario, so grouped dates come from a matching scenario.
                Return CType(Grp(ParentScenario), ActivityGroupProperties)
            End If
        End Get
    End Property
#End Region

#Region "Copying settings and copying constraints"
    ''' <summary>
    ''' AnotherEntity must be an ActivityProperties, or the cast throws. Values go through the
    ''' target's setters, so a -999.25 keeps the target's previous value when its
    ''' ConstraintsCanBeUnchanged is False. A GhgConstraint that reads as NaN, because the forecast
    ''' ignores power and GHG, is copied as NaN.
    ''' </summary>
    Public Overrides Sub CopySettingsTo(ByVal AnotherEntity As Entity)
        MyBase.CopySettingsTo(AnotherEntity)
        Dim CasteTo As ActivityProperties
        CasteTo = CType(AnotherEntity, ActivityProperties)
        CopyActivityGroupRelatedSettingsTo(CasteTo)
        CasteTo.MaxWellCount = Me.MaxWellCount
        CasteTo.OilConstraint = Me.OilConstraint
        CasteTo.WaterConstraint = Me.WaterConstraint
        CasteTo.LiquidConstraint = Me.LiquidConstraint
        CasteTo.TotalGasConstraint = Me.TotalGasConstraint
        CasteTo.LiftGasConstraint = Me.LiftGasConstraint
        CasteTo.LiftGasUsedConstraint = Me.LiftGasUsedConstraint
        CasteTo.ProdGasConstraint = Me.ProdGasConstraint
        CasteTo.UdfConstraint = Me.UdfConstraint
        CasteTo.InjectionGasConstraint = Me.InjectionGasConstraint
        CasteTo.InjectionWaterConstraint = Me.InjectionWaterConstraint
        CasteTo.PowerSuppliedConstraint = Me.PowerSuppliedConstraint
        CasteTo.GhgConstraint = Me.GhgConstraint
        CasteTo.CO2FractionConstraint = Me.CO2FractionConstraint
        CasteTo.H2SFractionConstraint = Me.H2SFractionConstraint

        CasteTo.WaterCutConstraint = Me.WaterCutConstraint
        CasteTo.TGLRConstraint = Me.TGLRConstraint
        CasteTo.TGORConstraint = Me.TGORConstraint
        CasteTo.PGORConstraint = Me.PGORConstraint
    End Sub
#End Region

#Region "Dates- assuming group is using the default dates"

    ''' <summary>
    ''' Example with ConstraintsCanBeUnchanged False: -999.25 returns PreviousValue, so the field
    ''' keeps its old number; -1 throws ApplicationException naming this entity; 0 or NaN is stored.
    ''' With it True, -999.25 is stored and later read back as the sentinel.
    ''' </summary>
    Private Function QcConstraintSetValue(value As Double, PreviousValue As Double) As Double
        'valid values are -999.25 or >=0.0.  

        If (value >= 0.0# Or Double.IsNaN(value) Or (ConstraintsCanBeUnchanged And value = VALUEFORUNCHANGED)) Then
            Return value
        ElseIf value = VALUEFORUNCHANGED Then
            If ConstraintsCanBeUnchanged Then
                Return value
            Else
                Return PreviousValue
            End If
        Else
            Throw New System.ApplicationException(Name & " - constraint value = " & value.ToString & " out of range of possible values. Please contact Support Desk - tel 555-0100 or email support@vendor.example. ")
        End If
    End Function

    ''' <summary>
    ''' While the activity is grouped, the getter ignores the stored base date. With the group
    ''' ending on day D, StartLinkage ToGroupEnd and StartLag 30, the activity starts on D plus 30
    ''' days; a negative lag moves it earlier. An unknown linkage throws NotImplementedException.
    ''' </summary>
    Public Overrides Property ImplementationDate() As Date
        Get
            Dim Grp As ActivityGroupProperties
            Grp = ActivityGroupProperties
            If Grp Is Nothing Then
                Return MyBase.ImplementationDate
            Else
                Select Case StartLinkage
                    Case LinkageToGroup.ToGroupStart
                        Return Grp.ImplementationDate.AddDays(StartLag)
                    Case LinkageToGroup.ToGroupEnd
                        Return Grp.TerminationDate.AddDays(StartLag)
                    Case Else
                        Throw New System.NotImplementedException("Unexpected activity linkage. Please contact Support Desk - tel 555-0100 or email support@vendor.example. ")
                End Select
            End If
        End Get
        Set(ByVal value As Date)
            ' Stores into the base; the getter reads this value back only when the activity is not
            ' in a group.
            MyBase.ImplementationDate = value
        End Set
    End Property

    Public Overrides ReadOnly Property GroupWorkStartDate() As Date
        Get
            If ActivityGroupProperties Is Nothing Then
                Return MyBase.GroupWorkStartDate()
            Else
                Return ActivityGroupProperties.GroupWorkStartDate
            End If
        End Get
    End Property

    Friend Overrides ReadOnly Property IsUsingDefaultDates() As Boolean
        Get
            Dim Grp As ActivityGroupProperties
            Grp = ActivityGroupProperties
            If Grp Is Nothing Then
                Return MyBase.IsUsingDefaultDates
            Else
                ' True only when the group uses default dates and both lags are exactly zero; the
                ' linkage choices are not checked here.
                Return (Grp.IsUsingDefaultDates And CompletionLag = 0.0# And StartLag = 0.0#)
                'this relies on the use of the groups termination date as its own termination date
            End If
        End Get
    End Property

    ''' <summary>
    ''' Mirrors ImplementationDate using CompletionLinkage and CompletionLag. With the defaults
    ''' (ToGroupEnd, lag 0), a grouped activity ends exactly when its group ends.
    ''' </summary>
    Public Overrides Property TerminationDate() As Date
        Get
            Dim Grp As ActivityGroupProperties
            Grp = ActivityGroupProperties
            If Grp Is Nothing Then
                Return MyBase.TerminationDate
            Else
                Select Case CompletionLinkage
                    Case LinkageToGroup.ToGroupStart
                        Return Grp.ImplementationDate.AddDays(CompletionLag)
                    Case LinkageToGroup.ToGroupEnd
                        Return Grp.TerminationDate.AddDays(CompletionLag)
                    Case Else
                        Throw New System.NotImplementedException("Unexpected activity linkage. Please contact Support Desk - tel 555-0100 or email support@vendor.example. ")
                End Select
            End If
        End Get
        Set(ByVal value As Date)
            MyBase.TerminationDate = value
        End Set
    End Property
#End Region

#Region "constraints"
    ''' <summary>
    ''' Each constraint property below stores whatever QcConstraintSetValue returns, passing its
    ''' current field as the fallback used when the sentinel is not allowed.
    ''' </summary>
    Public Property ProdGasConstraint() As Double
        Get
            Return m_ProdGasConstraint
        End Get
        Set(ByVal Value As Double)
            m_ProdGasConstraint = QcConstraintSetValue(value, m_ProdGasConstraint)
        End Set
    End Property
    Public Property LiftGasConstraint() As Double
        Get
            Return m_LiftGasConstraint
        End Get
        Set(ByVal Value As Double)
            m_LiftGasConstraint = QcConstraintSetValue(value, m_LiftGasConstraint)
        End Set
    End Property
    Public Property LiftGasUsedConstraint() As Double
        Get
            Return m_LiftGasUsedConstraint
        End Get
        Set(ByVal Value As Double)
            m_LiftGasUsedConstraint = QcConstraintSetValue(value, m_LiftGasUsedConstraint)
        End Set
    End Property

    Public Property TotalGasConstraint() As Double
        Get
            Return m_TotalGasConstraint
        End Get
        Set(ByVal Value As Double)
            m_TotalGasConstraint = QcConstraintSetValue(value, m_TotalGasConstraint)
        End Set
    End Property

    Public Property WaterConstraint() As Double
        Get
            Return m_WaterConstraint
        End Get
        Set(ByVal Value As Double)
            m_WaterConstraint = QcConstraintSetValue(value, m_WaterConstraint)
        End Set
    End Property
    Public Property LiquidConstraint() As Double
        Get
            Return m_LiquidConstraint
        End Get
        Set(ByVal Value As Double)
            m_LiquidConstraint = QcConstraintSetValue(value, m_LiquidConstraint)
        End Set
    End Property

    Public Property UdfConstraint() As Double
        Get
            Return m_UdfConstraint
        End Get
        Set(ByVal Value As Double)
            m_UdfConstraint = QcConstraintSetValue(value, m_UdfConstraint)
        End Set
    End Property
    Public Property PowerSuppliedConstraint() As Double
        Get
            Return m_PowerConstraint
        End Get
        Set(ByVal Value As Double)
            m_PowerConstraint = QcConstraintSetValue(value, m_PowerConstraint)
        End Set
    End Property
    ''' <summary>
    ''' Reads NaN while the current forecast run ignores power and GHG, whatever is stored. The
    ''' stored value is untouched and is returned again once that flag is off or there is no
    ''' forecast run.
    ''' </summary>
    Public Property GhgConstraint() As Double
        Get
            If ParentModel.MeAsForecastRun IsNot Nothing Then
                If ParentModel.MeAsForecastRun.Forecast.IgnorePowerAndGhg Then Return Double.NaN
            End If

            Return m_GhgConstraint
        End Get
        Set(ByVal Value As Double)
            m_GhgConstraint = QcConstraintSetValue(value, m_GhgConstraint)
        End Set
    End Property

    Public Property InjectionWaterConstraint() As Double
        Get
            Return m_InjectionWaterConstraint
        End Get
        Set(ByVal Value As Double)
            m_InjectionWaterConstraint = QcConstraintSetValue(value, m_InjectionWaterConstraint)
        End Set
    End Property
    Public Property InjectionGasConstraint() As Double
        Get
            Return m_InjectionGasConstraint
        End Get
        Set(ByVal Value As Double)
            m_InjectionGasConstraint = QcConstraintSetValue(value, m_InjectionGasConstraint)
        End Set
    End Property

    Public Property OilConstraint() As Double
        Get
            Return m_OilConstraint
        End Get
        Set(ByVal Value As Double)
            m_OilConstraint = QcConstraintSetValue(value, m_OilConstraint)
        End Set
    End Property

    Public Property CO2FractionConstraint() As Double
        Get
            Return m_CO2FractionConstraint
        End Get
        Set(ByVal Value As Double)
            m_CO2FractionConstraint = QcConstraintSetValue(value, m_CO2FractionConstraint)
        End Set
    End Property
    Public Property H2SFractionConstraint() As Double
        Get
            Return m_H2SFractionConstraint
        End Get
        Set(ByVal Value As Double)
            m_H2SFractionConstraint = QcConstraintSetValue(value, m_H2SFractionConstraint)
        End Set
    End Property

    Public Property WaterCutConstraint() As Double
        Get
            Return m_WaterCutConstraint
        End Get
        Set(ByVal Value As Double)
            m_WaterCutConstraint = QcConstraintSetValue(value, m_WaterCutConstraint)
        End Set
    End Property
    Public Property TGLRConstraint() As Double
        Get
            Return m_TGLRConstraint
        End Get
        Set(ByVal Value As Double)
            m_TGLRConstraint = QcConstraintSetValue(value, m_TGLRConstraint)
        End Set
    End Property

    Public Property TGORConstraint() As Double
        Get
            Return m_TGORConstraint
        End Get
        Set(ByVal Value As Double)
            m_TGORConstraint = QcConstraintSetValue(value, m_TGORConstraint)
        End Set
    End Property
    Public Property PGORConstraint() As Double
        Get
            Return m_PGORConstraint
        End Get
        Set(ByVal Value As Double)
            m_PGORConstraint = QcConstraintSetValue(value, m_PGORConstraint)
        End Set
    End Property
    ''' <summary>
    ''' Shares the constraint validation, so a well count of 2.5 is accepted and -3 throws. NaN, its
    ''' initial value, is also accepted.
    ''' </summary>
    Public Property MaxWellCount() As Double
        Get
            Return m_MaxWellCount
        End Get
        Set(ByVal Value As Double)
            m_MaxWellCount = QcConstraintSetValue(value, m_MaxWellCount)
        End Set
    End Property

#End Region

#Region "Implementation work"

    ''' <summary>
    ''' Only a Working, ungrouped activity that has no ImplementationWork yet can be put in a work
    ''' sequence; failing any one of these conditions returns False.
    ''' </summary>
    Public Overrides ReadOnly Property IsAssignableToWorkSequence As Boolean
        Get
            If Activity.ApprovalStatus <> EntityInModel.ApprovalStates.Working OrElse
               Activity.ActivityGroup IsNot Nothing OrElse
               ImplementationWork IsNot Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Selects whether a lag is measured from the group's ImplementationDate (0) or its
    ''' TerminationDate (1).
    ''' </summary>
    Public Enum LinkageToGroup As Integer
        ToGroupStart = 0
        ToGroupEnd = 1
    End Enum

End Class
