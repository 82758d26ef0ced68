''' <summary>
''' Wraps one lift table that maps flow rate, tubing-head pressure, water fraction, gas fraction and
''' lift quantity to a manifold pressure, and converts between phase rates and those table
''' coordinates. ReadPropertiesFromDatabase must run first, after ParentNodeProps is set: it fetches
''' the axis arrays, decodes each axis definition, derives rough maximum and minimum phase rates,
''' and loads the interpolating function. Rate-based callers go through TableParametersFromRates,
''' which feeds the bounds check and the pressure lookup. RatesFromTableParameters maps coordinates
''' back to oil, gas, water and lift-gas rates. Delete releases the function and the axis arrays.
''' </summary>
Public Class PipelineTable

#Region "--Enumerations--"

    Public Enum GFR_Setting
        GLR
        OGR
        GOR
        LGR
        NONE
    End Enum

    Public Enum WFR_Setting
        WCT
        WOR
        WGR
        NONE
    End Enum

    Public Enum ALQ_Setting
        IGLR
        TGLR
        GRAT
        OTHER
        NONE
    End Enum

    Public Enum FLO_Setting
        OIL
        GAS
        LIQUID
        WATER
    End Enum


    Public Enum PipelineInputParameterTypes
        FLO
        THP
        GFR
        WFR
        ALQ
    End Enum

    Public Enum BoundsViolationTypes
        LessThanMinimum
        MoreThanMaximum
    End Enum

#End Region

#Region "--Private properties--"

    ''' <summary>
    ''' Interpolating function built from the five axis arrays and the BHP values at the end of
    ''' ReadPropertiesFromDatabase; every pressure lookup and the default ratio values in
    ''' TableParametersFromRates go through it, so it is Nothing until that load has run.
    ''' </summary>
    Private m_ManifoldPressureFn As xnyFunction
    ''' <summary>
    ''' Rough upper phase rates derived from the table edges during loading; components that no
    ''' branch fills stay NaN.
    ''' </summary>
    Private m_MaxRates As New DoubleFluidSet
    Private m_MinRates As New DoubleFluidSet
    ''' <summary>
    ''' Last entry of the THP axis, which is the only entry when NTHP is 1; the pressure lookups use
    ''' it to shift results when the table has a single THP value.
    ''' </summary>
    Private m_MaxOrOnlyThp As Double
    Private m_TableType As DatabasePipeline.VFPTableTypes

