''' <summary>
''' Base of the decline curves. A hydrocarbon quantity Q (cumulative oil or gas) grows with an
''' independent variable X (operating days for a rate decline, cumulative liquid for a cut
''' decline) at dQ/dX, which is held at dQ_dX_OnPlateau on an optional plateau from
''' CumHydrocarbonAtPlateauStart to CumHydrocarbonAtPlateauEnd and then declines against Q,
''' reaching zero (or a thousandth of the plateau value for a harmonic decline) at TechnicalUR:
''' dQ/dX = dQ_dX_OnPlateau * g(u), u = (Q - plateau end) / (TechnicalUR - plateau end), with
''' g(u) = 1 - u (exponential), (1 - u)^(1/(1 - bh)) (hyperbolic) or exp(-u ln 1000) (harmonic).
''' These are the Arps declines written against cumulative. A C-curve gives the cut from a
''' log-linear water-oil ratio: ln(WOR) = ac + bc*f + cc*f², f = Q / MovableHCIIP.
''' The model keeps a current point (CumHydrocarbon, dQ_dX, rc), moved by the MoveToPointOnCurves
''' methods.
''' </summary>
Public MustInherit Class DeclineModel

    Public Enum DeclineEquation As Integer
        ftExponential = 0
        ftHyperbolic = 1
        ftHarmonic = 2
        ftCcurve = 3
    End Enum
    Public Enum HydrocarbonFluids As Integer
        Oil = 0
        Gas = 1
    End Enum
    Public Enum OptionsWhenSettingRatesToHonourPredStartOption As Integer
        MaintainTechUR = 0
        MaintainURwithCutOff = 1
        MaintainPlateauRate = 2
    End Enum
    Public Enum SubsidiaryTrendActionOnNegativeValues As Integer
        HonourFirstPoint = 0
        HonourSecondPoint = 1
    End Enum
    ''' <summary>
    ''' Same values as ParameterSpecification.
    ''' </summary>
    Public Enum PredictionStartOptions As Integer
        UserSpecified = 0
        HonorLastPriorHistorical = 1
        HonorLastPriorWellTest = 2
    End Enum

    Private Const HARMONIC_LOG_RATIO As Double = 6.907755278982137 ' ln(1000)
    Protected Const DAYS_PER_YEAR As Double = 365.25
    Private Const DEFAULT_BH As Double = 0.5

    Private m_ParentModel As ProductionModel
    Protected ReadOnly HydrocarbonFluid As HydrocarbonFluids
    Private m_Equation As DeclineEquation = DeclineEquation.ftExponential
    Private m_UsePlateau As Boolean
    Private m_CumAtPlateauStart As Double
    Private m_CumAtPlateauEnd As Double
    Private m_dQ_dX_OnPlateau As Double = 1000
    Private m_TechnicalUR As Double = 1000000.0
    Private m_bh As Double = DEFAULT_BH
    Public CutOff As Double
    Public ac As Double, cc As Double
    Private m_bc As Double = 1
    Public Area As Double
    Public MovableHCIIP As Double = 1000000.0
    ''' <summary>
    ''' Always False: a b box left without a number leaves the decline its own b, which the edit
    ''' forms then show (they keep the box's text, which may be another well's b, only when True).
    ''' </summary>
    Public Property UseDefaultBc As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
        End Set
    End Property
    Private m_PredictionStartOption As ParameterSpecification = ParameterSpecification.UserSpecified
    ' Current point
    Private m_CumHydrocarbon As Double
    Private m_dQ_dX As Double

    Public Event ParametersChanged(ByVal sender As DeclineModel)

    Protected Sub New(ByVal Fluid As HydrocarbonFluids, ByVal ParentProdModel As ProductionModel)
        HydrocarbonFluid = Fluid
        m_ParentModel = ParentProdModel
    End Sub

