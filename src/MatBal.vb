''' <summary>
''' Tank material balance of a reservoir (field units: stb, scf, psia, °F). The pore volume, which
''' shrinks with pore compressibility as pressure falls, must hold what remains of the oil, water
''' and free gas; the pressure is the one at which it does. Oil below the bubble point releases
''' solution gas linearly with pressure.
''' </summary>
Public Class MatBal

    Private Const ATMOSPHERIC_PRESSURE As Double = 14.6959488
    Private Const WATER_FVF As Double = 1.0#
    Private m_Parent As ReservoirProperties

    Public UseForReservoirPressure As Boolean
    Private m_STOIIP, m_GIIP, m_WIIP As Double
    Private m_ResTemp As Double = 200
    Private m_InitResPress As Double = 3000
    Private m_OilFVF As Double = 1.2
    Private m_InitialSolutionGOR, m_InitialCGR As Double
    Private m_BubblePointPressure As Double
    Private m_OilCompressibilityAboveBubblePt As Double = 0.00001
    Private m_PoreCompressibility As Double = 0.000004
    Private m_EquilibriumFGLR As Double = Double.NaN
    ''' <summary>
    ''' Oil, gas (free and dissolved) and water now in place, from which the pressure is found.
    ''' </summary>
    Public OIP, GIP, WIP As Double
    Private m_Pressure As Double = Double.NaN

    Public Sub New(ByVal Parent As ReservoirProperties)
        m_Parent = Parent
    End Sub

#Region "Input values"
    Public ReadOnly Property STOIIP As Double
        Get
            Return m_STOIIP
        End Get
    End Property
    ''' <summary>
    ''' All gas initially in place, free and in solution.
    ''' </summary>
    Public ReadOnly Property GIIP As Double
        Get
            Return m_GIIP
        End Get
    End Property
    Public ReadOnly Property WIIP As Double
        Get
            Return m_WIIP
        End Get
    End Property
    ''' <summary>
    ''' Gas initially in solution in the oil, never more than GIIP.
    ''' </summary>
    Public ReadOnly Property SGIIP As Double
        Get
            Return SolutionGasFromOilAndGas(m_STOIIP, m_GIIP, m_InitialSolutionGOR, InitialGasFVF)
        End Get
    End Property
    Public ReadOnly Property ResTemp As Double
        Get
            Return m_ResTemp
        End Get
    End Property
    Public ReadOnly Property ResTempInRankine As Double
        Get
            Return m_ResTemp + 459.67
        End Get
    End Property
    Public ReadOnly Property InitResPress As Double
        Get
            Return m_InitResPress
        End Get
    End Property
    Public ReadOnly Property OilFVF As Double
        Get
            Return m_OilFVF
        End Get
    End Property
    Public ReadOnly Property InitialSolutionGOR As Double
        Get
            Return m_InitialSolutionGOR
        End Get
    End Property
    Public ReadOnly Property InitialCGR As Double
        Get
            Return m_InitialCGR
        End Get
    End Property
    Public ReadOnly Property BubblePointPressure As Double
        Get
            Return m_BubblePointPressure
        End Get
    End Property
    Public ReadOnly Property OilCompressibilityAboveBubblePt As Double
        Get
            Return m_OilCompressibilityAboveBubblePt
        End Get
    End Property
    Public ReadOnly Property PoreCompressibility As Double
        Get
            Return m_PoreCompressibility
        End Get
    End Property
    ''' <summary>
    ''' True when the equilibrium free-gas:liquid ratio is given rather than calculated.
    ''' </summary>
    Public ReadOnly Property FixedFGLR As Boolean
        Get
            Return Not Double.IsNaN(m_EquilibriumFGLR)
        End Get
    End Property
    ''' <summary>
    ''' The given ratio if fixed; otherwise the gas released from solution per stb at the current
    ''' pressure.
    ''' </summary>
    Public ReadOnly Property EquilibriumFreeGasLiquidRatio As Double
        Get
            If FixedFGLR Then Return m_EquilibriumFGLR
            Return Math.Max(0, m_InitialSolutionGOR - CurrentSolutionGOR)
        End Get
    End Property

    Public Sub SetupOilGasWaterModel(ByVal STOIIP As Double, ByVal GIIP As Double, ByVal WIIP As Double, ByVal ResTemp As Double, ByVal InitResPress As Double, ByVal OilFVF As Double, ByVal InitialSolutionGOR As Double, ByVal InitialCGR As Double, ByVal BubblePointPressure As Double, ByVal OilCompressibilityAboveBubblePt As Double, ByVal PoreCompressibility As Double, Optional ByVal EquilibriumFGLR As Double = Double.NaN)
        m_STOIIP = STOIIP : m_GIIP = GIIP : m_WIIP = WIIP
        m_ResTemp = ResTemp : m_InitResPress = InitResPress : m_OilFVF = OilFVF
        m_InitialSolutionGOR = InitialSolutionGOR : m_InitialCGR = InitialCGR
        m_BubblePointPressure = BubblePointPressure
        m_OilCompressibilityAboveBubblePt = OilCompressibilityAboveBubblePt
        m_PoreCompressibility = PoreCompressibility
        m_EquilibriumFGLR = EquilibriumFGLR
        OIP = STOIIP : GIP = GIIP : WIP = WIIP
        m_Pressure = Double.NaN
    End Sub

    ''' <summary>
    ''' Solution gas given the oil and the total gas in place: the oil's GOR times the oil, but
    ''' never more than the gas there is.
    ''' </summary>
    Public Shared Function SolutionGasFromOilAndGas(ByVal OilInPlace As Double, ByVal GasInPlace As Double, ByVal SolutionGOR As Double, ByVal GasFVF As Double) As Double
        Dim Solution As Double = OilInPlace * SolutionGOR
        If GasInPlace < Solution Then Solution = GasInPlace
        Return Math.Max(0, Solution)
    End Function