#End Region

    Public DefaultFluidRate As Double
    Public DefaultTHP As Double

    Public GFR As GFR_Setting
    Public WFR As WFR_Setting
    Public ALQ As ALQ_Setting
    Public FLO As FLO_Setting
    Public NGFR As Integer
    Public NTHP As Integer
    Public NFLO As Integer
    Public NWFR As Integer
    Public NALQ As Integer
    Friend MinimumPressureChange As Double

    ''' <summary>
    ''' Lift-gas cap taken from the derived maximum rates; for any ALQ type other than GRAT it is
    ''' clipped at 10000, so a derived 25000 reports 10000, while a NaN maximum fails the comparison
    ''' and is returned unchanged.
    ''' </summary>
    Public ReadOnly Property MaxLiftGasRate() As Double
        Get
            Dim MaxRate As Double
            MaxRate = m_MaxRates.LiftGas
            If Me.ALQ <> PipelineTable.ALQ_Setting.GRAT Then
                If MaxRate > 10000 Then MaxRate = 10000
            End If
            Return MaxRate
        End Get
    End Property

    Public ReadOnly Property TableType() As DatabasePipeline.VFPTableTypes
        Get
            Return m_TableType
        End Get
    End Property

#Region "Private variables"

    Private iParentNodeProps As NodeProperties

#End Region

    Public DatabaseId As String '-- Refers to the DatabasePipeline whose Id matches this value
    ''' <summary>
    ''' Positions of each axis in SetOfValuesArrays and in the coordinate array passed to the
    ''' function; MBHP is the slot of the pressure in the function's result, which is why the
    ''' pressure properties read index 5.
    ''' </summary>
    Friend Const MFLO As Integer = 0
    Friend Const MTHP As Integer = 1
    Friend Const MWFR As Integer = 2
    Friend Const MGFR As Integer = 3
    Friend Const MALQ As Integer = 4
    Friend Const MBHP As Integer = 5
    ''' <summary>
    ''' Jagged array of the five axis value arrays, filled by ReadPropertiesFromDatabase in MFLO,
    ''' MTHP, MWFR, MGFR, MALQ order; the bounds check and MaxALQ/MinALQ treat entry 0 as each axis
    ''' minimum and the last entry as its maximum.
    ''' </summary>
    Friend SetOfValuesArrays(4)() As Double
    Default Friend ReadOnly Property FloVals(ByVal Index As Integer) As Double
        Get
            Return SetOfValuesArrays(0)(Index)
        End Get
    End Property
    Friend ReadOnly Property ThpVals(ByVal Index As Integer) As Double
        Get
            Return SetOfValuesArrays(1)(Index)
        End Get
    End Property
    ''' <summary>
    ''' Gas-fraction values live at slot 3 and water-fraction values at slot 2, matching MGFR and
    ''' MWFR rather than the GFR-before-WFR order of the parameter lists.
    ''' </summary>
    Friend ReadOnly Property GfrVals(ByVal Index As Integer) As Double
        Get
            Return SetOfValuesArrays(3)(Index)
        End Get
    End Property
    Friend ReadOnly Property WfrVals(ByVal Index As Integer) As Double
        Get
            Return SetOfValuesArrays(2)(Index)
        End Get
    End Property
    Friend ReadOnly Property AlqVals(ByVal Index As Integer) As Double
        Get
            Return SetOfValuesArrays(4)(Index)
        End Get
    End Property

    ''' <summary>
    ''' Releases the function and replaces the axis arrays with five empty slots, so the value
    ''' properties, the bounds check and the pressure lookups fail until the table is loaded again.
    ''' </summary>
    Public Sub Delete()
        If m_ManifoldPressureFn IsNot Nothing Then
            m_ManifoldPressureFn.Delete()
            m_ManifoldPressureFn = Nothing
        End If
        SetOfValuesArrays = New Double(4)() {}
        iParentNodeProps = Nothing
    End Sub

    Public ReadOnly Property DatabaseLongName() As String
        Get
            Dim _DatabasePipeline As DatabasePipeline
            ' Resolves the table through the parent node's model database by DatabaseId, so
            ' ParentNodeProps must be set; an unmatched id yields an empty string.
            _DatabasePipeline = Me.ParentNodeProps.ParentModel.Database.DatabasePipelineFromId(Me.DatabaseId)
            If _DatabasePipeline IsNot Nothing Then
                Return _DatabasePipeline.LongName
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property MaxALQ() As Double
        Get
            ' Reads the last ALQ entry, so it needs NALQ of at least 1 and a loaded ALQ axis;
            ' TableParametersFromRates uses it for ALQ types other than the three handled ratios.
            Return SetOfValuesArrays(4)(NALQ - 1)
        End Get
    End Property

    Public ReadOnly Property MinALQ() As Double
        Get
            Return SetOfValuesArrays(4)(0)
        End Get
    End Property

    Public Property ParentNodeProps() As NodeProperties
        Get
            Return Me.iParentNodeProps
        End Get
        Set(ByVal Value As NodeProperties)
            Me.iParentNodeProps = Value
        End Set
    End Property

    '-- Retrieve the manifold pressure from the model
    Public ReadOnly Property ManifoldPressure(ByVal OilRate As Double, ByVal GasRate As Double, ByVal WaterRate As Double, ByVal THP As Double, Optional ByVal LiftGasRate As Double = 0) As Double
        Get
            Dim ManifoldPressureAndDerivs() As Double
            ' Delegates to the full lookup and keeps only the pressure at index 5, discarding the
            ' derivatives.
            ManifoldPressureAndDerivs = Me.ManifoldPressureAndDerivatives(OilRate, GasRate, WaterRate, THP, LiftGasRate)
            Return ManifoldPressureAndDerivs(5)
        End Get
    End Property
    Public ReadOnly Property ManifoldPressureFromTableParams(ByVal FloVal As Double, ByVal GfrVal As Double, ByVal WfrVal As Double, ByVal ThpVal As Double, Optional ByVal AlqVal As Double = 0) As Double
        Get
            Dim ManifoldPressureAndDerivs() As Double
            ManifoldPressureAndDerivs = Me.ManifoldPressureAndDerivsFromTableParams(FloVal, GfrVal, WfrVal, ThpVal, AlqVal)
            Return ManifoldPressureAndDerivs(5)
        End Get
    End Property
    ''' <summary>
    ''' Result of a bounds test; only the last violated axis is described, while the three flags
    ''' accumulate across all violations found.
    ''' </summary>
    Public Structure IsOutsideBoundsInformation
        Dim IsOutside As Boolean
        Dim IsToBeReported As Boolean
        Dim IsProhibitedViolation As Boolean
        Dim TypeOfInputParameter As PipelineInputParameterTypes
        Dim TypeOfViolation As BoundsViolationTypes
        Dim ValueOfBound As Double
        Dim ValueOfParameter As Double
        Friend ReadOnly Property Message As String
            Get
                If IsOutside Then
                    Dim typeOfViolationAsString As String
                    If TypeOfViolation = BoundsViolationTypes.LessThanMinimum Then
                        typeOfViolationAsString = "minimum"
                    Else
                        typeOfViolationAsString = "maximum"
                    End If
                    ' With the G4 format a flow of 12345.6 against a maximum of 10000 reads
                    ' "Current value of FLO = 1.235E+04 while the maximum value in the
                    ' tubing/pipeline table = 1E+04".
                    Return "Current value of " & TypeOfInputParameter.ToString & " = " & _
                        ValueOfParameter.ToString("G4") & " while the " & typeOfViolationAsString & _
                         " value in the tubing/pipeline table = " & ValueOfBound.ToString("G4")
                Else
                    Return ""
                End If
            End Get
        End Property
    End Structure
    Friend ReadOnly Property IsOutsideTableBounds_Rates( _
        ByVal OilRate As Double, ByVal GasRate As Double,
        ByVal WaterRate As Double, ByVal THP As Double,
        Optional ByVal LiftGasRate As Double = 0) As IsOutsideBoundsInformation
        Get
            Dim TableParameters() As Double
            ' Converts rates to table coordinates first; the result order is flow, gas fraction,
            ' water fraction, ALQ, so elements 1 and 2 are passed to the GfrVal and WfrVal
            ' parameters.
            TableParameters = TableParametersFromRates(OilRate, GasRate, WaterRate, LiftGasRate)
            Return IsOutsideTableBounds_TableValues(TableParameters(0), THP, TableParameters(1), TableParameters(2), TableParameters(3))
        End Get
    End Property
    Friend ReadOnly Property IsOutsideTableBounds_TableValues(
                                            ByVal FloVal As Double, ByVal ThpVal As Double,
                                            ByVal GfrVal As Double, ByVal WfrVal As Double,
                                            ByVal AlqVal As Double _
                                                             ) As IsOutsideBoundsInformation
        Get
            ' Starts from all-False defaults; each later violation overwrites the parameter, type
            ' and values, so the axis checked last among FLO, THP, GFR, WFR and ALQ wins, while
            ' flags once set stay set.
            Dim IsOutsideBounds As IsOutsideBoundsInformation = Nothing
            ' A tolerance of 0.000001 keeps values that sit on an axis end after rounding from
            ' counting as outside.
            If FloVal < Me.FloVals(0) - 0.000001 Then
                With IsOutsideBounds
                    ' Flow below the table minimum is marked outside but neither reported nor
                    ' prohibited, unlike every other violation.
                    .IsOutside = True
                    .TypeOfInputParameter = PipelineInputParameterTypes.FLO
                    .TypeOfViolation = BoundsViolationTypes.LessThanMinimum
                    .ValueOfParameter = FloVal
                    .ValueOfBound = Me.FloVals(0)
                End With
            End If
            If FloVal > Me.FloVals(Me.NFLO - 1) + 0.000001 Then
                With IsOutsideBounds
                    .IsOutside = True
                    .IsToBeReported = True
                    .TypeOfInputParameter = PipelineInputParameterTypes.FLO
                    .TypeOfViolation = BoundsViolationTypes.MoreThanMaximum
                    .ValueOfParameter = FloVal
                    .ValueOfBound = Me.FloVals(Me.NFLO - 1)
                End With
            End If
            ' A single-valued THP axis is not checked, because the pressure lookups shift the
            ' result by the THP difference instead.
            If Me.NTHP > 1 Then
                If ThpVal < Me.ThpVals(0) - 0.000001 Then
                    With IsOutsideBounds
                        .IsOutside = True
                        .IsToBeReported = True
                        .TypeOfInputParameter = PipelineInputParameterTypes.THP
                        .TypeOfViolation = BoundsViolationTypes.LessThanMinimum
                        .ValueOfParameter = ThpVal
                        .ValueOfBound = Me.ThpVals(0)
                    End With
                End If
                If ThpVal > Me.ThpVals(Me.NTHP - 1) + 0.000001 Then
                    With IsOutsideBounds
                        .IsOutside = True
                        .IsToBeReported = True
                        .TypeOfInputParameter = PipelineInputParameterTypes.THP
                        .TypeOfViolation = BoundsViolationTypes.MoreThanMaximum
                        .ValueOfParameter = ThpVal
                        .ValueOfBound = Me.ThpVals(Me.NTHP - 1)
                    End With
                End If
            End If
            ' Ratio axes are checked only when the table defines them; violations of GFR, WFR and
            ' ALQ are marked as prohibited.
            If Me.GFR <> PipelineTable.GFR_Setting.NONE Then
                If GfrVal < Me.GfrVals(0) - 0.000001 Then
                    With IsOutsideBounds
                        .IsOutside = True
                        .IsToBeReported = True
                        .IsProhibitedViolation = True
                        .TypeOfInputParameter = PipelineInputParameterTypes.GFR
                        .TypeOfViolation = BoundsViolationTypes.LessThanMinimum
                        .ValueOfParameter = GfrVal
                        .ValueOfBound = Me.GfrVals(0)
                    End With
                End If
                If GfrVal > Me.GfrVals(Me.NGFR - 1) + 0.000001 Then
                    With IsOutsideBounds
                        .IsOutside = True
                        .IsToBeReported = True
                        .IsProhibitedViolation = True
                        .TypeOfInputParameter = PipelineInputParameterTypes.GFR
                        .TypeOfViolation = BoundsViolationTypes.MoreThanMaximum
                        .ValueOfParameter = GfrVal
                        .ValueOfBound = Me.GfrVals(Me.NGFR - 1)
                    End With
                End If
            End If
            If Me.WFR <> PipelineTable.WFR_Setting.NONE Then
                If WfrVal < Me.WfrVals(0) - 0.000001 Then
                    With IsOutsideBounds
                        .IsOutside = True
                        .IsToBeReported = True
                        .IsProhibitedViolation = True
                        .TypeOfInputParameter = PipelineInputParameterTypes.WFR
                        .TypeOfViolation = BoundsViolationTypes.LessThanMinimum
                        .ValueOfParameter = WfrVal
                        .ValueOfBound = Me.WfrVals(0)
                    End With
                End If
                If WfrVal > Me.WfrVals(Me.NWFR - 1) + 0.000001 Then
                    With IsOutsideBounds
                        .IsOutside = True
                        .IsToBeReported = True
                        .IsProhibitedViolation = True
                        .TypeOfInputParameter = PipelineInputParameterTypes.WFR
                        .TypeOfViolation = BoundsViolationTypes.MoreThanMaximum
                        .ValueOfParameter = WfrVal
                        .ValueOfBound = Me.WfrVals(Me.NWFR - 1)
                    End With
                End If
            End If
            ' ALQ is checked only when the axis has more than one value, the same condition under
            ' which TableParametersFromRates computes it.
            If Me.NALQ > 1 Then
                If AlqVal < Me.AlqVals(0) - 0.000001 Then
                    With IsOutsideBounds
                        .IsOutside = True
                        .IsToBeReported = True
                        .IsProhibitedViolation = True
                        .TypeOfInputParameter = PipelineInputParameterTypes.ALQ
                        .TypeOfViolation = BoundsViolationTypes.LessThanMinimum
                        .ValueOfParameter = AlqVal
                        .ValueOfBound = Me.AlqVals(0)
                    End With
                End If
                If AlqVal > Me.AlqVals(Me.NALQ - 1) + 0.000001 Then
                    With IsOutsideBounds
                        .IsOutside = True
                        .IsToBeReported = True
                        .IsProhibitedViolation = True
                        .TypeOfInputParameter = PipelineInputParameterTypes.ALQ
                        .TypeOfViolation = BoundsViolationTypes.MoreThanMaximum
                        .ValueOfParameter = AlqVal
                        .ValueOfBound = Me.AlqVals(Me.NALQ - 1)
                    End With
                End If
            End If
            Return IsOutsideBounds
        End Get
    End Property

    '-- Retrieve the manifold pressure and derivatives from the model
    Public ReadOnly Property ManifoldPressureAndDerivatives( _
        ByVal OilRate As Double, ByVal GasRate As Double, _
        ByVal WaterRate As Double, ByVal THP As Double, Optional ByVal LiftGasRate As Double = 0 _
        ) As Double()

        Get
            Dim TablePressureAndDerivs() As Double
            ' Five coordinates, packed in the same slot order as SetOfValuesArrays so the function
            ' sees them on the axes it was loaded with.
            ReDim TablePressureAndDerivs(4)

            Dim TableParameters() As Double
            TableParameters = TableParametersFromRates(OilRate, GasRate, WaterRate, LiftGasRate)
            TablePressureAndDerivs(0) = TableParameters(0) ' Flow rate
            TablePressureAndDerivs(1) = THP ' Tubing head pressure
            ' Gas fraction goes in slot 3 and water fraction in slot 2, swapping the order
            ' returned by TableParametersFromRates.
            TablePressureAndDerivs(3) = TableParameters(1) ' Gas fraction 
            TablePressureAndDerivs(2) = TableParameters(2) ' Water fraction
            TablePressureAndDerivs(4) = TableParameters(3) ' ALQ Gas lift

            Dim MPandDerivs() As Double
            MPandDerivs = m_ManifoldPressureFn.f(TablePressureAndDerivs)

            '-- Manifold pressure at the specified tubing head pressure:
            '-- We know that this was calculated by extrapolating the entire 
            '-- table to an assumed minimum THP = 0, then fitting with the interpolation
            '-- routine. When the desired tubing-head pressure is greater or equal 
            '-- to the maximum, we can correct for this by adding the difference
            '-- this difference only for a case where there is no choice of THP values

            If Me.NTHP = 1 Then
                ' With one THP value the table carries no THP variation, so the pressure is
                ' shifted one for one by the gap to that value: a table built at 200 queried at
                ' 250 adds 50 to the pressure.
                MPandDerivs(5) += (THP - Me.m_MaxOrOnlyThp)
            End If

            Return MPandDerivs
        End Get
    End Property

    Public ReadOnly Property ManifoldPressureAndDerivsFromTableParams(ByVal FloVal As Double, ByVal GfrVal As Double, ByVal WfrVal As Double, ByVal ThpVal As Double, Optional ByVal AlqVal As Double = 0) As Double()
        Get
            ' Same lookup as the rate-based property but with coordinates supplied directly,
            ' skipping the rate-to-ratio conversion.
            Dim TablePressureAndDerivs(4) As Double
            TablePressureAndDerivs(0) = FloVal
            TablePressureAndDerivs(1) = ThpVal
            TablePressureAndDerivs(3) = GfrVal
            TablePressureAndDerivs(2) = WfrVal
            TablePressureAndDerivs(4) = AlqVal

            Dim MPandDerivs() As Double
            MPandDerivs = m_ManifoldPressureFn.f(TablePressureAndDerivs)

            '-- Manifold pressure at the specified tubing head pressure:
            '-- We know that this was calculated by extrapolating the entire 
            '-- table to an assumed minimum THP = 0, then fitting with the interpolation
            '-- routine. When the desired tubing-head pressure is greater or equal 
            '-- to the maximum, we can correct for this by adding the difference
            '-- this difference only for a case where there is no choice of THP values

            If Me.NTHP = 1 Then
                ' Same single-THP shift as the rate-based lookup, applied to the given THP
                ' coordinate.
                MPandDerivs(5) += (ThpVal - Me.m_MaxOrOnlyThp)
            End If

            Return MPandDerivs
        End Get
    End Property

#Region "--- Private routines----"

    Friend ReadOnly Property ManifoldPressureFn() As xnyFunction
        Get
            Return m_ManifoldPressureFn
        End Get
    End Property

    ''' <summary>
    ''' Returns {flow, gas fraction, water fraction, ALQ}. With oil 100, water 50, gas 30000, FLO
    ''' LIQUID, WCT and GOR, flow is 150, the water cut 50/150 is about 0.333 and the GOR is 300;
    ''' with IGLR and a lift rate of 15000 the ALQ is 15000/150 = 100.
    ''' </summary>
    Friend Function TableParametersFromRates(ByVal OilRate As Double, ByVal GasRate As Double, ByVal WaterRate As Double, ByVal LiftGasRate As Double) As Double()
        '-- Method to obtain WGR, GOR and FLO (raw FLORATE values)
        '-- from OIL, WAT, GAS flow rates

        Dim q_wat As Double = WaterRate
        Dim q_oil As Double = OilRate
        Dim q_liq As Double = q_oil + q_wat
        Dim q_gas As Double = GasRate

        Dim q As Double ' flow variable
        Select Case FLO
            Case PipelineTable.FLO_Setting.OIL : q = q_oil
            Case PipelineTable.FLO_Setting.GAS : q = q_gas
            Case PipelineTable.FLO_Setting.LIQUID : q = q_liq
            Case PipelineTable.FLO_Setting.WATER : q = q_wat
            ' FLO_Setting has only four members, so this branch is reached only if FLO holds a
            ' value outside the enumeration.
            Case Else : Throw New System.ApplicationException( _
                "Unexpected flow rate variable, '" & FLO.ToString & _
                "' in the pipeline table of " & Me.ParentNodeProps.Name & _
                ". Please contact Evvezo - tel +00 00 0000 0000 or email support@vendor.example. ")
        End Select

        ' When the ratio's denominator is zero or the setting is NONE, the fraction keeps the
        ' first value of the function's boundary for that axis instead of dividing by zero.
        Dim wfr_val As Double = m_ManifoldPressureFn.Boundaries(2)(0)
        Select Case WFR
            Case PipelineTable.WFR_Setting.WOR : If q_oil > 0 Then wfr_val = q_wat / q_oil
            Case PipelineTable.WFR_Setting.WGR : If q_gas > 0 Then wfr_val = q_wat / q_gas
            Case PipelineTable.WFR_Setting.WCT : If q_liq > 0 Then wfr_val = q_wat / q_liq
        End Select
        Dim gfr_val As Double = m_ManifoldPressureFn.Boundaries(3)(0)
        Select Case GFR
            Case PipelineTable.GFR_Setting.GLR : If q_liq > 0 Then gfr_val = q_gas / q_liq
            Case PipelineTable.GFR_Setting.OGR : If q_gas > 0 Then gfr_val = q_oil / q_gas
            Case PipelineTable.GFR_Setting.GOR : If q_oil > 0 Then gfr_val = q_gas / q_oil
            Case PipelineTable.GFR_Setting.LGR : If q_gas > 0 Then gfr_val = q_liq / q_gas
            Case Else : '-- No action
        End Select

        Dim alq_val As Double
        ' With a single ALQ value the coordinate stays 0. A TGLR with no liquid is set to 1000 and
        ' an IGLR with no liquid to 0. An ALQ type that is neither IGLR, TGLR nor GRAT takes the
        ' top of the ALQ axis.
        If NALQ > 1 Then
            Select Case ALQ
                Case ALQ_Setting.IGLR : If q_liq > 0.0 Then alq_val = LiftGasRate / q_liq Else alq_val = 0.0
                Case ALQ_Setting.TGLR : If q_liq > 0.0 Then alq_val = (q_gas + LiftGasRate) / q_liq Else alq_val = 1000
                Case ALQ_Setting.GRAT : alq_val = LiftGasRate
                Case Else : alq_val = Me.MaxALQ
            End Select
        End If

        ' Callers must remap this order onto the MGFR/MWFR slots, as the pressure and bounds
        ' properties do.
        Return {q, gfr_val, wfr_val, alq_val}
    End Function

    ''' <summary>
    ''' Returns {oil, gas, water, lift gas}; production tables rebuild all phases from the ratios,
    ''' while other table types use only the flow value.
    ''' </summary>
    Friend Function RatesFromTableParameters(ByVal FloVal As Double, ByVal GfrVal As Double, ByVal WfrVal As Double, ByVal AlqVal As Double) As Double()
        If Me.TableType = DatabasePipeline.VFPTableTypes.Prod Then
            Return RatesFromTableParameters_PROD(FloVal, GfrVal, WfrVal, AlqVal)
        Else
            Return RatesFromTableParameters_INJ(FloVal, GfrVal, WfrVal, AlqVal)
        End If
    End Function

    ''' <summary>
    ''' Flow is read as gas for a GAS flow axis and as water otherwise; oil and lift gas are always
    ''' zero and the ratio arguments are ignored.
    ''' </summary>
    Private Function RatesFromTableParameters_INJ(ByVal FloVal As Double, ByVal GfrVal As Double, ByVal WfrVal As Double, ByVal AlqVal As Double) As Double()
        Dim q_gas, q_wat As Double
        If Me.FLO = FLO_Setting.GAS Then
            q_gas = FloVal
        Else
            q_wat = FloVal
        End If
        Return {0, q_gas, q_wat, 0}
    End Function

    Private Function RatesFromTableParameters_PROD(ByVal FloVal As Double, ByVal GfrVal As Double, ByVal WfrVal As Double, ByVal AlqVal As Double) As Double()
        '-- Method to obtain rate values from tabular parameters

        Dim q_oil, q_gas, q_wat, q_alq As Double
        Dim oil_fraction, gas_fraction, water_fraction, total_rate As Double
        Dim gfr_ratio, wfr_ratio As Double

        ' Each case computes the oil, gas and water shares of total flow from the two ratios; a
        ' GFR of NONE leaves every share at zero, so only a WATER flow axis then yields a water
        ' rate.
        Dim loc_gfr_setting As GFR_Setting = Me.GFR

        '- First calculate the oil, gas and water fractions of the total flow for all cases of WFR and GFR setting
        ' ( = terms 3 and 4 in Jansen's paper). Then multiply by the total flowrate to get the oil, gas and water flowrates.
        ' This will work also for the cases where there is no water (WFR ='none')
        Select Case loc_gfr_setting
            Case GFR_Setting.OGR
                gfr_ratio = GfrVal
                Select Case Me.WFR
                    Case WFR_Setting.WCT
                        ' With OGR the ratios are scaled per unit gas: a water cut w gives
                        ' water/oil = w/(1-w), multiplied by oil/gas to get water/gas.
                        wfr_ratio = WfrVal / (1.0 - WfrVal) * gfr_ratio
                    Case WFR_Setting.WGR
                        wfr_ratio = WfrVal
                    Case WFR_Setting.WOR
                        wfr_ratio = WfrVal * gfr_ratio
                End Select
                ' Example with OGR 0.01 and WOR 0.5: the water/gas ratio is 0.005, the gas share
                ' 1/1.015, the oil share 0.01/1.015 and the water share 0.005/1.015; a gas flow of
                ' 10000 then gives a total of 10150, oil 100 and water 50.
                gas_fraction = 1.0 / (gfr_ratio + wfr_ratio + 1.0)
                oil_fraction = gfr_ratio * gas_fraction
                water_fraction = wfr_ratio * gas_fraction

            Case GFR_Setting.GOR
                gfr_ratio = GfrVal
                Select Case Me.WFR
                    Case WFR_Setting.WCT
                        ' With GOR everything is per unit oil, so a water cut w becomes water/oil
                        ' = w/(1-w), and WGR is multiplied by the GOR to get water/oil.
                        wfr_ratio = WfrVal / (1.0 - WfrVal)
                    Case WFR_Setting.WGR
                        wfr_ratio = WfrVal * gfr_ratio
                    Case WFR_Setting.WOR
                        wfr_ratio = WfrVal
                End Select
                ' Example with GOR 300 and WOR 0.5: the oil share is 1/301.5, so an oil flow of
                ' 100 gives a total of 30150, gas 30000 and water 50.
                oil_fraction = 1.0 / (gfr_ratio + wfr_ratio + 1.0)
                gas_fraction = gfr_ratio * oil_fraction
                water_fraction = wfr_ratio * oil_fraction
            Case GFR_Setting.GLR
                gfr_ratio = GfrVal
                Select Case Me.WFR
                    Case WFR_Setting.WCT
                        wfr_ratio = WfrVal
                    Case WFR_Setting.WGR
                        wfr_ratio = WfrVal * gfr_ratio
                    Case WFR_Setting.WOR
                        ' Under GLR the water ratio is held as a water cut of the liquid, so WOR r
                        ' becomes r/(1+r), written as 1 - 1/(1+r).
                        wfr_ratio = 1.0 - 1.0 / (1.0 + WfrVal)
                End Select
                ' Example with GLR 200 and water cut 0.4: the gas share is 200/201 and the water
                ' share is 0.4/201, leaving an oil share of 0.6/201; a liquid flow of 100 gives a
                ' total of 20100, oil 60, gas 20000 and water 40.
                gas_fraction = gfr_ratio / (gfr_ratio + 1.0)
                water_fraction = wfr_ratio * (1.0 - gas_fraction)
                oil_fraction = 1.0 - gas_fraction - water_fraction

            Case GFR_Setting.LGR
                Dim lgr As Double = GfrVal
                Select Case Me.WFR
                    Case WFR_Setting.WCT
                        ' Under LGR the water ratio is expressed per unit gas: a water cut times
                        ' liquid/gas, WGR as is, or WOR turned into a water cut first.
                        wfr_ratio = WfrVal * lgr
                    Case WFR_Setting.WGR
                        wfr_ratio = WfrVal
                    Case WFR_Setting.WOR
                        wfr_ratio = (1.0 - 1.0 / (1.0 + WfrVal)) * lgr
                End Select
                ' Oil per unit gas is liquid per gas minus water per gas; with LGR 0.015 and
                ' water/gas 0.005 it is 0.01.
                Dim oil_gas_ratio As Double = lgr - wfr_ratio
                gas_fraction = 1.0 / (oil_gas_ratio + wfr_ratio + 1.0)
                oil_fraction = oil_gas_ratio * gas_fraction
                water_fraction = wfr_ratio * gas_fraction
        End Select

        ' The flow value fixes one phase rate, and dividing it by that phase's share gives the
        ' total rate that scales the others.
        Select Case FLO
            Case FLO_Setting.OIL
                q_oil = FloVal
                total_rate = q_oil / oil_fraction
                q_gas = gas_fraction * total_rate
            Case FLO_Setting.GAS
                q_gas = FloVal
                total_rate = FloVal / gas_fraction
                q_oil = oil_fraction * total_rate
            Case FLO_Setting.LIQUID
                total_rate = FloVal / (oil_fraction + water_fraction)
                q_oil = oil_fraction * total_rate
                q_gas = gas_fraction * total_rate
            Case FLO_Setting.WATER
                ' A water flow axis forces the water share to 1, so water equals the flow value
                ' and oil and gas stay zero.
                water_fraction = 1.0
                total_rate = FloVal
        End Select

        '-- Calculate output from input which is required for all cases
        q_wat = water_fraction * total_rate

        Select Case ALQ
            Case ALQ_Setting.IGLR : q_alq = AlqVal * (q_oil + q_wat)
            ' TGLR counts produced gas, so lift gas is the total gas minus it: ALQ 400 with 150 of
            ' liquid and 30000 of gas gives 60000 - 30000 = 30000.
            Case ALQ_Setting.TGLR : q_alq = AlqVal * (q_oil + q_wat) - q_gas
            Case ALQ_Setting.GRAT : q_alq = AlqVal
            Case Else : q_alq = 0.0
        End Select

        Return {q_oil, q_gas, q_wat, q_alq}
    End Function

    ''' <summary>
    ''' Requires ParentNodeProps with a model database that knows DatabaseId. Order matters: the
    ''' axis counts must be set before defaults and limits index the arrays, and the function is
    ''' built last from the finished arrays.
    ''' </summary>
    Friend Sub ReadPropertiesFromDatabase()

        '-- Retrieve the values of the pressure variables themselves
        '-- as well as the HT table structure in each dimension
        Dim iPrivateDatabasePipeline As DatabasePipeline
        iPrivateDatabasePipeline = Me.ParentNodeProps.ParentModel.Database.DatabasePipelineFromId(Me.DatabaseId)
        If iPrivateDatabasePipeline Is Nothing Then Throw New System.ApplicationException( _
            "Unable to find the pipeline/tubing table '" & Me.ParentNodeProps.TopPipelineId & _
            "' required for node/well '" & Me.ParentNodeProps.Name & "'")
        ' The database object reads its arrays before they are referenced here, so the table
        ' shares those arrays rather than holding its own copies.
        iPrivateDatabasePipeline.ReadArraysFromDatabase()
        Me.SetOfValuesArrays(0) = iPrivateDatabasePipeline.FLO_values
        Me.SetOfValuesArrays(1) = iPrivateDatabasePipeline.THP_values
        Me.SetOfValuesArrays(2) = iPrivateDatabasePipeline.WFR_values
        Me.SetOfValuesArrays(3) = iPrivateDatabasePipeline.GFR_values
        Me.SetOfValuesArrays(4) = iPrivateDatabasePipeline.ALQ_values
        Dim BHP_values As Double() = iPrivateDatabasePipeline.BHP_values

        '-- Check the settings of the variables
        Select Case iPrivateDatabasePipeline.FLO_defn
            Case "OIL" : Me.FLO = FLO_Setting.OIL
            Case "GAS" : Me.FLO = FLO_Setting.GAS
            Case "LIQUID", "LIQ" : Me.FLO = FLO_Setting.LIQUID
            Case "WAT", "WATER" : Me.FLO = FLO_Setting.WATER
            ' Axis names are matched case-sensitively; FLO has no empty option and an unknown name
            ' stops the load, while WFR and GFR accept an empty name as NONE.
            Case Else : Throw New System.ApplicationException("Unexpected FLO setting, '" & iPrivateDatabasePipeline.FLO_defn & "', for node/well '" & Me.ParentNodeProps.Name & "'")
        End Select
        Select Case iPrivateDatabasePipeline.WFR_defn
            Case "WCT" : Me.WFR = WFR_Setting.WCT
            Case "WGR" : Me.WFR = WFR_Setting.WGR
            Case "WOR" : Me.WFR = WFR_Setting.WOR
            Case "" : Me.WFR = WFR_Setting.NONE
            Case Else : Throw New System.ApplicationException("Unexpected WFR setting, '" & iPrivateDatabasePipeline.WFR_defn & "', for node/well '" & Me.ParentNodeProps.Name & "'")
        End Select
        Select Case iPrivateDatabasePipeline.GFR_defn
            Case "GLR" : Me.GFR = GFR_Setting.GLR
            Case "GOR" : Me.GFR = GFR_Setting.GOR
            Case "LGR" : Me.GFR = GFR_Setting.LGR
            Case "OGR" : Me.GFR = GFR_Setting.OGR
            Case "" : Me.GFR = GFR_Setting.NONE
            Case Else : Throw New System.ApplicationException("Unexpected GFR setting, '" & iPrivateDatabasePipeline.GFR_defn & "', for node/well '" & Me.ParentNodeProps.Name & "'")
        End Select
        If iPrivateDatabasePipeline.ALQ_defn <> "" Then
            ' Parsing is case-sensitive and an unrecognised name raises an exception; an empty
            ' definition becomes OTHER, which TableParametersFromRates maps to the top of the ALQ
            ' axis.
            Me.ALQ = [Enum].Parse(GetType(ALQ_Setting), iPrivateDatabasePipeline.ALQ_defn)
        Else
            Me.ALQ = ALQ_Setting.OTHER
        End If

        Me.NFLO = iPrivateDatabasePipeline.NFLO : Me.NTHP = iPrivateDatabasePipeline.NTHP
        Me.NWFR = iPrivateDatabasePipeline.NWFR : Me.NGFR = iPrivateDatabasePipeline.NGFR
        Me.NALQ = iPrivateDatabasePipeline.NALQ
        ' At least two flow values are needed, because the flow bounds and the derived maximum
        ' rates index both ends of the axis.
        If Me.NFLO <= 1 Then Throw New System.ApplicationException( _
            Me.ParentNodeProps.Name & " - pipeline needs to have more than one main flow rate entry (NFLO > 1")

        '-- Give it default values for a rough first solution
        Me.DefaultFluidRate = Me.SetOfValuesArrays(0)((Me.NFLO \ 2))
        If Me.DefaultFluidRate < 100 Then Me.DefaultFluidRate = 5000
        ' A multi-valued THP axis also gives its middle entry; a single value gives a fixed 500.
        If Me.NTHP > 1 Then Me.DefaultTHP = Me.SetOfValuesArrays(1)((Me.NTHP \ 2)) Else Me.DefaultTHP = 500
        Me.m_MaxOrOnlyThp = Me.SetOfValuesArrays(1)(Me.NTHP - 1)


        ' Multiplying the set by NaN leaves the components that no branch below fills as NaN,
        ' which the LiftGas test at the end relies on.
        Me.m_MaxRates *= Double.NaN

        '-- Deduce maximum and minimum rates that can be obtained from the table
        Select Case Me.FLO
            Case PipelineTable.FLO_Setting.OIL
                '-- Table input defined in terms of oil flow rate
                Me.m_MaxRates.Oil = Me.SetOfValuesArrays(0)(Me.NFLO - 1)
                Me.m_MinRates.Oil = Me.SetOfValuesArrays(0)(0)
                Select Case Me.WFR
                    Case PipelineTable.WFR_Setting.WCT
                        ' A water cut w corresponds to water/oil = 1/(1-w) - 1, so a maximum oil
                        ' of 1000 at a cut of 0.8 gives a water rate of 1000*(5-1) = 4000.
                        Me.m_MaxRates.Water = Me.m_MaxRates.Oil * (1.0 / (1.0 - Me.SetOfValuesArrays(2)(Me.NWFR - 1)) - 1.0)
                        Me.m_MinRates.Water = Me.m_MinRates.Oil * (1.0 / (1.0 - Me.SetOfValuesArrays(2)(0)) - 1.0)
                    Case PipelineTable.WFR_Setting.WOR
                        Me.m_MaxRates.Water = Me.m_MaxRates.Oil * Me.SetOfValuesArrays(2)(Me.NWFR - 1)
                        Me.m_MinRates.Water = Me.m_MinRates.Oil * Me.SetOfValuesArrays(2)(0)
                End Select
                Select Case Me.GFR
                    Case PipelineTable.GFR_Setting.GOR
                        Me.m_MaxRates.ProducedGas = Me.m_MaxRates.Oil * Me.SetOfValuesArrays(3)(Me.NGFR - 1)
                        Me.m_MinRates.ProducedGas = Me.m_MinRates.Oil * Me.SetOfValuesArrays(3)(0)
                    Case PipelineTable.GFR_Setting.GLR
                        If Me.WFR = WFR_Setting.WGR Then Throw New System.ApplicationException( _
                            Me.ParentNodeProps.Name & " pipeline data. Cannot use GLR and WGR")
                        ' GLR multiplies total liquid by the ratio, so the water limits must
                        ' already be set, which is why the WGR-with-GLR combination is stopped
                        ' before this.
                        Me.m_MaxRates.ProducedGas = _
                            (Me.m_MaxRates.Oil + Me.m_MaxRates.Water) * Me.SetOfValuesArrays(3)(Me.NGFR - 1)
                        Me.m_MinRates.ProducedGas = _
                            (Me.m_MinRates.Oil + Me.m_MinRates.Water) * Me.SetOfValuesArrays(3)(0)
                    Case PipelineTable.GFR_Setting.OGR
                        Dim temp As Double
                        temp = Me.SetOfValuesArrays(3)(0)
                        If temp = 0.0 Then Throw New System.ApplicationException( _
                            Me.ParentNodeProps.Name & " pipeline data. OGR should not be zero")
                        ' OGR is oil per gas, so gas is oil divided by the ratio; the maximum gas
                        ' uses the smallest OGR and the minimum gas uses the largest, and a zero
                        ' at either end stops the load.
                        Me.m_MaxRates.ProducedGas = Me.m_MaxRates.Oil / temp
                        temp = Me.SetOfValuesArrays(3)(Me.NGFR - 1)
                        If temp = 0.0 Then Throw New System.ApplicationException( _
                            Me.ParentNodeProps.Name & " pipeline data. OGR should not be zero")
                        Me.m_MinRates.ProducedGas = Me.m_MinRates.Oil / temp
                End Select
                ' WGR water depends on gas, so it is derived only after the gas limits above are
                ' set.
                If Me.WFR = WFR_Setting.WGR Then
                    '-- Compute the GOR/LGR ratio as well as computing with the OGR ratio
                    Me.m_MaxRates.Water = Me.m_MaxRates.ProducedGas * Me.SetOfValuesArrays(2)(Me.NWFR - 1)
                    Me.m_MinRates.Water = Me.m_MinRates.ProducedGas * Me.SetOfValuesArrays(2)(0)
                End If
            Case PipelineTable.FLO_Setting.GAS
                '-- Table input defined in terms of gas flow rate
                Me.m_MaxRates.ProducedGas = Me.SetOfValuesArrays(0)(Me.NFLO - 1)
                Me.m_MinRates.ProducedGas = Me.SetOfValuesArrays(0)(0)
                Select Case Me.GFR
                    Case PipelineTable.GFR_Setting.GOR
                        Dim temp As Double
                        temp = Me.SetOfValuesArrays(3)(0)
                        If temp = 0.0 Then Throw New System.ApplicationException( _
                            Me.ParentNodeProps.Name & " pipeline data. GOR should not be zero")
                        Me.m_MaxRates.Oil = Me.m_MaxRates.ProducedGas / temp
                    Case PipelineTable.GFR_Setting.GLR
                        Dim temp As Double
                        temp = Me.SetOfValuesArrays(3)(0)
                        If temp = 0.0 Then Throw New System.ApplicationException( _
                            Me.ParentNodeProps.Name & " pipeline data. GLR should not be zero")
                        Me.m_MaxRates.Liquid = Me.m_MaxRates.ProducedGas / temp
                        Me.m_MaxRates.Oil = Me.m_MaxRates.Liquid
                    Case PipelineTable.GFR_Setting.LGR
                        Me.m_MaxRates.Liquid = Me.m_MaxRates.ProducedGas * Me.SetOfValuesArrays(3)(Me.NGFR - 1)
                        Me.m_MaxRates.Oil = Me.m_MaxRates.Liquid
                    Case PipelineTable.GFR_Setting.OGR
                        Me.m_MaxRates.Oil = Me.m_MaxRates.ProducedGas * Me.SetOfValuesArrays(3)(Me.NGFR - 1)
                End Select
                ' Water comes from oil for WOR and WCT and from gas for WGR, after the oil maximum
                ' has been set by the GFR branch.
                Select Case Me.WFR
                    Case PipelineTable.WFR_Setting.WOR
                        Me.m_MaxRates.Water = Me.m_MaxRates.Oil * Me.SetOfValuesArrays(2)(Me.NWFR - 1)
                    Case PipelineTable.WFR_Setting.WGR
                        Me.m_MaxRates.Water = Me.m_MaxRates.ProducedGas * Me.SetOfValuesArrays(2)(Me.NWFR - 1)
                    Case PipelineTable.WFR_Setting.WCT
                        Me.m_MaxRates.Water = Me.m_MaxRates.Oil * ((1.0 / (1.0 - Me.SetOfValuesArrays(2)(Me.NWFR - 1))) - 1.0)
                End Select
                If Me.WFR = WFR_Setting.WGR Then
                    '-- Compute the GOR/LGR ratio as well as computing with the OGR ratio
                    Me.m_MaxRates.Water = Me.m_MaxRates.ProducedGas * Me.SetOfValuesArrays(2)(Me.NWFR - 1)
                End If
            Case PipelineTable.FLO_Setting.LIQUID
                Dim max_wgr, max_wct As Double
                '-- Table input defined in terms of liquid flow rate
                Me.m_MaxRates.Liquid = Me.SetOfValuesArrays(0)(Me.NFLO - 1)
                Select Case Me.WFR
                    Case PipelineTable.WFR_Setting.WOR
                        max_wgr = 1.0 - 1.0 / (1.0 + Me.SetOfValuesArrays(2)(Me.NWFR - 1))
                        max_wct = 1.0 / (1.0 + Me.SetOfValuesArrays(2)(0))
                    Case PipelineTable.WFR_Setting.WGR
                        Throw New System.NotSupportedException("Pipeline table with liquid flow rate and WGR water-fraction is currently not handled." &
                        "Please contact Evvezo - tel +00 00 0000 0000 or email support@vendor.example. ")
                    Case PipelineTable.WFR_Setting.WCT
                        max_wgr = Me.SetOfValuesArrays(2)(Me.NWFR - 1)
                        max_wct = 1.0 - Me.SetOfValuesArrays(2)(0)
                End Select
                Me.m_MaxRates.Oil = Me.m_MaxRates.Liquid * max_wct
                Me.m_MaxRates.Water = Me.m_MaxRates.Liquid * max_wgr
                '-- If table input defined in terms of liquid flow rate then what would be the GFR?
                Select Case Me.GFR
                    Case PipelineTable.GFR_Setting.GOR
                        Me.m_MaxRates.ProducedGas = Me.m_MaxRates.Oil * Me.SetOfValuesArrays(3)(Me.NGFR - 1)
                    Case PipelineTable.GFR_Setting.GLR
                        Me.m_MaxRates.ProducedGas = Me.m_MaxRates.Liquid * Me.SetOfValuesArrays(3)(Me.NGFR - 1)
                    Case PipelineTable.GFR_Setting.LGR
                        Me.m_MaxRates.ProducedGas = Me.m_MaxRates.Liquid / Me.SetOfValuesArrays(3)(0)
                    Case PipelineTable.GFR_Setting.OGR
                        Me.m_MaxRates.ProducedGas = Me.m_MaxRates.Oil / Me.SetOfValuesArrays(3)(0)
                End Select
            Case PipelineTable.FLO_Setting.WATER
                '-- Table input defined in terms of water flow rate
                Me.m_MaxRates.Water = Me.SetOfValuesArrays(0)(Me.NFLO - 1)
            Case Else
                Throw New System.NotImplementedException("Unexpected pipeline flow variable, '" & Me.FLO.ToString & "'. Please contact Evvezo - tel +00 00 0000 0000 or email support@vendor.example. ")
        End Select

        ' Lift-gas maximum depends on the ALQ type: GRAT uses the axis top directly, while the
        ' ratio types scale it by the maximum liquid. Other types leave it NaN, which
        ' MaxLiftGasRate then reports as is.
        Select Case Me.ALQ
            Case ALQ_Setting.GRAT
                Me.m_MaxRates.LiftGas = Me.SetOfValuesArrays(4)(Me.NALQ - 1)
            Case ALQ_Setting.TGLR
                Me.m_MaxRates.LiftGas = Me.SetOfValuesArrays(4)(Me.NALQ - 1) * (Me.m_MaxRates.Oil + Me.m_MaxRates.Water) - Me.m_MinRates.ProducedGas
            Case ALQ_Setting.IGLR
                Me.m_MaxRates.LiftGas = Me.SetOfValuesArrays(4)(Me.NALQ - 1) * (Me.m_MaxRates.Oil + Me.m_MaxRates.Water)
        End Select

        '** Total gas rates are rather complicated in the lack of some data. 
        '-- Ideally, we want to add up the lift gas value to the values in the table

        If Double.IsNaN(Me.m_MaxRates.LiftGas) Then
            Me.m_MaxRates.TotalGas = Me.m_MaxRates.ProducedGas
        Else
            Me.m_MaxRates.TotalGas = Me.m_MaxRates.ProducedGas + Me.m_MaxRates.LiftGas
        End If

        m_TableType = iPrivateDatabasePipeline.VfpTableType

        ' Built last so that any exception above leaves no function half-loaded from partial data;
        ' the pressure lookups and TableParametersFromRates need it.
        Me.m_ManifoldPressureFn = New xnyFunction
        Me.m_ManifoldPressureFn.LoadData(Me.SetOfValuesArrays, BHP_values)

    End Sub

#End Region

End Class