#Region "Parameters"
    Public ReadOnly Property ParentModel As ProductionModel
        Get
            Return m_ParentModel
        End Get
    End Property
    Public Property Equation As DeclineEquation
        Get
            Return m_Equation
        End Get
        Set(value As DeclineEquation)
            m_Equation = value
            OnParametersChanged()
        End Set
    End Property
    ''' <summary>
    ''' Hyperbolic exponent, kept between 0.001 and 0.999. The edit forms' b box writes bh for every
    ''' equation but the exponential, so on a C-curve it sets bc, the b the C-curve reads.
    ''' </summary>
    Public Property bh As Double
        Get
            Return m_bh
        End Get
        Set(value As Double)
            If Double.IsNaN(value) Then Exit Property
            If m_Equation = DeclineEquation.ftCcurve Then bc = value Else m_bh = Math.Min(0.999, Math.Max(0.001, value))
            OnParametersChanged()
        End Set
    End Property
    ''' <summary>
    ''' C-curve b; on a hyperbolic curve the hyperbolic exponent bh, which the database keeps as b.
    ''' </summary>
    Public Property bc As Double
        Get
            Return If(m_Equation = DeclineEquation.ftHyperbolic, m_bh, m_bc)
        End Get
        Set(value As Double)
            If m_Equation = DeclineEquation.ftHyperbolic Then m_bh = Math.Min(0.999, Math.Max(0.001, value)) Else m_bc = value
        End Set
    End Property
    ''' <summary>
    ''' Arps exponent of the curve in use (0 exponential, 1 harmonic).
    ''' </summary>
    Public ReadOnly Property bh_Equivalent As Double
        Get
            Select Case m_Equation
                Case DeclineEquation.ftExponential : Return 0
                Case DeclineEquation.ftHarmonic : Return 1
                Case DeclineEquation.ftHyperbolic : Return m_bh
                Case Else : Return Math.Min(1, Math.Max(0, bc / 10))
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Moves this model's curvature a fraction ScaleFactor of the way towards another model's.
    ''' </summary>
    Public Sub ScaleCurvature(ByVal OtherModel As DeclineModel, ByVal ScaleFactor As Double)
        m_bh = Math.Min(0.999, Math.Max(0.001, m_bh + ScaleFactor * (OtherModel.m_bh - m_bh)))
        m_bc += ScaleFactor * (OtherModel.m_bc - m_bc)
        OnParametersChanged()
    End Sub
    Public Property UsePlateau As Boolean
        Get
            Return m_UsePlateau
        End Get
        Set(value As Boolean)
            m_UsePlateau = value
            If Not value Then m_CumAtPlateauStart = m_CumAtPlateauEnd
            OnParametersChanged()
        End Set
    End Property
    Public Property CumHydrocarbonAtPlateauStart As Double
        Get
            If Not m_UsePlateau Then Return m_CumAtPlateauEnd
            Return m_CumAtPlateauStart
        End Get
        Set(value As Double)
            m_CumAtPlateauStart = value
            OnParametersChanged()
        End Set
    End Property
    Public Property CumHydrocarbonAtPlateauEnd As Double
        Get
            Return m_CumAtPlateauEnd
        End Get
        Set(value As Double)
            m_CumAtPlateauEnd = value
            OnParametersChanged()
        End Set
    End Property
    ''' <summary>
    ''' Plateau length as a fraction of the hydrocarbon from plateau start to TechnicalUR.
    ''' </summary>
    Public Property PlateauFraction As Double
        Get
            Dim Total As Double = m_TechnicalUR - CumHydrocarbonAtPlateauStart
            If Total <= 0 Then Return 0
            Return (m_CumAtPlateauEnd - CumHydrocarbonAtPlateauStart) / Total
        End Get
        Set(value As Double)
            m_CumAtPlateauEnd = CumHydrocarbonAtPlateauStart + Math.Max(0, value) * (m_TechnicalUR - CumHydrocarbonAtPlateauStart)
            OnParametersChanged()
        End Set
    End Property
    Public Property dQ_dX_OnPlateau As Double
        Get
            Return m_dQ_dX_OnPlateau
        End Get
        Set(value As Double)
            m_dQ_dX_OnPlateau = value
            OnParametersChanged()
        End Set
    End Property
    Public Property TechnicalUR As Double
        Get
            If m_Equation = DeclineEquation.ftCcurve Then Return MovableHCIIP
            Return m_TechnicalUR
        End Get
        Set(value As Double)
            ' A C-curve's UR is MovableHCIIP, also when given before the equation (as the database's load does).
            If m_Equation <> DeclineEquation.ftCcurve Then m_TechnicalUR = value
            MovableHCIIP = value
            OnParametersChanged()
        End Set
    End Property
    Private ReadOnly Property DeclineSpan As Double
        Get
            Return Math.Max(0.000001, m_TechnicalUR - m_CumAtPlateauEnd)
        End Get
    End Property
    ''' <summary>
    ''' Minus the slope g'(0) of the decline shape at the plateau end.
    ''' </summary>
    Private ReadOnly Property InitialShapeSlope As Double
        Get
            Select Case m_Equation
                Case DeclineEquation.ftHyperbolic : Return 1 / (1 - m_bh)
                Case DeclineEquation.ftHarmonic : Return HARMONIC_LOG_RATIO
                Case Else : Return 1
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Nominal decline at the plateau end, per unit of X: -d(ln dQ/dX)/dX.
    ''' </summary>
    Public Property d_Nominal As Double
        Get
            Return m_dQ_dX_OnPlateau * InitialShapeSlope / DeclineSpan
        End Get
        Set(value As Double)
            If value > 0 Then m_TechnicalUR = m_CumAtPlateauEnd + m_dQ_dX_OnPlateau * InitialShapeSlope / value
            OnParametersChanged()
        End Set
    End Property
    Public Property d_Nominal_PerOperatingYear As Double
        Get
            Return d_Nominal * DAYS_PER_YEAR
        End Get
        Set(value As Double)
            d_Nominal = value / DAYS_PER_YEAR
        End Set
    End Property
    Public Property d_Nominal_PercentPerYear As Double
        Get
            Return 100 * d_Nominal_PerOperatingYear
        End Get
        Set(value As Double)
            d_Nominal_PerOperatingYear = value / 100
        End Set
    End Property
    ''' <summary>
    ''' Effective decline over a calendar year at the plateau end: 1 - q(1 year)/q(0), with the
    ''' year's operating days at the parent's uptime.
    ''' </summary>
    Public ReadOnly Property Deff_PerCalendarYear As Double
        Get
            Dim t As Double = DAYS_PER_YEAR * ParentModel.Uptime
            Dim Q As Double = CumFromX(t)
            If m_dQ_dX_OnPlateau = 0 Then Return 0
            Return 1 - dQ_dXAtCum(Q) / m_dQ_dX_OnPlateau
        End Get
    End Property
    Public Property PredictionStartOption As ParameterSpecification
        Get
            Return m_PredictionStartOption
        End Get
        Set(value As ParameterSpecification)
            m_PredictionStartOption = value
            OnParametersChanged()
        End Set
    End Property

    Protected Overridable Sub OnParametersChanged()
        RaiseEvent ParametersChanged(Me)
    End Sub

    Public Overridable ReadOnly Property ParameterValuesString As String
        Get
            Dim sb As New System.Text.StringBuilder
            sb.Append("Equation = ").Append(m_Equation.ToString.Substring(2))
            If m_Equation = DeclineEquation.ftHyperbolic Then sb.Append(" (b = ").Append(Math.Round(m_bh, 3)).Append(")")
            sb.Append(vbLf & "Plateau = ").Append(If(m_UsePlateau, "yes", "no"))
            sb.Append(vbLf & "UR = ").Append(Math.Round(TechnicalUR / 1000000.0, 4)).Append(" MM")
            Return sb.ToString
        End Get
    End Property
#End Region

#Region "Curve"
    ''' <summary>
    ''' dQ/dX at cumulative Q.
    ''' </summary>
    Public Function dQ_dXAtCum(ByVal Q As Double) As Double
        If m_Equation = DeclineEquation.ftCcurve Then
            Dim f As Double = If(MovableHCIIP > 0, Q / MovableHCIIP, 0)
            Dim Exponent As Double = Math.Min(700, ac + bc * f + cc * f * f)
            If Not TypeOf Me Is DeclineModel_Rate Then Return 1 / (1 + Math.Exp(Exponent))
            ' A rate on a C-curve follows the cut, scaled to the plateau value at the plateau end,
            ' and stops at its UR (MovableHCIIP) as the other declines do at theirs.
            If Q >= MovableHCIIP Then Return 0
            f = If(MovableHCIIP > 0, m_CumAtPlateauEnd / MovableHCIIP, 0)
            If Q > m_CumAtPlateauEnd OrElse Not m_UsePlateau Then Return m_dQ_dX_OnPlateau * (1 + Math.Exp(Math.Min(700, ac + bc * f + cc * f * f))) / (1 + Math.Exp(Exponent))
        End If
        If Q <= m_CumAtPlateauEnd AndAlso m_UsePlateau Then Return m_dQ_dX_OnPlateau
        Dim u As Double = (Q - m_CumAtPlateauEnd) / DeclineSpan
        Select Case m_Equation
            Case DeclineEquation.ftHyperbolic
                If u >= 1 Then Return 0
                Return m_dQ_dX_OnPlateau * (1 - u) ^ (1 / (1 - m_bh))
            Case DeclineEquation.ftHarmonic
                Return m_dQ_dX_OnPlateau * Math.Exp(-HARMONIC_LOG_RATIO * u)
            Case Else
                If u >= 1 Then Return 0
                Return m_dQ_dX_OnPlateau * (1 - u)
        End Select
    End Function
    ''' <summary>
    ''' X since the plateau end at cumulative Q (negative on the plateau, infinite where the decline
    ''' has reached zero).
    ''' </summary>
    Public Function XFromCum(ByVal Q As Double) As Double
        If m_Equation = DeclineEquation.ftCcurve Then Return IntegrateX(m_CumAtPlateauEnd, Q)
        If Q <= m_CumAtPlateauEnd Then
            If m_dQ_dX_OnPlateau <= 0 Then Return 0
            If m_UsePlateau Then Return (Q - m_CumAtPlateauEnd) / m_dQ_dX_OnPlateau
        End If
        Dim D As Double = d_Nominal
        Dim Ratio As Double = dQ_dXAtCum(Q) / m_dQ_dX_OnPlateau
        If Ratio <= 0 Then Return Double.PositiveInfinity
        Select Case m_Equation
            Case DeclineEquation.ftHyperbolic : Return ((1 / Ratio) ^ m_bh - 1) / (m_bh * D)
            Case DeclineEquation.ftHarmonic : Return (1 / Ratio - 1) / D
            Case Else : Return -Math.Log(Ratio) / D
        End Select
    End Function
    ''' <summary>
    ''' Cumulative Q after X since the plateau end (the inverse of XFromCum).
    ''' </summary>
    Public Function CumFromX(ByVal X As Double) As Double
        If m_Equation = DeclineEquation.ftCcurve Then
            Dim Low As Double = m_CumAtPlateauEnd - MovableHCIIP, High As Double = MovableHCIIP
            If X <= 0 Then High = m_CumAtPlateauEnd Else Low = m_CumAtPlateauEnd
            For i As Integer = 1 To 60
                Dim Mid As Double = 0.5 * (Low + High)
                If XFromCum(Mid) < X Then Low = Mid Else High = Mid
            Next
            ' High, which stays at MovableHCIIP once X is past the time the curve takes to reach it.
            Return High
        End If
        If X <= 0 AndAlso m_UsePlateau Then Return m_CumAtPlateauEnd + X * m_dQ_dX_OnPlateau
        Dim D As Double = d_Nominal, qi As Double = m_dQ_dX_OnPlateau
        Dim Ratio As Double
        Select Case m_Equation
            Case DeclineEquation.ftHyperbolic : Ratio = (1 + m_bh * D * X) ^ (-1 / m_bh)
            Case DeclineEquation.ftHarmonic : Ratio = 1 / (1 + D * X)
            Case Else : Ratio = Math.Exp(-D * X)
        End Select
        Dim u As Double
        Select Case m_Equation
            Case DeclineEquation.ftHyperbolic : u = 1 - Ratio ^ (1 - m_bh)
            Case DeclineEquation.ftHarmonic : u = -Math.Log(Ratio) / HARMONIC_LOG_RATIO
            Case Else : u = 1 - Ratio
        End Select
        Return m_CumAtPlateauEnd + u * DeclineSpan
    End Function
    ''' <summary>
    ''' X between two cumulatives on a C-curve: the integral of dQ / (dQ/dX), Simpson's rule.
    ''' </summary>
    Private Function IntegrateX(ByVal Q0 As Double, ByVal Q1 As Double) As Double
        Const STEPS As Integer = 200
        Dim h As Double = (Q1 - Q0) / STEPS, Sum As Double = 0
        For i As Integer = 0 To STEPS
            Dim Rate As Double = Math.Max(0.000000001, dQ_dXAtCum(Q0 + i * h))
            Dim w As Double = If(i = 0 OrElse i = STEPS, 1, If(i Mod 2 = 1, 4, 2))
            Sum += w / Rate
        Next
        Return Sum * h / 3
    End Function
    ''' <summary>
    ''' Cumulative at which dQ/dX falls to CutOffValue (TechnicalUR if it never does before).
    ''' </summary>
    Public Function URwithCutOff(ByVal CutOffValue As Double) As Double
        If CutOffValue <= 0 Then Return TechnicalUR
        If m_Equation = DeclineEquation.ftCcurve Then
            Dim WOR As Double = 1 / CutOffValue - 1
            If WOR <= 0 Then Return 0
            Dim Target As Double = Math.Log(WOR)
            If cc = 0 Then
                If bc = 0 Then Return MovableHCIIP
                Return Math.Max(0, (Target - ac) / bc * MovableHCIIP)
            End If
            Dim Disc As Double = bc * bc - 4 * cc * (ac - Target)
            If Disc < 0 Then Return MovableHCIIP
            Return Math.Max(0, (-bc + Math.Sqrt(Disc)) / (2 * cc) * MovableHCIIP)
        End If
        If CutOffValue >= m_dQ_dX_OnPlateau Then Return m_CumAtPlateauEnd
        Dim Ratio As Double = CutOffValue / m_dQ_dX_OnPlateau, u As Double
        Select Case m_Equation
            Case DeclineEquation.ftHyperbolic : u = 1 - Ratio ^ (1 - m_bh)
            Case DeclineEquation.ftHarmonic : u = Math.Min(1, -Math.Log(Ratio) / HARMONIC_LOG_RATIO)
            Case Else : u = 1 - Ratio
        End Select
        Return m_CumAtPlateauEnd + u * DeclineSpan
    End Function
