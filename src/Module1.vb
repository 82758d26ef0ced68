Option Strict On
Option Explicit On
Imports FutureNet

Partial Module Module1

#Region " Enumerators"
    Public Enum RegistryRootKey As Integer
        'See the following page for an explanation of these constants:
        'http://msdn.microsoft.com/library/default.asp?url=/library/en-us/sysinfo/base/registry.asp
        ftHKEY_CURRENT_USER = 0
        ftHKEY_CLASSES_ROOT = 1
        ftHKEY_LOCAL_MACHINE = 2
        ftHKEY_USERS = 3
    End Enum
    Public Enum ConnectionType As Integer
        Unknown = 0
        SqlClient = 1
        SqlCe = 2
        OleDb = 3
        Odbc = 4
        OdpOracle = 5
        VistaDb = 6
        SQLite = 7
    End Enum
    Public Enum UnitsSystem As Integer
        ftMetric = 1
        ftField = 2
    End Enum
    Public Enum PhysicalQuantityList As Integer
        ftPressure = 1
        ftLiquidRate = 2
        ftLiquidCumulative = 3
        ftGasRate = 4
        ftGasCumulative = 5
        ftGOR = 6
        ftLiquidProdIndex = 7
        ftLength = 8
        ftOilDensity = 9
        ftOther = 10
        ftGasProdIndex = 11
        ftTemperature = 12
        ftDelOilDensityDelOil = 13
        ftCGR = 14
        ftInverseLiquid = 15
        ftInverseGas = 16 'KM3_per_M3 as used in old fractional flow calculations
        ftGpp_A = 17 'Used in the Gas PVT quick edit
        ftGpp_F = 18 'Used in the Gas PVT quick edit
        ftPressurePerLiquidRate = 19
        ftPressurePerGasRate = 20
        ' Other names the callers use for the same quantities: each stands for the member whose ConvertUnit factor it needs.
        OrdinaryNumber = ftOther
        Dimensionless = ftOther
        ftPower = ftOther
        Pressure = ftPressure
        LiquidRate = ftLiquidRate
        VolumeFlowRateLiquid_OilEquiv = ftLiquidRate
        RatePQ = ftLiquidRate
        LiquidVolume = ftLiquidRate
        fuel_l__kWm_0_2 = ftLiquidRate
        CumulativeVolumeOil = ftLiquidCumulative
        ftOilCumulative = ftLiquidCumulative
        ftOil = ftLiquidCumulative
        ftWater = ftLiquidCumulative
        ftLiquid = ftLiquidCumulative
        Volume = ftLiquidCumulative
        ftVolume = ftLiquidCumulative
        GasRate = ftGasRate
        VolumeFlowRateGas_ReservoirConditions = ftGasRate
        GasMolarRate = ftGasRate
        GasVolume = ftGasRate
        Power = ftGasRate
        CumulativeVolumeGas = ftGasCumulative
        GasMolarVolume = ftGasCumulative
        ftGas = ftGasCumulative
        GasOilRatio = ftGOR
        GasToLiquidRatio = ftGOR
        GorPQ = ftGOR
        ftGas_OilRatio = ftGOR
        GasLiquidMolarRatio = ftGOR
        ftPI = ftLiquidProdIndex
        ftGasPI = ftGasProdIndex
        ftLength_and_Thickness = ftLength
        Density = ftOilDensity
        ChangeOfDensityPerVolumeCumulative_SI = ftDelOilDensityDelOil
        CgrWgrPQ = ftCGR
        LiquidToGasRatio = ftCGR
        ftFgvf = ftCGR
        ValOfLiqVol = ftInverseLiquid
        PowerPerOilrateOrEquivalent = ftInverseLiquid
        ftUnitPower = ftInverseLiquid
        ftCostPerVolume = ftInverseLiquid
        InverseVolumetricRate = ftInverseLiquid
        ValOfGasVol = ftInverseGas
        PowerPerGasRate_ReservoirConditions = ftInverseGas
        ftUnitPowerGas = ftInverseGas
        ftCostPer3Volume = ftInverseGas
        GPP_PQ = ftGpp_A
        QuaternionPQ = ftGpp_F
        PressurePerLiquidRate = ftPressurePerLiquidRate
        Stiffness_Inverse_Rate = ftPressurePerLiquidRate
        PressurePerGasRate = ftPressurePerGasRate
        Stiffness_Inverse_Pressure = ftPressurePerGasRate
    End Enum
    Public Enum DatabaseType As Integer
        ftMicrosoftJet = 0
        ftMicrosoftSQLServer = 1
        ftOracle = 2
        ftUnknown = 3
        ftSqlServerCompact = 4
        ftVistaDb = 5
        ftSQLite = 6
        ftSIA4 = 7
    End Enum
    Public Enum GasCompositionCorrelation As Integer
        ft2004AddaxOML123 = 1
    End Enum
    Public Enum FutureDataType As Integer
        ftString = 0
        ftMemo = 1
        ftdouble = 2
        ftBoolean = 3 'Yes / No in Access
        ftInteger = 4
        ftDate = 5
        ftAutoNumber = 6
        ftBinaryLargeObject = 7
    End Enum
    Public Enum TableIndexVariables As Integer
        ftOADate = 1
        ftOil = 2
        ftProdGas = 3
        ftWater = 4
        ftFluid = 5
        ftLiquid = 6
        ftInjectionGas = 7
        ftInjectionWater = 8
        ftOperatingDays = 9
    End Enum
    Public Enum DatabaseTableIndexing As Integer
        ftNone = 0
        ftSimpleOrPartOfIndexOrientedTable = 1
        ftClusteredIndexOrPartOfIndexOrientedTable = 2
        ftSimpleOnly = 3 'Simple index only
        ftClusteredOrSimple = 4 'Either form of indexing have already worked - try both.  Used when a cross-table query has already worked.
    End Enum

    ''' <summary>
    ''' ftAutoNumber throws, and any value not listed returns Nothing.
    ''' </summary>
    Friend Function GetWindows_DataType(ForFutureDataType As FutureDataType) As Type
        Select Case ForFutureDataType
            Case FutureDataType.ftString, FutureDataType.ftMemo
                Return GetType(String)
            Case FutureDataType.ftdouble
                Return GetType(Double)
            Case FutureDataType.ftBoolean
                Return GetType(Boolean)
            Case FutureDataType.ftInteger
                Return GetType(Integer)
            Case FutureDataType.ftDate
                Return GetType(Date)
            Case FutureDataType.ftAutoNumber
                Throw New NotImplementedException("Unexpected data type. Please contact the vendor - tel +44 20 0000 0000 or email support@vendor.example. ")
            Case FutureDataType.ftBinaryLargeObject
                Return Type.GetType("System.Byte[]")
        End Select
    End Function

#End Region 'Enumerators

#Region " Conversions"
    ''' <summary>
    ''' The ByRef arguments are never changed here. Equal unit systems leave the factor at 1, so
    ''' only rounding applies.
    ''' </summary>
    Public Function ConvertUnit(ByVal Value As Double, ByRef PhysicalQuantity As PhysicalQuantityList, Optional ByRef OldUnits As UnitsSystem = UnitsSystem.ftField, Optional ByRef NewUnits As UnitsSystem = UnitsSystem.ftMetric) As Double

        Dim ConversionFactor As Double = 1

        'If units are different then convert, else no need to convert.
        If OldUnits <> NewUnits Then

            'Determine what the conversion factor will be based on enumerated type
            Select Case PhysicalQuantity
                ' Each factor converts field to metric by multiplication. Metric to field divides
                ' by the same factor.
                Case PhysicalQuantityList.ftPressure
                    ConversionFactor = ftPSItoBAR
                Case PhysicalQuantityList.ftLiquidRate
                    ConversionFactor = ftSTBtoM3
                Case PhysicalQuantityList.ftLiquidCumulative
                    ConversionFactor = ftSTBtoM3
                Case PhysicalQuantityList.ftGasRate
                    ConversionFactor = ftKSCFtoM3
                Case PhysicalQuantityList.ftGasCumulative
                    ConversionFactor = ftKSCFtoM3
                Case PhysicalQuantityList.ftGOR
                    ConversionFactor = ftKSCFperSTBtoKM3perM3
                Case PhysicalQuantityList.ftLiquidProdIndex
                    ConversionFactor = 2.30591158
                Case PhysicalQuantityList.ftLength
                    ConversionFactor = 0.30479999
                Case PhysicalQuantityList.ftGasProdIndex
                    ConversionFactor = 410.69727853
                Case PhysicalQuantityList.ftDelOilDensityDelOil
                    ConversionFactor = -37.537716
                Case PhysicalQuantityList.ftCGR
                    ConversionFactor = 0.0056146259055
                Case PhysicalQuantityList.ftInverseLiquid
                    ConversionFactor = ftM3toSTB
                Case PhysicalQuantityList.ftInverseGas
                    ConversionFactor = ftKM3toKSCF
                Case PhysicalQuantityList.ftGpp_A
                    ConversionFactor = 0.16787929602895724
                Case PhysicalQuantityList.ftGpp_F
                    ConversionFactor = 5.928657338679245
                Case PhysicalQuantityList.ftPressurePerLiquidRate
                    ConversionFactor = 0.43366797285312636
                Case PhysicalQuantityList.ftPressurePerGasRate
                    ConversionFactor = 2.4348834343104073
                ' ftOilDensity, ftTemperature, ftOther and unlisted quantities keep a factor of 1.
                ' Density and temperature are converted by the formulas below.
                Case Else
                    ConversionFactor = 1
            End Select
        End If

        'Determine if we need to convert from ft to metric or from metric to ft based on the passed enumerated type
        If OldUnits = UnitsSystem.ftMetric And NewUnits = UnitsSystem.ftField Then
            'This is correct - need to divide by ConversionFactor in this case.
            Value = Value / ConversionFactor
        Else
            'This is correct - need to multiply by ConversionFactor in this case.
            Value = Value * ConversionFactor
        End If

        ' Convert Oil Density and Temperature
        If PhysicalQuantity = PhysicalQuantityList.ftOilDensity Then
            If OldUnits = UnitsSystem.ftMetric And NewUnits = UnitsSystem.ftField Then
                'Convert from metric to ft
                If Value > 0 Then
                    ' This is API gravity from density in kg/m3, using API = 141.5 / SG - 131.5
                    ' with SG = density / 1000. For example, 850 kg/m3 gives about 34.97 API. A
                    ' non-positive density gives 1E20 instead of dividing by zero.
                    Value = (141.5 * 1000 / Value) - 131.5
                Else
                    Value = 10 ^ 20
                End If
            End If
            If OldUnits = UnitsSystem.ftField And NewUnits = UnitsSystem.ftMetric Then
                'Convert from ft to metric
                If Value > -131.5 Then
                    ' This is the inverse: 34.97 API gives about 850 kg/m3. Values at or below
                    ' -131.5 give 1E20.
                    Value = 141.5 * 1000 / (Value + 131.5)
                Else
                    Value = 10 ^ 20
                End If
            End If
        End If

        ' For example, 100 C gives 212 F, and 212 F gives 100 C.
        If PhysicalQuantity = PhysicalQuantityList.ftTemperature Then
            If OldUnits = UnitsSystem.ftMetric And NewUnits = UnitsSystem.ftField Then
                'Convert from metric to ft
                Value = 9 * Value / 5 + 32
            End If
            If OldUnits = UnitsSystem.ftField And NewUnits = UnitsSystem.ftMetric Then
                'Convert from ft to metric
                Value = 5 * (Value - 32) / 9
            End If
        End If

        'This is to deal with rounding imperfections in the database that cause numbers to be non-standard
        ConvertUnit = Round_Value(Value)

    End Function
    ' Note: Taken from recycling for OVS = 4 or 5 rounding
    <System.Runtime.CompilerServices.Extension>
    Public Function Round_Value(ByRef Y As Double) As Double
        ' Check to see whether Value already contains standard rounding.  If not, increase / decrease precision to 4 sig fig
        ' Can be used, even if value is in metric or field, as after unit conversion

        Dim Y_Sig_Int As Double
        Dim Y_Sig As Double
        Dim Y_Ratio As Double

        If Y = 0 Then
            Round_Value = 0
        Else
            Y_Sig_Int = sig_fig_convert(Y, 4)
            Y_Sig = Y_Sig_Int
            Y_Ratio = Y_Sig / Y
            If Y_Ratio > 0.9999999 And Y_Ratio < 1.0000001 Then
                'Already rounded
                Round_Value = Y_Sig
            Else
                Round_Value = Y
            End If
        End If

    End Function
    ' Note: Taken from recycling for OVS = 4 or 5 rounding
    Public Function sig_fig_convert(ByVal num As Double, Optional ByVal n As Integer = 6) As Double
        '
        '   This reduces a value to a given number of significant figures.
        '   It can be called as
        '       new_val = sig_fig_convert(value, sigfigs)
        '   where sigfigs is the number of significant figures.
        '   If no sigfigs are specified 6 are used.
        '
        Dim power As Integer
        Dim shift_factor As Double
        Dim sign As Double
        Dim positive_num As Double

        Try
            ' Zero, infinities and NaN are returned unchanged, since the logarithm below would
            ' fail on them.
            If num = 0 Or Double.IsInfinity(num) Or Double.IsNaN(num) Then
                sig_fig_convert = num
                Exit Function
            End If

            ' Get the sign and make num positive.
            If num < 0 Then
                sign = -1
                positive_num = -num
            Else
                sign = 1
                positive_num = num
            End If

            ' Set shift_factor = 10 ^ (Int(Log10(num)) - n + 1)
            ' so that dividing by it leaves the leftmost n digits before the decimal point.
            n -= 1
            ' Dividing the natural log by ln(10) gives log10. For example, with 12345.678 and n =
            ' 4 the adjusted n is 3, log10 is about 4.09, power is -1 and shift_factor is 10. The
            ' result is Int(1234.5678 + 0.5) × 10 = 12350.
            power = CInt(-Int(Math.Log(positive_num) / 2.30258509299 - n))
            shift_factor = 10 ^ (-1 * power)

            ' Round.
            sig_fig_convert = sign * Int(positive_num / shift_factor + 0.5) * shift_factor
        Catch ex As Exception
            ' On any error the value is logged and returned unrounded.
            WriteToLog("Error in sig_fig_convert for num = " & num.ToString & " and n = " & n.ToString, False, FutureApp.ActiveModel, LogEntry.EntryTypes.Calculation_Warning)
            Return num
        End Try

    End Function

#End Region 'Conversions

End Module

#Region " FUTURESUserSettings"
Module Module1
    Friend MyFutureUserSettings As FuturesUserSettings
End Module
#End Region 'FUTURESUserSettings
