' Supplies the unit label strings that the display uses, in either a metric or a field set chosen
' by one flag. Setting IsMetric rewrites every public label field in one pass, and the constructor
' goes through that property, so the fields are filled as soon as an instance exists. Units turns
' the same flag into a Module1.UnitsSystem value. The chart rate labels add an operating or
' calendar suffix, chosen by IsCalendarDayInCharts at the moment they are read.
Option Strict On
Option Explicit On

Public Class UnitsLabel
    ''' <summary>
    ''' These label fields are public and writable, but any value assigned directly lasts only until
    ''' IsMetric is set again, because that overwrites every one of them.
    ''' </summary>
    Public LiqVolume, GasVolume As String
    Public LiqRate, GasRate_k As String, GasRate_MM As String
    Public PressureAbs As String
    Public GasProductivityIndex As String
    Public LiquidProductivityIndex As String
    Public Area As String
    Public PresDependency As String
    Public Pressure As String
    Public Temperature As String
    Public LiqToLiqRatio As String
    Public LiqToGasRatio As String
    Public GasToLiqRatio As String
    Public perLiqVol As String
    Public per_MM_LiqVol As String
    Public perGasVol As String
    Public per_B_GasVol As String
    Public Compressibility As String
    Public OilDensity As String
    Public PressurePerLiquidRate As String
    Public PressurePerGasRate As String
    Public PressureToPressureRatio As String
    Public Gpp_A_Factor As String
    Public Gpp_F_Factor As String
    Public PowerRate As String
    Public perPowerProduced As String
    Public PowerPerLiquidRate As String
    Public PowerPerGasRate As String
    Public GasRatePerPower As String
    Public LiquidRatePerPower As String
    Public GhgPerLiquidVol As String
    Public GhgPerGasVol As String
    Public GhgRate As String
    Public perGHG As String
    ''' <summary>
    ''' Backing store for IsMetric; it changes only through the property setter, so the flag and the
    ''' label fields cannot drift apart.
    ''' </summary>
    Private m_IsMetric As Boolean

    ''' <summary>
    ''' Worked out from IsMetric on each read rather than stored, so it always matches the current
    ''' label set.
    ''' </summary>
    Friend ReadOnly Property Units As FUTURE.Module1.UnitsSystem
        Get
            Dim UseUnits As FUTURE.Module1.UnitsSystem

            If IsMetric Then
                UseUnits = FUTURE.Module1.UnitsSystem.ftMetric
            Else
                UseUnits = FUTURE.Module1.UnitsSystem.ftField
            End If
            Return UseUnits
        End Get
    End Property

    Public Sub New(Optional ByVal UseMetric As Boolean = False)
        ' Assigns through the property rather than m_IsMetric so the setter fills all labels; the
        ' default False gives field units.
        IsMetric = UseMetric
    End Sub

    Public Property IsMetric() As Boolean
        Get
            Return m_IsMetric

        End Get
        Set(ByVal Value As Boolean)
            ' The flag is stored before the labels are rebuilt, and the rebuild runs on every
            ' assignment, even when the value has not changed.
            m_IsMetric = Value

            If m_IsMetric Then
                SetToMetricUnits()
            Else
                SetToFieldUnits()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Each label field gets a metric value here; any label field added to the class must also be
    ''' set here and in SetToFieldUnits, or it keeps the other system's text.
    ''' </summary>
    Private Sub SetToMetricUnits()
        LiqVolume = "MM sm³"
        GasVolume = "B sm³"
        LiqRate = "sm³/day"
        GasRate_k = "k sm³/day"
        GasRate_MM = "MM sm³/day"
        PressureAbs = "bara"
        GasProductivityIndex = "k sm³/day/bar"
        LiquidProductivityIndex = "sm³/day/bar"
        ' Area, PowerRate, perPowerProduced, GhgRate and perGHG get the same text in both sets.
        Area = "km²"
        PresDependency = "/1000 bar"
        Pressure = "bar"
        Temperature = "°C"
        LiqToLiqRatio = "rm³/sm³"
        GasToLiqRatio = "k sm³/sm³"
        LiqToGasRatio = "sm³/ksm³"
        perLiqVol = "per sm³"
        per_MM_LiqVol = "per MM sm³"
        perGasVol = "per k sm³"
        per_B_GasVol = "per B sm³"
        Compressibility = "V/V per bar"
        ' The two systems show different kinds of quantity here: a density in kg/m³ for metric,
        ' but °API gravity for field units.
        OilDensity = "kg/m³"
        PressurePerLiquidRate = "bar per sm³/day"
        PressurePerGasRate = "bar per k sm³/day"
        PressureToPressureRatio = "bar/bar"
        Gpp_A_Factor = "(bar².day)/(cp.ksm³)"
        Gpp_F_Factor = "(bar².day²)/(cp.(ksm³)²)"
        PowerRate = "kW"
        perPowerProduced = "per kWh"
        PowerPerLiquidRate = "kW per sm³/day"
        PowerPerGasRate = "kW per k sm³/day"
        GasRatePerPower = "k sm³/day per kW"
        LiquidRatePerPower = "sm³/day per kW"
        GhgPerLiquidVol = "tonne CO₂e per sm³"
        GhgPerGasVol = "tonne CO₂e per k sm³"
        GhgRate = "tonne CO₂e /day"
        perGHG = "per tonne CO₂e"
    End Sub

    ''' <summary>
    ''' Mirrors SetToMetricUnits field for field, with oilfield unit strings in place of the metric
    ''' ones.
    ''' </summary>
    Private Sub SetToFieldUnits()
        LiqVolume = "MM stb"
        GasVolume = "B scf"
        LiqRate = "stb/day"
        GasRate_k = "k scf/day"
        GasRate_MM = "MM scf/day"
        PressureAbs = "psia"
        GasProductivityIndex = "kscf/day/psi"
        LiquidProductivityIndex = "stb/day/psi"
        Area = "km²"
        PresDependency = "/1000 psi"
        Pressure = "psi"
        Temperature = "°F"
        LiqToLiqRatio = "rb/stb"
        GasToLiqRatio = "kscf/stb"
        LiqToGasRatio = "stb/MMscf"
        perLiqVol = "per stb"
        per_MM_LiqVol = "per MM stb"
        perGasVol = "per kscf"
        per_B_GasVol = "per B scf"
        Compressibility = "V/V per psi"
        OilDensity = "°API"
        PressurePerLiquidRate = "psi per stb/day"
        PressurePerGasRate = "psi per kscf/day"
        PressureToPressureRatio = "psi/psi"
        Gpp_A_Factor = "(psi².day)/(cp.kscf)"
        Gpp_F_Factor = "(psi².day²)/(cp.(kscf)²)"
        PowerRate = "kW"
        perPowerProduced = "per kWh"
        PowerPerLiquidRate = "kW per stb/day"
        PowerPerGasRate = "kW per kscf/day"
        GasRatePerPower = "kscf/day per kW"
        LiquidRatePerPower = "stb/day per kW"
        GhgPerLiquidVol = "tonne CO₂e per stb"
        GhgPerGasVol = "tonne CO₂e per kscf"
        GhgRate = "tonne CO₂e /day"
        perGHG = "per tonne CO₂e"
    End Sub

    ''' <summary>
    ''' Read on each call to ChartRateSuffix, so changing it alters the chart labels without
    ''' resetting IsMetric.
    ''' </summary>
    Public IsCalendarDayInCharts As Boolean = False
    Private Function ChartRateSuffix() As String
        If IsCalendarDayInCharts Then
            ChartRateSuffix = " (calendar)"
        Else
            ChartRateSuffix = " (operating)"
        End If
    End Function

    Public ReadOnly Property GasRateInChart() As String
        Get
            ' With metric units and IsCalendarDayInCharts False this yields "k sm³/day
            ' (operating)".
            Return GasRate_k & ChartRateSuffix()
        End Get
    End Property

    Public ReadOnly Property LiqRateInChart() As String
        Get
            Return LiqRate & ChartRateSuffix()
        End Get
    End Property


End Class