#End Region

#Region "Current point"
    Public ReadOnly Property CumHydrocarbon As Double
        Get
            Return m_CumHydrocarbon
        End Get
    End Property
    Public ReadOnly Property dQ_dX As Double
        Get
            Return m_dQ_dX
        End Get
    End Property
    ''' <summary>
    ''' Position of the current point between the plateau end (1) and TechnicalUR (0).
    ''' </summary>
    Public ReadOnly Property rc As Double
        Get
            Dim Span As Double = TechnicalUR - m_CumAtPlateauEnd
            If Span <= 0 Then Return 0
            Return Math.Max(0, Math.Min(1, (TechnicalUR - m_CumHydrocarbon) / Span))
        End Get
    End Property
    Public Overridable Sub MoveToPointOnCurves_CumHC(ByVal CumHC As Double)
        m_CumHydrocarbon = CumHC
        m_dQ_dX = dQ_dXAtCum(CumHC)
    End Sub
    ''' <summary>
    ''' Moves to the point reached after OperatingDays of X from the prediction start.
    ''' </summary>
    Public Overridable Sub MoveToPointOnCurves_OperatingDaysSincePredictionStart(ByVal OperatingDays As Double)
        MoveToPointOnCurves_CumHC(CumFromX(XFromCum(CumHydrocarbonAtPredictionStart) + OperatingDays))
    End Sub
    Public Sub MoveToPointOnCurves_Date(ByVal AtDate As Date)
        MoveToPointOnCurves_OperatingDaysSincePredictionStart(ParentModel.OperatingDaysSincePredictionStart(AtDate.ToOADate))
    End Sub
    ''' <summary>
    ''' Calendar date of the current point, at the parent's uptime.
    ''' </summary>
    Public ReadOnly Property DateOfCurrentPointOnCurve As Date
        Get
            Dim OpDays As Double = XFromCum(m_CumHydrocarbon) - XFromCum(CumHydrocarbonAtPredictionStart)
            Dim Uptime As Double = ParentModel.Uptime
            If Uptime <= 0 Then Uptime = 1
            Dim Days As Double = OpDays / Uptime
            If Double.IsInfinity(Days) OrElse Math.Abs(Days) > 3000000.0 Then Return If(Days > 0, Date.MaxValue, Date.MinValue)
            Return ParentModel.PredictionStartDate.AddDays(Days)
        End Get
    End Property
    ''' <summary>
    ''' The entity's cumulative of this model's hydrocarbon at prediction start.
    ''' </summary>
    ''' <summary>
    ''' Where rates typed in by the user apply: the plateau end when inputs are on the plateau or
    ''' the prediction starts before it, otherwise the prediction start.
    ''' </summary>
    Public ReadOnly Property CumHydrocarbonForInputOfRate As Double
        Get
            If Module1.MyFutureUserSettings.InputForDeclinesIsOnPlateauNotPredictionStart OrElse CumHydrocarbonAtPredictionStart < m_CumAtPlateauEnd Then Return m_CumAtPlateauEnd
            Return CumHydrocarbonAtPredictionStart
        End Get
    End Property
    Public ReadOnly Property CumHydrocarbonForInputOfDeclineRate As Double
        Get
            Return CumHydrocarbonForInputOfRate
        End Get
    End Property
    Public Overridable ReadOnly Property CumHydrocarbonAtPredictionStart As Double
        Get
            If HydrocarbonFluid = HydrocarbonFluids.Gas Then Return ParentModel.ParentAsSource.CumProdGasAtPredStart
            Return ParentModel.ParentAsSource.CumOilAtPredStart
        End Get
    End Property