#End Region

#Region "PVT"
    Private ReadOnly Property GasSpecificGravity As Double
        Get
            Dim SG As Double = 0
            If m_Parent IsNot Nothing AndAlso m_Parent.GasComposition IsNot Nothing Then SG = m_Parent.GasComposition.SpecificGravity(0)
            If Not SG > 0 Then SG = 0.7
            Return SG
        End Get
    End Property
    ''' <summary>
    ''' Gas deviation factor by the Papay correlation, with Sutton's pseudo-critical properties.
    ''' </summary>
    Private Function ZFactorAt(ByVal p As Double) As Double
        Dim SG As Double = GasSpecificGravity
        Dim Tpc As Double = 169.2 + 349.5 * SG - 74.0 * SG * SG
        Dim Ppc As Double = 756.8 - 131.0 * SG - 3.6 * SG * SG
        Dim Tr As Double = ResTempInRankine / Tpc, Pr As Double = p / Ppc
        Dim z As Double = 1 - 3.52 * Pr / 10 ^ (0.9813 * Tr) + 0.274 * Pr * Pr / 10 ^ (0.8157 * Tr)
        Return Math.Max(0.2, z)
    End Function
    ''' <summary>
    ''' Gas formation volume factor in reservoir barrels per scf.
    ''' </summary>
    Private Function GasFVFAt(ByVal p As Double) As Double
        Return 0.00504 * ZFactorAt(p) * ResTempInRankine / Math.Max(p, ATMOSPHERIC_PRESSURE)
    End Function
    Private ReadOnly Property InitialGasFVF As Double
        Get
            Return GasFVFAt(m_InitResPress)
        End Get
    End Property
    Private ReadOnly Property EffectiveBubblePoint As Double
        Get
            If m_BubblePointPressure > 0 Then Return Math.Min(m_BubblePointPressure, m_InitResPress)
            Return m_InitResPress
        End Get
    End Property
    Private Function SolutionGORAt(ByVal p As Double) As Double
        Dim Pb As Double = EffectiveBubblePoint
        If p >= Pb OrElse Pb <= 0 Then Return m_InitialSolutionGOR
        Return m_InitialSolutionGOR * Math.Max(0, p) / Pb
    End Function
    ''' <summary>
    ''' Oil FVF: expands with oil compressibility from initial pressure down to the bubble point,
    ''' then falls linearly towards 1 as gas leaves solution.
    ''' </summary>
    Private Function OilFVFAt(ByVal p As Double) As Double
        Dim Pb As Double = EffectiveBubblePoint
        Dim Bob As Double = m_OilFVF * Math.Exp(m_OilCompressibilityAboveBubblePt * (m_InitResPress - Pb))
        If p >= Pb Then Return m_OilFVF * Math.Exp(m_OilCompressibilityAboveBubblePt * (m_InitResPress - p))
        Return 1 + (Bob - 1) * Math.Max(0, p) / Pb
    End Function
    ''' <summary>
    ''' Gas viscosity (cp) by Lee, Gonzalez and Eakin.
    ''' </summary>
    Private Function GasViscosityAt(ByVal p As Double) As Double
        Dim T As Double = ResTempInRankine, Mw As Double = 28.97 * GasSpecificGravity
        Dim Density As Double = 1.4935 * 0.001 * p * Mw / (ZFactorAt(p) * T) ' g/cm3
        Dim K As Double = (9.4 + 0.02 * Mw) * T ^ 1.5 / (209 + 19 * Mw + T)
        Dim X As Double = 3.5 + 986 / T + 0.01 * Mw
        Dim Y As Double = 2.4 - 0.2 * X
        Return 0.0001 * K * Math.Exp(X * Density ^ Y)
    End Function
#End Region

#Region "State"
    ''' <summary>
    ''' In place at prediction start: initially in place less the reservoir's cumulatives produced
    ''' (plus those injected), leaving out any flow between tanks.
    ''' </summary>
    Public Sub Initialise_IgnoringInterTankFlows()
        If m_Parent Is Nothing Then Exit Sub
        OIP = m_STOIIP - m_Parent.CumOilAtPredStart
        GIP = m_GIIP - m_Parent.CumProdGasAtPredStart + m_Parent.CumGasInjAtPredStart
        WIP = m_WIIP - m_Parent.CumWaterAtPredStart + m_Parent.CumWaterInjAtPredStart
        m_Pressure = Double.NaN
    End Sub
    ''' <summary>
    ''' Finds the pressure at which the remaining fluids fill the pore volume, by bisection between
    ''' atmospheric pressure and twice the initial pressure.
    ''' </summary>
    Public Sub Update()
        Dim Lower As Double = ATMOSPHERIC_PRESSURE, Upper As Double = 2 * Math.Max(m_InitResPress, ATMOSPHERIC_PRESSURE)
        If ExcessVolume(Lower) > 0 Then
            m_Pressure = Lower
            Exit Sub
        End If
        For i As Integer = 1 To 100
            Dim Mid As Double = 0.5 * (Lower + Upper)
            If ExcessVolume(Mid) > 0 Then Upper = Mid Else Lower = Mid
            If Upper - Lower < 0.001 Then Exit For
        Next
        m_Pressure = 0.5 * (Lower + Upper)
    End Sub
    ''' <summary>
    ''' Volume of the remaining fluids at pressure p less the pore volume there (reservoir barrels).
    ''' </summary>
    Private Function ExcessVolume(ByVal p As Double) As Double
        Dim Pi As Double = m_InitResPress
        Dim FreeGasInitial As Double = Math.Max(0, m_GIIP - SGIIP)
        Dim PoreVolumeInitial As Double = m_STOIIP * m_OilFVF + m_WIIP * WATER_FVF + FreeGasInitial * InitialGasFVF
        Dim PoreVolume As Double = PoreVolumeInitial * (1 - m_PoreCompressibility * (Pi - p))
        Return ReservoirFluidVolumeFromSurfaceVolumesAndPressure(Math.Max(0, OIP), GIP, WIP, p, True) - PoreVolume
    End Function

    Public ReadOnly Property Pressure As Double
        Get
            If Double.IsNaN(m_Pressure) Then Update()
            Return m_Pressure
        End Get
    End Property
    ''' <summary>
    ''' Reservoir volume (rb) of surface volumes of oil, gas and water at pressure p. With
    ''' GasIncludesSolutionGas, the gas dissolved in the oil at p is taken off the gas first.
    ''' </summary>
    Public Function ReservoirFluidVolumeFromSurfaceVolumesAndPressure(ByVal Oil As Double, ByVal Gas As Double, ByVal Water As Double, ByVal p As Double, ByVal GasIncludesSolutionGas As Boolean) As Double
        Dim FreeGas As Double = Gas
        If GasIncludesSolutionGas Then FreeGas = Math.Max(0, Gas - Oil * SolutionGORAt(p))
        Return Oil * OilFVFAt(p) + Water * WATER_FVF + FreeGas * GasFVFAt(p)
    End Function
    Public Function GasFVFAtGivenPressure(ByVal p As Double) As Double
        Return GasFVFAt(p)
    End Function
    ''' <summary>
    ''' Condensate-gas ratio now: the initial ratio, falling in proportion to pressure below the
    ''' initial pressure as condensate drops out in the reservoir.
    ''' </summary>
    Public ReadOnly Property CurrentCGR As Double
        Get
            If m_InitResPress <= 0 Then Return m_InitialCGR
            Return m_InitialCGR * Math.Min(1, Pressure / m_InitResPress)
        End Get
    End Property
    ''' <summary>
    ''' Pressure whose pseudo-pressure is m (bisection up to three times the initial pressure).
    ''' </summary>
    Public Function PressureFromPseudoPressure(ByVal m As Double) As Double
        Dim Low As Double = ATMOSPHERIC_PRESSURE, High As Double = 3 * Math.Max(m_InitResPress, ATMOSPHERIC_PRESSURE)
        If m <= 0 Then Return Low
        For i As Integer = 1 To 60
            Dim Mid As Double = 0.5 * (Low + High)
            If PseudoPressure(Mid) < m Then Low = Mid Else High = Mid
        Next
        Return 0.5 * (Low + High)
    End Function
    Public ReadOnly Property Zfact As Double
        Get
            Return ZFactorAt(Pressure)
        End Get
    End Property
    ''' <summary>
    ''' Gas formation volume factor at the current pressure (rb/scf).
    ''' </summary>
    Public ReadOnly Property CurrentGasFVF As Double
        Get
            Return GasFVFAt(Pressure)
        End Get
    End Property
    Public ReadOnly Property CurrentGasViscosity As Double
        Get
            Return GasViscosityAt(Pressure)
        End Get
    End Property
    Public ReadOnly Property CurrentSolutionGOR As Double
        Get
            Return SolutionGORAt(Pressure)
        End Get
    End Property
    ''' <summary>
    ''' Real-gas pseudo-pressure m(p), the integral of 2p/(µz) from atmospheric pressure to p
    ''' (trapezium rule, 100 steps).
    ''' </summary>
    Public Function PseudoPressure(ByVal p As Double) As Double
        Const STEPS As Integer = 100
        Dim h As Double = (p - ATMOSPHERIC_PRESSURE) / STEPS, Sum As Double = 0
        For i As Integer = 0 To STEPS
            Dim pp As Double = ATMOSPHERIC_PRESSURE + i * h
            Dim Term As Double = 2 * pp / (GasViscosityAt(pp) * ZFactorAt(pp))
            If i = 0 Or i = STEPS Then Sum += 0.5 * Term Else Sum += Term
        Next
        Return Sum * h
    End Function
#End Region

    Public Sub Delete()
        m_Parent = Nothing
    End Sub

End Class