#End Region

#Region "Honouring the prediction start"
    ''' <summary>
    ''' The record the prediction start honours (last historical or well-test record before the
    ''' start), or Nothing.
    ''' </summary>
    Protected Function RecordThatPredictionStartHonours() As DatabaseProductionProfile
        Return ParentModel.RecordHonouredBy(m_PredictionStartOption)
    End Function
    Public Overridable ReadOnly Property CumHydrocarbonAtPointThatPredictionStartHonours As Double
        Get
            Dim Record As DatabaseProductionProfile = RecordThatPredictionStartHonours()
            If Record Is Nothing OrElse Record.NoDataFound Then Return Double.NaN
            If HydrocarbonFluid = HydrocarbonFluids.Gas Then Return Record.ProdGas.Cumulative(0)
            Return Record.Oil.Cumulative(0)
        End Get
    End Property
    Public Overridable ReadOnly Property dQ_dXatPointThatPredictionStartHonours As Double
        Get
            Dim Record As DatabaseProductionProfile = RecordThatPredictionStartHonours()
            If Record Is Nothing OrElse Record.NoDataFound Then Return Double.NaN
            If HydrocarbonFluid = HydrocarbonFluids.Gas Then Return Record.ProdGas.RatePerProductionDay(0)
            Return Record.Oil.RatePerProductionDay(0)
        End Get
    End Property
    ''' <summary>
    ''' Makes the curve pass through the honoured record's point, keeping TechnicalUR (moving the
    ''' plateau value) or keeping the plateau value (moving TechnicalUR). True if done or nothing
    ''' to do.
    ''' </summary>
    Public Function Set_dQ_dX_ToHonorPredictionStartOption(Optional ByVal MaintainOption As OptionsWhenSettingRatesToHonourPredStartOption = OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR) As Boolean
        If m_PredictionStartOption = ParameterSpecification.UserSpecified Then Return True
        Dim Q As Double = CumHydrocarbonAtPointThatPredictionStartHonours
        Dim Rate As Double = dQ_dXatPointThatPredictionStartHonours
        If Double.IsNaN(Q) OrElse Double.IsNaN(Rate) OrElse Rate <= 0 Then Return False
        Return PassThroughPoint(Q, Rate, MaintainOption)
    End Function
    Friend Function PassThroughPoint(ByVal Q As Double, ByVal Rate As Double, ByVal MaintainOption As OptionsWhenSettingRatesToHonourPredStartOption) As Boolean
        If m_Equation = DeclineEquation.ftCcurve Then Return False
        If Q <= m_CumAtPlateauEnd AndAlso m_UsePlateau Then
            m_dQ_dX_OnPlateau = Rate
        ElseIf MaintainOption = OptionsWhenSettingRatesToHonourPredStartOption.MaintainPlateauRate Then
            If Rate >= m_dQ_dX_OnPlateau Then Return False
            Dim Ratio As Double = Rate / m_dQ_dX_OnPlateau, u As Double
            Select Case m_Equation
                Case DeclineEquation.ftHyperbolic : u = 1 - Ratio ^ (1 - m_bh)
                Case DeclineEquation.ftHarmonic : u = -Math.Log(Ratio) / HARMONIC_LOG_RATIO
                Case Else : u = 1 - Ratio
            End Select
            If u <= 0 Then Return False
            m_TechnicalUR = m_CumAtPlateauEnd + (Q - m_CumAtPlateauEnd) / u
        Else
            If Q >= m_TechnicalUR Then Return False
            Dim Shape As Double = dQ_dXAtCum(Q) / m_dQ_dX_OnPlateau
            If Shape <= 0 Then Return False
            m_dQ_dX_OnPlateau = Rate / Shape
        End If
        OnParametersChanged()
        Return True
    End Function
    ''' <summary>
    ''' Sets the curve from a nominal decline D_PerOpDay (per operating day: the edit forms divide
    ''' the typed yearly figure by 365.25) and a point (CumHC, Rate) on it: on the
    ''' plateau the point gives the plateau value; past it, the plateau value is chosen so the curve
    ''' passes through the point, and TechnicalUR follows from D.
    ''' </summary>
    Public Sub SetParametersFrom_D_and_dQ_dX(ByVal D_PerOpDay As Double, ByVal CumHC As Double, ByVal Rate As Double, ByVal CumAtPredStartHonoured As Double)
        If D_PerOpDay <= 0 OrElse Rate <= 0 Then Exit Sub
        If Not m_UsePlateau Then
            m_CumAtPlateauEnd = CumHC
            m_CumAtPlateauStart = CumHC
            m_dQ_dX_OnPlateau = Rate
        ElseIf CumHC <= m_CumAtPlateauEnd Then
            m_dQ_dX_OnPlateau = Rate
        Else
            ' Keep the nominal decline at the point: q(Q) for a decline starting at the point,
            ' extended back to the plateau end.
            Dim D As Double = D_PerOpDay
            m_dQ_dX_OnPlateau = Rate
            Dim Span As Double = Rate * InitialShapeSlope / D
            Dim u As Double = (CumHC - m_CumAtPlateauEnd) / (CumHC - m_CumAtPlateauEnd + Span)
            m_TechnicalUR = m_CumAtPlateauEnd + (CumHC - m_CumAtPlateauEnd) / Math.Max(0.000001, u)
            Dim Shape As Double = dQ_dXAtCum(CumHC) / m_dQ_dX_OnPlateau
            If Shape > 0 Then m_dQ_dX_OnPlateau = Rate / Shape
            OnParametersChanged()
            Exit Sub
        End If
        d_Nominal = D_PerOpDay
    End Sub
    ''' <summary>
    ''' Sets the plateau value, keeping the nominal decline; the plateau runs at least to CumHC.
    ''' </summary>
    Public Sub SetPlateau_dQ_dX_with_dQ_dX_And_CumHC(ByVal Value As Double, ByVal CumHC As Double)
        Dim D As Double = d_Nominal
        m_dQ_dX_OnPlateau = Value
        If m_UsePlateau AndAlso CumHC > m_CumAtPlateauEnd Then m_CumAtPlateauEnd = CumHC
        d_Nominal = D
    End Sub
#End Region

#Region "Measured data and fitting"
    ''' <summary>
    ''' The measured profile the fit uses: well tests when fitting to well tests, otherwise the
    ''' history.
    ''' </summary>
    Public ReadOnly Property PrimaryMeasuredProductionProfile As DatabaseProductionProfile
        Get
            Dim Entity As EntityInModelWithForecastProfile = ParentModel.ParentMsEntity
            If ParentModel.DeclineFitOption = ProductionModel.DeclineFitOptions.AutoFitWellTestData AndAlso TypeOf Entity Is Well Then Return CType(Entity, Well).WellTestProfile
            Return Entity.HistoricalProductionProfile
        End Get
    End Property
    Protected MustOverride Function GetArray_Measured_dQ_dX() As Double()
    Friend MustOverride Function GetArray_MeasuredCumulative() As Double()

    ''' <summary>
    ''' Fits the decline to the measured points past the plateau end: a straight line of dQ/dX
    ''' (exponential) or of its logarithm (harmonic), or of dQ/dX^(1-bh) (hyperbolic), against Q.
    ''' The plateau value and TechnicalUR follow from the line. False if there are too few points
    ''' or the points do not decline.
    ''' </summary>
    Public Function AutoFit() As Boolean
        Dim Rates() As Double = GetArray_Measured_dQ_dX()
        Dim Cums() As Double = GetArray_MeasuredCumulative()
        If Rates Is Nothing OrElse Cums Is Nothing OrElse m_Equation = DeclineEquation.ftCcurve Then Return False
        Dim xs As New List(Of Double), ys As New List(Of Double)
        For i As Integer = 0 To Math.Min(Rates.Length, Cums.Length) - 1
            If Rates(i) > 0 AndAlso Not Double.IsNaN(Cums(i)) AndAlso (Not m_UsePlateau OrElse Cums(i) >= m_CumAtPlateauEnd) Then
                xs.Add(Cums(i))
                Select Case m_Equation
                    Case DeclineEquation.ftHarmonic : ys.Add(Math.Log(Rates(i)))
                    Case DeclineEquation.ftHyperbolic : ys.Add(Rates(i) ^ (1 - m_bh))
                    Case Else : ys.Add(Rates(i))
                End Select
            End If
        Next
        If xs.Count < 2 Then Return False
        Dim mx As Double = xs.Average, my As Double = ys.Average, sxy As Double = 0, sxx As Double = 0
        For i As Integer = 0 To xs.Count - 1
            sxy += (xs(i) - mx) * (ys(i) - my)
            sxx += (xs(i) - mx) ^ 2
        Next
        If sxx = 0 Then Return False
        Dim Slope As Double = sxy / sxx
        If Slope >= 0 Then Return False
        Dim Intercept As Double = my - Slope * mx
        If Not m_UsePlateau Then
            m_CumAtPlateauEnd = xs.Min
            m_CumAtPlateauStart = m_CumAtPlateauEnd
        End If
        Dim y0 As Double = Intercept + Slope * m_CumAtPlateauEnd
        Select Case m_Equation
            Case DeclineEquation.ftHarmonic
                m_dQ_dX_OnPlateau = Math.Exp(y0)
                m_TechnicalUR = m_CumAtPlateauEnd + HARMONIC_LOG_RATIO / -Slope
            Case DeclineEquation.ftHyperbolic
                If y0 <= 0 Then Return False
                m_dQ_dX_OnPlateau = y0 ^ (1 / (1 - m_bh))
                m_TechnicalUR = -Intercept / Slope
            Case Else
                If y0 <= 0 Then Return False
                m_dQ_dX_OnPlateau = y0
                m_TechnicalUR = -Intercept / Slope
        End Select
        OnParametersChanged()
        Return True
    End Function

    ''' <summary>
    ''' A subsidiary trend (a ratio linear in Q from the plateau end to TechnicalUR) through two
    ''' points, as {value at plateau end, value at TechnicalUR}. A negative end value is set to zero
    ''' by turning the line about the honoured point. {NaN, NaN} if the points do not define a line.
    ''' </summary>
    Friend Function GetSubsidiaryTrendFromTwoPoints(ByVal Cum1 As Double, ByVal Value1 As Double, ByVal Cum2 As Double, ByVal Value2 As Double, ByVal ActionOnNegativeValues As SubsidiaryTrendActionOnNegativeValues) As Double()
        If Double.IsNaN(Cum1) OrElse Double.IsNaN(Cum2) OrElse Double.IsNaN(Value1) OrElse Double.IsNaN(Value2) OrElse Cum1 = Cum2 Then Return New Double() {Double.NaN, Double.NaN}
        Dim Slope As Double = (Value2 - Value1) / (Cum2 - Cum1)
        Return TrendEndValues(Cum1, Value1, Cum2, Value2, Slope, ActionOnNegativeValues)
    End Function
    Private Function TrendEndValues(ByVal Cum1 As Double, ByVal Value1 As Double, ByVal Cum2 As Double, ByVal Value2 As Double, ByVal Slope As Double, ByVal ActionOnNegativeValues As SubsidiaryTrendActionOnNegativeValues) As Double()
        Dim CumHonoured As Double = If(ActionOnNegativeValues = SubsidiaryTrendActionOnNegativeValues.HonourFirstPoint, Cum1, Cum2)
        Dim ValueHonoured As Double = If(ActionOnNegativeValues = SubsidiaryTrendActionOnNegativeValues.HonourFirstPoint, Value1, Value2)
        Dim QStart As Double = m_CumAtPlateauEnd, QEnd As Double = TechnicalUR
        Dim Initial As Double = ValueHonoured + Slope * (QStart - CumHonoured)
        Dim Terminal As Double = ValueHonoured + Slope * (QEnd - CumHonoured)
        If ValueHonoured < 0 Then ValueHonoured = 0
        If Initial < 0 Then
            ' Turn the line about the honoured point so it starts at zero.
            Initial = 0
            If CumHonoured > QStart Then Terminal = ValueHonoured + (ValueHonoured / (CumHonoured - QStart)) * (QEnd - CumHonoured) Else Terminal = ValueHonoured
        End If
        If Terminal < 0 Then
            Terminal = 0
            If QEnd > CumHonoured Then Initial = ValueHonoured + (ValueHonoured / (QEnd - CumHonoured)) * (CumHonoured - QStart) Else Initial = ValueHonoured
        End If
        Return New Double() {Initial, Terminal}
    End Function
    ''' <summary>
    ''' Least-squares fit of a subsidiary trend to measured values against the measured cumulative
    ''' (through the anchor point if one is given), as {initial, terminal}; {NaN, NaN} on failure.
    ''' </summary>
    Friend Function AutoFitSubsidiaryTrend(ByVal MeasuredValues() As Double, ByVal AnchorCum As Double, ByVal AnchorValue As Double) As Double()
        Dim Cums() As Double = GetArray_MeasuredCumulative()
        If MeasuredValues Is Nothing OrElse Cums Is Nothing Then Return New Double() {Double.NaN, Double.NaN}
        Dim xs As New List(Of Double), ys As New List(Of Double)
        For i As Integer = 0 To Math.Min(MeasuredValues.Length, Cums.Length) - 1
            If Not Double.IsNaN(MeasuredValues(i)) AndAlso Not Double.IsInfinity(MeasuredValues(i)) AndAlso Not Double.IsNaN(Cums(i)) Then
                xs.Add(Cums(i)) : ys.Add(MeasuredValues(i))
            End If
        Next
        Dim Anchored As Boolean = Not Double.IsNaN(AnchorCum) AndAlso Not Double.IsNaN(AnchorValue)
        If xs.Count < If(Anchored, 1, 2) Then Return New Double() {Double.NaN, Double.NaN}
        Dim cx As Double, cy As Double
        If Anchored Then
            cx = AnchorCum : cy = AnchorValue
        Else
            cx = xs.Average : cy = ys.Average
        End If
        Dim sxy As Double = 0, sxx As Double = 0
        For i As Integer = 0 To xs.Count - 1
            sxy += (xs(i) - cx) * (ys(i) - cy)
            sxx += (xs(i) - cx) ^ 2
        Next
        Dim Slope As Double = If(sxx = 0, 0, sxy / sxx)
        Return TrendEndValues(cx, cy, cx, cy, Slope, SubsidiaryTrendActionOnNegativeValues.HonourFirstPoint)
    End Function
#End Region

#Region "Settings from the edit forms and charts"
    Public ReadOnly Property ParentOilWaterDeclineModel As DeclineModel_OilWater
        Get
            Return ParentModel.OilWaterDeclineModel
        End Get
    End Property
    ''' <summary>
    ''' The value of dQ/dX at which the curve reaches TechnicalUR (zero, or a thousandth of the
    ''' plateau value for a harmonic decline).
    ''' </summary>
    Public ReadOnly Property CutOffForTechnicalUR As Double
        Get
            If m_Equation = DeclineEquation.ftHarmonic Then Return m_dQ_dX_OnPlateau * Math.Exp(-HARMONIC_LOG_RATIO)
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' The plateau value, as the user gives it.
    ''' </summary>
    Public Property Specified_dQ_dX As Double
        Get
            Return m_dQ_dX_OnPlateau
        End Get
        Set(value As Double)
            dQ_dX_OnPlateau = value
        End Set
    End Property
    ''' <summary>
    ''' Sets TechnicalUR so that the curve falls to CutOffValue at cumulative UR, keeping the
    ''' plateau.
    ''' </summary>
    Public Sub SetURwithCutOff(ByVal UR As Double, ByVal CutOffValue As Double)
        If m_Equation = DeclineEquation.ftCcurve Then
            MovableHCIIP = UR
        Else
            Dim Ratio As Double = If(m_dQ_dX_OnPlateau > 0, Math.Max(0, CutOffValue) / m_dQ_dX_OnPlateau, 0), u As Double
            If Ratio >= 1 Then Exit Sub
            Select Case m_Equation
                Case DeclineEquation.ftHyperbolic : u = 1 - Ratio ^ (1 - m_bh)
                Case DeclineEquation.ftHarmonic : u = If(Ratio > 0, Math.Min(1, -Math.Log(Ratio) / HARMONIC_LOG_RATIO), 1)
                Case Else : u = 1 - Ratio
            End Select
            If u <= 0 OrElse UR <= m_CumAtPlateauEnd Then Exit Sub
            m_TechnicalUR = m_CumAtPlateauEnd + (UR - m_CumAtPlateauEnd) / u
        End If
        OnParametersChanged()
    End Sub
    ''' <summary>
    ''' Sets the plateau value and TechnicalUR so that the curve passes through (Q1, Rate1) and
    ''' (Q2, Rate2), by bisection on TechnicalUR. A C-curve takes Q2 as MovableHCIIP; a rate on one
    ''' also passes through (Q1, Rate1).
    ''' </summary>
    Public Sub Set_Plateau_dQ_dXandTechURFromTwoPointsIn_Q_and_dQ_dX(ByVal Q1 As Double, ByVal Rate1 As Double, ByVal Q2 As Double, ByVal Rate2 As Double)
        If m_Equation = DeclineEquation.ftCcurve AndAlso TypeOf Me Is DeclineModel_Rate AndAlso Rate1 > 0 AndAlso Q2 > 0 Then
            MovableHCIIP = Q2
            m_dQ_dX_OnPlateau = 1
            m_dQ_dX_OnPlateau = Rate1 / dQ_dXAtCum(Q1)
            OnParametersChanged()
            Exit Sub
        End If
        If m_Equation = DeclineEquation.ftCcurve AndAlso Q2 > 0 Then MovableHCIIP = Q2
        If m_Equation = DeclineEquation.ftCcurve OrElse Q1 = Q2 OrElse Rate1 <= 0 Then Exit Sub
        If Q2 < Q1 Then
            Dim t As Double = Q1 : Q1 = Q2 : Q2 = t
            t = Rate1 : Rate1 = Rate2 : Rate2 = t
        End If
        If Rate2 >= Rate1 Then Exit Sub
        Dim Low As Double = Q2, High As Double = Q2 + 1000 * (Q2 - Math.Min(Q1, m_CumAtPlateauEnd) + 1)
        For i As Integer = 1 To 100
            Dim Mid As Double = 0.5 * (Low + High)
            m_TechnicalUR = Mid
            m_dQ_dX_OnPlateau = 1
            Dim Shape1 As Double = dQ_dXAtCum(Q1), Shape2 As Double = dQ_dXAtCum(Q2)
            If Shape1 <= 0 OrElse Rate1 * Shape2 / Shape1 < Rate2 Then Low = Mid Else High = Mid
        Next
        m_TechnicalUR = 0.5 * (Low + High)
        m_dQ_dX_OnPlateau = 1
        Dim Shape As Double = dQ_dXAtCum(Q1)
        If Shape > 0 Then m_dQ_dX_OnPlateau = Rate1 / Shape
        OnParametersChanged()
    End Sub
    Public Overridable Sub MoveToPointOnCurves_CumLiquid(ByVal CumLiquid As Double)
        ParentOilWaterDeclineModel.MoveToPointOnCurves_CumLiquid(CumLiquid)
        MoveToPointOnCurves_CumHC(ParentOilWaterDeclineModel.CumOil)
    End Sub
    ''' <summary>
    ''' Dragging on a rate against cumulative chart: the first point sets the plateau value, a later
    ''' one is honoured keeping TechnicalUR.
    ''' </summary>
    Friend Sub MovePointsOnRateCumChart(ByVal CumVals() As Double, ByVal RateVals() As Double, ByVal IndexOfPointBeingDragged As Integer)
        Dim Rate As Double = RateVals(IndexOfPointBeingDragged) / ParentModel.FactorToConvertFromOperatingDayRateToChartRate
        If IndexOfPointBeingDragged = 0 OrElse (m_UsePlateau AndAlso CumVals(IndexOfPointBeingDragged) <= m_CumAtPlateauEnd) Then
            dQ_dX_OnPlateau = Rate
        Else
            PassThroughPoint(CumVals(IndexOfPointBeingDragged), Rate, OptionsWhenSettingRatesToHonourPredStartOption.MaintainTechUR)
        End If
    End Sub
    Friend Sub MovePointsOnRateTimeChart(ByVal OADates() As Double, ByVal RateVals() As Double, ByVal IndexOfPointBeingDragged As Integer)
        MoveToPointOnCurves_Date(Date.FromOADate(OADates(IndexOfPointBeingDragged)))
        Dim Cums(OADates.Length - 1) As Double
        Cums(IndexOfPointBeingDragged) = m_CumHydrocarbon
        MovePointsOnRateCumChart(Cums, RateVals, IndexOfPointBeingDragged)
    End Sub
#End Region

    Public Overridable Sub CopyAllValuesFromAnotherModel(ByVal ModelToBeCopied As DeclineModel)
        With ModelToBeCopied
            m_Equation = .m_Equation
            m_UsePlateau = .m_UsePlateau
            m_CumAtPlateauStart = .m_CumAtPlateauStart
            m_CumAtPlateauEnd = .m_CumAtPlateauEnd
            m_dQ_dX_OnPlateau = .m_dQ_dX_OnPlateau
            m_TechnicalUR = .m_TechnicalUR
            m_bh = .m_bh
            CutOff = .CutOff
            ac = .ac : m_bc = .m_bc : cc = .cc
            Area = .Area
            MovableHCIIP = .MovableHCIIP
            m_PredictionStartOption = .m_PredictionStartOption
            m_CumHydrocarbon = .m_CumHydrocarbon
            m_dQ_dX = .m_dQ_dX
        End With
    End Sub
    ''' <summary>
    ''' Scales every cumulative of the model (and rates, for a rate decline) by Multiplier.
    ''' </summary>
    Public Overridable Sub ScaleVolumes(ByVal Multiplier As Double)
        m_CumAtPlateauStart *= Multiplier
        m_CumAtPlateauEnd *= Multiplier
        m_TechnicalUR *= Multiplier
        MovableHCIIP *= Multiplier
        m_CumHydrocarbon *= Multiplier
    End Sub

End Class
